Namespace Cylaza.Mediware.CAS.Domain
    ' The prints construct these and read nothing from them.
    Public Class SubGlobalAssessScoreDto
    End Class

    Public Class DTAssessmentFollowupDto
    End Class

    Public Class NPODto
    End Class
End Namespace
