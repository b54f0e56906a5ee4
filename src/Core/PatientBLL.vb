Namespace Cylaza.Mediware.CAS.Core
    Public Class PatientBLL
        ' The patient and doctor columns that head the assessment prints, over PATIENT P and DOCTOR D.
        Friend Const PrintHeaderColumns As String = "P.PT_NO AS pt_no, P.PTC_PTNAME AS ptname, P.PTN_YEARAGE AS ptn_yearage, P.PTC_SEX, " &
            "strftime('%d/%m/%Y', P.PTD_DOB) AS dob, D.DOC_SALUTATION AS DocSacAlias, D.DOC_NAME AS doc_name, " &
            "D.DOC_DEPARTMENT AS department, D.DOC_EMAIL AS email, D.DOC_QUALIFICATION AS docqual, P.PTC_MOBILE, " &
            "P.PTC_HPHONE AS hphone, P.PTC_LOADD1, P.PTC_LOADD3"

        ''' <summary>
        ''' The patient's record. The other arguments are not used by the prints, which pass "".
        ''' </summary>
        Public Function GetPatientById(ByVal strPtNo As String, ByVal strName As String, ByVal strMobile As String, ByVal strFromDate As String, ByVal strToDate As String) As DataTable
            Return DataAccess.GetDataTable("SELECT PTC_SEX, PTN_YEARAGE, PTN_MONTHAGE, PTN_DAYAGE, PTC_TITLE, PTC_PTNAME, PTD_DOB, " &
                "PTC_LOADD1, PTC_LOADD2 FROM PATIENT WHERE PT_NO = @p0", strPtNo)
        End Function
    End Class
End Namespace
