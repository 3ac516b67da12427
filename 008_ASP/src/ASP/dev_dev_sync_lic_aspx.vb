' Builds the control tree for ~/dev/dev_sync_lic.aspx on top of dev_dev_sync_lic. The head loads
' jQuery, the jquery.snippet plugin and its stylesheet, and the form wraps the lit_xml literal in
' a pre element. FrameworkInitialize assembles the head, body and form from the __BuildControl
' functions in document order. This creates lit_xml before the base class's Init handler writes
' XML into it. The constructor captures file dependencies once per type, and each control is
' offered to an optional tracing helper found by reflection.
Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class dev_dev_sync_lic_aspx
        Inherits Global.dev_dev_sync_lic

        ''' <summary>
        ''' Guards the one-time dependency setup. The first instance to run the constructor fills
        ''' __fileDependencies for every later request.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        ''' <summary>
        ''' Initialized once with the type. It is Nothing when the Browser Link tracing type cannot
        ''' be resolved, so tracing is skipped rather than failing.
        ''' </summary>
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/dev/dev_sync_lic.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/dev/dev_sync_lic.aspx"
                dependencies(1) = "~/dev/dev_sync_lic.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' The timeout is in seconds: 30,000,000 seconds is about 347 days, applied to every
            ' new page instance.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' With automatic event wiring off, the base class's Page_Init is reached only through its
        ''' Handles Me.Init clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 109, 68, True})
            Return literal
        End Function

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            ' With throwOnError False, an unavailable tracing assembly returns Nothing instead of
            ' throwing. With ignoreCase False, the type name must match exactly.
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            ' The helper is shared, so Invoke gets Nothing as its target and the array is passed
            ' unchanged as the argument list.
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlMeta
            Dim meta As New System.Web.UI.HtmlControls.HtmlMeta()
            ' The http-equiv attribute is written through IAttributeAccessor as a raw attribute.
            ' Together with Content it renders a meta tag declaring UTF-8 HTML.
            CType(meta, System.Web.UI.IAttributeAccessor).SetAttribute("http-equiv", "Content-Type")
            meta.Content = "text/html; charset=utf-8"
            Me.__PageInspector_SetTraceData(New Object() {meta, Nothing, 200, 68, False})
            Return meta
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.HtmlControls.HtmlTitle
            Dim title As New System.Web.UI.HtmlControls.HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {title, Nothing, 274, 15, False})
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            ' These relative paths resolve against the page's ~/dev/ folder, so the scripts are
            ' loaded from the js folder one level up. The plugin script comes after jQuery because
            ' it extends it.
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "    <script src=""../js/jquery.js""></script>" & vbCrLf & "    <script src=""../js/jquery.snippet.js""></script>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 289, 104, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.HtmlControls.HtmlLink
            Dim link As New System.Web.UI.HtmlControls.HtmlLink()
            ' Stylesheet for the jquery.snippet plugin, paired with the script tags added just
            ' before it in the head.
            link.Href = "../css/jquery.snippet.css"
            CType(link, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 393, 58, False})
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
            Dim head As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim meta As System.Web.UI.HtmlControls.HtmlMeta = Me.__BuildControl__control4()
            Dim title As System.Web.UI.HtmlControls.HtmlTitle
            Dim scripts As System.Web.UI.LiteralControl
            Dim link As System.Web.UI.HtmlControls.HtmlLink
            ' Child order here is the render order inside head: meta, title, script tags, then the
            ' stylesheet link.
            Dim parser As System.Web.UI.IParserAccessor = head
            parser.AddParsedSubObject(meta)
            title = Me.__BuildControl__control5()
            parser.AddParsedSubObject(title)
            scripts = Me.__BuildControl__control6()
            parser.AddParsedSubObject(scripts)
            link = Me.__BuildControl__control7()
            parser.AddParsedSubObject(link)
            Me.__PageInspector_SetTraceData(New Object() {head, Nothing, 177, 283, False})
            Return head
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 460, 14, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        <pre>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 506, 29, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControllit_xml() As System.Web.UI.WebControls.Literal
            Dim literal As New System.Web.UI.WebControls.Literal()
            ' Setting the base class's lit_xml field here is what lets Page_Init assign its Text.
            ' Without this step the field would still be Nothing at Init.
            Me.lit_xml = literal
            literal.ID = "lit_xml"
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 535, 43, False})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "        </pre>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 578, 22, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim form As New System.Web.UI.HtmlControls.HtmlForm()
            Me.form1 = form
            form.ID = "form1"
            ' The pre opening literal, lit_xml and the closing literal are added in sequence. This
            ' places the HTML-encoded XML inside the pre element that the startup script targets.
            Dim preStart As System.Web.UI.LiteralControl = Me.__BuildControl__control9()
            Dim xmlLiteral As System.Web.UI.WebControls.Literal
            Dim preEnd As System.Web.UI.LiteralControl
            Dim parser As System.Web.UI.IParserAccessor = form
            parser.AddParsedSubObject(preStart)
            xmlLiteral = Me.__BuildControllit_xml()
            parser.AddParsedSubObject(xmlLiteral)
            preEnd = Me.__BuildControl__control10()
            parser.AddParsedSubObject(preEnd)
            Me.__PageInspector_SetTraceData(New Object() {form, Nothing, 474, 133, False})
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
            Dim literal As New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 607, 20, True})
            Return literal
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As dev_dev_sync_lic_aspx)
            Me.InitializeCulture()
            Dim header As System.Web.UI.LiteralControl = Me.__BuildControl__control2()
            Dim head As System.Web.UI.HtmlControls.HtmlHead
            Dim bodyStart As System.Web.UI.LiteralControl
            Dim form As System.Web.UI.HtmlControls.HtmlForm
            Dim footer As System.Web.UI.LiteralControl
            ' Top-level order: doctype and html opening, head, body opening, form, then the
            ' closing body and html tags.
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            head = Me.__BuildControl__control3()
            parser.AddParsedSubObject(head)
            bodyStart = Me.__BuildControl__control8()
            parser.AddParsedSubObject(bodyStart)
            form = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            footer = Me.__BuildControl__control11()
            parser.AddParsedSubObject(footer)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The tree must exist before Init because the Init handler dereferences lit_xml.
            ' Dependencies and request validation are registered afterwards.
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1948324471
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
