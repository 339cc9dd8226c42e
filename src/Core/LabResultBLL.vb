Imports System.Data

Namespace Cylaza.Mediware.CAS.Core

    Public Class LabResultBLL

        ' The outlet (store) that the hospital's lab consumes from; Nothing where it has none.
        Public Function GetLabOutLet(ByVal hoCode As String) As String
            Dim table As DataTable = DataAccess.GetTable("SELECT HO_LABOUTLET FROM HOSPITAL WHERE HO_CODE = @ho", "@ho", hoCode)
            If table.Rows.Count = 0 OrElse IsDBNull(table.Rows(0)(0)) Then Return Nothing
            Return CStr(table.Rows(0)(0))
        End Function

    End Class

End Namespace
