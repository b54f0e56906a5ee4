Namespace Cylaza.Mediware.CAS.Core
    Public Class CareDeskBLL
        Public Function GetDoctorName(ByVal strDoCode As String) As DataTable
            ' Returns the single column DocName; a code that matches no doctor gives a table with
            ' no rows, not an error.
            Return DataAccess.GetDataTable("SELECT DOC_NAME AS DocName FROM DOCTOR WHERE DO_CODE = @p0", strDoCode)
        End Function
    End Class
End Namespace
