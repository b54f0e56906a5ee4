Imports System.Globalization
Imports System.IO
Imports System.Web
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain

Namespace Utilities
    ''' <summary>
    ''' The helpers that every print of the page shares: the session check, the hospital header, the error
    ''' log and the date conversions.
    ''' </summary>
    Public Class GenFunction
        ' The forms in which the database and the request hand dates over.
        Private Shared ReadOnly DateFormats As String() = {"dd/MM/yyyy", "dd/MM/yyyy HH:mm:ss", "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"}

        ''' <summary>
        ''' Sends a request without a signed-in user to the sign-in page, which returns to this request.
        ''' </summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If String.IsNullOrEmpty(Convert.ToString(context.Session("UserName"))) Then
                context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
            End If
        End Sub

        ''' <summary>
        ''' Fills the hospital's name and address into a print template's [HospitalName] and [HospitalAddress].
        ''' The prints here pass "" as the header image.
        ''' </summary>
        Public Sub HospitalInformation(ByRef html As String, ByVal strImage As String)
            Dim hospital As HospitalSettingsDto = New SettingsBLL().GetHospitalSettings()
            html = html.Replace("[HospitalName]", hospital.HospitalName).Replace("[HospitalAddress]", hospital.HospitalAddress)
        End Sub

        ''' <summary>
        ''' Appends the message and the exception to a log file: ErrorLog.txt under App_Data unless a file
        ''' name or a folder is given.
        ''' </summary>
        Public Sub AddToLogFile(ByVal strMessage As String, ByVal ex As Exception, ByVal strFileName As String, ByVal strPath As String)
            If strFileName = "" Then strFileName = "ErrorLog.txt"
            If strPath = "" Then strPath = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            File.AppendAllText(Path.Combine(strPath, strFileName), Date.Now.ToString("dd/MM/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & " " & strMessage & Environment.NewLine & Convert.ToString(ex) & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Writes a date, or text that holds one, in the format; "" when the text holds no date.
        ''' </summary>
        Public Function GetDateString(ByVal value As Object, ByVal strFormat As String) As String
            Dim result As Date
            If TypeOf value Is Date Then
                result = CDate(value)
            ElseIf Not ConvertToDate(Convert.ToString(value), result, DateFormats) Then
                Return ""
            End If
            Return result.ToString(strFormat, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Parses text written in one of the formats into result; False when it fits none.
        ''' </summary>
        Public Function ConvertToDate(ByVal strDate As String, ByRef result As Date, ByVal ParamArray formats As String()) As Boolean
            Return Date.TryParseExact(strDate, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
        End Function
    End Class
End Namespace
