Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_default_license_aspx
        Inherits Global.licensing_default_license

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/default/license.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/default/license.aspx"
                dependencies(1) = "~/licensing/default/license.aspx.vb"
                fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function Build_head() As HtmlHead
            Dim element As New HtmlHead("head")
            Dim parser As IParserAccessor = element
            Dim meta As New HtmlMeta()
            DirectCast(meta, IAttributeAccessor).SetAttribute("http-equiv", "content-type")
            meta.Content = "text/html; charset=utf-8"
            parser.AddParsedSubObject(meta)
            parser.AddParsedSubObject(New HtmlTitle())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <style>" & vbCrLf & "        " & vbCrLf & "    </style>" & vbCrLf))
            Return element
        End Function

        Private Function Build_div_noscript() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_noscript = element
            element.ID = "div_noscript"
            DirectCast(element, IAttributeAccessor).SetAttribute("style", "text-align:center; padding:80px 0px; line-height:36px")
            Return element
        End Function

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

        Private Function Build_hid_License() As HiddenField
            Dim element As New HiddenField()
            hid_License = element
            element.ID = "hid_License"
            Return element
        End Function

        Private Function Build_hid_customerNumber() As HiddenField
            Dim element As New HiddenField()
            hid_customerNumber = element
            element.ID = "hid_customerNumber"
            Return element
        End Function

        Private Function Build_hid_licenseKey() As HiddenField
            Dim element As New HiddenField()
            hid_licenseKey = element
            element.ID = "hid_licenseKey"
            Return element
        End Function

        Private Function Build_hid_stillValidTrial_customerNumber() As HiddenField
            Dim element As New HiddenField()
            hid_stillValidTrial_customerNumber = element
            element.ID = "hid_stillValidTrial_customerNumber"
            Return element
        End Function

        Private Function Build_hid_stillValidTrial_licenseKey() As HiddenField
            Dim element As New HiddenField()
            hid_stillValidTrial_licenseKey = element
            element.ID = "hid_stillValidTrial_licenseKey"
            Return element
        End Function

        Private Function Build_hid_disableSoftphoneApiStart() As HiddenField
            Dim element As New HiddenField()
            hid_disableSoftphoneApiStart = element
            element.ID = "hid_disableSoftphoneApiStart"
            Return element
        End Function

        Private Function Build_div_overlay() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_overlay = element
            element.ID = "div_overlay"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "overlay")
            Return element
        End Function

        Private Function Build_div_dialog_confirm_text() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_dialog_confirm_text = element
            element.ID = "div_dialog_confirm_text"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "confirm_text")
            Return element
        End Function

        Private Function Build_span_dialog_confirm_button_ok() As HtmlGenericControl
            Dim element As New HtmlGenericControl("span")
            span_dialog_confirm_button_ok = element
            element.ID = "span_dialog_confirm_button_ok"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "confirm_button_ok")
            Return element
        End Function

        Private Function Build_span_dialog_confirm_button_cancel() As HtmlGenericControl
            Dim element As New HtmlGenericControl("span")
            span_dialog_confirm_button_cancel = element
            element.ID = "span_dialog_confirm_button_cancel"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "confirm_button_cancel")
            Return element
        End Function

        Private Function Build_div_dialog() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_dialog = element
            element.ID = "div_dialog"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "dialog")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            <div class=""dialog_box"">" & vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_dialog_confirm_text())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <div class=""confirm_buttons"">" & vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_span_dialog_confirm_button_ok())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_span_dialog_confirm_button_cancel())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & "        "))
            Return element
        End Function

        Private Function Build_div_loading() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_loading = element
            element.ID = "div_loading"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_loading")
            Return element
        End Function

        Private Function Build_div_loading_wrapper() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_loading_wrapper = element
            element.ID = "div_loading_wrapper"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_loading_wrapper")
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

        Private Function Build_div_check_wrapper() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_check_wrapper = element
            element.ID = "div_check_wrapper"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_check_wrapper")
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

        Private Function Build_div_footer_buy() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_footer_buy = element
            element.ID = "div_footer_buy"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_footer_buy")
            Return element
        End Function

        Private Function Build_div_footer() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_footer = element
            element.ID = "div_footer"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_footer")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_footer_terminate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_footer_buy())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return element
        End Function

        Private Function Build_div_have_license_text() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_have_license_text = element
            element.ID = "div_have_license_text"
            Return element
        End Function

        Private Function Build_a_have_license_info() As HyperLink
            Dim element As New HyperLink()
            a_have_license_info = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "a_have_license_info"
            Return element
        End Function

        Private Function Build_td_start_have_license() As HtmlTableCell
            Dim element As New HtmlTableCell("td")
            td_start_have_license = element
            element.ID = "td_start_have_license"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "td_start_have_license")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
            parser.AddParsedSubObject(Build_div_have_license_text())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <div class=""div_have_license_info"">" & vbCrLf & "                                "))
            parser.AddParsedSubObject(Build_a_have_license_info())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            </div>" & vbCrLf & "                        "))
            Return element
        End Function

        Private Function Build_td_start_have_no_license() As HtmlTableCell
            Dim element As New HtmlTableCell("td")
            td_start_have_no_license = element
            element.ID = "td_start_have_no_license"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "td_start_have_no_license")
            Return element
        End Function

        Private Function Build_div_page_start() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_start = element
            element.ID = "div_page_start"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_page_start")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <table>" & vbCrLf & "                    <tr>" & vbCrLf & "                        "))
            parser.AddParsedSubObject(Build_td_start_have_license())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>"))
            parser.AddParsedSubObject(Build_td_start_have_no_license())
            parser.AddParsedSubObject(New LiteralControl("</tr>" & vbCrLf & "                </table>" & vbCrLf & "            "))
            Return element
        End Function

        Private Function Build_div_phone_starts() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_phone_starts = element
            element.ID = "div_phone_starts"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_phone_starts")
            Return element
        End Function

        Private Function Build_div_page_license_trial_new_info() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_new_info = element
            element.ID = "div_page_license_trial_new_info"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_info")
            Return element
        End Function

        Private Function Build_div_page_license_trial_new_start() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_new_start = element
            element.ID = "div_page_license_trial_new_start"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_start")
            Return element
        End Function

        Private Function Build_div_page_license_trial_new_go_demo() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_new_go_demo = element
            element.ID = "div_page_license_trial_new_go_demo"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_go_demo")
            Return element
        End Function

        Private Function Build_div_page_license_trial_new() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_new = element
            element.ID = "div_page_license_trial_new"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_page_license_trial_new")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_new_info())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_new_start())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_new_go_demo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return element
        End Function

        Private Function Build_div_page_license_trial_not_expired_info() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_not_expired_info = element
            element.ID = "div_page_license_trial_not_expired_info"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_info")
            Return element
        End Function

        Private Function Build_div_page_license_trial_not_expired_start() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_not_expired_start = element
            element.ID = "div_page_license_trial_not_expired_start"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_start")
            Return element
        End Function

        Private Function Build_div_page_license_trial_not_expired_go_demo() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_not_expired_go_demo = element
            element.ID = "div_page_license_trial_not_expired_go_demo"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_go_demo")
            Return element
        End Function

        Private Function Build_div_page_license_trial_not_expired() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_not_expired = element
            element.ID = "div_page_license_trial_not_expired"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_page_license_trial_not_expired")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_not_expired_info())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_not_expired_start())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_not_expired_go_demo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return element
        End Function

        Private Function Build_div_page_license_trial_expired_info() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_expired_info = element
            element.ID = "div_page_license_trial_expired_info"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_info")
            Return element
        End Function

        Private Function Build_div_page_license_trial_expired_go_license_form() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_expired_go_license_form = element
            element.ID = "div_page_license_trial_expired_go_license_form"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_go_license_form")
            Return element
        End Function

        Private Function Build_div_page_license_trial_expired_go_demo() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_expired_go_demo = element
            element.ID = "div_page_license_trial_expired_go_demo"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_go_demo")
            Return element
        End Function

        Private Function Build_div_page_license_trial_expired() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial_expired = element
            element.ID = "div_page_license_trial_expired"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_page_license_trial_expired")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_expired_info())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_expired_go_license_form())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_trial_expired_go_demo())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return element
        End Function

        Private Function Build_div_page_license_trial() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_trial = element
            element.ID = "div_page_license_trial"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_page_license_trial")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_page_license_trial_new())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_page_license_trial_not_expired())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_page_license_trial_expired())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return element
        End Function

        Private Function Build_div_page_license_form_back_button() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_back_button = element
            element.ID = "div_page_license_form_back_button"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "back_button")
            Return element
        End Function

        Private Function Build_div_page_license_form_header() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_header = element
            element.ID = "div_page_license_form_header"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "header")
            Return element
        End Function

        Private Function Build_div_page_license_form_text() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_text = element
            element.ID = "div_page_license_form_text"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "text")
            Return element
        End Function

        Private Function Build_div_page_license_form_TfrmLicenseSplash() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_TfrmLicenseSplash = element
            element.ID = "div_page_license_form_TfrmLicenseSplash"
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_back_button())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_header())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_text())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            Return element
        End Function

        Private Function Build_div_page_license_form_summary_status() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_summary_status = element
            element.ID = "div_page_license_form_summary_status"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "summary_status clearfix")
            Return element
        End Function

        Private Function Build_lbl_summary_cnt_licenseCounter() As Label
            Dim element As New Label()
            lbl_summary_cnt_licenseCounter = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "lbl_summary_cnt_licenseCounter"
            Return element
        End Function

        Private Function Build_val_summary_cnt_licenseCounter() As Label
            Dim element As New Label()
            val_summary_cnt_licenseCounter = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "val_summary_cnt_licenseCounter"
            element.CssClass = "summary_value blue"
            Return element
        End Function

        Private Function Build_lbl_summary_cnt_registeredPhones() As Label
            Dim element As New Label()
            lbl_summary_cnt_registeredPhones = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "lbl_summary_cnt_registeredPhones"
            Return element
        End Function

        Private Function Build_val_summary_cnt_registeredPhones() As Label
            Dim element As New Label()
            val_summary_cnt_registeredPhones = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "val_summary_cnt_registeredPhones"
            element.CssClass = "summary_value red"
            Return element
        End Function

        Private Function Build_lbl_summary_cnt_available() As Label
            Dim element As New Label()
            lbl_summary_cnt_available = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "lbl_summary_cnt_available"
            Return element
        End Function

        Private Function Build_val_summary_cnt_available() As Label
            Dim element As New Label()
            val_summary_cnt_available = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "val_summary_cnt_available"
            element.CssClass = "summary_value green"
            Return element
        End Function

        Private Function Build_div_page_license_form_summary() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_summary = element
            element.ID = "div_page_license_form_summary"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "summary clearfix")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        <div class=""summary_item"">"))
            parser.AddParsedSubObject(Build_lbl_summary_cnt_licenseCounter())
            parser.AddParsedSubObject(Build_val_summary_cnt_licenseCounter())
            parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & "                        <div class=""summary_item"">"))
            parser.AddParsedSubObject(Build_lbl_summary_cnt_registeredPhones())
            parser.AddParsedSubObject(Build_val_summary_cnt_registeredPhones())
            parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & "                        <div class=""summary_item"">"))
            parser.AddParsedSubObject(Build_lbl_summary_cnt_available())
            parser.AddParsedSubObject(Build_val_summary_cnt_available())
            parser.AddParsedSubObject(New LiteralControl("</div>" & vbCrLf & "                    "))
            Return element
        End Function

        Private Function Build_div_page_license_form_summary_info() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_summary_info = element
            element.ID = "div_page_license_form_summary_info"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "summary_info clearfix")
            Return element
        End Function

        Private Function Build_div_page_license_form_legend() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_legend = element
            element.ID = "div_page_license_form_legend"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "legend clearfix")
            Return element
        End Function

        Private Function Build_div_page_license_form_deactivate() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_deactivate = element
            element.ID = "div_page_license_form_deactivate"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_deactivate")
            Return element
        End Function

        Private Function Build_div_page_license_form_TfrmSettingsEditor() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_TfrmSettingsEditor = element
            element.ID = "div_page_license_form_TfrmSettingsEditor"
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_summary_status())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_summary())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_summary_info())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_div_page_license_form_legend())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    <div class=""div_deactivate_wrapper"">" & vbCrLf & "                        "))
            parser.AddParsedSubObject(Build_div_page_license_form_deactivate())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                    </div>" & vbCrLf & "                "))
            Return element
        End Function

        Private Function Build_lbl_customerNumber() As Label
            Dim element As New Label()
            lbl_customerNumber = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "lbl_customerNumber"
            Return element
        End Function

        Private Function Build_tbox_customerNumber() As TextBox
            Dim element As New TextBox()
            tbox_customerNumber = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "tbox_customerNumber"
            Return element
        End Function

        Private Function Build_lbl_licenseKey() As Label
            Dim element As New Label()
            lbl_licenseKey = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "lbl_licenseKey"
            Return element
        End Function

        Private Function Build_tbox_licenseKey() As TextBox
            Dim element As New TextBox()
            tbox_licenseKey = element
            element.ApplyStyleSheetSkin(Me)
            element.ID = "tbox_licenseKey"
            Return element
        End Function

        Private Function Build_div_page_license_form_activate() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form_activate = element
            element.ID = "div_page_license_form_activate"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_button div_activate")
            Return element
        End Function

        Private Function Build_td_placetel_cunr_hint() As HtmlTableCell
            Dim element As New HtmlTableCell("td")
            td_eldatro_cunr_hint = element
            element.ID = "td_eldatro_cunr_hint"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "td_placetel_cunr_hint")
            element.ColSpan = 2
            Return element
        End Function

        Private Function Build_tr_placetel_cunr_hint() As HtmlTableRow
            Dim element As New HtmlTableRow()
            tr_eldatro_cunr_hint = element
            element.ID = "tr_eldatro_cunr_hint"
            element.Cells.Add(Build_td_placetel_cunr_hint())
            Return element
        End Function

        Private Function Build_div_page_license_form() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_page_license_form = element
            element.ID = "div_page_license_form"
            DirectCast(element, IAttributeAccessor).SetAttribute("class", "div_page_license_form")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_page_license_form_TfrmLicenseSplash())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
            parser.AddParsedSubObject(Build_div_page_license_form_TfrmSettingsEditor())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <table class=""inputs"">" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td>"))
            parser.AddParsedSubObject(Build_lbl_customerNumber())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                        <td>"))
            parser.AddParsedSubObject(Build_tbox_customerNumber())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td>"))
            parser.AddParsedSubObject(Build_lbl_licenseKey())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                        <td>"))
            parser.AddParsedSubObject(Build_tbox_licenseKey())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    <tr>" & vbCrLf & "                        <td></td>" & vbCrLf & "                        <td>"))
            parser.AddParsedSubObject(Build_div_page_license_form_activate())
            parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    "))
            parser.AddParsedSubObject(Build_tr_placetel_cunr_hint())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </table>" & vbCrLf & "            "))
            Return element
        End Function

        Private Function Build_div_wrapper() As HtmlGenericControl
            Dim element As New HtmlGenericControl("div")
            div_wrapper = element
            element.ID = "div_wrapper"
            DirectCast(element, IAttributeAccessor).SetAttribute("style", "display:none; height:100%;")
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            " & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_loading_wrapper())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_check_wrapper())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_footer())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_page_start())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_phone_starts())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_page_license_trial())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "            "))
            parser.AddParsedSubObject(Build_div_page_license_form())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return element
        End Function

        Private Function Build_form1() As HtmlForm
            Dim element As New HtmlForm()
            form1 = element
            element.ID = "form1"
            Dim parser As IParserAccessor = element
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_SoftphoneSession())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_SoftphoneApi())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_License())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_customerNumber())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_licenseKey())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_stillValidTrial_customerNumber())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_stillValidTrial_licenseKey())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            parser.AddParsedSubObject(Build_hid_disableSoftphoneApiStart())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                       " & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_overlay())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_dialog())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_wrapper())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return element
        End Function

        Private Sub BuildControlTree(page As licensing_default_license_aspx)
            InitializeCulture()
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(Build_head())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    <noscript>" & vbCrLf & "        "))
            parser.AddParsedSubObject(Build_div_noscript())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </noscript>" & vbCrLf & "    <script type=""text/javascript"">" & vbCrLf & "        $(function () {" & vbCrLf & "            $('#div_wrapper').css({ 'display': 'block' });" & vbCrLf & "        });" & vbCrLf & "    </script>" & vbCrLf & "    " & vbCrLf & "    "))
            parser.AddParsedSubObject(Build_form1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            Me.AddWrappedFileDependencies(fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return -869524654
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
