Namespace Cylaza.Mediware.CAS.Core
    Public Class InPatientBLL
        Private Const AdmissionFrom As String = " FROM ADMISSION A JOIN PATIENT P ON P.PT_NO = A.PT_NO WHERE A.IP_NO = @p0"

        ''' <summary>
        ''' The admitted patient's details for the admission prints.
        ''' </summary>
        Public Function GetPatientDataForAdmissionPrint(ByVal strIpNo As String) As DataTable
            ' The aliases are the names the admission prints read. The name is title and name
            ' joined with SQLite's || operator, which yields NULL when either part is NULL.
            Return DataAccess.GetDataTable("SELECT P.PTC_SEX AS ptc_Sex, P.PTN_YEARAGE AS ptn_YearAge, P.PTN_MONTHAGE AS ptn_MonthAge, " &
                "P.PTN_DAYAGE AS ptn_Dayage, P.PTC_TITLE || P.PTC_PTNAME AS PatientName, P.PTD_DOB, A.IPD_ADMITDATE AS AdmitDate, " &
                "A.IPC_BEDNO AS BedNo" & AdmissionFrom, strIpNo)
        End Function

        ''' <summary>
        ''' The admitted patient with address, admission date and bed.
        ''' </summary>
        Public Function GetInPatientInfo(ByVal strIpNo As String) As DataTable
            ' Selects the same rows as the admission print query, under other aliases and with the
            ' two address lines added; an unknown admission number gives no rows.
            Return DataAccess.GetDataTable("SELECT P.PTC_SEX AS Sex, P.PTN_YEARAGE AS YearAge, P.PTN_MONTHAGE AS MonthAge, P.PTN_DAYAGE AS DayAge, " &
                "P.PTC_TITLE || P.PTC_PTNAME AS PatientName, P.PTD_DOB, P.PTC_LOADD1 AS address1, P.PTC_LOADD2 AS address2, " &
                "A.IPD_ADMITDATE AS AdmitDate, A.IPC_BEDNO AS BedNo" & AdmissionFrom, strIpNo)
        End Function
    End Class
End Namespace
