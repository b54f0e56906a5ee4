' STAND-IN for the hospital system's sign-in, which is not part of this project. Registered in web.config at
' Login.aspx: Login.aspx?UserName=NAME&ReturnUrl=URL signs NAME in for this session (Session("UserName"), as the
' hospital system does) and goes back to URL. It checks no password. Without a UserName it shows a form asking for one.
Imports System.Web
Imports System.Web.SessionState

Public Class SignInStub
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim userName As String = context.Request.QueryString("UserName")
        Dim returnUrl As String = context.Request.QueryString("ReturnUrl")
        If String.IsNullOrEmpty(userName) Then
            context.Response.Write("<form method=""get""><input name=""UserName"" /><input type=""hidden"" name=""ReturnUrl"" value=""" &
                HttpUtility.HtmlAttributeEncode(returnUrl) & """ /><button type=""submit"">Sign in</button></form>")
            Return
        End If
        context.Session("UserName") = userName
        context.Response.Redirect(If(String.IsNullOrEmpty(returnUrl), "~/", returnUrl), False)
    End Sub
End Class
