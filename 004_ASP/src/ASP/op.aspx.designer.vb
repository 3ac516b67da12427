Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_calranex_v2_op_aspx
        Inherits Global.licensing_calranex_v2_op

        Private Shared __initialized As Boolean

        Private Shared __fileDependencies As Object

        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/calranex-v2/op.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/calranex-v2/op.aspx"
                dependencies(1) = "~/licensing/calranex-v2/op.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 104, 68, True})
            Return ctrl
        End Function

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlTitle
            Dim ctrl As New HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 199, 15, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("charset", "utf-8")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 220, 24, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
            ctrl.Content = "IE=11"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 250, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlMeta
            Dim ctrl As New HtmlMeta()
            ctrl.Name = "viewport"
            ctrl.Content = "width=device-width, initial-scale=1"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 309, 70, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "    <script src=""assets/jquery.js""></script>" & vbCrLf & "    <script src=""assets/bootstrap-3.4.1.js""></script>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 379, 107, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "assets/bootstrap-3.4.1.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 486, 59, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As HtmlLink
            Dim ctrl As New HtmlLink()
            ctrl.Href = "assets/styles_op.css"
            CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 551, 53, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlHead
            Dim ctrl As New HtmlHead("head")
            Dim title As HtmlTitle = Me.__BuildControl__control4()
            Dim charsetMeta, compatibleMeta, viewportMeta As HtmlMeta
            Dim scripts As LiteralControl
            Dim bootstrapLink, stylesLink As HtmlLink
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            charsetMeta = Me.__BuildControl__control5()
            parser.AddParsedSubObject(charsetMeta)
            compatibleMeta = Me.__BuildControl__control6()
            parser.AddParsedSubObject(compatibleMeta)
            viewportMeta = Me.__BuildControl__control7()
            parser.AddParsedSubObject(viewportMeta)
            scripts = Me.__BuildControl__control8()
            parser.AddParsedSubObject(scripts)
            bootstrapLink = Me.__BuildControl__control9()
            parser.AddParsedSubObject(bootstrapLink)
            stylesLink = Me.__BuildControl__control10()
            parser.AddParsedSubObject(stylesLink)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 172, 441, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 613, 14, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 659, 10, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneSession() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            Me.hid_SoftphoneSession = ctrl
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hid_SoftphoneSession"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 669, 64, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & vbCrLf &
                "        <div class=""container w-100"">  " & vbCrLf &
                "            " & vbCrLf &
                "            <div class=""logo""><img src=""assets/logo.png"" /></div>" & vbCrLf &
                vbCrLf &
                "            <div>" & vbCrLf &
                "                <div class=""info-text-01"">Bitte melden Sie sich mit Ihren VoIP-Zugangsdaten an.</div>" & vbCrLf &
                "                <div class=""info-text-02"">Diese finden Sie in Ihrem Eldatro Account unter: </div>" & vbCrLf &
                "                <div class=""info-text-03"">Administration > Ihre Telefonanlage > VoIP-Ziel > Ihr gewünschtes VoIP-Ziel.</div>" & vbCrLf &
                "            </div>" & vbCrLf &
                vbCrLf &
                vbTab & vbTab & vbTab & "<div class=""video-container"">" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "<video controls poster=""https://devitems.com/html-preview/10-styles-video-player-live-preview/demo-files/demo8/demo8.1.png"">" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & vbTab & "<source src=""https://devitems.com/html-preview/10-styles-video-player-live-preview/demo-files/demo8/demo8.1.mp4"" type=""video/mp4"">" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & vbTab & "<source src=""https://devitems.com/html-preview/10-styles-video-player-live-preview/demo-files/demo8/demo8.1.mp4"" type=""video/webm"">" & vbCrLf &
                vbTab & vbTab & vbTab & vbTab & "</video>" & vbCrLf &
                vbTab & vbTab & vbTab & "</div>" & vbCrLf &
                "      " & vbCrLf &
                "            <div>                    " & vbCrLf &
                "                <div class=""control-group mt-3 pos-rel"">" & vbCrLf &
                "                    <span class=""control-label pos-abs"" for=""tbox_username"" id=""lbl_username"">SIP-Benutzername</span>" & vbCrLf &
                "                    <input type=""text"" class=""form-control"" id=""tbox_username"" />" & vbCrLf &
                "                </div>" & vbCrLf &
                "                <div class=""div-sip-hint"">" & vbCrLf &
                "                    <span>z.B. 7770123456778 (ohne SIP-Server)</span>" & vbCrLf &
                "                </div>" & vbCrLf &
                "                <div class=""control-group mt-3 pos-rel"">" & vbCrLf &
                "                    <span class=""control-label pos-abs"" for=""tbox_password"" id=""lbl_licenseKey"">SIP-Passwort</span>" & vbCrLf &
                "                    <input type=""password"" class=""form-control"" id=""tbox_password"" />" & vbCrLf &
                "                </div>" & vbCrLf &
                "                <div class=""control-group mt-3 text-right"">" & vbCrLf &
                "                    <button type=""button"" class=""btn btn-link btn-back"" id=""btn_wizard_back"">Zurück</button>" & vbCrLf &
                "                    <button type=""button"" class=""btn btn-success btn-w-160"" id=""btn_submit"">Anmelden</button>" & vbCrLf &
                "                </div>" & vbCrLf &
                "            </div>" & vbCrLf &
                vbCrLf &
                "        </div>  " & vbCrLf &
                "        " & vbCrLf &
                "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 733, 2078, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim ctrl As New HtmlForm()
            Me.form1 = ctrl
            ctrl.ID = "form1"
            Dim leadingLiteral As LiteralControl = Me.__BuildControl__control12()
            Dim sessionField As HtmlInputHidden
            Dim content As LiteralControl
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(leadingLiteral)
            sessionField = Me.__BuildControlhid_SoftphoneSession()
            parser.AddParsedSubObject(sessionField)
            content = Me.__BuildControl__control13()
            parser.AddParsedSubObject(content)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 627, 2191, False})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim ctrl As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2818, 20, True})
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As licensing_calranex_v2_op_aspx)
            Me.InitializeCulture()
            Dim header As LiteralControl = Me.__BuildControl__control2()
            Dim head As HtmlHead
            Dim bodyStart As LiteralControl
            Dim form As HtmlForm
            Dim footer As LiteralControl
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(header)
            head = Me.__BuildControl__control3()
            parser.AddParsedSubObject(head)
            bodyStart = Me.__BuildControl__control11()
            parser.AddParsedSubObject(bodyStart)
            form = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            footer = Me.__BuildControl__control14()
            parser.AddParsedSubObject(footer)
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1549252736
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
