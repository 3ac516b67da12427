Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Page class for ~/licensing/dalmetro/license.aspx, derived from licensing_dalmetro_license.
    ''' It builds the page's whole control tree in code and stores each control that has an ID in
    ''' the inherited field of the same name, so the base class can work with it.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_dalmetro_license_aspx
        Inherits Global.licensing_dalmetro_license

        ''' <summary>
        ''' Set once the shared dependency list exists; it is shared by every instance of the page.
        ''' </summary>
        Private Shared _initialized As Boolean
        ''' <summary>
        ''' Wrapped dependency list for the .aspx and .aspx.vb files. It is built on the first
        ''' constructor run and handed to every later instance in FrameworkInitialize.
        ''' </summary>
        Private Shared _fileDependencies As Object

        ''' <summary>
        ''' Sets the page's app-relative virtual path, builds the dependency list on first use and
        ''' raises the script time-out.
        ''' </summary>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/dalmetro/license.aspx"
            If Not _initialized Then
                ' Dim dependencies(1) gives two slots, indices 0 and 1, one per file.
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/dalmetro/license.aspx"
                dependencies(1) = "~/licensing/dalmetro/license.aspx.vb"
                _fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                _initialized = True
            End If
            ' ScriptTimeout counts seconds, so 30000000 is about 347 days; ASP.NET applies it only
            ' when debugging is off.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False means Page_Load and the other Page_ methods are not bound by name; handlers must
        ''' be attached with Handles or AddHandler.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' The head holds a UTF-8 content-type meta tag and an empty title element, which
        ''' Page.Title fills if the code sets it.
        ''' </summary>
        Private Function Build_head() As HtmlHead
            Dim element As New HtmlHead("head")
            Dim parser As IParserAccessor = element
            Dim meta As New HtmlMeta()
            DirectCast(meta, IAttributeAccessor).SetAttribute("http-equiv", "content-type")
            meta.Content = "text/html; charset=utf-8"
            parser.AddParsedSubObject(meta)
            parser.AddParsedSubObject(New HtmlTitle())
            Return element
        End Function

        ''' <summary>
        ''' Centered block placed inside &lt;noscript&gt;, so only browsers with scripts disabled
        ''' show it; its content is not set in this method.
        ''' </summary>
        Private Function Build_div_noscript() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_noscript = element
            element.ID = "div_noscript"
            DirectCast(element, IAttributeAccessor).SetAttribute("style", "text-align:center; padding:80px 0px; line-height:36px")
            Return element
        End Function

        ''' <summary>
        ''' Hidden fields render as input type=hidden, so their values go to the browser and come
        ''' back with each post of form1.
        ''' </summary>
        Private Function Build_hid_SoftphoneSession() As HiddenField
            Dim element As New HiddenField()
            hid_SoftphoneSession = element
            element.ID = "hid_SoftphoneSession"
            Return element
        End Function

        Private Function Build_hid_SoftphoneApi() As HiddenField
            Dim element As New HiddenField()
            hid_SoftphoneApi = element
            element.ID = "hid_SoftphoneApi"
            Return element
        End Function

        ''' <summary>
        ''' Third hidden field, placed after the two softphone fields inside form1.
        ''' </summary>
        Private Function Build_hid_License() As HiddenField
            Dim element As New HiddenField()
            hid_License = element
            element.ID = "hid_License"
            Return element
        End Function

        ''' <summary>
        ''' Overlay div, styled only through its class overlay.
        ''' </summary>
        Private Function Build_div_overlay() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_overlay = element
            element.ID = "div_overlay"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "overlay")
            Return element
        End Function

        Private Function Build_div_loading() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_loading = element
            element.ID = "div_loading"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_loading")
            Return element
        End Function

        ''' <summary>
        ''' Wrapper holding div_loading. The literals around the child only reproduce the markup's
        ''' line breaks and indentation in the HTML source.
        ''' </summary>
        Private Function Build_div_loading_wrapper() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_loading_wrapper = element
            element.ID = "div_loading_wrapper"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_wrapper div_loading_wrapper")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_loading())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return element
        End Function

        Private Function Build_span_check() As HtmlGenericControl
            Dim element As New HtmlGenericControl("span")
            span_check = element
            element.ID = "span_check"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "span_check")
            Return element
        End Function

        ''' <summary>
        ''' Same pattern as the loading wrapper, with span_check inside.
        ''' </summary>
        Private Function Build_div_check_wrapper() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_check_wrapper = element
            element.ID = "div_check_wrapper"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_wrapper div_check_wrapper")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_span_check())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return element
        End Function

        Private Function Build_div_footer_terminate() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_footer_terminate = element
            element.ID = "div_footer_terminate"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_footer_terminate")
            Return element
        End Function

        ''' <summary>
        ''' Footer holding div_footer_terminate, a plain div that looks like a button through its
        ''' classes.
        ''' </summary>
        Private Function Build_div_footer() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_footer = element
            element.ID = "div_footer"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_footer")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_footer_terminate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return element
        End Function

        ''' <summary>
        ''' Main content block, hidden by its inline style until the page script shows it, so
        ''' visitors without script see only the noscript block. Its children come in this order:
        ''' loading wrapper, check wrapper, footer.
        ''' </summary>
        Private Function Build_div_wrapper() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_wrapper = element
            element.ID = "div_wrapper"
            DirectCast(element, IAttributeAccessor).SetAttribute("style", "display:none;")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_loading_wrapper())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_check_wrapper())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_footer())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            Return element
        End Function

        ''' <summary>
        ''' Server form: the three hidden fields come first, then the overlay, then div_wrapper.
        ''' </summary>
        Private Function Build_form1() As HtmlForm
            Dim element As New HtmlForm()
            form1 = element
            element.ID = "form1"
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_SoftphoneSession())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_SoftphoneApi())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_License())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_overlay())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        " & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_wrapper())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "    "))
            Return element
        End Function

        ''' <summary>
        ''' Adds the children in document order: DOCTYPE and html tag, head, body with noscript
        ''' block and script, form, then the closing tags. Literal text passes through unchanged.
        ''' </summary>
        Private Sub BuildControlTree(page As licensing_dalmetro_license_aspx)
            ' Runs the page's InitializeCulture hook before any control exists.
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(Build_head())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    <noscript>" & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_noscript())
            ' The script runs on document ready and sets div_wrapper to display:block; it needs $
            ' to be defined when it runs.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </noscript>" & vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        $(function () {" & vbCrLf & "            $('#div_wrapper').css('display', 'block');" & vbCrLf & "        });" & vbCrLf & "    </script>" & vbCrLf & "    "))
            parser.AddParsedSubObject(Build_form1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        ''' <summary>
        ''' Base setup runs first, then the tree is built, then dependencies and validation are
        ''' attached; the tree must exist before the page lifecycle starts.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            ' Ties the page to its .aspx and .aspx.vb files, so a change to either one invalidates
            ' the built page.
            Me.AddWrappedFileDependencies(_fileDependencies)
            ' Turns on request validation: form, query string and cookie values are checked when
            ' first read, and input that looks unsafe raises HttpRequestValidationException.
            Me.Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Fixed for this page type. ASP.NET mixes it into view-state checks, so it must stay the
        ''' same while this markup is unchanged.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1530864931
        End Function

        ''' <summary>
        ''' Delegates straight to the base class, which runs the full page lifecycle.
        ''' </summary>
        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
