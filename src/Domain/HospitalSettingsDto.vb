Namespace Cylaza.Mediware.CAS.Domain

    Public Class HospitalSettingsDto
        ''' <summary>
        ''' Two decimals hold unless a settings row gives another count.
        ''' </summary>
        Public Property HospitalDecimal As Integer = 2
        Public Property CentralHospital As Boolean
    End Class

End Namespace
