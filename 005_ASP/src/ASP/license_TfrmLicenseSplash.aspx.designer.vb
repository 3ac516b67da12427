Option Strict On
Option Explicit On

Imports System.Reflection
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_classic_license_tfrmlicensesplash_aspx
        Inherits Global.licensing_classic_license_TfrmLicenseSplash

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/licensing/classic/license_TfrmLicenseSplash.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/classic/license_TfrmLicenseSplash.aspx"
                dependencies(1) = "~/licensing/classic/license_TfrmLicenseSplash.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As MethodInfo
            Dim helperType As Type = Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            End If
            Return Nothing
        End Function

        Private Sub __PageInspector_SetTraceData(ByVal parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 149, 68, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlTitle
            Dim title As New HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {title, Nothing, 244, 15, False})
            Return title
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(Me.__BuildControl__control4())
            Me.__PageInspector_SetTraceData(New Object() {head, Nothing, 217, 59, False})
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 276, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 322, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneSession() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_SoftphoneSession = hidden
            hidden.ID = "hid_SoftphoneSession"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 332, 60, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 392, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_SoftphoneApi() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_SoftphoneApi = hidden
            hidden.ID = "hid_SoftphoneApi"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 402, 56, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 458, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_License() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_License = hidden
            hidden.ID = "hid_License"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 468, 51, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 519, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_customerNumber() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_customerNumber = hidden
            hidden.ID = "hid_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 529, 58, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 587, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_licenseKey() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_licenseKey = hidden
            hidden.ID = "hid_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 597, 54, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 651, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_stillValidTrial_customerNumber() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_stillValidTrial_customerNumber = hidden
            hidden.ID = "hid_stillValidTrial_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 661, 74, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 735, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_stillValidTrial_licenseKey() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_stillValidTrial_licenseKey = hidden
            hidden.ID = "hid_stillValidTrial_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 745, 70, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 815, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_disableSoftphoneApiStart() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_disableSoftphoneApiStart = hidden
            hidden.ID = "hid_disableSoftphoneApiStart"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 825, 68, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 893, 12, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_REAL_customerNumber() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_REAL_customerNumber = hidden
            hidden.ID = "hid_REAL_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 905, 63, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 968, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_REAL_licenseKey() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_REAL_licenseKey = hidden
            hidden.ID = "hid_REAL_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 978, 59, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1037, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_TRIAL_customerNumber() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_TRIAL_customerNumber = hidden
            hidden.ID = "hid_TRIAL_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 1047, 64, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1111, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhid_TRIAL_licenseKey() As HiddenField
            Dim hidden As New HiddenField()
            Me.hid_TRIAL_licenseKey = hidden
            hidden.ID = "hid_TRIAL_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {hidden, Nothing, 1121, 60, False})
            Return hidden
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "        <div class=""div_wrapper"">" & vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1181, 53, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1295, 18, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                    <div class=""main_text git_common_bigger_text"">")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1390, 68, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnk_gotoActivateLicense() As HyperLink
            Dim link As New HyperLink()
            Me.lnk_gotoActivateLicense = link
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnk_gotoActivateLicense"
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 1458, 61, False})
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                    <div class=""sub_text"">")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1519, 50, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnk_infoActivateLicense() As HyperLink
            Dim link As New HyperLink()
            Me.lnk_infoActivateLicense = link
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnk_infoActivateLicense"
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 1569, 61, False})
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1630, 24, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_goto_real_license() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_goto_real_license = container
            container.ID = "div_goto_real_license"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_goto_real_license")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control20())
            parser.AddParsedSubObject(Me.__BuildControllnk_gotoActivateLicense())
            parser.AddParsedSubObject(Me.__BuildControl__control21())
            parser.AddParsedSubObject(Me.__BuildControllnk_infoActivateLicense())
            parser.AddParsedSubObject(Me.__BuildControl__control22())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 1313, 347, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1660, 18, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                    <div>" & vbCrLf & "                        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1757, 53, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnk_gotoActivateTrial() As HyperLink
            Dim link As New HyperLink()
            Me.lnk_gotoActivateTrial = link
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnk_gotoActivateTrial"
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 1904, 59, False})
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_goto_license_trial_link() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.git_goto_license_trial_link = container
            container.ID = "git_goto_license_trial_link"
            CType(container, IAttributeAccessor).SetAttribute("class", "main_text git_common_bigger_text")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControllnk_gotoActivateTrial())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 1810, 159, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                    <div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 1969, 69, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2101, 15, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As LiteralControl
            Dim literal As New LiteralControl("Trial license expires in:")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2191, 25, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_hint_label() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_trial_hint_label = container
            container.ID = "div_trial_hint_label"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_trial_hint_label")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control27())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 2116, 106, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2222, 15, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_hint_countdown() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_trial_hint_countdown = container
            container.ID = "div_trial_hint_countdown"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_trial_hint_countdown")
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 2237, 89, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & vbTab & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2326, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_hint() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_trial_hint = container
            container.ID = "div_trial_hint"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_trial_hint")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control26())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_hint_label())
            parser.AddParsedSubObject(Me.__BuildControl__control28())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_hint_countdown())
            parser.AddParsedSubObject(Me.__BuildControl__control29())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 2038, 308, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbTab & vbTab & vbTab & "        </div>" & vbCrLf & vbTab & vbTab & vbTab & "        <div>" & vbCrLf & vbTab & vbTab & vbTab & vbTab & "        <div class=""sub_text"">")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2346, 73, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllnk_startInDemoMode() As HyperLink
            Dim link As New HyperLink()
            Me.lnk_startInDemoMode = link
            link.ApplyStyleSheetSkin(Me)
            link.ID = "lnk_startInDemoMode"
            Me.__PageInspector_SetTraceData(New Object() {link, Nothing, 2419, 57, False})
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control31() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & vbTab & vbTab & vbTab & "        </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2476, 43, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_goto_trial_license() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_goto_trial_license = container
            container.ID = "div_goto_trial_license"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_goto_trial_license")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control24())
            parser.AddParsedSubObject(Me.__BuildControlgit_goto_license_trial_link())
            parser.AddParsedSubObject(Me.__BuildControl__control25())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_hint())
            parser.AddParsedSubObject(Me.__BuildControl__control30())
            parser.AddParsedSubObject(Me.__BuildControllnk_startInDemoMode())
            parser.AddParsedSubObject(Me.__BuildControl__control31())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 1678, 847, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control32() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2525, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_landing() As HtmlGenericControl
            Dim section As New HtmlGenericControl("section")
            Me.git_landing = section
            section.ID = "git_landing"
            CType(section, IAttributeAccessor).SetAttribute("class", "git_landing")
            Dim parser As IParserAccessor = section
            parser.AddParsedSubObject(Me.__BuildControl__control19())
            parser.AddParsedSubObject(Me.__BuildControldiv_goto_real_license())
            parser.AddParsedSubObject(Me.__BuildControl__control23())
            parser.AddParsedSubObject(Me.__BuildControldiv_goto_trial_license())
            parser.AddParsedSubObject(Me.__BuildControl__control32())
            Me.__PageInspector_SetTraceData(New Object() {section, Nothing, 1234, 1315, False})
            Return section
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control33() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2549, 16, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_PotentialActivationKeys_wrapper() As HtmlGenericControl
            Dim section As New HtmlGenericControl("section")
            Me.git_PotentialActivationKeys_wrapper = section
            section.ID = "git_PotentialActivationKeys_wrapper"
            CType(section, IAttributeAccessor).SetAttribute("class", "git_PotentialActivationKeys_wrapper")
            Me.__PageInspector_SetTraceData(New Object() {section, Nothing, 2565, 119, False})
            Return section
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control34() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2684, 16, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control35() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                <div class=""header"">" & vbCrLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2789, 60, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_real_license_header_text() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_real_license_header_text = container
            container.ID = "div_real_license_header_text"
            CType(container, IAttributeAccessor).SetAttribute("class", "header_text")
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 2849, 80, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control36() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        " & vbTab & vbTab & vbTab)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 2929, 13, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control37() As LiteralControl
            Dim literal As New LiteralControl("<i class=""fal fa-xs fa-chevron-left""></i>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3016, 41, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlspan_real_license_header_back() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            Me.span_real_license_header_back = span
            span.ID = "span_real_license_header_back"
            Me.__PageInspector_SetTraceData(New Object() {span, Nothing, 3057, 63, False})
            Return span
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_real_license_header_back() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_real_license_header_back = container
            container.ID = "div_real_license_header_back"
            CType(container, IAttributeAccessor).SetAttribute("class", "header_back")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control37())
            parser.AddParsedSubObject(Me.__BuildControlspan_real_license_header_back())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 2942, 184, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control38() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3126, 42, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_real_license_main_text() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_real_license_main_text = container
            container.ID = "div_real_license_main_text"
            CType(container, IAttributeAccessor).SetAttribute("class", "main_text")
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 3168, 76, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control39() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                <div class=""inputs"">" & vbCrLf & "                    <div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3244, 96, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_customerNumber() As Label
            Dim lbl As New Label()
            Me.lbl_customerNumber = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lbl_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {lbl, Nothing, 3340, 52, False})
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control40() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3392, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_customerNumber() As TextBox
            Dim tbox As New TextBox()
            Me.tbox_customerNumber = tbox
            tbox.ApplyStyleSheetSkin(Me)
            tbox.ID = "tbox_customerNumber"
            Me.__PageInspector_SetTraceData(New Object() {tbox, Nothing, 3429, 55, False})
            Return tbox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control41() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3484, 92, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControllbl_licenseKey() As Label
            Dim lbl As New Label()
            Me.lbl_licenseKey = lbl
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = "lbl_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {lbl, Nothing, 3576, 48, False})
            Return lbl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control42() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3624, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControltbox_licenseKey() As TextBox
            Dim tbox As New TextBox()
            Me.tbox_licenseKey = tbox
            tbox.ApplyStyleSheetSkin(Me)
            tbox.ID = "tbox_licenseKey"
            Me.__PageInspector_SetTraceData(New Object() {tbox, Nothing, 3661, 51, False})
            Return tbox
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control43() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                    </div>" & vbCrLf & "                    <div>" & vbCrLf & "                        <div></div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3712, 129, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_activateLicense() As Button
            Dim btn As New Button()
            Me.btn_activateLicense = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_activateLicense"
            Me.__PageInspector_SetTraceData(New Object() {btn, Nothing, 3841, 54, False})
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control44() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3895, 72, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_real_license() As HtmlGenericControl
            Dim section As New HtmlGenericControl("section")
            Me.git_real_license = section
            section.ID = "git_real_license"
            CType(section, IAttributeAccessor).SetAttribute("class", "git_real_license git_common_hidden")
            Dim parser As IParserAccessor = section
            parser.AddParsedSubObject(Me.__BuildControl__control35())
            parser.AddParsedSubObject(Me.__BuildControldiv_real_license_header_text())
            parser.AddParsedSubObject(Me.__BuildControl__control36())
            parser.AddParsedSubObject(Me.__BuildControldiv_real_license_header_back())
            parser.AddParsedSubObject(Me.__BuildControl__control38())
            parser.AddParsedSubObject(Me.__BuildControldiv_real_license_main_text())
            parser.AddParsedSubObject(Me.__BuildControl__control39())
            parser.AddParsedSubObject(Me.__BuildControllbl_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control40())
            parser.AddParsedSubObject(Me.__BuildControltbox_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control41())
            parser.AddParsedSubObject(Me.__BuildControllbl_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control42())
            parser.AddParsedSubObject(Me.__BuildControltbox_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control43())
            parser.AddParsedSubObject(Me.__BuildControlbtn_activateLicense())
            parser.AddParsedSubObject(Me.__BuildControl__control44())
            Me.__PageInspector_SetTraceData(New Object() {section, Nothing, 2700, 1277, False})
            Return section
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control45() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 3977, 16, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control46() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                <div class=""header"">" & vbCrLf & "                    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4084, 60, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_license_header_text() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_trial_license_header_text = container
            container.ID = "div_trial_license_header_text"
            CType(container, IAttributeAccessor).SetAttribute("class", "header_text")
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 4144, 81, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control47() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        " & vbTab & vbTab & vbTab)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4225, 13, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control48() As LiteralControl
            Dim literal As New LiteralControl("<i class=""fal fa-xs fa-chevron-left""></i>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4313, 41, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlspan_trial_license_header_back() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            Me.span_trial_license_header_back = span
            span.ID = "span_trial_license_header_back"
            Me.__PageInspector_SetTraceData(New Object() {span, Nothing, 4354, 64, False})
            Return span
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_trial_license_header_back() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_trial_license_header_back = container
            container.ID = "div_trial_license_header_back"
            CType(container, IAttributeAccessor).SetAttribute("class", "header_back")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control48())
            parser.AddParsedSubObject(Me.__BuildControlspan_trial_license_header_back())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 4238, 186, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control49() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "                <div class=""inputs"">" & vbCrLf & "                    <div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4424, 120, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_startTrial() As Button
            Dim btn As New Button()
            Me.btn_startTrial = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_startTrial"
            Me.__PageInspector_SetTraceData(New Object() {btn, Nothing, 4544, 49, False})
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control50() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4593, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_startDemo() As Button
            Dim btn As New Button()
            Me.btn_startDemo = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_startDemo"
            btn.CssClass = "btn_demo"
            Me.__PageInspector_SetTraceData(New Object() {btn, Nothing, 4630, 68, False})
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control51() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                        <div>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4698, 37, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlbtn_startLite() As Button
            Dim btn As New Button()
            Me.btn_startLite = btn
            btn.ApplyStyleSheetSkin(Me)
            btn.ID = "btn_startLite"
            btn.CssClass = "btn_demo"
            Me.__PageInspector_SetTraceData(New Object() {btn, Nothing, 4735, 68, False})
            Return btn
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control52() As LiteralControl
            Dim literal As New LiteralControl("</div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4803, 72, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlgit_trial_license() As HtmlGenericControl
            Dim section As New HtmlGenericControl("section")
            Me.git_trial_license = section
            section.ID = "git_trial_license"
            CType(section, IAttributeAccessor).SetAttribute("class", "git_trial_license git_common_hidden")
            Dim parser As IParserAccessor = section
            parser.AddParsedSubObject(Me.__BuildControl__control46())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_license_header_text())
            parser.AddParsedSubObject(Me.__BuildControl__control47())
            parser.AddParsedSubObject(Me.__BuildControldiv_trial_license_header_back())
            parser.AddParsedSubObject(Me.__BuildControl__control49())
            parser.AddParsedSubObject(Me.__BuildControlbtn_startTrial())
            parser.AddParsedSubObject(Me.__BuildControl__control50())
            parser.AddParsedSubObject(Me.__BuildControlbtn_startDemo())
            parser.AddParsedSubObject(Me.__BuildControl__control51())
            parser.AddParsedSubObject(Me.__BuildControlbtn_startLite())
            parser.AddParsedSubObject(Me.__BuildControl__control52())
            Me.__PageInspector_SetTraceData(New Object() {section, Nothing, 3993, 892, False})
            Return section
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control53() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "        </div>" & vbCrLf & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4885, 30, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control54() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 4970, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control55() As LiteralControl
            Dim literal As New LiteralControl("<i class=""fal fa-shopping-cart""></i>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5047, 36, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlspan_footer_buy() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            Me.span_footer_buy = span
            span.ID = "span_footer_buy"
            Me.__PageInspector_SetTraceData(New Object() {span, Nothing, 5083, 49, False})
            Return span
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_footer_buy() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_footer_buy = container
            container.ID = "div_footer_buy"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_footer_buy")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control55())
            parser.AddParsedSubObject(Me.__BuildControlspan_footer_buy())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 4984, 154, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control56() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5138, 14, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control57() As LiteralControl
            Dim literal As New LiteralControl("<i class=""fal fa-times""></i>")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5227, 28, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlspan_footer_terminate() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            Me.span_footer_terminate = span
            span.ID = "span_footer_terminate"
            Me.__PageInspector_SetTraceData(New Object() {span, Nothing, 5255, 55, False})
            Return span
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_footer_terminate() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_footer_terminate = container
            container.ID = "div_footer_terminate"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_footer_terminate")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control57())
            parser.AddParsedSubObject(Me.__BuildControlspan_footer_terminate())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 5152, 164, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control58() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5316, 10, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControldiv_footer() As HtmlGenericControl
            Dim container As New HtmlGenericControl("div")
            Me.div_footer = container
            container.ID = "div_footer"
            CType(container, IAttributeAccessor).SetAttribute("class", "div_footer")
            Dim parser As IParserAccessor = container
            parser.AddParsedSubObject(Me.__BuildControl__control54())
            parser.AddParsedSubObject(Me.__BuildControldiv_footer_buy())
            parser.AddParsedSubObject(Me.__BuildControl__control56())
            parser.AddParsedSubObject(Me.__BuildControldiv_footer_terminate())
            parser.AddParsedSubObject(Me.__BuildControl__control58())
            Me.__PageInspector_SetTraceData(New Object() {container, Nothing, 4915, 417, False})
            Return container
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control59() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5332, 8, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            Me.form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(Me.__BuildControl__control6())
            parser.AddParsedSubObject(Me.__BuildControlhid_SoftphoneSession())
            parser.AddParsedSubObject(Me.__BuildControl__control7())
            parser.AddParsedSubObject(Me.__BuildControlhid_SoftphoneApi())
            parser.AddParsedSubObject(Me.__BuildControl__control8())
            parser.AddParsedSubObject(Me.__BuildControlhid_License())
            parser.AddParsedSubObject(Me.__BuildControl__control9())
            parser.AddParsedSubObject(Me.__BuildControlhid_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control10())
            parser.AddParsedSubObject(Me.__BuildControlhid_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control11())
            parser.AddParsedSubObject(Me.__BuildControlhid_stillValidTrial_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control12())
            parser.AddParsedSubObject(Me.__BuildControlhid_stillValidTrial_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control13())
            parser.AddParsedSubObject(Me.__BuildControlhid_disableSoftphoneApiStart())
            parser.AddParsedSubObject(Me.__BuildControl__control14())
            parser.AddParsedSubObject(Me.__BuildControlhid_REAL_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control15())
            parser.AddParsedSubObject(Me.__BuildControlhid_REAL_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control16())
            parser.AddParsedSubObject(Me.__BuildControlhid_TRIAL_customerNumber())
            parser.AddParsedSubObject(Me.__BuildControl__control17())
            parser.AddParsedSubObject(Me.__BuildControlhid_TRIAL_licenseKey())
            parser.AddParsedSubObject(Me.__BuildControl__control18())
            parser.AddParsedSubObject(Me.__BuildControlgit_landing())
            parser.AddParsedSubObject(Me.__BuildControl__control33())
            parser.AddParsedSubObject(Me.__BuildControlgit_PotentialActivationKeys_wrapper())
            parser.AddParsedSubObject(Me.__BuildControl__control34())
            parser.AddParsedSubObject(Me.__BuildControlgit_real_license())
            parser.AddParsedSubObject(Me.__BuildControl__control45())
            parser.AddParsedSubObject(Me.__BuildControlgit_trial_license())
            parser.AddParsedSubObject(Me.__BuildControl__control53())
            parser.AddParsedSubObject(Me.__BuildControldiv_footer())
            parser.AddParsedSubObject(Me.__BuildControl__control59())
            Me.__PageInspector_SetTraceData(New Object() {form, Nothing, 290, 5057, False})
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control60() As LiteralControl
            Dim literal As New LiteralControl(vbCrLf & vbCrLf & "    <script type=""text/javascript"">" & vbCrLf &
                "        onClick___gotoRealLicense = function () { $('#git_landing').hide(); $('#git_real_license').show(); }" & vbCrLf &
                "        onClick___gotoTrialLicense = function () { $('#git_landing').hide(); $('#git_trial_license').show(); }" & vbCrLf &
                "        onClick___header_back = function () {" & vbCrLf &
                "            if ($('#git_PotentialActivationKeys_wrapper').length === 0) {" & vbCrLf &
                "                $('#git_landing').show(); $('#git_real_license').hide(); $('#git_trial_license').hide();" & vbCrLf &
                "            } else {" & vbCrLf &
                "                $('#git_PotentialActivationKeys_wrapper').show(); $('#git_real_license').hide();" & vbCrLf &
                "            }" & vbCrLf &
                "        }" & vbCrLf &
                "        onClick___footer_buy = function () { alert('onClick___footer_buy'); }" & vbCrLf &
                "        onClick___footer_terminate = function () { /*alert('onClick___footer_terminate');*/ window.location.reload(); }" & vbCrLf &
                "        onClick___activateLicense = function () { alert('onClick___activateLicense'); }" & vbCrLf &
                "        onClick___btn_addNewLicense = function () { $('#git_PotentialActivationKeys_wrapper').toggle(); $('#git_real_license').toggle(); }" & vbCrLf &
                "        onClick___btn_activatePotentialLicense = function (guid) { alert('onClick___btn_activatePotentialLicense: ' + guid); }" & vbCrLf &
                "        $(function () {" & vbCrLf &
                "            $('#lnk_gotoActivateLicense').click(function (e) { e.preventDefault(); onClick___gotoRealLicense(); });" & vbCrLf &
                "            $('#lnk_gotoActivateTrial').click(function (e) { e.preventDefault(); onClick___gotoTrialLicense(); });" & vbCrLf &
                "            $('#div_real_license_header_back').click(function (e) { onClick___header_back() });" & vbCrLf &
                "            $('#div_trial_license_header_back').click(function (e) { onClick___header_back() });" & vbCrLf &
                "            $('#div_footer_buy').click(function (e) { onClick___footer_buy(); });" & vbCrLf &
                "            $('#div_footer_terminate').click(function (e) { onClick___footer_terminate(); });" & vbCrLf &
                "            $('#btn_activateLicense').click(function (e) { e.preventDefault(); onClick___activateLicense(); });" & vbCrLf &
                "            $('#git_PotentialActivationKeys_wrapper .btn_addNewLicense').click(function (e) { e.preventDefault(); onClick___btn_addNewLicense(); });" & vbCrLf &
                "            $('#git_PotentialActivationKeys_wrapper .btn_activatePotentialLicense').click(function (e) { e.preventDefault(); onClick___btn_activatePotentialLicense($(this).attr('data-license-key-guid')); });" & vbCrLf &
                "        });" & vbCrLf &
                "    </script>" & vbCrLf & vbCrLf & vbCrLf &
                "</body>" & vbCrLf &
                "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {literal, Nothing, 5347, 2347, True})
            Return literal
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As licensing_classic_license_tfrmlicensesplash_aspx)
            Me.InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.__BuildControl__control2())
            parser.AddParsedSubObject(Me.__BuildControl__control3())
            parser.AddParsedSubObject(Me.__BuildControl__control5())
            parser.AddParsedSubObject(Me.__BuildControlform1())
            parser.AddParsedSubObject(Me.__BuildControl__control60())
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
            Return 1219131776
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
