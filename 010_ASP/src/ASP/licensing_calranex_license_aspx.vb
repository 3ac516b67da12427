Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Page class for ~/licensing/calranex/license.aspx, derived from licensing_calranex_license.
    ''' It builds a head with metadata, two Bootstrap stylesheets, scripts and inline CSS, and a
    ''' form whose only content is one literal.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_calranex_license_aspx
        Inherits Global.licensing_calranex_license

        Private Shared _initialized As Boolean
        Private Shared _fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/calranex/license.aspx"
            If Not _initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/calranex/license.aspx"
                dependencies(1) = "~/licensing/calranex/license.aspx.vb"
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            ' ScriptTimeout is in seconds: 30000000 is about 347 days, and it applies only when
            ' debugging is off.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Page_ event methods are not bound by name on this page.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Helper for the two stylesheet links: it sets rel=stylesheet and the given href, and
        ''' leaves any other attributes to the caller.
        ''' </summary>
        Private Function Build_link(href As String) As HtmlLink
            Dim element As New HtmlLink()
            DirectCast(element, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            element.Href = href
            Return element
        End Function

        ''' <summary>
        ''' Head contents in order: charset, X-UA-Compatible, viewport, local Bootstrap CSS, script
        ''' tags, title, a commented-out style block, the CDN stylesheet and the active style block.
        ''' Order matters for CSS: later rules win over equal earlier ones, so the CDN sheet
        ''' overrides the local one and the inline block overrides both.
        ''' </summary>
        Private Function Build_head() As HtmlHead
            Dim element As New HtmlHead("head")
            Dim parser As IParserAccessor = element
            Dim charset As New HtmlMeta()
            DirectCast(charset, IAttributeAccessor).SetAttribute("charset", "utf-8")
            parser.AddParsedSubObject(charset)
            Dim compatible As New HtmlMeta()
            DirectCast(compatible, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ' Asks Internet Explorer to render in its IE 11 document mode rather than an older
            ' compatibility mode.
            compatible.Content = "IE=11"
            parser.AddParsedSubObject(compatible)
            Dim viewport As New HtmlMeta()
            viewport.Name = "viewport"
            viewport.Content = "width=device-width, initial-scale=1"
            parser.AddParsedSubObject(viewport)
            ' Relative href, resolved by the browser against the page URL, so the file lives in an
            ' assets folder beside license.aspx.
            Dim bootstrap As HtmlLink = Build_link("assets/bootstrap-3.4.1.css")
            DirectCast(bootstrap, IAttributeAccessor).SetAttribute("crossorigin", "anonymous")
            parser.AddParsedSubObject(bootstrap)
            ' Scripts load in this order: jQuery, Bootstrap JS, countdown plugin, because the last
            ' two need jQuery already present. The path ../../js goes two levels up from
            ' licensing/calranex to the application's js folder.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <script src=""../../js/jquery.js""></script>" & vbCrLf & "    <script src=""assets/bootstrap-3.4.1.js""></script>" & vbCrLf & "    <script src=""../../js/jquery.ak_countdown_1_2.js""></script>" & vbCrLf & vbCrLf & "    "))
            parser.AddParsedSubObject(New HtmlTitle())
            ' These rules sit inside an HTML comment, so the browser ignores them; the live rules
            ' follow after the CDN link.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "    <!--" & vbCrLf & "    <style>" & vbCrLf &
                "        .bg-light { background:#f8f9fa; }" & vbCrLf &
                "        .logo-container { height:80px; background:url(assets/logo.png) no-repeat 50% 50%; background-size:100%; margin:16px 92px 0px 92px; }" & vbCrLf &
                "        .TfrmLicenseSplash_wizard_box { background:dimgray; color:white; text-align:center; margin:10px 0; padding:20px; min-height:64px; }" & vbCrLf &
                "    </style>" & vbCrLf & "        -->" & vbCrLf & vbCrLf & "    "))
            ' Stylesheet from a public CDN, loaded with subresource integrity.
            Dim cdn As HtmlLink = Build_link("https://stackpath.bootstrapcdn.com/twitter-bootstrap/2.3.2/css/bootstrap-combined.min.css")
            ' The browser hashes the downloaded file with SHA-384 and drops it if the hash
            ' differs; crossorigin=anonymous is needed for that check on a cross-origin file.
            DirectCast(cdn, IAttributeAccessor).SetAttribute("integrity", "sha384-4FeI0trTH/PCsLWrGCD1mScoFu9Jf2NdknFdFoJhXZFwsvzZ3Bo5sAh7+zL8Xgnd")
            DirectCast(cdn, IAttributeAccessor).SetAttribute("crossorigin", "anonymous")
            parser.AddParsedSubObject(cdn)
            ' Page-level helper classes for the box, spacing and bold text. They come last in the
            ' head, so they take precedence over both Bootstrap sheets where selectors tie.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "    <style type=""text/css"">" & vbCrLf &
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
                "    </style>" & vbCrLf & vbCrLf))
            Return element
        End Function

        ''' <summary>
        ''' Server form whose single child is one literal. That literal's markup is wrapped in
        ''' &lt;!-- --&gt;, so the browser shows none of it, while the form tag and its state fields
        ''' still render.
        ''' </summary>
        Private Function Build_form1() As HtmlForm
            Dim element As New HtmlForm()
            form1 = element
            element.ID = "form1"
            ' The commented markup uses class names from the commented-out style block, such as
            ' TfrmLicenseSplash_wizard_box.
            DirectCast(element, IParserAccessor).AddParsedSubObject(New LiteralControl(vbCrLf &
                "        <!--" & vbCrLf &
                "        <div class=""container box"">" & vbCrLf & vbCrLf &
                "            <div>" & vbCrLf &
                "                <button type=""button"" class=""btn btn-primary"">NTM</button>" & vbCrLf &
                "            </div>" & vbCrLf & vbCrLf &
                "            <div class=""logo-container""></div>" & vbCrLf & vbCrLf &
                "            <hr />" & vbCrLf &
                "            " & vbCrLf &
                "            <div class=""TfrmLicenseSplash_wizard_box align-middle"">" & vbCrLf &
                "                Ich besitze einen Lizenzschlüssel und möchte die Anwendung freischalten" & vbCrLf &
                "            </div>" & vbCrLf & vbCrLf &
                "            <div class=""TfrmLicenseSplash_wizard_box"">" & vbCrLf &
                "                Ich möchte die Anwendung 30 Tage als Vollversion testen" & vbCrLf &
                "            </div>" & vbCrLf & vbCrLf &
                "            <div class=""control-group mt-2 "">" & vbCrLf &
                "                <label class=""control-label text-bold"" for=""wizard_login"">SIP-Benutzername</label>" & vbCrLf &
                "                <input class=""input-xlarge box--input-width m-0"" autofocus=""autofocus"" autocomplete=""off"" autocorrect=""off"" autocapitalize=""none"" type=""text"" name=""wizard[login]"" id=""wizard_login"" />" & vbCrLf &
                "                <small class=""help-block mb-1"">z.B. 777012345678 (ohne SIP-Server)</small>" & vbCrLf &
                "            </div>" & vbCrLf & vbCrLf &
                "        </div>" & vbCrLf &
                "        -->" & vbCrLf &
                "        " & vbCrLf & "    "))
            Return element
        End Function

        ''' <summary>
        ''' Runs the InitializeCulture hook, then emits DOCTYPE, html tag, head, body with class
        ''' bg-light, form and closing tags.
        ''' </summary>
        Private Sub BuildControlTree(page As licensing_calranex_license_aspx)
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(Build_head())
            ' bg-light gives the body the #f8f9fa background defined in the inline style block.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body class=""bg-light"">" & vbCrLf & "    "))
            parser.AddParsedSubObject(Build_form1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Base setup, then the tree, then dependencies on the .aspx and .aspx.vb files, then
        ''' request validation for form, query string and cookies.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(_fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Fixed for this page type; ASP.NET uses it in view-state checks.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1942717392
        End Function

        ''' <summary>
        ''' Runs the base page lifecycle unchanged.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
