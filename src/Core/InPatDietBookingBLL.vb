Imports Cylaza.Mediware.CAS.Domain

Namespace Cylaza.Mediware.CAS.Core
    Public Class InPatDietBookingBLL
        ''' <summary>
        ''' The doctor of the admission.
        ''' </summary>
        Public Function LoadDTDoctorDetails(ByVal strIpNo As String) As DataTable
            Return DataAccess.GetDataTable("SELECT D.DOC_NAME AS DocName, D.DOC_DEPARTMENT AS DocSpecality, D.DOC_QUALIFICATION AS DocQuaL " &
                "FROM ADMISSION A JOIN DOCTOR D ON D.DO_CODE = A.DO_CODE WHERE A.IP_NO = @p0", strIpNo)
        End Function

        ''' <summary>
        ''' The admission's diet bookings, by the day they start.
        ''' </summary>
        Public Function LoadDietmasterDetails(ByVal dto As InPatDietBookingDto) As DataTable
            Return DataAccess.GetDataTable("SELECT CAST(B.DBM_SLNO AS TEXT) AS DietSlno, strftime('%d/%m/%Y', B.DBD_FROMDATE) AS BOOKEDFROMDATE, " &
                "B.DBC_CANCEL FROM DIET_BOOKING B WHERE B.PT_NO = @p0 AND B.IP_NO = @p1 ORDER BY B.DBD_FROMDATE, B.DBM_SLNO",
                dto.PatientNo, dto.InPatNo)
        End Function

        ''' <summary>
        ''' The items of one booking, by diet group and supply time.
        ''' </summary>
        Public Function LoadDietDetails(ByVal strDietSlno As String) As DataTable
            Return DataAccess.GetDataTable("SELECT strftime('%d/%m/%Y', I.DBD_DATE) AS DBDDATE, G.DGC_DESC, I.DG_CODE, C.CSC_DESC, T.DTC_DESC, " &
                "F.FIC_DESC, I.DBC_STOP, I.DBC_CANCEL, I.DBC_APPROVED AS Approved, I.CS_CODE FROM DIET_BOOKING_ITEM I " &
                "LEFT JOIN DIET_GROUP G ON G.DG_CODE = I.DG_CODE LEFT JOIN SUPPLY_TIME C ON C.CS_CODE = I.CS_CODE " &
                "LEFT JOIN DIET_TYPE T ON T.DT_CODE = I.DT_CODE LEFT JOIN EXTRA_FOOD F ON F.FI_CODE = I.FI_CODE " &
                "WHERE I.DBM_SLNO = @p0 ORDER BY I.DG_CODE, I.CS_CODE, I.DBI_SLNO", strDietSlno)
        End Function

        ''' <summary>
        ''' The patient's NPO entries (NPO or no food started, or stopped) for the admission, by day.
        ''' </summary>
        Public Function LoadNpoDetails(ByVal strPtNo As String, ByVal strIpNo As String, ByVal strOPIP As String) As DataTable
            Return DataAccess.GetDataTable("SELECT strftime('%d/%m/%Y', N.SDD_DATE) AS SDD_DATE, N.SDC_NPO, N.SDC_RESTART FROM NPO N " &
                "WHERE N.PT_NO = @p0 AND N.IP_NO = @p1 AND N.SDC_OPIP = @p2 ORDER BY N.SDD_DATE, N.SDN_SLNO", strPtNo, strIpNo, strOPIP)
        End Function

        ''' <summary>
        ''' The admission's stopped diet items. Diets are booked for in-patients only.
        ''' </summary>
        Public Function LoadDietStopDetails(ByVal strPtNo As String, ByVal strIpNo As String, ByVal strOPIP As String) As DataTable
            Return DataAccess.GetDataTable("SELECT strftime('%d/%m/%Y', I.DBD_DATE) AS DBD_DATE, I.DBC_TYPE, T.DTC_DESC, C.CSC_DESC " &
                "FROM DIET_BOOKING_ITEM I JOIN DIET_BOOKING B ON B.DBM_SLNO = I.DBM_SLNO " &
                "LEFT JOIN DIET_TYPE T ON T.DT_CODE = I.DT_CODE LEFT JOIN SUPPLY_TIME C ON C.CS_CODE = I.CS_CODE " &
                "WHERE B.PT_NO = @p0 AND B.IP_NO = @p1 AND @p2 = 'IP' AND I.DBC_STOP = 'Y' ORDER BY I.DBD_DATE, I.DBI_SLNO",
                strPtNo, strIpNo, strOPIP)
        End Function
    End Class
End Namespace
