Imports System.Data
Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core

    Public Class SettingsBLL

        ' The hospital's settings: the decimals shown for rates and whether it is a central hospital.
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim settings As New HospitalSettingsDto
            Dim table As DataTable = DataAccess.GetTable("SELECT HS_DECIMAL, HS_CENTRAL FROM HOSPITAL_SETTINGS LIMIT 1")
            If table.Rows.Count > 0 Then
                settings.HospitalDecimal = Convert.ToInt32(table.Rows(0)("HS_DECIMAL"))
                settings.CentralHospital = Convert.ToString(table.Rows(0)("HS_CENTRAL")) = "Y"
            End If
            Return settings
        End Function

    End Class

End Namespace
