' Carries the patient and admission numbers that LoadDietmasterDetails matches against
' DIET_BOOKING's PT_NO and IP_NO.
Namespace Cylaza.Mediware.CAS.Domain
    Public Class InPatDietBookingDto
        Public Property PatientNo As String
        Public Property InPatNo As String
    End Class
End Namespace
