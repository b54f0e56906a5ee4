Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Globalization
Imports Utilities
Imports System.Data
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.UI.page

Partial Public Class Dietary_DTPrintPreview
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Dim _hospDT As New DataTable


    ''' <summary>
    ''' Runs only on the first request, not on postbacks, so the print content is built once and
    ''' kept in view state afterwards. It dispatches on the Page request value to one of four print
    ''' builders. Each builder fills the PrintAreaDiv element from an HTML template. A Page value
    ''' that matches no case leaves the print area as declared in markup.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            Dim objGenFunction As New GenFunction()
            ' The session check runs before any patient data is loaded or rendered, so a request
            ' without a valid session is handled by GenFunction.CheckSession first.
            objGenFunction.CheckSession()


            ' The Request indexer searches the query string, form, cookies and server variables in
            ' turn. Uppercasing makes the match case-insensitive, so "dtGlobalAssessment" and
            ' "DTGLOBALASSESSMENT" both select the global assessment print.
            Select Case Request("Page").ToUpper
                Case "DTGLOBALASSESSMENT"
                    GlobalAssessment(Request("pt_no"), Request("VisitNo"), Request("DoCode"), Request("VisitDate"), Request("OPIP"))
                Case "DTASSESSMENTFULLUPFORM"
                    DietAssesmentFullupForm(Request("pt_no"), Request("VisitNo"), Request("DoCode"), Request("VisitDate"), Request("OPIP"))

                Case "DTNUTRITIONASSESSMENT"
                    LoadNutritionAssessmentPeadiatrics(Request("pt_no"), Request("VisitNo"), Request("DoCode"), Request("VisitDate"), Request("OPIP"))
                Case "DTASSESSMENTSUMMARY"
                    ' The summary print reads its second argument from the VisitIPNo key, not
                    ' VisitNo. That value is treated as an in-patient number by the summary
                    ' builder and by GetIPPatientInfo.
                    DIetAssessmentSummary(Request("pt_no"), Request("VisitIPNo"), Request("DoCode"), Request("VisitDate"), Request("OPIP"))

            End Select

        End If

    End Sub


    ''' <summary>
    ''' Builds the subjective global assessment print. It loads the DTGlobalassessment.htm template
    ''' and fills its bracketed placeholders from the first row returned by
    ''' GetSubglobalAssessmentPrint. It then writes one table row for each of seven scored items,
    ''' summing their values into intScore. Finally it fills [NUTSTAT] with a three-line legend in
    ''' which the band containing the total is drawn with the 'circle' class.
    ''' </summary>
    Private Sub GlobalAssessment(ByVal _ptno As String, ByVal _vscslno As String, ByVal _docode As String, visitdate As String, ByVal _pttype As String)
        Dim HospDT As New DataTable
        Dim htmquest As String
        Dim objhospital As New HospitalBLL
        Dim objpatient As New PatientBLL
        Dim dtTemplate As New DataTable
        Dim exphtml As String = ""


        Dim strargument As String
        Dim strQuestion As String
        Dim intScore As Integer
        Dim strAnswer As String = ""
        Dim strHtmlName As String = ""
        Dim intslno As Integer = 0
        Dim dtValue As New SubGlobalAssessScoreDto
        Dim objAssessment As New SubGlobalAssessScoreBLL
        Dim objSetting As New SettingsBLL
        Dim DtVisit As New DataTable

        Dim strarg As New StringBuilder
        Dim strarg1 As New StringBuilder

        Dim objGenFunction As New GenFunction()
        Dim strImplink As String
        Try
            ' Registers a document-ready script that hides the period selector, since the print
            ' view has no date range.
            RunScript("$('#divPeriod').hide();", True)
            spTitle.InnerText = ""
            ' Templates live in the html folder under the application root, so the physical path
            ' is MapPath("~") plus "\html\" plus the file name.
            Dim sAppPath As String = Server.MapPath("~") & "\html\"
            strHtmlName = "DTGlobalassessment.htm"
            Dim oInfoHtm As New System.IO.FileInfo(sAppPath + strHtmlName)
            Dim ssr As StreamReader = oInfoHtm.OpenText()
            ' The template text is HTML-decoded after reading, so any entity-encoded markup in the
            ' file becomes literal markup before the placeholders are replaced. The reader is
            ' closed right after, so the file is not held open while the page renders.
            exphtml = Server.HtmlDecode(ssr.ReadToEnd())
            ssr.Close()
            objGenFunction.HospitalInformation(exphtml, "")
            Dim strfield As String = ""
            Dim strValue As String = ""
            strfield = "pt_no='" & _ptno & "'and do_code='" & _docode & "' and vsc_slno='" & _vscslno & "'"

            ' Only the first row of the result is used, both for the header placeholders and for
            ' the seven score columns.
            DtVisit = objAssessment.GetSubglobalAssessmentPrint(_ptno, _vscslno, _docode, _pttype)
            ' With no rows, the header placeholders stay in the text as written, [Details] is
            ' replaced with an empty string and intScore stays 0. The legend is then drawn with
            ' all three circles unfilled.
            If DtVisit.Rows.Count > 0 Then

                exphtml = exphtml.Replace("[PatientID]", DtVisit.Rows(0)("pt_no"))
                exphtml = exphtml.Replace("[PatientName]", DtVisit.Rows(0)("ptname"))
                If Not IsDBNull(DtVisit.Rows(0)("ptn_yearage")) Then
                    ' Age is shown in whole years with a "Y" suffix, for example 45 becomes "45Y".
                    ' A null age clears the placeholder.
                    exphtml = exphtml.Replace("[Age]", DtVisit.Rows(0)("ptn_yearage") & "Y")
                Else
                    exphtml = exphtml.Replace("[Age]", "")
                End If
                Dim strGender As String = ""
                ' The stored one-letter sex code is turned into a word by GetGender, for example
                ' "F" becomes "Female".
                strGender = GetGender(DtVisit.Rows(0)("PTC_SEX"))
                exphtml = exphtml.Replace("[Sex]", strGender)

                If Not IsDBNull(DtVisit.Rows(0)("dob")) Then
                    exphtml = exphtml.Replace("[DOB]", DtVisit.Rows(0)("dob"))
                Else
                    exphtml = exphtml.Replace("[DOB]", "")
                End If



                exphtml = exphtml.Replace("[DSALU]", DtVisit.Rows(0)("DocSacAlias"))

                exphtml = exphtml.Replace("[DoctorName]", DtVisit.Rows(0)("doc_name"))
                exphtml = exphtml.Replace("[Speciality]", DtVisit.Rows(0)("department"))
                If Not IsDBNull(DtVisit.Rows(0)("email")) Then
                    exphtml = exphtml.Replace("[Email]", DtVisit.Rows(0)("email"))
                Else
                    exphtml = exphtml.Replace("[Email]", "")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("docqual")) Then
                    exphtml = exphtml.Replace("[DocQualification]", DtVisit.Rows(0)("docqual"))

                Else
                    exphtml = exphtml.Replace("[DocQualification]", "")
                End If
                ' Only the exact value "OP" labels the date as a visit date. "IP", an empty value
                ' or any other type gives "Admission Date".
                If _pttype = "OP" Then
                    exphtml = exphtml.Replace("[vdate]", "Visit Date")

                Else
                    exphtml = exphtml.Replace("[vdate]", "Admission Date")
                End If
                ' The visit date comes from the request rather than the database, and it is
                ' HTML-encoded before it goes into the page.
                exphtml = exphtml.Replace("[DoVisit]", HttpUtility.HtmlEncode(visitdate))
                If Not IsDBNull(DtVisit.Rows(0)("ptc_mobile")) Then
                    exphtml = exphtml.Replace("[Mobile]", DtVisit.Rows(0)("ptc_mobile"))
                Else
                    exphtml = exphtml.Replace("[Mobile]", "")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("hphone")) Then
                    exphtml = exphtml.Replace("[Home]", DtVisit.Rows(0)("hphone"))
                Else
                    exphtml = exphtml.Replace("[Home]", "")
                End If
                Dim adress As String = ""
                If Not IsDBNull(DtVisit.Rows(0)("ptc_loadd1")) Then
                    adress = DtVisit.Rows(0)("ptc_loadd1")
                    exphtml = exphtml.Replace("[Address1]", adress)
                Else
                    exphtml = exphtml.Replace("[Address1]", "")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("ptc_loadd3")) Then
                    exphtml = exphtml.Replace("[Address2]", DtVisit.Rows(0)("ptc_loadd3"))
                Else
                    exphtml = exphtml.Replace("[Address2]", "")
                End If

                ' The print timestamp uses the invariant culture with a 12-hour clock and AM/PM
                ' marker. Day comes before month, whatever the server culture is.
                exphtml = exphtml.Replace("[PrintDate]", System.DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture))
                ' The logged-in user name from session is shown in proper case, for example "ADMIN
                ' USER" becomes "Admin User".
                exphtml = exphtml.Replace("[UserName]", StrConv(Session("UserName"), VbStrConv.ProperCase))
                ' Opens the details table with the MEDICAL HISTORY heading. The five medical items
                ' follow, then the PHYSICAL HISTORY heading and two physical items.
                strarg.AppendLine("<table class='TableData' style='width:100%;'>")
                strarg.AppendLine("<tr>")
                strarg.AppendLine("<th class='TableHead' align='left' style='width:5px;'><b>MEDICAL HISTORY</b></th><th></th></tr><tr><td></td><td></td></tr>")
                ' Every scored item follows the same pattern. A null column is skipped entirely.
                ' Otherwise its integer value is added to intScore. A non-zero value opens a row
                ' with the item label, and the values 1, 2 and 3 each add their own answer text.
                ' For example, values 2,1,1,2,3,2,1 across the seven items give a total of 12. A
                ' non-numeric value makes Convert.ToInt32 throw, which the Catch below logs.
                If Not IsDBNull(DtVisit.Rows(0)("SAN_WEIGHTCHANGE")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_WEIGHTCHANGE").ToString)
                    If DtVisit.Rows(0)("SAN_WEIGHTCHANGE").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'>Weight Change (Over 6 Months)</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_WEIGHTCHANGE").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Weight gain/No change or Mild Weight loss <5%</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_WEIGHTCHANGE").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Weight loss 5-15%</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_WEIGHTCHANGE").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Weight loss>15%</td>")
                    End If


                    strarg.AppendLine("</tr>")
                End If

                If Not IsDBNull(DtVisit.Rows(0)("SAN_CHANGEFOOD")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_CHANGEFOOD").ToString)
                    If DtVisit.Rows(0)("SAN_CHANGEFOOD").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'>Change In Food Intake (Last 1-2 months)</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_CHANGEFOOD").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>No Change/Slight change <3 days</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_CHANGEFOOD").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Intake poor/suboptimal intake</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_CHANGEFOOD").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Intake very poor ,mostly liquids/starvation</td>")
                    End If
                    strarg.AppendLine("</tr>")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("SAN_GISYMPTOM")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_GISYMPTOM").ToString)
                    If DtVisit.Rows(0)("SAN_GISYMPTOM").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'> Presence Of Gl Symptoms (Nausea/Vomiting/Diarrhoea) (2 weeks)</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_GISYMPTOM").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>None or Intermittent symptoms</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_GISYMPTOM").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Some symptoms daily</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_GISYMPTOM").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Severe symptoms daily</td>")
                    End If
                    strarg.AppendLine("</tr>")
                End If


                If Not IsDBNull(DtVisit.Rows(0)("SAN_FUNCSTATUS")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_FUNCSTATUS").ToString)
                    If DtVisit.Rows(0)("SAN_FUNCSTATUS").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'> Functional Status (Nutrition Related Functional Impairment)</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_FUNCSTATUS").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>No Dysfunction</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_FUNCSTATUS").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Difficulty with Ambulation/Normal Activities</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_FUNCSTATUS").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Bed/Chair-ridden With No Activity</td>")
                    End If
                    strarg.AppendLine("</tr>")
                End If

                If Not IsDBNull(DtVisit.Rows(0)("SAN_DISEASESTATE")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_DISEASESTATE").ToString)
                    If DtVisit.Rows(0)("SAN_DISEASESTATE").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'>Disease State And Co-morbidity</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_DISEASESTATE").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>No Stress/Low Stress</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_DISEASESTATE").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Moderate Stress / Age >75 years</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_DISEASESTATE").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Severe Stress</td>")
                    End If
                    strarg.AppendLine("</tr>")
                End If
                ' Adds an empty spacer row and then starts the PHYSICAL HISTORY section, which has
                ' the same two-column layout as MEDICAL HISTORY.
                strarg.AppendLine("<tr><td></td><td></td></tr><tr>")
                strarg.AppendLine("<th class='TableHead' align='left' style='width:5px;'><b>PHYSICAL HISTORY</b></th><th></th></tr><tr><td></td><td></td></tr>")

                If Not IsDBNull(DtVisit.Rows(0)("SAN_LOSSOFSUBFAT")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_LOSSOFSUBFAT").ToString)
                    If DtVisit.Rows(0)("SAN_LOSSOFSUBFAT").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'>Loss Of Subcutaneous Fat And / Or Muscle Wasting</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_LOSSOFSUBFAT").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>None /Little Loss</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_LOSSOFSUBFAT").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Mild -Moderate in All Areas</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_LOSSOFSUBFAT").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Severe in all areas</td>")
                    End If


                    strarg.AppendLine("</tr>")
                End If

                If Not IsDBNull(DtVisit.Rows(0)("SAN_PRESENCEOEDEMA")) Then
                    intScore = intScore + Convert.ToInt32(DtVisit.Rows(0)("SAN_PRESENCEOEDEMA").ToString)
                    If DtVisit.Rows(0)("SAN_PRESENCEOEDEMA").ToString <> "0" Then
                        strarg.AppendLine("<tr><td class='TableData' align='left' style='width:5px;'>Presence Of Oedema And / Ascites</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_PRESENCEOEDEMA").ToString = "1" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>None /Little</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_PRESENCEOEDEMA").ToString = "2" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Mild - Moderate</td>")
                    End If
                    If DtVisit.Rows(0)("SAN_PRESENCEOEDEMA").ToString = "3" Then
                        strarg.AppendLine("<td class='TableData' align='left' style='width:5px;'>Severe / Progressive</td>")
                    End If
                    strarg.AppendLine("</tr>")
                End If


                strarg.AppendLine("</table>")
            End If
            ' [Details] is replaced whether or not a row was found. With no row, it becomes an
            ' empty string.
            exphtml = exphtml.Replace("[Details]", strarg.ToString)
            ' intScore is converted implicitly to its decimal text, for example 12 becomes "12".
            exphtml = exphtml.Replace("[TOTSCORE]", intScore)

            strarg1.AppendLine("<table style='width:100%;'>")
            ' The highlighted band follows the total. A total of 0 highlights nothing. 1-7
            ' highlights Normal, 8-14 Moderate and 15-21 Severe. For example, 12 highlights
            ' Moderate Malnutrition. A total above 21 or below 0 matches no branch, so the legend
            ' table is left with no rows.
            If intScore = 0 Then
                strarg1.AppendLine("<tr><td><div id='stat1' class='circlewhite'></div</td> <td align='left'>Normal (1-7) </td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat2' class='circlewhite'></div</td> <td align='left'>Moderate Malnutrition (8-14)</td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat3' class='circlewhite'></div</td> <td align='left'>Severe Malnutrition (15-21)</td></tr>")
            ElseIf intScore > 0 And intScore < 8 Then
                strarg1.AppendLine("<tr><td><div id='stat1' class='circle'></div</td> <td align='left'>Normal (1-7) </td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat2' class='circlewhite'></div</td> <td align='left'>Moderate Malnutrition (8-14)</td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat3' class='circlewhite'></div</td> <td align='left'>Severe Malnutrition (15-21)</td></tr>")
            ElseIf intScore > 7 And intScore < 15 Then
                strarg1.AppendLine("<tr><td><div id='stat1' class='circlewhite'></div</td> <td align='left'>Normal (1-7) </td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat2' class='circle'></div</td> <td align='left'>Moderate Malnutrition (8-14)</td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat3' class='circlewhite'></div</td> <td align='left'>Severe Malnutrition (15-21)</td></tr>")
            ElseIf intScore > 14 And intScore < 22 Then
                strarg1.AppendLine("<tr><td><div id='stat1' class='circlewhite'></div</td> <td align='left'>Normal (1-7) </td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat2' class='circlewhite'></div</td> <td align='left'>Moderate Malnutrition (8-14)</td></tr>")
                strarg1.AppendLine("<tr><td><div id='stat3' class='circle'></div</td> <td align='left'>Severe Malnutrition (15-21)</td></tr>")
            End If
            strarg1.AppendLine("</table>")
            exphtml = exphtml.Replace("[NUTSTAT]", strarg1.ToString)
            ' The finished HTML goes into PrintAreaDiv only when every step above has succeeded.
            ' An exception skips this assignment.
            PrintAreaDiv.InnerHtml = exphtml
        Catch ex As Exception
            ' Any failure is logged with the method name, the message and the raw request URL. The
            ' user sees no error text, only an empty print area.
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the in-patient diet summary from the DTAssessmentSummary.html template. The header
    ''' comes from GetIPPatientInfo. [Details] receives up to three sections in order: diet bookings
    ''' with their detail rows, NPO start and stop events, and stopped diets. The doctor
    ''' placeholders are filled from LoadDTDoctorDetails for the same in-patient number.
    ''' </summary>
    Private Sub DIetAssessmentSummary(ByVal _ptno As String, ByVal _vstipno As String, ByVal _docode As String, visitdate As String, ByVal _pttype As String)
        Dim HospDT As New DataTable
        Dim htmquest As String
        Dim objhospital As New HospitalBLL
        Dim objpatient As New PatientBLL
        Dim dtTemplate As New DataTable
        Dim exphtml As String = ""


        Dim strargument As String
        Dim strQuestion As String
        Dim intScore As Integer
        Dim strAnswer As String = ""
        Dim strHtmlName As String = ""
        Dim intslno As Integer = 0
        Dim dtValue As New DTAssessmentFollowupDto
        Dim objAssessment As New DTAssesmentFollowupBLL
        Dim objSetting As New SettingsBLL
        Dim DtVisit As New DataTable

        Dim sb As New StringBuilder
        Dim strarg As New StringBuilder

        Dim objGenFunction As New GenFunction()
        Dim strImplink As String
        Try
            RunScript("$('#divPeriod').hide();", True)
            spTitle.InnerText = ""
            Dim sAppPath As String = Server.MapPath("~") & "\html\"
            Dim strtype As String = Request.QueryString("type")
            strHtmlName = "DTAssessmentSummary.html"
            Dim oInfoHtm As New System.IO.FileInfo(sAppPath + strHtmlName)
            Dim ssr As StreamReader = oInfoHtm.OpenText()
            exphtml = Server.HtmlDecode(ssr.ReadToEnd())
            ssr.Close()
            objGenFunction.HospitalInformation(exphtml, "")
            Dim strfield As String = ""
            Dim strValue As String = ""

            Dim dtDrName As New DataTable
            Dim objNpo As New NPODto
            Dim objDietFollowup As New InPatDietBookingBLL
            Dim objDiagnosis As New DiagnosisBLL
            Dim isNpo As Boolean = False
            Dim strPtInfo As String = ""
            ' The patient header table is built from the in-patient record alone. GetIPPatientInfo
            ' does not check the row count, so a missing record is logged there and returns
            ' Nothing. String.Replace then removes the [tableIPPatientInfo] placeholder.
            Dim formheader As String = GetIPPatientInfo(_vstipno)
            dtDrName = objDietFollowup.LoadDTDoctorDetails(_vstipno)
            exphtml = exphtml.Replace("[tableIPPatientInfo]", formheader)

            Dim Dt_mealsel As New DataTable
            Dim _indentDto As New InPatDietBookingDto()
            Dim _indentBLL As New InPatDietBookingBLL()
            Dim Dt_mealselected As New DataTable
            Dim dtNpo As DataTable
            ' The booking master lookup is keyed by both the registration number and the
            ' in-patient number.
            _indentDto.PatientNo = _ptno 'RegNo
            _indentDto.InPatNo = _vstipno 'VisitNo
            ' Each master row is one diet booking, with DietSlno, BOOKEDFROMDATE and DBC_CANCEL
            ' used below. The section is skipped when the call returns Nothing or no rows.
            Dt_mealsel = _indentBLL.LoadDietmasterDetails(_indentDto)
            If Not Dt_mealsel Is Nothing Then
                If Dt_mealsel.Rows.Count > 0 Then
                    sb.AppendLine("<div class='SubText'> DIET DETAILS </div><br />")
                    sb.AppendLine("<table id='tblDiet' class='TableData FS12 TableDataHover' style='width:100%;' cellspacing='0' cellpadding='5'>")
                    sb.AppendLine("<tr>")
                    sb.AppendLine("<th class='TableHead' style='font-weight:bold;text-align: left;line-height: 20px;'>Date</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;text-align: left;line-height: 20px;'>Sl#</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;width:25%;text-align: left;line-height: 20px;'>Diet Group</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;text-align: left;line-height: 20px;'>Supply Time</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;text-align: left;line-height: 20px;'>Diet Type</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;text-align: left;line-height: 20px;'>Extra food</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;text-align: left;line-height: 20px;'>Status</th>")
                    sb.AppendLine("<th class='TableHead'  style='font-weight:bold;text-align: left;line-height: 20px;'>Approved</th>")
                    sb.AppendLine("</tr>")
                    ' These trackers carry values from the previous detail row across both loops.
                    ' indxclass is a running serial over every item row of every booking and is
                    ' never reset per booking. enttyp holds the last diet group code, and dietslno
                    ' holds the last booking serial. That last value decides when a new date
                    ' header starts.
                    Dim indxclass As Integer = 1
                    Dim enttyp As String = ""
                    Dim indntdate As String = ""
                    Dim itmcode As String = ""
                    Dim dietslno As String = ""
                    For Each ro As DataRow In Dt_mealsel.Rows
                        ' The detail rows of each booking are fetched separately by its serial
                        ' number, so there is one call per booking.
                        Dt_mealselected = _indentBLL.LoadDietDetails(ro("DietSlno"))
                        If Not Dt_mealselected Is Nothing Then
                            If Dt_mealselected.Rows.Count > 0 Then
                                For Each _row As DataRow In Dt_mealselected.Rows
                                    ' A date header row is written for the first detail row of a
                                    ' booking whose serial differs from the last one seen,
                                    ' provided it has a date. For example, with booking 10 having
                                    ' three items, item 1 gets the date header and items 2 and 3
                                    ' fall to the ElseIf. There a group header is written only
                                    ' when dg_code changes.
                                    If Not IsDBNull(_row("DBDDATE")) AndAlso dietslno <> ro("DIETSLNO") Then
                                        sb.AppendLine("<tr class='DataRow'>")
                                        sb.AppendLine("<td class='TableData'   style='background-color:rgb(234, 225, 232);font-weight:bold;'> " & IIf(IsDBNull(_row("DBDDATE")), "", _row("DBDDATE")) & "</td>")
                                        ' NPO rows are fetched for each date header written, with
                                        ' the same patient, in-patient number and type arguments
                                        ' each time.
                                        dtNpo = objDietFollowup.LoadNpoDetails(_ptno, _vstipno, _pttype)
                                        If dtNpo.Rows.Count > 0 Then
                                            For Each nporow As DataRow In dtNpo.Rows
                                                If IsDBNull(nporow("SDD_DATE")) = False Then


                                                    ' The NPO date and the booking start date both go
                                                    ' through the same dd/MM/yyyy format-and-parse round
                                                    ' trip, so that the equality test below compares
                                                    ' them in the same form.
                                                    Dim str1 As String = objGenFunction.GetDateString(nporow("SDD_DATE"), "dd/MM/yyyy")
                                                    Dim npodat As Date
                                                    objGenFunction.ConvertToDate(str1, npodat, "dd/MM/yyyy")

                                                    Dim str2 As String = objGenFunction.GetDateString(ro("BOOKEDFROMDATE"), "dd/MM/yyyy")
                                                    Dim bookdat As Date
                                                    objGenFunction.ConvertToDate(str2, bookdat, "dd/MM/yyyy")
                                                    If bookdat = npodat Then


                                                        ' For a booking that starts on an NPO date, a
                                                        ' cancelled booking ("C") with NPO flag "Y" or "F"
                                                        ' gets an NPO or no-food note. A booking with cancel
                                                        ' flag "N" and a restart flag "Y" gets a STOPPED
                                                        ' note. Exit For ends the scan at the first matching
                                                        ' NPO row, so each date header carries at most one
                                                        ' note.
                                                        If ro("DBC_CANCEL") = "C" AndAlso (nporow("SDC_NPO") = "Y" Or nporow("SDC_NPO") = "F") Then
                                                            If nporow("SDC_NPO") = "Y" Then
                                                                sb.AppendLine("<td colspan='6' ><b> &nbsp; NPO STARTED</b></td>")
                                                            ElseIf nporow("SDC_NPO") = "F" Then
                                                                sb.AppendLine("<td colspan='6' ><b> &nbsp; NO FOOD STARTED</b></td>")
                                                            End If
                                                            Exit For
                                                        ElseIf ro("DBC_CANCEL") = "N" AndAlso nporow("SDC_RESTART") = "Y" Then
                                                            sb.AppendLine("<td colspan='6' ><b> &nbsp; STOPPED</b></td>")
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                        ' The date header row is always closed with an empty
                                        ' seven-column cell, whether or not a note was written.
                                        sb.AppendLine("<td colspan='7' ></td>")
                                        sb.AppendLine("</tr>")
                                        ' After the date header, the diet group name gets its own
                                        ' row, indented two cells, when the description is
                                        ' present.
                                        If Not IsDBNull(_row("DGC_DESC")) Then
                                            sb.AppendLine("<tr class='DataRow'>")
                                            sb.AppendLine("<td></td>")
                                            sb.AppendLine("<td></td>")
                                            sb.AppendLine("<td colspan='6' class='TableData'   style='font-weight:bold;'>" & IIf(IsDBNull(_row("DGC_DESC")), "", _row("DGC_DESC")) & "</td>")
                                            sb.AppendLine("</tr>")
                                        End If
                                    ElseIf Not IsDBNull(_row("dg_code")) AndAlso enttyp <> _row("dg_code") Then
                                        sb.AppendLine("<tr class='DataRow'>")
                                        sb.AppendLine("<td></td>")
                                        sb.AppendLine("<td></td>")
                                        sb.AppendLine("<td colspan='6' class='TableData'   style='font-weight:bold;'>" & IIf(IsDBNull(_row("DGC_DESC")), "", _row("DGC_DESC")) & "</td>")
                                        sb.AppendLine("</tr>")
                                    End If
                                    ' The item row shows the running serial, then the supply time,
                                    ' diet type and extra food descriptions. A null description
                                    ' shows an empty cell.
                                    sb.AppendLine("<tr class='DataRow'>")
                                    sb.AppendLine("<td></td>")
                                    sb.AppendLine("<td class='TableData'><label id='IndxClass'>" & indxclass & "</label></td>")
                                    sb.AppendLine("<td></td>")
                                    sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(_row("csc_desc")), "", _row("csc_desc")) & "</td>")
                                    sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(_row("dtc_desc")), "", _row("dtc_desc")) & "</td>")
                                    sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(_row("fic_desc")), "", _row("fic_desc")) & "</td>")
                                    ' A stop flag of "Y" takes precedence over a cancel flag of
                                    ' "C", so an item that is both stopped and cancelled shows
                                    ' "Stopped". Any other combination leaves the status empty.
                                    If _row("DBC_STOP") = "Y" Then
                                        sb.AppendLine("<td class='TableData' style='text-align: left;'>Stopped</td>")
                                    ElseIf _row("DBC_CANCEL") = "C" Then
                                        sb.AppendLine("<td class='TableData' style='text-align: left;'>Cancelled</td>")
                                    Else
                                        sb.AppendLine("<td class='TableData'></td>")
                                    End If

                                    ' Only an Approved value of exactly "Y" prints "Yes". A null
                                    ' value or any other value prints "No".
                                    If Not IsDBNull(_row("Approved")) AndAlso _row("Approved") = "Y" Then
                                        sb.AppendLine("<td class='TableData'>Yes</td>")
                                    Else
                                        sb.AppendLine("<td class='TableData'>No</td>")
                                    End If
                                    sb.AppendLine("</tr>")

                                    ' The trackers are updated after every item row. The next row
                                    ' can therefore tell whether it starts a new booking or a new
                                    ' diet group. A null code or serial is stored as an empty
                                    ' string.
                                    indxclass += 1
                                    enttyp = IIf(IsDBNull(_row("DG_CODE")), "", _row("DG_CODE"))
                                    indntdate = IIf(IsDBNull(_row("DBDDATE")), "", _row("DBDDATE"))
                                    itmcode = IIf(IsDBNull(_row("CS_CODE")), "", _row("CS_CODE"))
                                    dietslno = IIf(IsDBNull(ro("DIETSLNO")), "", ro("DIETSLNO"))

                                Next
                            End If
                        End If

                    Next
                    ' The diet table is closed only when the booking master returned rows, which
                    ' matches where it was opened.
                    sb.AppendLine("</table>")
                End If

            End If

            Dim dtNposumm As DataTable

            ' NPO rows are loaded again here for the NPO section, independent of the per-date
            ' checks above.
            dtNposumm = objDietFollowup.LoadNpoDetails(_ptno, _vstipno, _pttype)


            Dim indxclass1 As Integer = 1
            If dtNposumm.Rows.Count > 0 Then
                sb.AppendLine("<div class='SubText'> NPO DETAILS </div><br />")
                sb.AppendLine("<div style='font-weight: bold;'>")

                ' Each NPO row adds a line break and then a start line, a stop line, both or
                ' neither, depending on which of its two flags equals "Y". Both lines use that
                ' row's SDD_DATE.
                For Each _rowNpo As DataRow In dtNposumm.Rows
                    sb.AppendLine(" </br>")
                    If Not IsDBNull(_rowNpo("SDC_NPO")) AndAlso _rowNpo("SDC_NPO") = "Y" Then
                        sb.AppendLine("<b> &nbsp; NPO STARTED ON :</b> " & _rowNpo("SDD_DATE"))
                        sb.AppendLine(" </br>")
                    End If
                    If Not IsDBNull(_rowNpo("SDC_RESTART")) AndAlso _rowNpo("SDC_RESTART") = "Y" Then
                        sb.AppendLine("<b> &nbsp; NPO STOPPED ON :</b> " & _rowNpo("SDD_DATE"))
                        sb.AppendLine(" </br>")
                    End If
                Next
                sb.AppendLine("</div>")
            End If
            Dim dtStopDiet As New DataTable

            ' Stopped diet rows for the same patient, in-patient number and type fill the STOP
            ' DIET DETAILS table.
            dtStopDiet = objDietFollowup.LoadDietStopDetails(_ptno, _vstipno, _pttype)


            Dim cnt As Integer = 1
            If dtStopDiet.Rows.Count > 0 Then
                sb.AppendLine("<div class='SubText'> STOP DIET DETAILS </div><br />")
                sb.AppendLine("<table class='TableData FS11 TableDataHover' style='width:100%;'>")

                sb.AppendLine("<tr>")
                sb.AppendLine("<td class='TableHead'><b>Sl#</b></td>")
                sb.AppendLine("<td class='TableHead'><b>Booking Date</b></td>")

                sb.AppendLine("<td class='TableHead'><b>Type</b></td>")
                sb.AppendLine("<td class='TableHead'><b>Diet Type</b></td>")
                sb.AppendLine("<td class='TableHead'><b>Supply Time</b></td>")
                sb.AppendLine("</tr>")

                ' The counter is reset to 0 before the loop and incremented before each row is
                ' written, so serials start at 1.
                cnt = 0
                For Each _rowDiet As DataRow In dtStopDiet.Rows
                    cnt = cnt + 1
                    sb.AppendLine("<tr>")
                    sb.AppendLine("<td class='TableData'>" & cnt & "</td>")
                    sb.AppendLine("<td class='TableData'>")
                    If Not IsDBNull(_rowDiet("DBD_DATE")) Then
                        sb.AppendLine(_rowDiet("DBD_DATE"))
                    End If
                    sb.AppendLine("</td>")

                    If Not IsDBNull(_rowDiet("DBC_TYPE")) Then
                        sb.AppendLine("<td class='TableData'> " & _rowDiet("DBC_TYPE") & " </td>")
                    Else
                        sb.AppendLine("<td class='TableData'></td>")
                    End If
                    If Not IsDBNull(_rowDiet("DTC_DESC")) Then
                        sb.AppendLine("<td class='TableData'> " & _rowDiet("DTC_DESC") & " </td>")
                    Else
                        sb.AppendLine("<td class='TableData'></td>")
                    End If

                    If Not IsDBNull(_rowDiet("CSC_DESC")) Then
                        sb.AppendLine("<td class='TableData'> " & _rowDiet("CSC_DESC") & " </td>")
                    Else
                        sb.AppendLine("<td class='TableData'></td>")
                    End If

                    sb.AppendLine("<td class='TableData'>")


                    sb.AppendLine("</td>")
                    sb.AppendLine("</tr>")
                Next
                sb.AppendLine("</table>")
                sb.AppendLine("</div>")

            End If
            ' Doctor placeholders are replaced only when LoadDTDoctorDetails returned a row.
            ' Speciality and qualification are cleared when null.
            If dtDrName.Rows.Count > 0 Then
                exphtml = exphtml.Replace("[DoctorName]", dtDrName.Rows(0)("DocName"))
                If Not IsDBNull(dtDrName.Rows(0)("DocSpecality")) Then
                    exphtml = exphtml.Replace("[Speciality]", dtDrName.Rows(0)("DocSpecality"))
                Else
                    exphtml = exphtml.Replace("[Speciality]", "")
                End If
                If Not IsDBNull(dtDrName.Rows(0)("DocQuaL")) Then
                    exphtml = exphtml.Replace("[DocQualification]", dtDrName.Rows(0)("DocQuaL"))
                Else
                    exphtml = exphtml.Replace("[DocQualification]", "")
                End If
            End If
            exphtml = exphtml.Replace("[PrintDate]", System.DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture))

            ' All sections built into sb go in at once, in the order diet, NPO, stop diet.
            ' Sections with no data contribute nothing.
            exphtml = exphtml.Replace("[Details]", sb.ToString)

            PrintAreaDiv.InnerHtml = exphtml
        Catch ex As Exception
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the dietary follow-up print from the DTAssessmentFollowup.html template. The patient
    ''' and doctor header comes from the first row of GetDietAssesmentFollowupPrint. The body
    ''' measurements come from the row with the highest DFC_SLNO. The [Details] table has one row
    ''' per follow-up, giving its date, prescribed diet and intake remarks.
    ''' </summary>
    Private Sub DietAssesmentFullupForm(ByVal _ptno As String, ByVal _vscslno As String, ByVal _docode As String, visitdate As String, ByVal _pttype As String)
        Dim HospDT As New DataTable
        Dim htmquest As String
        Dim objhospital As New HospitalBLL
        Dim objpatient As New PatientBLL
        Dim dtTemplate As New DataTable
        Dim exphtml As String = ""


        Dim strargument As String
        Dim strQuestion As String
        Dim intScore As Integer
        Dim strAnswer As String = ""
        Dim strHtmlName As String = ""
        Dim intslno As Integer = 0
        Dim dtValue As New DTAssessmentFollowupDto
        Dim objAssessment As New DTAssesmentFollowupBLL
        Dim objSetting As New SettingsBLL
        Dim DtVisit As New DataTable

        Dim sb As New StringBuilder
        Dim strarg As New StringBuilder

        Dim objGenFunction As New GenFunction()
        Dim strImplink As String
        Try
            RunScript("$('#divPeriod').hide();", True)
            spTitle.InnerText = ""
            Dim sAppPath As String = Server.MapPath("~") & "\html\"
            Dim strtype As String = Request.QueryString("type")
            strHtmlName = "DTAssessmentFollowup.html"
            Dim oInfoHtm As New System.IO.FileInfo(sAppPath + strHtmlName)
            Dim ssr As StreamReader = oInfoHtm.OpenText()
            exphtml = Server.HtmlDecode(ssr.ReadToEnd())
            ssr.Close()
            objGenFunction.HospitalInformation(exphtml, "")
            Dim strfield As String = ""
            Dim strValue As String = ""
            strfield = "pt_no='" & _ptno & "'and do_code='" & _docode & "' and vsc_slno='" & _vscslno & "'"

            ' Each returned row is one follow-up entry for the patient, visit and doctor. The
            ' header fields are repeated on every row, so row 0 is used for them.
            DtVisit = objAssessment.GetDietAssesmentFollowupPrint(_ptno, _vscslno, _docode, _pttype)
            If DtVisit.Rows.Count > 0 Then

                exphtml = exphtml.Replace("[PatientID]", DtVisit.Rows(0)("pt_no"))
                exphtml = exphtml.Replace("[PatientName]", DtVisit.Rows(0)("ptname"))
                If Not IsDBNull(DtVisit.Rows(0)("ptn_yearage")) Then
                    exphtml = exphtml.Replace("[Age]", DtVisit.Rows(0)("ptn_yearage") & "Y")
                Else
                    exphtml = exphtml.Replace("[Age]", "")
                End If
                Dim strGender As String = ""
                strGender = GetGender(DtVisit.Rows(0)("PTC_SEX"))
                exphtml = exphtml.Replace("[Sex]", strGender)

                If Not IsDBNull(DtVisit.Rows(0)("dob")) Then
                    exphtml = exphtml.Replace("[DOB]", DtVisit.Rows(0)("dob"))
                Else
                    exphtml = exphtml.Replace("[DOB]", "")
                End If



                ' [DSALU] takes the doctor salutation alias from the first follow-up row.
                exphtml = exphtml.Replace("[DSALU]", DtVisit.Rows(0)("DocSacAlias"))

                exphtml = exphtml.Replace("[DoctorName]", DtVisit.Rows(0)("doc_name"))
                exphtml = exphtml.Replace("[Speciality]", DtVisit.Rows(0)("department"))
                If Not IsDBNull(DtVisit.Rows(0)("email")) Then
                    exphtml = exphtml.Replace("[Email]", DtVisit.Rows(0)("email"))
                Else
                    exphtml = exphtml.Replace("[Email]", "")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("docqual")) Then
                    exphtml = exphtml.Replace("[DocQualification]", DtVisit.Rows(0)("docqual"))

                Else
                    exphtml = exphtml.Replace("[DocQualification]", "")
                End If
                ' As in the global assessment, only "OP" gives the "Visit Date" label. Every other
                ' type is labelled as an admission.
                If _pttype = "OP" Then
                    exphtml = exphtml.Replace("[vdate]", "Visit Date")

                Else
                    exphtml = exphtml.Replace("[vdate]", "Admission Date")
                End If
                exphtml = exphtml.Replace("[DoVisit]", HttpUtility.HtmlEncode(visitdate))
                If Not IsDBNull(DtVisit.Rows(0)("ptc_mobile")) Then
                    exphtml = exphtml.Replace("[Mobile]", DtVisit.Rows(0)("ptc_mobile"))
                Else
                    exphtml = exphtml.Replace("[Mobile]", "")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("hphone")) Then
                    exphtml = exphtml.Replace("[Home]", DtVisit.Rows(0)("hphone"))
                Else
                    exphtml = exphtml.Replace("[Home]", "")
                End If
                Dim adress As String = ""
                If Not IsDBNull(DtVisit.Rows(0)("ptc_loadd1")) Then
                    adress = DtVisit.Rows(0)("ptc_loadd1")
                    exphtml = exphtml.Replace("[Address1]", adress)
                Else
                    exphtml = exphtml.Replace("[Address1]", "")
                End If
                If Not IsDBNull(DtVisit.Rows(0)("ptc_loadd3")) Then
                    exphtml = exphtml.Replace("[Address2]", DtVisit.Rows(0)("ptc_loadd3"))
                Else
                    exphtml = exphtml.Replace("[Address2]", "")
                End If

                exphtml = exphtml.Replace("[PrintDate]", System.DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture))
                exphtml = exphtml.Replace("[UserName]", StrConv(Session("UserName"), VbStrConv.ProperCase))
                Dim dtvalue2 As New DataTable
                ' DataTable.Select with an empty filter returns every row, sorted here by DFC_SLNO
                ' descending, and CopyToDataTable copies them out. For example, serials 1, 3 and 2
                ' put serial 3 first, so the measurements shown are from that entry. If the column
                ' is string-typed, the ordering is by text.
                dtvalue2 = DtVisit.Select("", "DFC_SLNO desc").CopyToDataTable()
                ' DtVisit already has rows at this point, so the sorted copy is non-empty and the
                ' measurements are always taken from its first row.
                If dtvalue2.Rows.Count > 0 Then
                    If Not IsDBNull(dtvalue2.Rows(0)("DFN_HEIGHT")) Then
                        exphtml = exphtml.Replace("[Height]", dtvalue2.Rows(0)("DFN_HEIGHT"))
                    Else
                        exphtml = exphtml.Replace("[Height]", "")
                    End If

                    If Not IsDBNull(dtvalue2.Rows(0)("DFN_WEIGHT")) Then
                        exphtml = exphtml.Replace("[Weight]", dtvalue2.Rows(0)("DFN_WEIGHT"))
                    Else
                        exphtml = exphtml.Replace("[Weight]", "")
                    End If
                    If Not IsDBNull(dtvalue2.Rows(0)("DFN_BMI")) Then
                        exphtml = exphtml.Replace("[BMI]", dtvalue2.Rows(0)("DFN_BMI"))
                    Else
                        exphtml = exphtml.Replace("[BMI]", "")
                    End If
                    If Not IsDBNull(dtvalue2.Rows(0)("DFN_PROTREQ")) Then
                        exphtml = exphtml.Replace("[Protein]", dtvalue2.Rows(0)("DFN_PROTREQ"))
                    Else
                        exphtml = exphtml.Replace("[Protein]", "")
                    End If
                    If Not IsDBNull(dtvalue2.Rows(0)("DFN_TEE")) Then
                        exphtml = exphtml.Replace("[TEE]", dtvalue2.Rows(0)("DFN_TEE"))
                    Else
                        exphtml = exphtml.Replace("[TEE]", "")
                    End If
                End If

                ' The follow-up table walks DtVisit in its original order, not in the sorted
                ' copy's order.
                sb.AppendLine("<table class='TableData' style='width:98%;margin-left:1%;'>")
                sb.AppendLine("<tr class='TableHead' style='background-color: rgb(119, 114, 114);'>")
                sb.AppendLine("<th class='TableHead' align='left' style='width:5px;'><b>Date</b></th>")
                sb.AppendLine("<th class='TableHead' align='left' style='width:5px;'><b>Diet Prescribed</b></th>")
                sb.AppendLine("<th class='TableHead' align='left' style='width:5px;'><b>Diet Intake / Remarks</b></th></tr>")
                For Each row As DataRow In DtVisit.Rows
                    sb.AppendLine("<tr>")
                    ' Each of the three cells is written only when its column has a value. A null
                    ' value leaves that row with fewer cells.
                    If Not IsDBNull(row("DFD_DATETIME")) Then
                        sb.AppendLine("<td class='TableData' align='left' style='width:5px;'>" & row("DFD_DATETIME") & "</td>")
                    End If
                    If Not IsDBNull(row("DFC_DIETPRESC")) Then
                        ' Prescription and intake are free text and are HTML-encoded before
                        ' insertion. The date cell is not encoded.
                        sb.AppendLine("<td class='TableData' align='left' style='width:5px;'>" & HttpUtility.HtmlEncode(row("DFC_DIETPRESC")) & "</td>")
                    End If
                    If Not IsDBNull(row("DFC_DIETINTAKE")) Then
                        sb.AppendLine("<td class='TableData' align='left' style='width:5px;'>" & HttpUtility.HtmlEncode(row("DFC_DIETINTAKE")) & "</td>")
                    End If
                    sb.AppendLine("</tr>")
                Next
            End If

            sb.AppendLine("</table>")
            ' [Details] is replaced on both paths. When no follow-up rows exist, it receives only
            ' the closing table tag.
            exphtml = exphtml.Replace("[Details]", sb.ToString)

            PrintAreaDiv.InnerHtml = exphtml
        Catch ex As Exception
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the paediatric nutrition assessment print from the DTNutritionAssessPaedia.html
    ''' template. It sets the heading, then takes the patient header from GenarateIpPatientInfo and
    ''' the body from DTNutritionAssessment. Both read pt_no, VisitNo and OPIP straight from the
    ''' request, not from this method's parameters, and these agree when it is called from
    ''' Page_Load. Doctor details come from DoctorBLL.GetDatatable using the doctor code argument.
    ''' </summary>
    Private Sub LoadNutritionAssessmentPeadiatrics(ByVal _ptno As String, ByVal _vscslno As String, ByVal _docode As String, visitdate As String, ByVal _pttype As String)
        Try
            Dim objpat As New PatientBLL
            Dim dtPat As New DataTable
            Dim objhpl As New HospitalBLL
            Dim _PtDetDt As New DataTable
            Dim exphtml As String = ""
            Dim sAppPath As String
            Dim ofile As System.IO.FileInfo
            Dim ssr As System.IO.StreamReader
            Dim strHImage As String = ""
            Dim _inpObj As New InPatientBLL
            Dim strhead As String = ""
            Dim docinfo As String = ""
            Dim dept As String = ""

            Dim qualification As String = ""
            Dim _docObj As New DoctorBLL
            Dim dt As New DataTable
            Dim objGenFunction As New GenFunction
            Dim dtSam As New DataTable

            Dim _careObj As New CareDeskBLL
            Dim dtdoc As New DataTable
            sAppPath = Server.MapPath("~") + "\html\"
            ofile = New System.IO.FileInfo(sAppPath + "DTNutritionAssessPaedia.html")
            ssr = ofile.OpenText()
            exphtml = Server.HtmlDecode(ssr.ReadToEnd())
            ssr.Close()
            ' The page's own title block is hidden for this print only, because the template
            ' supplies its own [Head] heading.
            TitleDIv.Visible = False
            dtdoc = _careObj.GetDoctorName(_docode)



            ' The heading text is placed before hospital information is applied, and the patient
            ' table and details are inserted after it.
            exphtml = exphtml.Replace("[Head]", "NUTRITION ASSESSMENT FORM (PAEDIATRICS)")
            objGenFunction.HospitalInformation(exphtml, "")
            Dim strPtInfo As String = ""
            Dim formheader As String = GenarateIpPatientInfo()
            exphtml = exphtml.Replace("[tableIPPatientInfo]", formheader)
            ' Any exception inside DTNutritionAssessment makes it return Nothing. String.Replace
            ' with a null replacement removes [DETAILS] rather than failing here.
            exphtml = exphtml.Replace("[DETAILS]", DTNutritionAssessment(Request("pt_no"), Request("VisitNo"), Request("OPIP")))
            exphtml = exphtml.Replace("[PrintDate]", System.DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture))

            exphtml = exphtml.Replace("[UserName]", StrConv(Session("UserName"), VbStrConv.ProperCase))

            Dim objdoc As New DoctorBLL
            Dim dt2 As New DataTable
            ' Single quotes in the doctor code are doubled before it goes into the filter text, so
            ' a code such as D'1 becomes D''1 inside the quoted literal.
            dt2 = objdoc.GetDatatable(" A.DO_CODE='" & Replace(_docode, "'", "''") & "'", "", "", "")

            ' When no doctor row matches, the doctor placeholders are left as they are in the
            ' template. Otherwise each null field clears its placeholder.
            If dt2.Rows.Count > 0 Then
                If Not IsDBNull(dt2.Rows(0)("DocName")) Then
                    exphtml = exphtml.Replace("[DoctorName]", IIf(Not IsDBNull(dt2.Rows(0)("DocName")), dt2.Rows(0)("DocName"), ""))
                Else
                    exphtml = exphtml.Replace("[DoctorName]", "")
                End If
                If Not IsDBNull(dt2.Rows(0)("DocQualification")) Then
                    exphtml = exphtml.Replace("[DocQualification]", IIf(Not IsDBNull(dt2.Rows(0)("DocQualification")), dt2.Rows(0)("DocQualification"), ""))
                Else
                    exphtml = exphtml.Replace("[DocQualification]", "")
                End If
                If Not IsDBNull(dt2.Rows(0)("DocSpeciality")) Then
                    exphtml = exphtml.Replace("[Speciality]", IIf(Not IsDBNull(dt2.Rows(0)("DocSpeciality")), dt2.Rows(0)("DocSpeciality"), ""))
                Else
                    exphtml = exphtml.Replace("[Speciality]", "")
                End If
            End If


            PrintAreaDiv.InnerHtml = exphtml
        Catch ex As Exception
            Dim strExpFileName As String
            Dim strExpPath As String
            Dim objGenFunction As New GenFunction()
            ' Failures are logged with the method name and request URL, and PrintAreaDiv is not
            ' assigned.
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Builds the four-column patient header for the paediatric print, choosing its source from the
    ''' OPIP request value. "IP" loads admission data by VisitNo. "OP" loads the patient record by
    ''' pt_no. Any other value leaves dt as an empty table, and so do no rows; in both cases an
    ''' empty string is returned.
    ''' </summary>
    Public Function GenarateIpPatientInfo() As String
        Dim dtAdmitDetails As New DataTable
        Dim objIn As New InPatientBLL
        Dim strTable As String = ""
        Dim strage As String = ""
        Dim _objGenFunction As New GenFunction()
        Dim dt As New DataTable
        Dim strSQL As String = ""

        Dim _inpat As New InPatientBLL
        Dim objpatient As New PatientBLL
        Dim dtAddress As New DataTable
        Try


            If Request("OPIP") = "IP" Then
                dt = objIn.GetPatientDataForAdmissionPrint(Request("VisitNo"))
            ElseIf Request("OPIP") = "OP" Then
                dt = objpatient.GetPatientById(Request("pt_no"), "", "", "", "")

            End If
            If dt.Rows.Count > 0 Then

                strSQL = ""
                strTable += "<table width='100%' class='CommonTable  TableData'>"
                strTable += "<tr>"
                strTable += "<td bgcolor='#F5F5F5' class='style1'>Patient ID</td>"

                ' The patient ID is taken from the request and HTML-encoded, not read from the
                ' loaded row.
                strTable = strTable + "<td bgcolor='#F5F5F5' class='PatientDetails'><strong>" & HttpUtility.HtmlEncode(Request("pt_no")) & "</strong></td>"
                strTable += "<td bgcolor='#F5F5F5'>Gender / Age</td>"
                ' The age text is the raw sex code, a slash, then only the non-zero year, month
                ' and day parts. Val turns empty or non-numeric text into 0, so those parts are
                ' skipped. For example, "F" with 2 years, 3 months and 0 days gives "F/2Years
                ' 3Months ".
                strage = dt.Rows(0)("ptc_Sex").ToString & "/"
                If Val(dt.Rows(0)("ptn_YearAge").ToString) > 0 Then
                    strage = strage & dt.Rows(0)("ptn_YearAge").ToString & "Years "
                End If

                If Val(dt.Rows(0)("ptn_MonthAge").ToString) > 0 Then
                    strage = strage & dt.Rows(0)("ptn_MonthAge").ToString & "Months "
                End If


                If Val(dt.Rows(0)("ptn_Dayage").ToString) > 0 Then
                    strage = strage & dt.Rows(0)("ptn_Dayage").ToString & "Days "
                End If

                strTable = strTable + "<td class='PatientDetails'><strong> " & strage & "</strong></td>"
                strTable += "</tr>"
                strTable += "<tr>"
                strTable += "<td width='10%' bgcolor='#F5F5F5'>Patient Name</td>"

                ' The name column differs by patient type. In-patients use PatientName.
                ' Out-patients use PTC_TITLE and PTC_PTNAME joined with no separator. Both are
                ' shown in proper case.
                If Request("OPIP") = "IP" Then
                    If Not IsDBNull(dt.Rows(0)("PatientName")) Then
                        strTable = strTable + "<td width='37%' class='PatientDetails'><strong>" & StrConv(dt.Rows(0)("PatientName").ToString, VbStrConv.ProperCase) & "</strong></td>"
                    Else
                        strTable += "<td width='37%'><strong></strong></td>"
                    End If

                ElseIf Request("OPIP") = "OP" Then
                    If Not IsDBNull(dt.Rows(0)("PTC_PTNAME")) Then
                        strTable = strTable + "<td width='37%' class='PatientDetails'><strong>" & StrConv(dt.Rows(0)("PTC_TITLE").ToString & dt.Rows(0)("PTC_PTNAME").ToString, VbStrConv.ProperCase) & "</strong></td>"
                    Else
                        strTable += "<td width='37%'><strong></strong></td>"
                    End If
                End If

                strTable += "<td bgcolor='#F5F5F5'>DOB</td>"

                ' The date of birth is passed as text to GetDateString for dd/MM/yyyy formatting.
                ' A null value gives an empty cell.
                If Not IsDBNull(dt.Rows(0)("PTD_DOB")) Then
                    strTable = strTable + " <td class='PatientDetails'><strong>" & _objGenFunction.GetDateString(dt.Rows(0)("PTD_DOB").ToString, "dd/MM/yyyy") & "</strong></td>"
                Else
                    strTable += " <td><strong></strong></td>"
                End If
                strTable += "</tr>"
                strTable += " <tr>"
                strTable += "<td bgcolor='#F5F5F5' class='style1'>Address</td>"

                If Request("OPIP") = "IP" Then
                    ' In-patient addresses come from a second lookup keyed by VisitNo from the
                    ' query string only, so a VisitNo sent in the form body is not used here. The
                    ' first row is read without a count check. An empty result throws, which the
                    ' Catch logs, and the function then returns Nothing.
                    dtAddress = _inpat.GetInPatientInfo(Request.QueryString("VisitNo").ToString())
                    If Not IsDBNull(dtAddress.Rows(0)("address1")) Then
                        strTable += " <td class='PatientDetails'><strong>" & dtAddress.Rows(0)("address1") & "</strong></td>"
                    Else
                        strTable += " <td><strong></strong></td>"
                    End If

                    strTable += "<td bgcolor='#F5F5F5'>Admit Date</td>"

                    If Not IsDBNull(dt.Rows(0)("AdmitDate")) Then
                        strTable += "<td class='PatientDetails'><strong>" & _objGenFunction.GetDateString(dt.Rows(0)("AdmitDate"), "dd/MM/yyyy hh:mm:ss tt") & "</strong></td>"
                    Else
                        strTable += "<td><strong></strong></td>"
                    End If
                Else
                    If Not IsDBNull(dt.Rows(0)("PTC_LOADD1")) Then
                        strTable += " <td class='PatientDetails'><strong>" & dt.Rows(0)("PTC_LOADD1") & "</strong></td>"
                    Else
                        strTable += " <td><strong></strong></td>"
                    End If

                    strTable += "<td bgcolor='#F5F5F5'>Visit Date</td>"

                    ' An out-patient visit date comes from the request and is HTML-encoded. A
                    ' missing key returns Nothing, which VB compares equal to "", so it gives an
                    ' empty cell.
                    If Request("VisitDate") <> "" Then
                        strTable += "<td class='PatientDetails'><strong>" & HttpUtility.HtmlEncode(Request("VisitDate")) & "</strong></td>"
                    Else
                        strTable += "<td><strong></strong></td>"
                    End If
                End If
                strTable += "</tr>"
                strTable += " <tr>"
                strTable += "<td bgcolor='#F5F5F5' class='style1'></td>"

                ' The second address row reuses the in-patient address lookup made above. For
                ' out-patients, it pads the last two cells empty to keep four columns.
                If Request("OPIP") = "IP" Then
                    If Not IsDBNull(dtAddress.Rows(0)("address2")) Then
                        strTable += "<td class='PatientDetails'><strong>" & dtAddress.Rows(0)("address2") & "</strong></td>"
                    Else
                        strTable += "<td><strong></strong></td>"
                    End If
                    strTable += "<td bgcolor='#F5F5F5'>Bed</td>"

                    If Not IsDBNull(dt.Rows(0)("BedNo")) Then
                        strTable += " <td class='PatientDetails'><strong>" & dt.Rows(0)("BedNo") & "</strong></td>"
                    Else
                        strTable += " <td><strong></strong></td>"
                    End If
                ElseIf Request("OPIP") = "OP" Then
                    If Not IsDBNull(dt.Rows(0)("PTC_LOADD2")) Then
                        strTable += "<td class='PatientDetails'><strong>" & dt.Rows(0)("PTC_LOADD2") & "</strong></td>"
                    Else
                        strTable += "<td><strong></strong></td>"
                    End If
                    strTable += "<td bgcolor='#F5F5F5'></td>"
                    strTable += " <td><strong></strong></td>"
                End If
                strTable += "</tr>"
                strTable += "</table>"
            End If

            ' On an exception the Catch only logs, so the function returns Nothing. The caller's
            ' Replace then removes the [tableIPPatientInfo] placeholder.
            Return strTable
        Catch ex As Exception
            _objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Function

    ''' <summary>
    ''' Builds the body table of the paediatric assessment from the first record returned by
    ''' GetNutritionaAssessments. Each section heading row is written only when at least one of its
    ''' fields is set. Numeric measurements count as set when above zero, checklist flags when equal
    ''' to 1, and the yes/no questions when 0 or 1. Derived percentages are computed from measured
    ''' and reference values.
    ''' </summary>
    Private Function DTNutritionAssessment(ByVal sPatientNo As String, ByVal VisitNo As String, ByVal IPOP As String) As String

        Dim _objGenFunction As New GenFunction()
        Dim dt As New DataTable
        Dim sb As New StringBuilder
        Dim strDetail As New StringBuilder
        Dim objHosPat As New HospitalSettingsDto
        Dim settings As New SettingsBLL
        Dim showcontrol As String
        Try
            objHosPat = settings.GetHospitalSettings()
            Dim _objDTNutritionAssesPediatrics As New DTNutritionAssesPaediatricsBLL
            Dim slno As Integer = 0
            ' The in-patient number goes in the first argument and the out-patient visit in the
            ' third. Any other IPOP value leaves dt empty, so only the opening table and row
            ' markup are returned.
            If IPOP = "IP" Then
                dt = _objDTNutritionAssesPediatrics.GetNutritionaAssessments(VisitNo, sPatientNo, "")
            ElseIf IPOP = "OP" Then
                dt = _objDTNutritionAssesPediatrics.GetNutritionaAssessments("", sPatientNo, VisitNo)
            End If


            ' The row opened here is continued by the first section heading, because each heading
            ' string begins with a th cell and ends by closing its row.
            strDetail.AppendLine("<table class='TableData' style='width:100%;'>")
            strDetail.AppendLine("<tr>")
            If dt.Rows.Count > 0 Then

                'ANTHROPOMETRIC MEASUREMENTS
                If dt.Rows(0)("DNN_HEADCIRC") > 0 Or dt.Rows(0)("DNN_MIDUPARMCIRC") > 0 Then
                    ' Head circumference and mid-upper-arm circumference each get a row only when
                    ' greater than zero. Together they form the ANTHROPOMETRIC MEASUREMENTS
                    ' section.
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b> ANTHROPOMETRIC MEASUREMENTS</b></th><th></th></tr><tr><td></td><td></td></tr>")
                    If dt.Rows(0)("DNN_HEADCIRC") > 0 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Head Circumference(Infants only):</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & IIf(dt.Rows(0)("DNN_HEADCIRC") > 0, dt.Rows(0)("DNN_HEADCIRC"), "") & "</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                    If dt.Rows(0)("DNN_MIDUPARMCIRC") > 0 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Mid Upper Arm Circumference(1-5yrs only):</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & IIf(dt.Rows(0)("DNN_MIDUPARMCIRC") > 0, dt.Rows(0)("DNN_MIDUPARMCIRC"), "") & "</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                End If
                ' The WEIGHT section appears when either the admit weight or the reference
                ' weight-for-height is positive. The percentage rows need both values.
                If dt.Rows(0)("DNN_WEIGHT") > 0 Or dt.Rows(0)("DNN_WEIGHTFORHEIGHT") > 0 Then
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>WEIGHT</b></th><th></th></tr><tr><td></td><td></td></tr>")
                    If dt.Rows(0)("DNN_WEIGHT") > 0 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Admit Weight:</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & IIf(dt.Rows(0)("DNN_WEIGHT") > 0, dt.Rows(0)("DNN_WEIGHT"), "") & " kg.</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                    If dt.Rows(0)("DNN_WEIGHTFORHEIGHT") > 0 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Weight for height:</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & IIf(dt.Rows(0)("DNN_WEIGHTFORHEIGHT") > 0, dt.Rows(0)("DNN_WEIGHTFORHEIGHT"), "") & " kg.</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                    If dt.Rows(0)("DNN_WEIGHT") > 0 AndAlso dt.Rows(0)("DNN_WEIGHTFORHEIGHT") > 0 Then
                        ' The percentage is actual weight over reference weight times 100. For
                        ' example, 13.5 kg over 15 kg gives 90, printed as "90.00". The "00.00"
                        ' format pads to two integer digits, so 8.5 prints as "08.50".
                        Dim weightpercent As Decimal = (dt.Rows(0)("DNN_WEIGHT") / dt.Rows(0)("DNN_WEIGHTFORHEIGHT")) * 100
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>% Weight for height:</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & IIf(weightpercent > 0, weightpercent.ToString("00.00"), "") & " %</td>")
                        strDetail.AppendLine("</tr>")
                        Dim wasting As String = ""

                        ' The wasting text comes from the stored category code, not from the
                        ' computed percentage. Codes 1 to 4 map to the four bands, and any other
                        ' code leaves the cell blank.
                        If dt.Rows(0)("DNC_WEIGHTFORHEIGHTWASTING") = 1 Then
                            wasting = "Normal (90% - 110%)"

                        ElseIf dt.Rows(0)("DNC_WEIGHTFORHEIGHTWASTING") = 2 Then
                            wasting = "Mild Malnutrition (90% - 94%)"

                        ElseIf dt.Rows(0)("DNC_WEIGHTFORHEIGHTWASTING") = 3 Then
                            wasting = "Moderate Malnutrition(85% - 89%)"

                        ElseIf dt.Rows(0)("DNC_WEIGHTFORHEIGHTWASTING") = 4 Then
                            wasting = "Severe Malnutrition(Less than 85%)"

                        Else
                            wasting = ""
                        End If
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Weight for height(Wasting):</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & wasting & "</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                End If
                ' The HEIGHT heading is written only when height itself is positive. A
                ' height-for-age value alone still gets its row, but with no heading above it.
                If dt.Rows(0)("DNN_HEIGHT") > 0 Or dt.Rows(0)("DNN_HEIGHTFORAGE") > 0 Then
                    If dt.Rows(0)("DNN_HEIGHT") > 0 Then
                        strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>HEIGHT</b></th><th></th></tr><tr><td></td><td></td></tr>")
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Height:</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & dt.Rows(0)("DNN_HEIGHT") & " cm.</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                    If dt.Rows(0)("DNN_HEIGHTFORAGE") > 0 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Height for age:</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & dt.Rows(0)("DNN_HEIGHTFORAGE") & " cm.</td>")
                        strDetail.AppendLine("</tr>")
                    End If
                    If dt.Rows(0)("DNN_HEIGHT") > 0 AndAlso dt.Rows(0)("DNN_HEIGHTFORAGE") > 0 Then
                        ' The percentage is measured height over reference height-for-age times
                        ' 100. For example, 95 cm over 100 cm prints "95.00 %". Both values must
                        ' be positive, so the divisor is never zero.
                        Dim heightagepercent As Decimal = (dt.Rows(0)("DNN_HEIGHT") / dt.Rows(0)("DNN_HEIGHTFORAGE")) * 100
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>% Height for age:</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & heightagepercent.ToString("00.00") & " %</td>")
                        strDetail.AppendLine("</tr>")
                        Dim stunting As String = ""
                        ' As with wasting, the stunting label comes from the stored code 1 to 4,
                        ' and any other code gives an empty cell.
                        If dt.Rows(0)("DNV_HEIGHTFORAGESTUNTING") = 1 Then
                            stunting = "Normal (95% - 105%)"

                        ElseIf dt.Rows(0)("DNV_HEIGHTFORAGESTUNTING") = 2 Then
                            stunting = "Mild Malnutrition (80% - 89%)"

                        ElseIf dt.Rows(0)("DNV_HEIGHTFORAGESTUNTING") = 3 Then
                            stunting = "Moderate Malnutrition(70% - 79%)"

                        ElseIf dt.Rows(0)("DNV_HEIGHTFORAGESTUNTING") = 4 Then
                            stunting = "Severe Malnutrition(70% or with oedema)"

                        Else
                            stunting = ""
                        End If
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Height for Age(Stunting):</td>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>" & stunting & "</td>")
                        strDetail.AppendLine("</tr>")
                    End If

                End If

                ' Feeding
                If dt.Rows(0)("DNC_CHEWORSWALLOWDIFF") = 1 Or dt.Rows(0)("DNC_ORALNPOIVINATKE") = 1 Or dt.Rows(0)("DNC_TPNPPNTUBEFEED") = 1 Then
                    ' In the feeding, GI symptom and diagnosis checklists, a flag equal to 1 marks
                    ' the item as present. Each present item gets its own one-label row.
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>FEEDING</b></th><th></th></tr><tr><td></td><td></td></tr>")
                    If dt.Rows(0)("DNC_CHEWORSWALLOWDIFF") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Chewing or swallowing difficulty</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_ORALNPOIVINATKE") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>>3 days of poor oral intake/NPO/IV fluids</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_TPNPPNTUBEFEED") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>TPN/PPN/Tube feeding</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                End If
                'GI SYMPTOMS
                If dt.Rows(0)("DNC_LOSSAPPETITE") = 1 Or dt.Rows(0)("DNC_NAUSEA") = 1 Or dt.Rows(0)("DNC_VOMITING") = 1 Or dt.Rows(0)("DNC_DIARRHOEA") = 1 Then
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>GI SYMPTOMS</b></th><th></th></tr><tr><td></td><td></td></tr>")
                    If dt.Rows(0)("DNC_LOSSAPPETITE") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Loss of appetite(<1/2 tray)</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_NAUSEA") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Nausea</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_VOMITING") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Vomiting</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_DIARRHOEA") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Chronic Diarrhoea(> 14 days)</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If

                End If
                'PRESENTING PROBLEM / DIAGNOSIS
                If dt.Rows(0)("DNC_MALNUTRITION") = 1 Or dt.Rows(0)("DNC_SEPSIS") = 1 Or dt.Rows(0)("DNC_DISORDERS") = 1 Or dt.Rows(0)("DNC_DYSPHAGIA") = 1 Or dt.Rows(0)("DNC_JUVENILEDIABETES") = 1 Or dt.Rows(0)("DNC_OBESITY") = 1 Or Not IsDBNull(dt.Rows(0)("DNC_OTHERDIAGNOSIS")) Then
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>PRESENTING PROBLEM / DIAGNOSIS</b></th><th></th></tr><tr><td></td><td></td></tr>")
                    If dt.Rows(0)("DNC_MALNUTRITION") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Malnutrition</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_SEPSIS") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Sepsis</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_DISORDERS") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Cardiac/Renal/Hepatic disorders</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_DYSPHAGIA") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Dysphagia</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_JUVENILEDIABETES") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Juvenile Diabetes</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If dt.Rows(0)("DNC_OBESITY") = 1 Then
                        strDetail.AppendLine("<tr>")
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Obesity</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                    If Not IsDBNull(dt.Rows(0)("DNC_OTHERDIAGNOSIS")) Then
                        strDetail.AppendLine("<tr>")
                        ' The free-text other diagnosis is HTML-encoded. Its presence alone,
                        ' without any flag set to 1, is enough to show the section.
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Others: " & HttpUtility.HtmlEncode(dt.Rows(0)("DNC_OTHERDIAGNOSIS")) & "</td>")
                        strDetail.AppendLine("<td></td></tr>")
                    End If
                End If
                ' The three yes/no questions use the opposite coding to the checklists. 0 prints
                ' YES and 1 prints NO. Any other value omits the question row entirely.
                If dt.Rows(0)("DNC_SURGINTERVENTION") = 0 Or dt.Rows(0)("DNC_SURGINTERVENTION") = 1 Then
                    strDetail.AppendLine("<tr>")
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>Is there any surgical intervention?</b></th>")

                    If dt.Rows(0)("DNC_SURGINTERVENTION") = 0 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>YES</td>")
                    ElseIf dt.Rows(0)("DNC_SURGINTERVENTION") = 1 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>NO</td>")
                    End If
                    strDetail.AppendLine("</tr>")
                End If

                If dt.Rows(0)("DNC_DROOLINGSALIVA") = 0 Or dt.Rows(0)("DNC_DROOLINGSALIVA") = 1 Then
                    strDetail.AppendLine("<tr>")
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>Does the patient have drooling of saliva?</b></th>")

                    If dt.Rows(0)("DNC_DROOLINGSALIVA") = 0 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>YES</td>")
                    ElseIf dt.Rows(0)("DNC_DROOLINGSALIVA") = 1 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>NO</td>")
                    End If
                    strDetail.AppendLine("</tr>")
                End If

                If dt.Rows(0)("DNC_LACTOINTOLERENCE") = 0 Or dt.Rows(0)("DNC_LACTOINTOLERENCE") = 1 Then
                    strDetail.AppendLine("<tr>")
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>LACTOSE INTOLERANCE</b></th>")

                    If dt.Rows(0)("DNC_LACTOINTOLERENCE") = 0 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>YES</td>")
                    ElseIf dt.Rows(0)("DNC_LACTOINTOLERENCE") = 1 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>NO</td>")
                    End If
                    strDetail.AppendLine("</tr>")
                End If
                ' Food preference 0 prints VEG, 1 prints NON-VEG and 2 prints the HTML-encoded
                ' free text from DNC_FOODPREFEROTHER. Other values omit the row.
                If dt.Rows(0)("DNC_FOODPREFER") = 0 Or dt.Rows(0)("DNC_FOODPREFER") = 1 Or dt.Rows(0)("DNC_FOODPREFER") = 2 Then
                    strDetail.AppendLine("<tr>")
                    strDetail.AppendLine("<th class='TableHead' align='left' style='width:40%;'><b>FOOD PREFERENCES</b></th>")
                    If dt.Rows(0)("DNC_FOODPREFER") = 0 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>VEG</td>")
                    ElseIf dt.Rows(0)("DNC_FOODPREFER") = 1 Then
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>NON-VEG</td>")
                    Else
                        strDetail.AppendLine("<td class='TableData' align='left' style='width:40%;'>Others: " & HttpUtility.HtmlEncode(dt.Rows(0)("DNC_FOODPREFEROTHER")) & "</td>")
                    End If

                    strDetail.AppendLine("</tr>")
                End If


                ' Prescribed Diet
                If Not IsDBNull(dt.Rows(0)("DNC_DIETPRESCRIBED")) Then
                    ' The prescribed diet is free text, HTML-encoded and spread across both
                    ' columns beneath its own heading.
                    strDetail.AppendLine("<tr>")
                    strDetail.AppendLine("<th class='TableHead' align='left' colspan='2' style='width:40%;'><b>Prescribed Diet</b></th></tr><tr><td></td><td></td></tr>")
                    strDetail.AppendLine("<td class='TableData' colspan='2' align='left' style='width:40%;'>" & HttpUtility.HtmlEncode(dt.Rows(0)("DNC_DIETPRESCRIBED")) & "</td>")
                    strDetail.AppendLine("</tr>")
                End If
                strDetail.AppendLine("</table>")
            End If
            ' The closing table tag is added only when a record was found, inside the row-count
            ' branch above.
            Return strDetail.ToString

        Catch ex As Exception
            Dim objGenFunction As New GenFunction()
            objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
            ' After logging, a short failure message is written directly to the response stream.
            ' The function then returns Nothing, which removes the [DETAILS] placeholder in the
            ' caller.
            Response.Write("Failed to load DTNutritionAssessment.")
        End Try
    End Function

    ''' <summary>
    ''' Builds the same four-column header as GenarateIpPatientInfo, for in-patients only, with
    ''' every field taken from one GetInPatientInfo lookup by the given in-patient number. The
    ''' patient ID is the HTML-encoded pt_no request value. The first row is read without a count
    ''' check, so an empty result is logged and the function returns Nothing.
    ''' </summary>
    Public Function GetIPPatientInfo(ByVal _vstipno As String) As String
        Dim dtAdmitDetails As New DataTable
        Dim objIn As New InPatientBLL
        Dim strTable As String = ""
        Dim strage As String = ""
        Dim _objGenFunction As New GenFunction()
        Dim dt As New DataTable
        Dim strSQL As String = ""

        Dim _inpat As New InPatientBLL
        Dim dtAddress As New DataTable
        Try


            dtAddress = _inpat.GetInPatientInfo(_vstipno)

            strSQL = ""
            strTable += "<table width='100%' class='CommonTable  TableData'>"
            strTable += "<tr>"
            strTable += "<td bgcolor='#F5F5F5' class='style1'>Patient ID</td>"

            strTable = strTable + "<td bgcolor='#F5F5F5' class='PatientDetails'><strong>" & HttpUtility.HtmlEncode(Request("pt_no")) & "</strong></td>"
            strTable += "<td bgcolor='#F5F5F5'>Gender / Age</td>"
            ' The age text follows the same rules as the paediatric header: the raw sex code and a
            ' slash, then only the non-zero year, month and day parts.
            strage = dtAddress.Rows(0)("Sex").ToString & "/"
            If Val(dtAddress.Rows(0)("YearAge").ToString) > 0 Then
                strage = strage & dtAddress.Rows(0)("YearAge").ToString & "Years "
            End If

            If Val(dtAddress.Rows(0)("MonthAge").ToString) > 0 Then
                strage = strage & dtAddress.Rows(0)("MonthAge").ToString & "Months "
            End If


            If Val(dtAddress.Rows(0)("DayAge").ToString) > 0 Then
                strage = strage & dtAddress.Rows(0)("DayAge").ToString & "Days "
            End If

            strTable = strTable + "<td class='PatientDetails'><strong> " & strage & "</strong></td>"
            strTable += "</tr>"
            strTable += "<tr>"
            strTable += "<td width='10%' bgcolor='#F5F5F5'>Patient Name</td>"

            If Not IsDBNull(dtAddress.Rows(0)("PatientName")) Then
                strTable = strTable + "<td width='37%' class='PatientDetails'><strong>" & StrConv(dtAddress.Rows(0)("PatientName").ToString, VbStrConv.ProperCase) & "</strong></td>"
            Else
                strTable += "<td width='37%'><strong></strong></td>"
            End If
            strTable += "<td bgcolor='#F5F5F5'>DOB</td>"

            If Not IsDBNull(dtAddress.Rows(0)("PTD_DOB")) Then
                strTable = strTable + " <td class='PatientDetails'><strong>" & _objGenFunction.GetDateString(dtAddress.Rows(0)("PTD_DOB").ToString, "dd/MM/yyyy") & "</strong></td>"
            Else
                strTable += " <td><strong></strong></td>"
            End If
            strTable += "</tr>"
            strTable += " <tr>"
            strTable += "<td bgcolor='#F5F5F5' class='style1'>Address</td>"

            If Not IsDBNull(dtAddress.Rows(0)("address1")) Then
                strTable += " <td class='PatientDetails'><strong>" & dtAddress.Rows(0)("address1") & "</strong></td>"
            Else
                strTable += " <td><strong></strong></td>"
            End If

            strTable += "<td bgcolor='#F5F5F5'>Admit Date</td>"

            ' The admit date is formatted with date, 12-hour time and AM/PM marker, matching the
            ' paediatric header's in-patient branch.
            If Not IsDBNull(dtAddress.Rows(0)("AdmitDate")) Then
                strTable += "<td class='PatientDetails'><strong>" & _objGenFunction.GetDateString(dtAddress.Rows(0)("AdmitDate"), "dd/MM/yyyy hh:mm:ss tt") & "</strong></td>"
            Else
                strTable += "<td><strong></strong></td>"
            End If

            strTable += "</tr>"
            strTable += " <tr>"
            strTable += "<td bgcolor='#F5F5F5' class='style1'></td>"

            If Not IsDBNull(dtAddress.Rows(0)("address2")) Then
                strTable += "<td class='PatientDetails'><strong>" & dtAddress.Rows(0)("address2") & "</strong></td>"
            Else
                strTable += "<td><strong></strong></td>"
            End If
            strTable += "<td bgcolor='#F5F5F5'>Bed</td>"

            If Not IsDBNull(dtAddress.Rows(0)("BedNo")) Then
                strTable += " <td class='PatientDetails'><strong>" & dtAddress.Rows(0)("BedNo") & "</strong></td>"
            Else
                strTable += " <td><strong></strong></td>"
            End If


            strTable += "</tr>"
            strTable += "</table>"


            Return strTable
        Catch ex As Exception
            _objGenFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Function

    ''' <summary>
    ''' When addScriptTag is True, the script is wrapped in a jQuery document-ready handler. The
    ''' final True argument to RegisterClientScriptBlock always adds the script element tags. The
    ''' key joins the current second with a Rnd value, so two calls in the same second normally get
    ''' different keys. A reused key would make ScriptManager ignore the second registration.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If (addScriptTag = True) Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
    End Sub

    ''' <summary>
    ''' Maps the stored sex code to the printed word. Only the uppercase codes M, F, T and O are
    ''' recognised, so "m" or an unknown code falls to Case Else and prints "Other".
    ''' </summary>
    Private Function GetGender(ByVal GenderCode As String) As String
        Dim strGender As String
        Select Case GenderCode
            Case "M"
                strGender = "Male"
            Case "F"
                strGender = "Female"
            Case "T"
                strGender = "Transgender"
            Case "O"
                strGender = "Other"
            Case Else
                strGender = "Other"

        End Select
        Return strGender
    End Function


End Class
