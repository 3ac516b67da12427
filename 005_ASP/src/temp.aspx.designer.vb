Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Partial Public Class licensing_classic_temp

    '''<summary>
    '''Control hid_SoftphoneSession.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''Control span_footer_buy.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_footer_buy As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control div_footer_buy.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_buy As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control span_footer_terminate.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_footer_terminate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control div_footer_terminate.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_terminate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''Control form1.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Gets a strongly-typed instance of the profile.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''Gets a strongly-typed instance of the application instance.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

End Class

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_classic_temp_aspx
        Inherits Global.licensing_classic_temp

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/classic/temp.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/classic/temp.aspx"
                dependencies(1) = "~/licensing/classic/temp.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function BuildDocumentStart() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTitle() As HtmlTitle
            Return New HtmlTitle()
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildStyle() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "    <style>" & vbCrLf &
                "        * { padding: 0; margin: 0; border: none; outline: none; }" & vbCrLf &
                "        html, body, form { height:100%; }" & vbCrLf &
                "        body, table { font-family: segoe, tahoma, arial; font-size: 13px; }" & vbCrLf &
                "        .table_wrapper { width:100%; height:100%; background:yellow; }" & vbCrLf &
                "        .td_wrapper_sections { background:green; border:solid 1px gray; }" & vbCrLf &
                "        .td_wrapper_footer { height:48px; min-height:48px; max-height:48px; background:pink; border:solid 1px gray; }" & vbCrLf &
                "        .section1, .section2 { height:50%; display:block; }" & vbCrLf &
                "    </style>" & vbCrLf)
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = BuildTitle()
            Dim style As LiteralControl
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            style = BuildStyle()
            parser.AddParsedSubObject(style)
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBodyStart() As LiteralControl
            Return New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFormStart() As LiteralControl
            Return New LiteralControl(vbCrLf & "        ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlhid_SoftphoneSession() As HiddenField
            Dim field As New HiddenField()
            hid_SoftphoneSession = field
            field.ID = "hid_SoftphoneSession"
            Return field
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTableStart() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & vbCrLf &
                "        <table class=""table_wrapper"">" & vbCrLf &
                "            <tr>" & vbCrLf &
                "                <td class=""td_wrapper_sections"">" & vbCrLf &
                "                    <section class=""section1"">" & vbCrLf &
                "section1" & vbCrLf &
                "                    </section>" & vbCrLf &
                "                    <section class=""section2"">" & vbCrLf &
                "section2" & vbCrLf &
                "                    </section>" & vbCrLf &
                "                </td>" & vbCrLf &
                "            </tr>" & vbCrLf &
                "            <tr>" & vbCrLf &
                "                <td class=""td_wrapper_footer"">" & vbCrLf &
                "                    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBuyIcon() As LiteralControl
            Return New LiteralControl("<i class=""fal fa-shopping-cart""></i>")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildBuyText() As LiteralControl
            Return New LiteralControl("Buy now!")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlspan_footer_buy() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            span_footer_buy = span
            span.ID = "span_footer_buy"
            Dim text As LiteralControl = BuildBuyText()
            Dim parser As IParserAccessor = span
            parser.AddParsedSubObject(text)
            Return span
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControldiv_footer_buy() As HtmlGenericControl
            Dim div As New HtmlGenericControl("span")
            div_footer_buy = div
            div.ID = "div_footer_buy"
            CType(div, IAttributeAccessor).SetAttribute("class", "div_footer_buy")
            Dim icon As LiteralControl = BuildBuyIcon()
            Dim span As HtmlGenericControl
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(icon)
            span = BuildControlspan_footer_buy()
            parser.AddParsedSubObject(span)
            Return div
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildFooterSeparator() As LiteralControl
            Return New LiteralControl(vbCrLf & "                    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTerminateIcon() As LiteralControl
            Return New LiteralControl("<i class=""fal fa-times""></i>")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTerminateText() As LiteralControl
            Return New LiteralControl("Terminate")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlspan_footer_terminate() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            span_footer_terminate = span
            span.ID = "span_footer_terminate"
            Dim text As LiteralControl = BuildTerminateText()
            Dim parser As IParserAccessor = span
            parser.AddParsedSubObject(text)
            Return span
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControldiv_footer_terminate() As HtmlGenericControl
            Dim div As New HtmlGenericControl("span")
            div_footer_terminate = div
            div.ID = "div_footer_terminate"
            CType(div, IAttributeAccessor).SetAttribute("class", "div_footer_terminate")
            Dim icon As LiteralControl = BuildTerminateIcon()
            Dim span As HtmlGenericControl
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(icon)
            span = BuildControlspan_footer_terminate()
            parser.AddParsedSubObject(span)
            Return div
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildTableEnd() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "                </td>" & vbCrLf &
                "            </tr>" & vbCrLf &
                "        </table>" & vbCrLf &
                "        " & vbCrLf & vbCrLf & vbCrLf &
                "    ")
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim formStart As LiteralControl = BuildFormStart()
            Dim hidden As HiddenField
            Dim tableStart As LiteralControl
            Dim buy As HtmlGenericControl
            Dim separator As LiteralControl
            Dim terminate As HtmlGenericControl
            Dim tableEnd As LiteralControl
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(formStart)
            hidden = BuildControlhid_SoftphoneSession()
            parser.AddParsedSubObject(hidden)
            tableStart = BuildTableStart()
            parser.AddParsedSubObject(tableStart)
            buy = BuildControldiv_footer_buy()
            parser.AddParsedSubObject(buy)
            separator = BuildFooterSeparator()
            parser.AddParsedSubObject(separator)
            terminate = BuildControldiv_footer_terminate()
            parser.AddParsedSubObject(terminate)
            tableEnd = BuildTableEnd()
            parser.AddParsedSubObject(tableEnd)
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function BuildDocumentEnd() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "    " & vbCrLf &
                "    <script type=""text/javascript"">" & vbCrLf &
                "        $(function () {" & vbCrLf &
                "            $('#div_footer_terminate').click(function () { alert('reload'); window.location.reload(); });" & vbCrLf &
                "        });" & vbCrLf &
                "    </script>" & vbCrLf & vbCrLf &
                "        " & vbCrLf & vbCrLf &
                "</body>" & vbCrLf &
                "</html>" & vbCrLf)
        End Function

        <DebuggerNonUserCode()>
        Private Sub BuildControlTree(ByVal ctrl As licensing_classic_temp_aspx)
            InitializeCulture()
            Dim documentStart As LiteralControl = BuildDocumentStart()
            Dim head As HtmlHead
            Dim bodyStart As LiteralControl
            Dim form As HtmlForm
            Dim documentEnd As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(documentStart)
            head = BuildHead()
            parser.AddParsedSubObject(head)
            bodyStart = BuildBodyStart()
            parser.AddParsedSubObject(bodyStart)
            form = BuildControlform1()
            parser.AddParsedSubObject(form)
            documentEnd = BuildDocumentEnd()
            parser.AddParsedSubObject(documentEnd)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -2020030493
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class
End Namespace
