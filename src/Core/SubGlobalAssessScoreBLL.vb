Namespace Cylaza.Mediware.CAS.Core
    Public Class SubGlobalAssessScoreBLL
        ''' <summary>
        ''' The patient's subjective global assessment for the visit (OP) or admission (IP) by the doctor,
        ''' the latest first.
        ''' </summary>
        Public Function GetSubglobalAssessmentPrint(ByVal strPtNo As String, ByVal strVisitNo As String, ByVal strDoCode As String, ByVal strOPIP As String) As DataTable
            Return DataAccess.GetDataTable("SELECT " & PatientBLL.PrintHeaderColumns & ", S.SAN_WEIGHTCHANGE, S.SAN_CHANGEFOOD, S.SAN_GISYMPTOM, " &
                "S.SAN_FUNCSTATUS, S.SAN_DISEASESTATE, S.SAN_LOSSOFSUBFAT, S.SAN_PRESENCEOEDEMA FROM SUBGLOBAL_ASSESSMENT S " &
                "JOIN PATIENT P ON P.PT_NO = S.PT_NO JOIN DOCTOR D ON D.DO_CODE = S.DO_CODE " &
                "WHERE S.PT_NO = @p0 AND S.SAC_VISITNO = @p1 AND S.DO_CODE = @p2 AND S.SAC_OPIP = @p3 ORDER BY S.SAN_SLNO DESC",
                strPtNo, strVisitNo, strDoCode, strOPIP)
        End Function
    End Class
End Namespace
