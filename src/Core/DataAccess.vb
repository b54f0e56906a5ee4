Imports System.Web.Configuration
Imports Mono.Data.Sqlite

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' The business classes' one way to the hospital database (connection string "HospitalDB" in
    ''' web.config). Values go in as parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Public NotInheritable Class DataAccess
        Private Sub New()
        End Sub

        Public Shared Function GetDataTable(ByVal strSQL As String, ByVal ParamArray values As Object()) As DataTable
            Dim table As New DataTable
            Using connection As New SqliteConnection(WebConfigurationManager.ConnectionStrings("HospitalDB").ConnectionString)
                Using command As New SqliteCommand(strSQL, connection)
                    For i As Integer = 0 To values.Length - 1
                        command.Parameters.AddWithValue("@p" & i, values(i))
                    Next
                    Using adapter As New SqliteDataAdapter(command)
                        adapter.Fill(table)
                    End Using
                End Using
            End Using
            Return table
        End Function
    End Class
End Namespace
