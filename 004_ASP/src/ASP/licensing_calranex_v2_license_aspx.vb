' Serves the licence page by building a fixed control tree on top of the code-behind class and
' then running the normal page pipeline. When the handler runs, FrameworkInitialize calls
' BuildControlTree. That method adds, in order, the doctype literal, a head assembled by BuildHead
' from small builder functions, the body opening, the form and the closing tags, so the order of
' AddParsedSubObject calls is the order of the rendered markup. The shared fields are filled once
' per application domain: the first constructor records the file dependencies, and the tracing
' helper is looked up when the class is first used. Every builder passes its control to
' SetPageInspectorTraceData, which does nothing unless that helper could be loaded.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Builds the licence page's fixed control tree on top of the code-behind class
    ''' licensing_calranex_v2_license and serves it as a handler.
    ''' </summary>
    <CompilerGlobalScope>
    Public Class licensing_calranex_v2_license_aspx
        Inherits Global.licensing_calranex_v2_license

        ''' <summary>
        ''' Set after the first construction so the dependency array is built once; later instances
        ''' skip the block and reuse _fileDependencies.
        ''' </summary>
        Private Shared _initialized As Boolean
        ''' <summary>
        ''' Wrapped form of the markup and code-behind paths, read by FrameworkInitialize on every
        ''' request; Nothing until the first constructor has run.
        ''' </summary>
        Private Shared _fileDependencies As Object
        ''' <summary>
        ''' Resolved once during type initialization; stays Nothing when the tracing type or method
        ''' cannot be found, which turns every trace call into a no-op.
        ''' </summary>
        Private Shared _pageInspectorSetTraceDataMethod As MethodInfo = LoadPageInspectorHelper("SetTraceData")

        <DebuggerNonUserCode>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/calranex-v2/license.aspx"
            If Not _initialized Then
                ' Dim dependencies(1) gives two slots, indices 0 and 1, one for the markup file
                ' and one for its code-behind file.
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/calranex-v2/license.aspx"
                dependencies(1) = "~/licensing/calranex-v2/license.aspx.vb"
                _fileDependencies = GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            ' Runs on every construction, not only the first, so the timeout is applied again for
            ' each request's page instance.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the page framework from wiring Page_Load-style handlers by their
        ''' names, so code-behind handlers only run if they are attached explicitly, for example
        ''' with Handles.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Shared Function LoadPageInspectorHelper(helperName As String) As MethodInfo
            ' The two False arguments ask GetType not to throw and to match case exactly, so a
            ' missing assembly yields Nothing instead of an exception.
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub SetPageInspectorTraceData(parameters As Object())
            If _pageInspectorSetTraceDataMethod IsNot Nothing Then
                ' Invoked with a Nothing target, as a shared method, and the array is used as the
                ' argument list, so its length and element types must fit the helper's parameters.
                _pageInspectorSetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode>
        Private Function BuildDoctypeLiteral() As LiteralControl
            ' Opens the document with blank lines, the HTML5 doctype and the opening html tag; the
            ' matching close is written by BuildClosingLiteral.
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            ' Across all builders the last element is True for LiteralControl instances and False
            ' for HTML server controls.
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 114, 68, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCharsetMeta() As HtmlMeta
            Dim meta As New HtmlMeta()
            ' The charset attribute is set as a raw attribute through IAttributeAccessor and is
            ' rendered exactly as given.
            CType(meta, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Me.SetPageInspectorTraceData(New Object() {meta, Nothing, 215, 24, False})
            Return meta
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCompatibilityMeta() As HtmlMeta
            Dim meta As New HtmlMeta()
            CType(meta, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ' Pairs with the http-equiv attribute above to render one X-UA-Compatible meta tag
            ' with content IE=11.
            meta.Content = "IE=11"
            Me.SetPageInspectorTraceData(New Object() {meta, Nothing, 245, 53, False})
            Return meta
        End Function

        <DebuggerNonUserCode>
        Private Function BuildViewportMeta() As HtmlMeta
            Dim meta As New HtmlMeta()
            meta.Name = "viewport"
            meta.Content = "width=device-width, initial-scale=1"
            Me.SetPageInspectorTraceData(New Object() {meta, Nothing, 304, 70, False})
            Return meta
        End Function

        <DebuggerNonUserCode>
        Private Function BuildStylesheetLink() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ' A relative href with no tilde, so the browser resolves it against the page's folder,
            ' ~/licensing/calranex-v2/.
            link.Href = "assets/bootstrap-3.4.1.css"
            CType(link, IAttributeAccessor).SetAttribute("crossorigin", "anonymous")
            Me.SetPageInspectorTraceData(New Object() {link, Nothing, 380, 83, False})
            Return link
        End Function

        <DebuggerNonUserCode>
        Private Function BuildScriptsLiteral() As LiteralControl
            ' The ../../js paths climb two folders to the site's js folder, and jquery.js comes
            ' first so the scripts after it find jQuery already loaded, since browsers run these
            ' tags in order.
            Dim literal As New LiteralControl(vbCrLf &
                "    <script src=""../../js/jquery.js""></script>" & vbCrLf &
                "    <script src=""assets/bootstrap-3.4.1.js""></script>" & vbCrLf &
                "    <script src=""../../js/jquery.ak_countdown_1_2.js""></script>" & vbCrLf &
                vbCrLf &
                "    ")
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 463, 176, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildTitle() As HtmlTitle
            Dim title As New HtmlTitle()
            Me.SetPageInspectorTraceData(New Object() {title, Nothing, 639, 15, False})
            Return title
        End Function

        <DebuggerNonUserCode>
        Private Function BuildCommentedStyleLiteral() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf &
                "    <!--" & vbCrLf &
                "    <style>" & vbCrLf &
                "        .bg-light { background:#f8f9fa; }" & vbCrLf &
                "        .logo-container { height:80px; background:url(assets/logo.png) no-repeat 50% 50%; background-size:100%; margin:16px 92px 0px 92px; }" & vbCrLf &
                "        .TfrmLicenseSplash_wizard_box { background:dimgray; color:white; text-align:center; margin:10px 0; padding:20px; min-height:64px; }" & vbCrLf &
                "    </style>" & vbCrLf &
                "        -->" & vbCrLf &
                vbCrLf &
                "    ")
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 654, 384, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBootstrapCdnLink() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ' An absolute URL, so this stylesheet is fetched from the public CDN instead of the
            ' site.
            link.Href = "https://stackpath.bootstrapcdn.com/twitter-bootstrap/2.3.2/css/bootstrap-combined.min.css"
            ' Used with crossorigin anonymous: the browser fetches the file without credentials
            ' and rejects it if its hash does not match this value.
            CType(link, IAttributeAccessor).SetAttribute("integrity", "sha384-4FeI0trTH/PCsLWrGCD1mScoFu9Jf2NdknFdFoJhXZFwsvzZ3Bo5sAh7+zL8Xgnd")
            CType(link, IAttributeAccessor).SetAttribute("crossorigin", "anonymous")
            Me.SetPageInspectorTraceData(New Object() {link, Nothing, 1038, 228, False})
            Return link
        End Function

        <DebuggerNonUserCode>
        Private Function BuildStyleLiteral() As LiteralControl
            ' Comes after the CDN stylesheet, so where selectors have equal specificity these
            ' rules override it, and it defines bg-light, which the body tag uses.
            Dim literal As New LiteralControl(vbCrLf &
                vbCrLf &
                "    <style type=""text/css"">" & vbCrLf &
                "      .bg-light { background: #f8f9fa; }" & vbCrLf &
                "      .box { width: 400px; background: #fff; border: 1px solid #E2E2E2; margin-top: 50px; padding: 20px; }" & vbCrLf &
                "      .box--input-width { width: 350px; }" & vbCrLf &
                "      .logo-container { text-align: center; margin: 40px 0 0 0; }" & vbCrLf &
                "      .text-bold { font-weight: bold; }" & vbCrLf &
                "      .m-0 { margin: 0; }" & vbCrLf &
                "      .m-2 { margin: 20px; }" & vbCrLf &
                "      .mb-1 { margin-bottom: 10px }" & vbCrLf &
                "      .mb-2 { margin-bottom: 20px }" & vbCrLf &
                "      .mt-1 { margin-top: 10px }" & vbCrLf &
                "      .mt-2 { margin-top: 20px }" & vbCrLf &
                "    </style>" & vbCrLf &
                vbCrLf)
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 1266, 549, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim charsetMeta As HtmlMeta = BuildCharsetMeta()
            Dim compatibilityMeta, viewportMeta As HtmlMeta
            Dim stylesheetLink As HtmlLink
            Dim scriptsLiteral As LiteralControl
            Dim title As HtmlTitle
            Dim commentedStyleLiteral As LiteralControl
            Dim bootstrapCdnLink As HtmlLink
            Dim styleLiteral As LiteralControl
            ' Children go through IParserAccessor, the same path the markup parser uses, and
            ' render in call order: charset meta, compatibility meta, viewport, local stylesheet,
            ' scripts, title, the commented style block, CDN stylesheet, inline styles.
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(charsetMeta)
            compatibilityMeta = BuildCompatibilityMeta()
            parser.AddParsedSubObject(compatibilityMeta)
            viewportMeta = BuildViewportMeta()
            parser.AddParsedSubObject(viewportMeta)
            stylesheetLink = BuildStylesheetLink()
            parser.AddParsedSubObject(stylesheetLink)
            scriptsLiteral = BuildScriptsLiteral()
            parser.AddParsedSubObject(scriptsLiteral)
            title = BuildTitle()
            parser.AddParsedSubObject(title)
            commentedStyleLiteral = BuildCommentedStyleLiteral()
            parser.AddParsedSubObject(commentedStyleLiteral)
            bootstrapCdnLink = BuildBootstrapCdnLink()
            parser.AddParsedSubObject(bootstrapCdnLink)
            styleLiteral = BuildStyleLiteral()
            parser.AddParsedSubObject(styleLiteral)
            ' The head is traced only after all of its children are attached.
            Me.SetPageInspectorTraceData(New Object() {head, Nothing, 182, 1640, False})
            Return head
        End Function

        <DebuggerNonUserCode>
        Private Function BuildBodyStartLiteral() As LiteralControl
            ' Opens the body with the bg-light class from the inline styles; BuildClosingLiteral
            ' closes it.
            Dim literal As New LiteralControl(vbCrLf & "<body class=""bg-light"">" & vbCrLf & "    ")
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 1822, 31, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildFormContentLiteral() As LiteralControl
            ' The form's only child; all of its markup sits inside an HTML comment marker.
            Dim literal As New LiteralControl(vbCrLf &
                "        <!--" & vbCrLf &
                "        <div class=""container box"">" & vbCrLf &
                vbCrLf &
                "            <div>" & vbCrLf &
                "                <button type=""button"" class=""btn btn-primary"">NTM</button>" & vbCrLf &
                "            </div>" & vbCrLf &
                vbCrLf &
                "            <div class=""logo-container""></div>" & vbCrLf &
                vbCrLf &
                "            <hr />" & vbCrLf &
                "            " & vbCrLf &
                "            <div class=""TfrmLicenseSplash_wizard_box align-middle"">" & vbCrLf &
                "                Ich besitze einen Lizenzschlüssel und möchte die Anwendung freischalten" & vbCrLf &
                "            </div>" & vbCrLf &
                vbCrLf &
                "            <div class=""TfrmLicenseSplash_wizard_box"">" & vbCrLf &
                "                Ich möchte die Anwendung 30 Tage als Vollversion testen" & vbCrLf &
                "            </div>" & vbCrLf &
                vbCrLf &
                "            <div class=""control-group mt-2 "">" & vbCrLf &
                "                <label class=""control-label text-bold"" for=""wizard_login"">SIP-Benutzername</label>" & vbCrLf &
                "                <input class=""input-xlarge box--input-width m-0"" autofocus=""autofocus"" autocomplete=""off"" autocorrect=""off"" autocapitalize=""none"" type=""text"" name=""wizard[login]"" id=""wizard_login"" />" & vbCrLf &
                "                <small class=""help-block mb-1"">z.B. 777012345678 (ohne SIP-Server)</small>" & vbCrLf &
                "            </div>" & vbCrLf &
                vbCrLf &
                "        </div>" & vbCrLf &
                "        -->" & vbCrLf &
                "        " & vbCrLf &
                "    ")
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 1885, 1092, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            ' Stores the new form in form1 before anything else, so other page code can reach this
            ' form through that field.
            form1 = form
            ' The ID gives the form the client-side id form1.
            form.ID = "form1"
            Dim contentLiteral As LiteralControl = BuildFormContentLiteral()
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(contentLiteral)
            Me.SetPageInspectorTraceData(New Object() {form, Nothing, 1853, 1131, False})
            Return form
        End Function

        <DebuggerNonUserCode>
        Private Function BuildClosingLiteral() As LiteralControl
            ' Closes the body and html tags opened by BuildBodyStartLiteral and
            ' BuildDoctypeLiteral.
            Dim literal As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.SetPageInspectorTraceData(New Object() {literal, Nothing, 2984, 20, True})
            Return literal
        End Function

        <DebuggerNonUserCode>
        Private Sub BuildControlTree(page As licensing_calranex_v2_license_aspx)
            ' Runs first so the request's culture is in place before any control is created.
            InitializeCulture()
            Dim doctypeLiteral As LiteralControl = BuildDoctypeLiteral()
            Dim head As HtmlHead
            Dim bodyStartLiteral As LiteralControl
            Dim form As HtmlForm
            Dim closingLiteral As LiteralControl
            ' Adding to the page itself makes these five parts its top-level children, and they
            ' render in the order added: doctype and html open, head, body open, form, closing
            ' tags.
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(doctypeLiteral)
            head = BuildHead()
            parser.AddParsedSubObject(head)
            bodyStartLiteral = BuildBodyStartLiteral()
            parser.AddParsedSubObject(bodyStartLiteral)
            form = BuildForm1()
            parser.AddParsedSubObject(form)
            closingLiteral = BuildClosingLiteral()
            parser.AddParsedSubObject(closingLiteral)
        End Sub

        <DebuggerNonUserCode>
        Protected Overrides Sub FrameworkInitialize()
            ' The base setup runs before the tree is built, so the tree is added to a fully
            ' initialized page.
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Uses the shared list set by the constructor, which always runs before this method,
            ' so the value is never Nothing here.
            AddWrappedFileDependencies(_fileDependencies)
            ' Turns on request validation for form, query string and cookie values, which are
            ' checked when the page first reads them.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode>
        Public Overrides Function GetTypeHashCode() As Integer
            ' Returns the same constant for every instance, so all instances of this page report
            ' one type hash to the framework.
            Return -323466730
        End Function

        <DebuggerNonUserCode>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            ' Entry point when the page is used as a handler; the base pipeline calls
            ' FrameworkInitialize and then the page events.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
