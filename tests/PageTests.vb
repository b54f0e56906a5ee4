Imports System.IO
Imports System.Net

''' <summary>The preview page itself: its tools, its head script (from the string resource), the session check and
''' request validation.</summary>
<Collection("site")>
Public Class PageTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(site As SiteFixture)
        Me.Site = site
    End Sub

    Private Shared Function HeadScript(html As String) As String
        ' Takes the body of the inline script that starts with $(document).ready; the lazy match
        ' stops at that script's own closing tag.
        Return Regex.Match(html, "<script type=""text/javascript"">(\s*\$\(document\)\.ready[\s\S]*?)</script>").Groups(1).Value
    End Function

    ''' <summary>Runs the head script in node with a small jQuery double that records what it hides, closes or
    ''' clicks, then clicks the close image, and returns that record and where the window went.</summary>
    Private Shared Function RunHeadScript(script As String, close As String) As String
        ' GetTempFileName creates an empty file; appending .js gives a separate new path that node
        ' runs as a script.
        Dim file As String = Path.GetTempFileName() & ".js"
        ' In the double, ready runs its function at once and hide records the selector. Click with
        ' no handler records 'click selector', while click or on with a handler stores it by
        ' selector. close and the window's href can be observed, and window.parent.$ is the same
        ' double.
        IO.File.WriteAllText(file, "const done = [], clicks = {}; global.document = {};" &
            "global.$ = s => ({ ready: f => f(), hide: () => done.push(s), click: f => f ? clicks[s] = f : done.push('click ' + s), on: (e, sel, d, f) => { clicks[sel] = f } });" &
            "global.window = { close() { done.push('close') }, location: { href: '' }, parent: { $ } };" &
            script & ";clicks['" & close & "'](); console.log(done.join(' ') + ' -> ' + window.location.href);")
        ' The output is the recorded actions, space-separated, then ' -> ' and the final href, for
        ' example '#imgPrint -> ../EMR/IPConsult.aspx?...'.
        Return SiteFixture.Run("node", file, "").Trim()
    End Function

    <Fact>
    Public Sub PageRendersToolsAndAHeadScriptThatParsesForAnyRequestValues()
        ' The quotes, backslash and script-breaking fragment check that CallFrom and Ipno are
        ' escaped into the script. If the script no longer parses, node --check fails and Run
        ' throws.
        For Each value As String In {"PR", "", "it's ""quoted""", "back\slash\", "'); alert(1); ('"}
            Dim html As String = Site.Page("Page=DTGLOBALASSESSMENT&pt_no=P1&VisitNo=V1&DoCode=D1&OPIP=OP&Hidval=1&Popup=Y&CallFrom=" &
                                           Uri.EscapeDataString(value) & "&Ipno=" & Uri.EscapeDataString(value))
            Assert.Contains("id=""imgPrint""", html)
            Assert.Contains("id=""imgbtnclose""", html)
            Assert.Contains("id=""imgbottomClose""", html)
            Assert.Contains("../jqueryui/js/jquery-1.9.0.js", html)
            Dim script As String = HeadScript(html)
            Assert.Contains("var ipno = ", script)
            Dim file As String = Path.GetTempFileName() & ".js"
            IO.File.WriteAllText(file, script)
            SiteFixture.Run("node", "--check " & file, "")
        Next
    End Sub

    <Fact>
    Public Sub CallFromPnsHidesPrintAndSendsCloseBackToIPConsult()
        Dim html As String = Site.Page("Page=DTASSESSMENTSUMMARY&pt_no=P2&VisitIPNo=IP1&OPIP=IP&CallFrom=PNS&Ipno=IP1&DoCode=D2&AdmitDate=01%2F12%2F2026")
        ' With CallFrom=PNS only #imgPrint is hidden. The close image then navigates to IPConsult
        ' with the request's patient, admission, doctor and admit date, and the %2F from the query
        ' comes back as /.
        Assert.Equal("#imgPrint -> ../EMR/IPConsult.aspx?pt_no=P2&Ipno=IP1&DoCode=D2&AdmitDate=01/12/2026", RunHeadScript(HeadScript(html), "#imgbottomClose"))
    End Sub

    <Fact>
    Public Sub ToolsFollowCallFromPopupAndHidval()
        For Each print As String In {"DTGLOBALASSESSMENT", "DTASSESSMENTFULLUPFORM", "DTNUTRITIONASSESSMENT", "DTASSESSMENTSUMMARY"}
            Dim pr As String = RunHeadScript(HeadScript(Site.Page("Page=" & print & "&pt_no=P1&CallFrom=PR&Popup=Y")), "#imgbtnclose")
            ' For every print, CallFrom=PR with Popup=Y hides the close button and the title, and
            ' clicking close closes the window without navigating.
            Assert.Equal("#imgbtnclose .TitleDisplay close ->", pr)
        Next
        Dim info As String = RunHeadScript(HeadScript(Site.Page("Page=PATIENTINFOFROM&pt_no=P1&Hidval=1&CallFrom=PNS")), "#imgbtnclose")
        ' Hidval=1 with PNS hides all three tools and the title, and the close click triggers a
        ' click on #btnDialogClose instead of closing the window.
        Assert.Equal("#imgPrint .TitleDisplay #imgbtnclose #imgbottomClose click #btnDialogClose ->", info)
    End Sub

    <Fact>
    Public Sub WithoutSessionTheRequestGoesToSignInAndComesBack()
        ' A fresh client has no session cookie and so is not signed in; it does not follow
        ' redirects, so each hop can be checked.
        Dim client As HttpClient = Site.NewClient(followRedirects:=False)
        Dim query As String = "Dietary/DTPrintPreview.aspx?Page=DTGLOBALASSESSMENT&pt_no=P1&VisitNo=V1&DoCode=D1&OPIP=OP"
        Dim first As HttpResponseMessage = client.GetAsync(query).Result
        ' Found is HTTP 302, the redirect that CheckSession sends when the session holds no user
        ' name.
        Assert.Equal(HttpStatusCode.Found, first.StatusCode)
        Dim signIn As String = first.Headers.Location.OriginalString
        Assert.StartsWith("/Login.aspx?ReturnUrl=", signIn)
        ' Adding UserName to the sign-in URL signs in on this client's session cookie and
        ' redirects back to the original query.
        Dim back As HttpResponseMessage = client.GetAsync(signIn & "&UserName=nurse").Result
        Assert.Equal("/" & query, back.Headers.Location.OriginalString)
        Dim html As String = client.GetStringAsync(back.Headers.Location.OriginalString.TrimStart("/"c)).Result
        Assert.Contains("JOHN SMITH", html)
        ' The print shows the signed-in user, with the name nurse written as Nurse.
        Assert.Contains("by Nurse", html)
    End Sub

    <Fact>
    Public Sub RequestValueThatLooksLikeMarkupIsRefused()
        Dim response As HttpResponseMessage = Site.Client.GetAsync("Dietary/DTPrintPreview.aspx?Page=DTGLOBALASSESSMENT&pt_no=P1&CallFrom=%3Cscript%3Ealert(1)%3C%2Fscript%3E").Result
        ' Request validation refuses the markup-like CallFrom with a 500 before the page renders,
        ' and the response must not echo the value.
        Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
        Assert.DoesNotContain("<script>alert(1)", response.Content.ReadAsStringAsync().Result)
    End Sub
End Class
