Namespace Cylaza.Mediware.CAS.Core
    Public Class DoctorBLL
        ''' <summary>
        ''' The doctors that the caller's condition on DOCTOR A selects. The other arguments are not used
        ''' by the prints, which pass "".
        ''' </summary>
        Public Function GetDatatable(ByVal strCondition As String, ByVal strOrderBy As String, ByVal strFields As String, ByVal strJoin As String) As DataTable
            Return DataAccess.GetDataTable("SELECT A.DOC_NAME AS DocName, A.DOC_QUALIFICATION AS DocQualification, A.DOC_DEPARTMENT AS DocSpeciality FROM DOCTOR A WHERE " & strCondition)
        End Function
    End Class
End Namespace
