Namespace Cylaza.Mediware.CAS.Domain
    Public Class HospitalSettingsDto
        ''' <summary>
        ''' Both default to "", which GetHospitalSettings keeps when no settings row exists.
        ''' </summary>
        Public Property HospitalName As String = ""
        Public Property HospitalAddress As String = ""
    End Class
End Namespace
