Namespace Cylaza.Mediware.CAS.Core
    Public Class DTNutritionAssesPaediatricsBLL
        ''' <summary>
        ''' The patient's paediatric nutrition assessments, the latest first: by admission (IP, visit "")
        ''' or by visit (OP, admission "").
        ''' </summary>
        Public Function GetNutritionaAssessments(ByVal strIpNo As String, ByVal strPtNo As String, ByVal strVisitNo As String) As DataTable
            Return DataAccess.GetDataTable("SELECT * FROM NUTRITION_ASSESSMENT_PAED WHERE DNC_IPNO = @p0 AND PT_NO = @p1 AND DNC_VISITNO = @p2 " &
                "ORDER BY DNN_SLNO DESC", strIpNo, strPtNo, strVisitNo)
        End Function
    End Class
End Namespace
