Namespace Cylaza.Mediware.CAS.Core
    ' The prints construct these and call nothing on them.
    Public Class HospitalBLL
    End Class

    Public Class DiagnosisBLL
    End Class
End Namespace
