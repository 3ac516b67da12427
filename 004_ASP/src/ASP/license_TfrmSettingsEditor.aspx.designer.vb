Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<Global.System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class licensing_calranex_v2_license_tfrmsettingseditor_aspx
    Inherits Global.licensing_calranex_v2_license_TfrmSettingsEditor

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    <DebuggerNonUserCode>
    Public Sub New()
        AppRelativeVirtualPath = "~/licensing/calranex-v2/license_TfrmSettingsEditor.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/licensing/calranex-v2/license_TfrmSettingsEditor.aspx"
            dependencies(1) = "~/licensing/calranex-v2/license_TfrmSettingsEditor.aspx.vb"
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        Server.ScriptTimeout = 30000000
    End Sub

    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    Private Sub __PageInspector_SetTraceData(parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    <DebuggerNonUserCode>
    Private Function __BuildControl__control2() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 152, 68, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control4() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 247, 15, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control5() As HtmlMeta
        Dim ctrl As New HtmlMeta()
        CType(ctrl, IAttributeAccessor).SetAttribute("charset", "utf-8")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 268, 24, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control6() As HtmlMeta
        Dim ctrl As New HtmlMeta()
        CType(ctrl, IAttributeAccessor).SetAttribute("http-equiv", "X-UA-Compatible")
        ctrl.Content = "IE=11"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 298, 53, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control7() As HtmlMeta
        Dim ctrl As New HtmlMeta()
        ctrl.Name = "viewport"
        ctrl.Content = "width=device-width, initial-scale=1"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 357, 70, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control3() As HtmlHead
        Dim ctrl As New HtmlHead("head")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control4())
        parser.AddParsedSubObject(__BuildControl__control5())
        parser.AddParsedSubObject(__BuildControl__control6())
        parser.AddParsedSubObject(__BuildControl__control7())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 220, 216, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control8() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 436, 14, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control9() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 482, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_SoftphoneSession() As HiddenField
        Dim ctrl As New HiddenField()
        hid_SoftphoneSession = ctrl
        ctrl.ID = "hid_SoftphoneSession"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 492, 60, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control10() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 552, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_License() As HiddenField
        Dim ctrl As New HiddenField()
        hid_License = ctrl
        ctrl.ID = "hid_License"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 562, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control11() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 613, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_SoftphoneApi() As HiddenField
        Dim ctrl As New HiddenField()
        hid_SoftphoneApi = ctrl
        ctrl.ID = "hid_SoftphoneApi"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 623, 56, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control12() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 679, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_disableSoftphoneApiStart() As HiddenField
        Dim ctrl As New HiddenField()
        hid_disableSoftphoneApiStart = ctrl
        ctrl.ID = "hid_disableSoftphoneApiStart"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 689, 68, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control13() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        " & vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 757, 20, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_real_customerNumber() As HiddenField
        Dim ctrl As New HiddenField()
        hid_real_customerNumber = ctrl
        ctrl.ID = "hid_real_customerNumber"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 777, 63, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control14() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 840, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_real_licenseKey() As HiddenField
        Dim ctrl As New HiddenField()
        hid_real_licenseKey = ctrl
        ctrl.ID = "hid_real_licenseKey"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 850, 59, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control15() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 909, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_trial_customerNumber() As HiddenField
        Dim ctrl As New HiddenField()
        hid_trial_customerNumber = ctrl
        ctrl.ID = "hid_trial_customerNumber"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 919, 64, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control16() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 983, 10, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlhid_trial_licenseKey() As HiddenField
        Dim ctrl As New HiddenField()
        hid_trial_licenseKey = ctrl
        ctrl.ID = "hid_trial_licenseKey"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 993, 60, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control17() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "        <div class=""container w-100 TfrmSettingsEditor"">" & vbCrLf & vbCrLf & "            <section class=""row footer"">" & vbCrLf & "                <div class=""col-xs-6"">" & vbCrLf & "                    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1053, 166, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtn_webLink() As HtmlButton
        Dim ctrl As New HtmlButton()
        btn_webLink = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-success btn-w-180")
        ctrl.ID = "btn_webLink"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1219, 97, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control18() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                <div class=""col-xs-6"">" & vbCrLf & "                </div>" & vbCrLf & "            </section>" & vbCrLf & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1316, 128, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control19() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1544, 157, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_dialog_body() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_dialog_body = ctrl
        ctrl.ID = "div_dialog_body"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-body")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1701, 66, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control20() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1767, 26, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control21() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                            <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1857, 127, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllit_dialog_deactivate_cancel() As Literal
        Dim ctrl As New Literal()
        lit_dialog_deactivate_cancel = ctrl
        ctrl.ID = "lit_dialog_deactivate_cancel"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1984, 64, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control22() As LiteralControl
        Dim ctrl As New LiteralControl("</button>" & vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2048, 39, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control23() As LiteralControl
        Dim ctrl As New LiteralControl("<i class=""fal fa-check""></i>")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2175, 28, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllit_dialog_deactivate_confirm() As Literal
        Dim ctrl As New Literal()
        lit_dialog_deactivate_confirm = ctrl
        ctrl.ID = "lit_dialog_deactivate_confirm"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2203, 65, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtn_dialog_deactivate() As HtmlButton
        Dim ctrl As New HtmlButton()
        btn_dialog_deactivate = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-primary")
        ctrl.ID = "btn_dialog_deactivate"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control23())
        parser.AddParsedSubObject(__BuildControllit_dialog_deactivate_confirm())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2087, 190, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control24() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2277, 26, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_dialog_footer() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_dialog_footer = ctrl
        ctrl.ID = "div_dialog_footer"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-footer")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control21())
        parser.AddParsedSubObject(__BuildControllit_dialog_deactivate_cancel())
        parser.AddParsedSubObject(__BuildControl__control22())
        parser.AddParsedSubObject(__BuildControlbtn_dialog_deactivate())
        parser.AddParsedSubObject(__BuildControl__control24())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1793, 516, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control25() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2309, 66, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlgit_section_dialog() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("section")
        git_section_dialog = ctrl
        ctrl.ID = "git_section_dialog"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
        CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control19())
        parser.AddParsedSubObject(__BuildControldiv_dialog_body())
        parser.AddParsedSubObject(__BuildControl__control20())
        parser.AddParsedSubObject(__BuildControldiv_dialog_footer())
        parser.AddParsedSubObject(__BuildControl__control25())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1444, 941, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control26() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "            " & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2385, 28, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control27() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        <div class=""modal-body text-center"">" & vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2514, 223, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_loading_body() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_loading_body = ctrl
        ctrl.ID = "div_loading_body"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2737, 57, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control28() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2794, 30, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlimg_loading_image() As WebControls.Image
        Dim ctrl As New WebControls.Image()
        img_loading_image = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "img_loading_image"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2867, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_loading_image() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_loading_image = ctrl
        ctrl.ID = "div_loading_image"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControlimg_loading_image())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2824, 100, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control29() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2924, 98, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlgit_section_loading() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("section")
        git_section_loading = ctrl
        ctrl.ID = "git_section_loading"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
        CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control27())
        parser.AddParsedSubObject(__BuildControldiv_loading_body())
        parser.AddParsedSubObject(__BuildControl__control28())
        parser.AddParsedSubObject(__BuildControldiv_loading_image())
        parser.AddParsedSubObject(__BuildControl__control29())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2413, 619, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control30() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3032, 16, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control31() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        <div class=""modal-body row"">" & vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3149, 215, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_message_icon() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_message_icon = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-2")
        ctrl.ID = "div_message_icon"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3364, 65, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control32() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3429, 30, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_message_body() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_message_body = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "col-xs-10")
        ctrl.ID = "div_message_body"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3459, 66, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control33() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3525, 58, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control34() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                            <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3656, 127, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllit_error_close() As Literal
        Dim ctrl As New Literal()
        lit_error_close = ctrl
        ctrl.ID = "lit_error_close"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3783, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control35() As LiteralControl
        Dim ctrl As New LiteralControl("</button>" & vbCrLf & "                        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3834, 35, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_section_message_footer() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_section_message_footer = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-footer")
        ctrl.ID = "div_section_message_footer"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control34())
        parser.AddParsedSubObject(__BuildControllit_error_close())
        parser.AddParsedSubObject(__BuildControl__control35())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3583, 292, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control36() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3875, 66, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlgit_section_message() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("section")
        git_section_message = ctrl
        ctrl.ID = "git_section_message"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal fade")
        CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control31())
        parser.AddParsedSubObject(__BuildControldiv_message_icon())
        parser.AddParsedSubObject(__BuildControl__control32())
        parser.AddParsedSubObject(__BuildControldiv_message_body())
        parser.AddParsedSubObject(__BuildControl__control33())
        parser.AddParsedSubObject(__BuildControldiv_section_message_footer())
        parser.AddParsedSubObject(__BuildControl__control36())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3048, 903, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control37() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "            " & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3951, 30, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control38() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""col-xs-1 text-right"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4060, 51, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlimg_license_state() As WebControls.Image
        Dim ctrl As New WebControls.Image()
        img_license_state = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "img_license_state"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4111, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control39() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-11"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4162, 47, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlval_license_state() As Label
        Dim ctrl As New Label()
        val_license_state = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_license_state"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4209, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control40() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4260, 20, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_license_state() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_license_state = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "row lh-48 div_license_state")
        ctrl.ID = "div_license_state"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control38())
        parser.AddParsedSubObject(__BuildControlimg_license_state())
        parser.AddParsedSubObject(__BuildControl__control39())
        parser.AddParsedSubObject(__BuildControlval_license_state())
        parser.AddParsedSubObject(__BuildControl__control40())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3981, 305, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control41() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4286, 14, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control42() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""col-xs-1 text-right"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4377, 51, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlimg_license_info() As WebControls.Image
        Dim ctrl As New WebControls.Image()
        img_license_info = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "img_license_info"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4428, 50, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control43() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-11"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4478, 47, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlval_license_info() As Label
        Dim ctrl As New Label()
        val_license_info = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_license_info"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4525, 50, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control44() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4575, 20, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_license_info() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_license_info = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "row lh-48 div_license_info")
        ctrl.ID = "div_license_info"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control42())
        parser.AddParsedSubObject(__BuildControlimg_license_info())
        parser.AddParsedSubObject(__BuildControl__control43())
        parser.AddParsedSubObject(__BuildControlval_license_info())
        parser.AddParsedSubObject(__BuildControl__control44())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4300, 301, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control45() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4601, 14, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control46() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""col-xs-3 pr-0"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4698, 45, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllbl_summary_cnt_licenseCounter() As Label
        Dim ctrl As New Label()
        lbl_summary_cnt_licenseCounter = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_summary_cnt_licenseCounter"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4743, 64, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control47() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-1 pl-4 value blue"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4807, 62, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlval_summary_cnt_licenseCounter() As Label
        Dim ctrl As New Label()
        val_summary_cnt_licenseCounter = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_summary_cnt_licenseCounter"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4869, 64, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control48() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-3 pr-0 pl-0"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4933, 56, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllbl_summary_cnt_registeredPhones() As Label
        Dim ctrl As New Label()
        lbl_summary_cnt_registeredPhones = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_summary_cnt_registeredPhones"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4989, 66, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control49() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-1 pl-4 value red"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5055, 61, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlval_summary_cnt_registeredPhones() As Label
        Dim ctrl As New Label()
        val_summary_cnt_registeredPhones = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_summary_cnt_registeredPhones"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5116, 66, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control50() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-3 pr-0 pl-0"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5182, 56, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllbl_summary_cnt_available() As Label
        Dim ctrl As New Label()
        lbl_summary_cnt_available = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_summary_cnt_available"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5238, 59, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control51() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-1 pl-4 value green"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5297, 63, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlval_summary_cnt_available() As Label
        Dim ctrl As New Label()
        val_summary_cnt_available = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_summary_cnt_available"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5360, 59, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control52() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5419, 20, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_license_summary() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_license_summary = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "row lh-48 div_license_summary")
        ctrl.ID = "div_license_summary"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control46())
        parser.AddParsedSubObject(__BuildControllbl_summary_cnt_licenseCounter())
        parser.AddParsedSubObject(__BuildControl__control47())
        parser.AddParsedSubObject(__BuildControlval_summary_cnt_licenseCounter())
        parser.AddParsedSubObject(__BuildControl__control48())
        parser.AddParsedSubObject(__BuildControllbl_summary_cnt_registeredPhones())
        parser.AddParsedSubObject(__BuildControl__control49())
        parser.AddParsedSubObject(__BuildControlval_summary_cnt_registeredPhones())
        parser.AddParsedSubObject(__BuildControl__control50())
        parser.AddParsedSubObject(__BuildControllbl_summary_cnt_available())
        parser.AddParsedSubObject(__BuildControl__control51())
        parser.AddParsedSubObject(__BuildControlval_summary_cnt_available())
        parser.AddParsedSubObject(__BuildControl__control52())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4615, 830, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control53() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5445, 14, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control54() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""col-xs-5"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5538, 40, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlval_trial_info() As Label
        Dim ctrl As New Label()
        val_trial_info = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "val_trial_info"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5578, 48, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control55() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                <div class=""col-xs-7 text-right"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5626, 57, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_trial_countdown() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_trial_countdown = ctrl
        ctrl.ID = "div_trial_countdown"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5683, 51, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control56() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5734, 20, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_license_trial() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_license_trial = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "row lh-48 div_license_trial")
        ctrl.ID = "div_license_trial"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control54())
        parser.AddParsedSubObject(__BuildControlval_trial_info())
        parser.AddParsedSubObject(__BuildControl__control55())
        parser.AddParsedSubObject(__BuildControldiv_trial_countdown())
        parser.AddParsedSubObject(__BuildControl__control56())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5459, 301, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control57() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "            " & vbCrLf & "            <div>                    " & vbCrLf & "                <div class=""control-group mt-3 pos-rel"">" & vbCrLf & "                    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5760, 133, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllbl_customerNumber() As Label
        Dim ctrl As New Label()
        lbl_customerNumber = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.CssClass = "control-label pos-abs"
        CType(ctrl, IAttributeAccessor).SetAttribute("for", "tbox_customerNumber")
        ctrl.ID = "lbl_customerNumber"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5893, 121, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control58() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6014, 22, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltbox_customerNumber() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        tbox_customerNumber = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "form-control")
        ctrl.ID = "tbox_customerNumber"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6036, 82, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control59() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                <div class=""control-group mt-3 pos-rel"">" & vbCrLf & "                    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6118, 104, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllbl_licenseKey() As Label
        Dim ctrl As New Label()
        lbl_licenseKey = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.CssClass = "control-label pos-abs"
        CType(ctrl, IAttributeAccessor).SetAttribute("for", "tbox_licenseKey")
        ctrl.ID = "lbl_licenseKey"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6222, 113, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control60() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6335, 22, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControltbox_licenseKey() As HtmlInputText
        Dim ctrl As New HtmlInputText()
        tbox_licenseKey = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "form-control")
        ctrl.ID = "tbox_licenseKey"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6357, 78, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control61() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                <div class=""control-group mt-2"">" & vbCrLf & "                    <div class=""row"">" & vbCrLf & "                        <div class=""col-xs-6"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6435, 161, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtn_activateSoftware() As HtmlButton
        Dim ctrl As New HtmlButton()
        btn_activateSoftware = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-secondary btn-w-180")
        ctrl.ID = "btn_activateSoftware"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6596, 108, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control62() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                        <div class=""col-xs-6 text-right"">" & vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6704, 95, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtn_deactivateSoftware() As HtmlButton
        Dim ctrl As New HtmlButton()
        btn_deactivateSoftware = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-danger btn-w-180")
        ctrl.ID = "btn_deactivateSoftware"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6799, 107, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control63() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6906, 30, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlbtn_dropLITE() As HtmlButton
        Dim ctrl As New HtmlButton()
        btn_dropLITE = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "btn btn-danger btn-w-180")
        ctrl.ID = "btn_dropLITE"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6936, 97, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control64() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                        </div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7033, 120, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control65() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""row"">" & vbCrLf & "                    <div class=""col-xs-12"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7251, 80, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllbl_info_available_keys() As Label
        Dim ctrl As New Label()
        lbl_info_available_keys = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lbl_info_available_keys"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7331, 57, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control66() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                </div>" & vbCrLf & "                <div class=""row"">" & vbCrLf & "                    <div class=""col-xs-12"">")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7388, 110, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControllnk_info_available_keys() As HyperLink
        Dim ctrl As New HyperLink()
        lnk_info_available_keys = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "lnk_info_available_keys"
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7498, 61, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control67() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7559, 44, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlsection_info_available_keys() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("section")
        section_info_available_keys = ctrl
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "section_info_available_keys mt-2")
        ctrl.ID = "section_info_available_keys"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control65())
        parser.AddParsedSubObject(__BuildControllbl_info_available_keys())
        parser.AddParsedSubObject(__BuildControl__control66())
        parser.AddParsedSubObject(__BuildControllnk_info_available_keys())
        parser.AddParsedSubObject(__BuildControl__control67())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7153, 460, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control68() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "            " & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7613, 28, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control69() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf & "                    <div class=""modal-content"">" & vbCrLf & "                        ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7788, 157, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControldiv_body_dialog_licenses_list() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        div_body_dialog_licenses_list = ctrl
        ctrl.ID = "div_body_dialog_licenses_list"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "modal-body")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7945, 80, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control70() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8025, 66, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlgit_section_dialog_licenses_list() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("section")
        git_section_dialog_licenses_list = ctrl
        ctrl.ID = "git_section_dialog_licenses_list"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "git_section_dialog_licenses_list modal fade")
        CType(ctrl, IAttributeAccessor).SetAttribute("role", "dialog")
        CType(ctrl, IAttributeAccessor).SetAttribute("aria-hidden", "true")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control69())
        parser.AddParsedSubObject(__BuildControldiv_body_dialog_licenses_list())
        parser.AddParsedSubObject(__BuildControl__control70())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7641, 460, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control71() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "        </div>" & vbCrLf & "    ")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8101, 24, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControlform1() As HtmlForm
        Dim ctrl As New HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control9())
        parser.AddParsedSubObject(__BuildControlhid_SoftphoneSession())
        parser.AddParsedSubObject(__BuildControl__control10())
        parser.AddParsedSubObject(__BuildControlhid_License())
        parser.AddParsedSubObject(__BuildControl__control11())
        parser.AddParsedSubObject(__BuildControlhid_SoftphoneApi())
        parser.AddParsedSubObject(__BuildControl__control12())
        parser.AddParsedSubObject(__BuildControlhid_disableSoftphoneApiStart())
        parser.AddParsedSubObject(__BuildControl__control13())
        parser.AddParsedSubObject(__BuildControlhid_real_customerNumber())
        parser.AddParsedSubObject(__BuildControl__control14())
        parser.AddParsedSubObject(__BuildControlhid_real_licenseKey())
        parser.AddParsedSubObject(__BuildControl__control15())
        parser.AddParsedSubObject(__BuildControlhid_trial_customerNumber())
        parser.AddParsedSubObject(__BuildControl__control16())
        parser.AddParsedSubObject(__BuildControlhid_trial_licenseKey())
        parser.AddParsedSubObject(__BuildControl__control17())
        parser.AddParsedSubObject(__BuildControlbtn_webLink())
        parser.AddParsedSubObject(__BuildControl__control18())
        parser.AddParsedSubObject(__BuildControlgit_section_dialog())
        parser.AddParsedSubObject(__BuildControl__control26())
        parser.AddParsedSubObject(__BuildControlgit_section_loading())
        parser.AddParsedSubObject(__BuildControl__control30())
        parser.AddParsedSubObject(__BuildControlgit_section_message())
        parser.AddParsedSubObject(__BuildControl__control37())
        parser.AddParsedSubObject(__BuildControldiv_license_state())
        parser.AddParsedSubObject(__BuildControl__control41())
        parser.AddParsedSubObject(__BuildControldiv_license_info())
        parser.AddParsedSubObject(__BuildControl__control45())
        parser.AddParsedSubObject(__BuildControldiv_license_summary())
        parser.AddParsedSubObject(__BuildControl__control53())
        parser.AddParsedSubObject(__BuildControldiv_license_trial())
        parser.AddParsedSubObject(__BuildControl__control57())
        parser.AddParsedSubObject(__BuildControllbl_customerNumber())
        parser.AddParsedSubObject(__BuildControl__control58())
        parser.AddParsedSubObject(__BuildControltbox_customerNumber())
        parser.AddParsedSubObject(__BuildControl__control59())
        parser.AddParsedSubObject(__BuildControllbl_licenseKey())
        parser.AddParsedSubObject(__BuildControl__control60())
        parser.AddParsedSubObject(__BuildControltbox_licenseKey())
        parser.AddParsedSubObject(__BuildControl__control61())
        parser.AddParsedSubObject(__BuildControlbtn_activateSoftware())
        parser.AddParsedSubObject(__BuildControl__control62())
        parser.AddParsedSubObject(__BuildControlbtn_deactivateSoftware())
        parser.AddParsedSubObject(__BuildControl__control63())
        parser.AddParsedSubObject(__BuildControlbtn_dropLITE())
        parser.AddParsedSubObject(__BuildControl__control64())
        parser.AddParsedSubObject(__BuildControlsection_info_available_keys())
        parser.AddParsedSubObject(__BuildControl__control68())
        parser.AddParsedSubObject(__BuildControlgit_section_dialog_licenses_list())
        parser.AddParsedSubObject(__BuildControl__control71())
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 450, 7682, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control72() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>")
        __PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8132, 18, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As licensing_calranex_v2_license_tfrmsettingseditor_aspx)
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(__BuildControl__control2())
        parser.AddParsedSubObject(__BuildControl__control3())
        parser.AddParsedSubObject(__BuildControl__control8())
        parser.AddParsedSubObject(__BuildControlform1())
        parser.AddParsedSubObject(__BuildControl__control72())
    End Sub

    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
        Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -878638416
    End Function

    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
