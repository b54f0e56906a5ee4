Namespace Cylaza.Mediware.CAS.Core
    Public Class DTAssesmentFollowupBLL
        ''' <summary>
        ''' Every diet assessment follow-up entry of the patient for the visit (OP) or admission (IP) by
        ''' the doctor, in the order they were made.
        ''' </summary>
        Public Function GetDietAssesmentFollowupPrint(ByVal strPtNo As String, ByVal strVisitNo As String, ByVal strDoCode As String, ByVal strOPIP As String) As DataTable
            Return DataAccess.GetDataTable("SELECT " & PatientBLL.PrintHeaderColumns & ", F.DFC_SLNO, F.DFN_HEIGHT, F.DFN_WEIGHT, F.DFN_BMI, " &
                "F.DFN_PROTREQ, F.DFN_TEE, strftime('%d/%m/%Y', F.DFD_DATETIME) AS DFD_DATETIME, F.DFC_DIETPRESC, F.DFC_DIETINTAKE " &
                "FROM DIET_FOLLOWUP F JOIN PATIENT P ON P.PT_NO = F.PT_NO JOIN DOCTOR D ON D.DO_CODE = F.DO_CODE " &
                "WHERE F.PT_NO = @p0 AND F.DFC_VISITNO = @p1 AND F.DO_CODE = @p2 AND F.DFC_OPIP = @p3 ORDER BY F.DFC_SLNO",
                strPtNo, strVisitNo, strDoCode, strOPIP)
        End Function
    End Class
End Namespace
