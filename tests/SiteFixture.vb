Imports System.IO
Imports System.Net

''' <summary>
''' Starts the site with the start command (start.sh) on a copy of the web root whose database is made from
''' App_Data/schema.sql and the tests' own fixture.sql, never the user's database; stops it at the end.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    ''' <summary>
    ''' A new GUID names the folder, so separate runs do not share a web root.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dtprint-tests-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly BaseAddress As Uri
    Public ReadOnly Client As HttpClient
    Private ReadOnly Site As Process

    Public Sub New()
        Dim repo As String = AppContext.BaseDirectory
        ' Walks up from the test binaries to the first folder that holds start.sh. At the
        ' file-system root GetDirectoryName returns Nothing, so a missing start.sh ends in an
        ' exception from Path.Combine.
        Do Until File.Exists(Path.Combine(repo, "start.sh"))
            repo = Path.GetDirectoryName(repo)
        Loop
        Copy(Path.Combine(repo, "src"), Root)
        ' The copied database and error log are removed so each run starts from schema.sql plus
        ' fixture.sql only; File.Delete does nothing when the file is absent.
        File.Delete(Path.Combine(Root, "App_Data", "hospital.db"))
        File.Delete(Path.Combine(Root, "App_Data", "ErrorLog.txt"))
        ' sqlite3 reads the concatenated SQL from standard input and creates the database file
        ' from it.
        Run("sqlite3", Path.Combine(Root, "App_Data", "hospital.db"),
            File.ReadAllText(Path.Combine(Root, "App_Data", "schema.sql")) & File.ReadAllText(Path.Combine(repo, "tests", "fixture.sql")))

        ' Port 0 makes the system pick a free port, which is read and then released for the site
        ' to bind.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim start As New ProcessStartInfo("sh", Path.Combine(repo, "start.sh") & " " & port)
        ' Both variables point the started process at the copied web root.
        start.Environment("WEB_ROOT") = Root
        start.Environment("TMPDIR") = Root
        Site = Process.Start(start)
        BaseAddress = New Uri("http://127.0.0.1:" & port & "/")
        Dim probe As New HttpClient()
        Dim deadline As Date = Date.Now.AddMinutes(5)
        ' Polls once a second until Login.aspx answers 200. Connection failures surface as
        ' AggregateException from .Result and are retried, and the loop gives up if the site exits
        ' or five minutes pass.
        Do
            Threading.Thread.Sleep(1000)
            Try
                If probe.GetAsync(New Uri(BaseAddress, "Login.aspx")).Result.StatusCode = HttpStatusCode.OK Then Exit Do
            Catch ex As AggregateException
            End Try
            If Site.HasExited OrElse Date.Now > deadline Then Throw New InvalidOperationException("the site did not start")
        Loop
        Client = NewClient()
        ' Signs the shared client in as tester, so prints fetched through Page and PrintArea show
        ' 'by Tester'.
        Client.GetAsync("Login.aspx?UserName=tester&ReturnUrl=%2f").Wait()
    End Sub

    ''' <summary>A client with its own cookies, not signed in.</summary>
    Public Function NewClient(Optional followRedirects As Boolean = True) As HttpClient
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = followRedirects}) With {.BaseAddress = BaseAddress}
    End Function

    ''' <summary>The signed-in page for the query, as text.</summary>
    Public Function Page(query As String) As String
        Return Client.GetStringAsync("Dietary/DTPrintPreview.aspx?" & query).Result
    End Function

    ''' <summary>What the print put into PrintAreaDiv.</summary>
    Public Function PrintArea(query As String) As String
        Dim html As String = Page(query)
        ' Keeps the page from the PrintAreaDiv id onward. If the id is missing, IndexOf returns -1
        ' and Substring throws.
        Return html.Substring(html.IndexOf("id=""PrintAreaDiv"""))
    End Function

    ''' <summary>Runs a program with the input and returns what it printed; throws when it fails.</summary>
    Public Shared Function Run(program As String, arguments As String, input As String) As String
        Dim info As New ProcessStartInfo(program, arguments) With {.RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(info)
            ' Input is written and closed before any output is read, so programs that read to end
            ' of input can finish.
            p.StandardInput.Write(input)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            Dim errors As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            ' A non-zero exit code raises an exception carrying standard error, which fails the
            ' calling test or the fixture.
            If p.ExitCode <> 0 Then Throw New InvalidOperationException(program & ": " & errors)
            Return output
        End Using
    End Function

    ''' <summary>
    ''' Recursive copy. File.Copy throws if a target file already exists, which the new, empty Root
    ''' avoids.
    ''' </summary>
    Private Shared Sub Copy(from As String, target As String)
        Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(from)
            File.Copy(f, Path.Combine(target, Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(from)
            Copy(d, Path.Combine(target, Path.GetFileName(d)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree started through sh. The wait lets the processes
        ' end before the folder is deleted.
        Site.Kill(True)
        Site.WaitForExit()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' Classes in the collection "site" share one SiteFixture, so the site starts once and xUnit does
''' not run those classes in parallel.
''' </summary>
<CollectionDefinition("site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class
