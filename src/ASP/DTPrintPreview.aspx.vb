' Builds the page object for a print preview: a head with stylesheets, script tags and an inline
' jQuery block, then a form holding a title bar, a hidden patient-details strip, print and close
' icons, and a grid inside a print area. FrameworkInitialize drives construction: it points the
' page at the shared string resource, calls __BuildControlTree, which nests the __BuildControl*
' builders, then registers file dependencies and turns on request validation. The head renders
' through a delegate that interleaves its child controls with literal script text and request
' values passed through JavaScriptStringEncode. The shared fields are filled by the first
' constructor and reused by every later instance.
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dietary_dtprintpreview_aspx
        Inherits Global.Dietary_DTPrintPreview

        ''' <summary>
        ''' Set only after both other shared fields are filled, so later constructions skip the
        ''' resource read and dependency setup.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Holds the page's string resource; FrameworkInitialize hands it to
        ''' SetStringResourcePointer, and every WriteUTF8ResourceString call in __RenderHead1 reads
        ''' a slice of it by offset and length.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the .aspx and .vb dependency paths; each instance adds it to itself in
        ''' FrameworkInitialize.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/Dietary/DTPrintPreview.aspx"
            ' Only the first construction loads the shared resource and dependency list; later
            ' instances reuse the cached values.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' VB array bounds are inclusive, so dependencies(1) has two slots, one for each
                ' path below.
                Dim dependencies(1) As String
                dependencies(0) = "~/Dietary/DTPrintPreview.aspx"
                dependencies(1) = "~/Dietary/DTPrintPreview.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and is set again on every construction; 30,000,000
            ' seconds is about 347 days.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the framework from binding Page_Load-style handlers by name, so
        ''' any handler must be attached explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlTitle() As HtmlTitle
            ' This title is child 0 of the head, and __RenderHead1 renders children by position.
            Return New HtmlTitle()
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlBlueStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/bluestyle.css"
            ' HtmlLink exposes only Href, so rel and type are written as raw attributes; the other
            ' stylesheet builders follow the same pattern.
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlReportStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/StyleReport.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlEmrStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/EMRStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPatientRecordStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRPatientRecord.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlJQueryUIStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlEditorContentStyleLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../ckeditor/contents.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlFaviconLink() As HtmlLink
            Dim link As New HtmlLink()
            ' The favicon link gets rel and href but no type attribute, unlike the stylesheet
            ' links.
            CType(link, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            link.Href = "../img/favicon.ico"
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            ' The base-class field is assigned before children are added, so it refers to this
            ' same head instance.
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            ' The add order fixes the child indices 0 to 7 that __RenderHead1 reads; inserting or
            ' reordering a child shifts those indices and moves the script tags to other positions
            ' between the links.
            parser.AddParsedSubObject(__BuildControlTitle())
            parser.AddParsedSubObject(__BuildControlBlueStyleLink())
            parser.AddParsedSubObject(__BuildControlReportStyleLink())
            parser.AddParsedSubObject(__BuildControlEmrStyleLink())
            parser.AddParsedSubObject(__BuildControlPatientRecordStyleLink())
            parser.AddParsedSubObject(__BuildControlJQueryUIStyleLink())
            parser.AddParsedSubObject(__BuildControlEditorContentStyleLink())
            parser.AddParsedSubObject(__BuildControlFaviconLink())
            ' The delegate replaces default child rendering, so head output is exactly what
            ' __RenderHead1 writes; a child it never renders would not appear.
            head.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderHead1))
            Return head
        End Function

        ''' <summary>
        ''' Each Request value is passed through JavaScriptStringEncode and placed between single
        ''' quotes, so quotes or backslashes in it cannot end the JavaScript string. Request
        ''' searches QueryString, Form, Cookies and ServerVariables; a missing key yields Nothing,
        ''' which encodes to an empty string, so the test becomes '' == "PR" and is false.
        ''' </summary>
        Private Sub __RenderHead1(__w As HtmlTextWriter, parameterContainer As Control)
            parameterContainer.Controls(0).RenderControl(__w)
            parameterContainer.Controls(1).RenderControl(__w)
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/js/jquery-1.9.0.js""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write(vbCrLf & "    <script src=""../jqueryui/js/date.js"" type=""text/javascript""></script>" & vbCrLf & "    <script src=""../jqueryui/js/commonScript.js"" type=""text/javascript""></script>" & vbCrLf & "    " & vbCrLf & "    ")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(vbCrLf & "    <script src=""../jqueryui/js/jquery-ui-1.10.0.custom.js"" type=""text/javascript""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(5).RenderControl(__w)
            __w.Write(vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/js/commonScript.js""></script>" & vbCrLf & "    <script type=""text/javascript"" src=""../jqueryui/FusionCharts/FusionCharts.js""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(6).RenderControl(__w)
            __w.Write(vbCrLf & "    <!-- Fav and touch icons -->" & vbCrLf & "    ")
            parameterContainer.Controls(7).RenderControl(__w)
            __w.Write(vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        $(document).ready(function () {" & vbCrLf & vbCrLf & "            if ('")
            ' Example: with CallFrom=PR in the query string, the emitted test reads 'PR' == "PR",
            ' so the ready handler hides #imgbtnclose.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
            __w.Write("' == ""PR"") {" & vbCrLf & "                $('#imgbtnclose').hide();" & vbCrLf & "                //     $('#imgbottomClose').hide();" & vbCrLf & "            }" & vbCrLf & "            if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
            __w.Write("' == ""PNS"") {" & vbCrLf & "                $('#imgPrint').hide();" & vbCrLf & "            }" & vbCrLf & vbCrLf & "            if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            __w.Write("' == ""PATIENTINFOFROM"") {" & vbCrLf & "                if ('")
            ' The emitted comparison is a string against the number 1 with loose ==, so JavaScript
            ' coercion lets both '1' and '01' match.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Hidval")))
            __w.Write("' == 1) {" & vbCrLf & "                    $('.TitleDisplay').hide();" & vbCrLf & "                    $('#imgbtnclose').hide();" & vbCrLf & "                    $('#imgbottomClose').hide();" & vbCrLf & "                }" & vbCrLf & "            }" & vbCrLf & "            if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Popup")))
            ' The resource slices run end to end: 0+302=302, 302+278=580, 580+274=854,
            ' 854+279=1133, 1133+277=1410, 1410+588=1998, 1998+1125=3123, and 3123+8042=11165.
            ' Changing the resource text means every offset and length after the change must move
            ' with it.
            Me.WriteUTF8ResourceString(__w, 0, 302, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            Me.WriteUTF8ResourceString(__w, 302, 278, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            Me.WriteUTF8ResourceString(__w, 580, 274, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            Me.WriteUTF8ResourceString(__w, 854, 279, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            Me.WriteUTF8ResourceString(__w, 1133, 277, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Page")))
            ' For Page=PATIENTINFOFROM, the emitted script clicks #btnDialogClose in the parent
            ' window's document.
            __w.Write("' == ""PATIENTINFOFROM"") {" & vbCrLf & "                    window.parent.$(""#btnDialogClose"").click();" & vbCrLf & "                    if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Hidval")))
            Me.WriteUTF8ResourceString(__w, 1410, 588, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
            ' For CallFrom=PNS, the script builds the IPConsult URL in the browser from pt_no,
            ' Ipno, DoCode and AdmitDate. The values are escaped only for the JavaScript string
            ' and reach the query string without URL encoding.
            __w.Write("' == ""PNS"") {" & vbCrLf & "                    window.location.href = '../EMR/IPConsult.aspx?pt_no=' + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&Ipno="" + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Ipno")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("' + ""&AdmitDate="" + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
            ' The emitted return false ends the handler before any later statements, and the click
            ' is bound to body with a #imgbottomClose selector, so an element with that id added
            ' after load still triggers it.
            __w.Write("';" & vbCrLf & "                    return false;" & vbCrLf & "                }" & vbCrLf & vbCrLf & "            });" & vbCrLf & "            $('body').on('click', '#imgbottomClose', '', function () {" & vbCrLf & "                if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
            ' This sends PNS callers to the same URL as the earlier branch, so both close paths
            ' lead to the same page.
            __w.Write("' == ""PNS"") {" & vbCrLf & "                    window.location.href = '../EMR/IPConsult.aspx?pt_no=' + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&Ipno="" + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("Ipno")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("' + ""&AdmitDate="" + '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
            Me.WriteUTF8ResourceString(__w, 1998, 1125, True)
            ' Request lookups ignore key case, so "ipno" returns the same value as the "Ipno" read
            ' above.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("ipno")))
            ' The final slice ends at offset 11165 and completes the inline script and the rest of
            ' the head markup.
            Me.WriteUTF8ResourceString(__w, 3123, 8042, True)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlspTitle() As HtmlGenericControl
            ' The span holds the literal heading text and sits inside TitleDIv.
            Dim span As New HtmlGenericControl("span")
            spTitle = span
            span.ID = "spTitle"
            Dim parser As IParserAccessor = span
            parser.AddParsedSubObject(New LiteralControl("Print Preview"))
            Return span
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlTitleDIv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            TitleDIv = div
            ' The TitleDisplay class is what the head script hides when Page is PATIENTINFOFROM
            ' and Hidval is 1.
            CType(div, IAttributeAccessor).SetAttribute("class", "TitleDisplay")
            div.ID = "TitleDIv"
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlspTitle())
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblid() As HtmlGenericControl
            ' This label and the three that follow sit inside divPatientDet, which starts hidden
            ' through its inline display: none.
            Dim label As New HtmlGenericControl("label")
            lblid = label
            label.ID = "lblid"
            CType(label, IAttributeAccessor).SetAttribute("class", "BlueRoundBox")
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblPatient() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            lblPatient = label
            label.ID = "lblPatient"
            CType(label, IAttributeAccessor).SetAttribute("class", "RedRoundBox")
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblAge() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            lblAge = label
            label.ID = "lblAge"
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllblSex() As HtmlGenericControl
            Dim label As New HtmlGenericControl("label")
            lblSex = label
            label.ID = "lblSex"
            Dim parser As IParserAccessor = label
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return label
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlimgPrint() As HtmlImage
            ' The image sits inside an anchor that calls window.print(); the head script hides it
            ' by id when CallFrom is PNS.
            Dim image As New HtmlImage()
            imgPrint = image
            image.Src = "../Img/Icon_Print.jpg"
            image.Alt = "Print"
            CType(image, IAttributeAccessor).SetAttribute("title", "Print Report")
            CType(image, IAttributeAccessor).SetAttribute("style", "border: none;")
            image.ID = "imgPrint"
            Return image
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlgrdList() As GridView
            Dim grid As New GridView()
            grdList = grid
            ' The theme skin is applied before the properties below, so the values set here
            ' override any matching skin values.
            grid.ApplyStyleSheetSkin(Me)
            grid.ID = "grdList"
            grid.CssClass = "CommonTable"
            ' With automatic columns off, the grid renders only columns in its Columns collection,
            ' and this builder adds none.
            grid.AutoGenerateColumns = False
            grid.GridLines = GridLines.None
            grid.Width = New Unit(100.0R, UnitType.Percentage)
            ' The empty-data style centers the row shown when the grid is bound to a source with
            ' no rows.
            grid.EmptyDataRowStyle.HorizontalAlign = HorizontalAlign.Center
            Return grid
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPrintAreaDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            PrintAreaDiv = div
            div.ID = "PrintAreaDiv"
            ' The print area is always rendered visible; only the grid and whitespace literals sit
            ' inside it.
            CType(div, IAttributeAccessor).SetAttribute("style", "display: block")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControlgrdList())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlTitleDIv())
            ' divPatientDet is absolutely positioned with a high z-index and starts hidden; the
            ' lbl* labels are placed inside it with &nbsp; separators.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""PGBorder"" style="""">" & vbCrLf & "        <div id=""divPatientDet"" style=""position: absolute; right: 33%; margin: -31px; z-index: 30;" & vbCrLf & "            font-size: 14px; display: none;"">" & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControllblid())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            &nbsp;" & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControllblPatient())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            &nbsp;" & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControllblAge())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            &nbsp;" & vbCrLf & "            "))
            parser.AddParsedSubObject(__BuildControllblSex())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <div id=""divTools"" class=""tblReportTools"" style=""vertical-align: middle;"">" & vbCrLf & "            <a href=""javascript:window.print();"">" & vbCrLf & "                "))
            parser.AddParsedSubObject(__BuildControlimgPrint())
            ' The close icon is plain markup, not a server control, so server code cannot reach
            ' it; the head script hides it by id.
            parser.AddParsedSubObject(New LiteralControl("</a>" & vbCrLf & "            " & vbCrLf & "            <img id=""imgbtnclose"" alt=""Close"" title=""Close"" src=""../img/Icon_Close.jpg"" style=""border: none;""" & vbCrLf & "                onclick="""" />" & vbCrLf & "        </div>" & vbCrLf & "        "))
            parser.AddParsedSubObject(__BuildControlPrintAreaDiv())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf & "    "))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As dietary_dtprintpreview_aspx)
            ' Culture is set before any control is built, so culture-sensitive work during
            ' construction uses it.
            InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            ' The DOCTYPE literal is the first child, so it is written before the head.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(__BuildControlHead1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer must be set before rendering, because __RenderHead1 reads every
            ' WriteUTF8ResourceString slice from it.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' The shared dependency list is attached to each instance and links the page to its
            ' .aspx and .vb files.
            AddWrappedFileDependencies(__fileDependencies)
            ' Once validation is on, reading request collections later, including the Request
            ' lookups during head rendering, throws HttpRequestValidationException for values that
            ' look like markup.
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            ' This fixed value is returned for every instance of the page type.
            Return -1486618009
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
