Option Strict On
Option Explicit On

Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class licensing_devmia_license_aspx
        Inherits Global.licensing_devMIA_license

        Private Const CommentedModalHeader As String =
            "                <!--" & vbCrLf &
            "                <div class=""modal-header"">" & vbCrLf &
            "                    <h5>&nbsp;</h5>" & vbCrLf &
            "                    <button type=""button"" class=""close"" data-dismiss=""modal"" arial-label=""Close"">" & vbCrLf &
            "                        <span aria-hidden=""true"">&times;</span>" & vbCrLf &
            "                    </button>" & vbCrLf &
            "                </div>" & vbCrLf &
            "                -->" & vbCrLf &
            "                "

        Private Const ModalFooterStart As String =
            vbCrLf & "                <div class=""modal-footer"">" & vbCrLf &
            "                    <button type=""button"" class=""btn btn-secondary"" data-dismiss=""modal""><i class=""fal fa-times""></i>"

        Private Const StatusRowStart As String =
            vbCrLf & "                <div class=""row align-items-center h-100"">" & vbCrLf &
            "                    <div class=""col-1""></div>" & vbCrLf &
            "                    <div class=""col-1"">"

        Private Const StatusRowMiddle As String =
            "</div>" & vbCrLf & "                    <div class=""col-10"">"

        Private Const RowEnd As String =
            "</div>" & vbCrLf & "                </div>" & vbCrLf & "            "

        Private Const TrialHintText As String = "Trial license expires in:"

        Private Shared initialized As Boolean
        Private Shared fileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/licensing/devMIA/license.aspx"
            If Not initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/licensing/devMIA/license.aspx"
                dependencies(1) = "~/licensing/devMIA/license.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            Request.ValidateInput()
        End Sub

        Public Overrides Function GetTypeHashCode() As Integer
            Return 2124291028
        End Function

        Public Overrides Sub ProcessRequest(context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

        Private Sub BuildControlTree(target As licensing_devmia_license_aspx)
            InitializeCulture()
            AddParsed(target,
                NewLiteral("<!--MELVAREX-URL-IS-VALID-->" & vbCrLf & "<!DOCTYPE html>" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf),
                BuildHead(),
                NewLiteral(vbCrLf & "<body>" & vbCrLf),
                BuildForm(),
                NewLiteral(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim contentType As New HtmlMeta()
            CType(contentType, IAttributeAccessor).SetAttribute("http-equiv", "content-type")
            contentType.Content = "text/html; charset=utf-8"
            Dim viewport As New HtmlMeta()
            viewport.Name = "viewport"
            viewport.Content = "width=device-width, initial-scale=1, shrink-to-fit=no"
            AddParsed(head, contentType, viewport, New HtmlTitle())
            Return head
        End Function

        Private Function BuildForm() As HtmlForm
            form1 = New HtmlForm()
            form1.ID = "form1"

            hid_SoftphoneSession = NewHidden("hid_SoftphoneSession")
            hid_SoftphoneApi = NewHidden("hid_SoftphoneApi")
            hid_License = NewHidden("hid_License")
            hid_customerNumber = NewHidden("hid_customerNumber")
            hid_licenseKey = NewHidden("hid_licenseKey")
            hid_licenseKeyGUID = NewHidden("hid_licenseKeyGUID")
            hid_TEMP_customerNumber = NewHidden("hid_TEMP_customerNumber")
            hid_TEMP_licenseKey = NewHidden("hid_TEMP_licenseKey")
            hid_havePotentialActivationKeysList = NewHidden("hid_havePotentialActivationKeysList")
            hid_disableSoftphoneApiStart = NewHidden("hid_disableSoftphoneApiStart")
            hid_TfrmSettingsEditor_trial_customerNumber = NewHidden("hid_TfrmSettingsEditor_trial_customerNumber")
            hid_TfrmSettingsEditor_trial_licenseKey = NewHidden("hid_TfrmSettingsEditor_trial_licenseKey")
            hid_TfrmSettingsEditor_real_customerNumber = NewHidden("hid_TfrmSettingsEditor_real_customerNumber")
            hid_TfrmSettingsEditor_real_licenseKey = NewHidden("hid_TfrmSettingsEditor_real_licenseKey")
            hid_TfrmLicenseSplash_trial_customerNumber = NewHidden("hid_TfrmLicenseSplash_trial_customerNumber")
            hid_TfrmLicenseSplash_trial_licenseKey = NewHidden("hid_TfrmLicenseSplash_trial_licenseKey")
            hid_TfrmLicenseSplash_real_customerNumber = NewHidden("hid_TfrmLicenseSplash_real_customerNumber")
            hid_TfrmLicenseSplash_real_licenseKey = NewHidden("hid_TfrmLicenseSplash_real_licenseKey")

            AddParsed(form1,
                NewLiteral(vbCrLf & "        " & vbCrLf & "    "),
                hid_SoftphoneSession,
                NewLiteral(vbCrLf & "    "),
                hid_SoftphoneApi,
                NewLiteral(vbCrLf & "    "),
                hid_License,
                NewLiteral(vbCrLf & "    "),
                hid_customerNumber,
                NewLiteral(vbCrLf & "    "),
                hid_licenseKey,
                NewLiteral(vbCrLf & "    "),
                hid_licenseKeyGUID,
                NewLiteral(vbCrLf & "    "),
                hid_TEMP_customerNumber,
                NewLiteral(vbCrLf & "    "),
                hid_TEMP_licenseKey,
                NewLiteral(vbCrLf & "    "),
                hid_havePotentialActivationKeysList,
                NewLiteral(vbCrLf & "    "),
                hid_disableSoftphoneApiStart,
                NewLiteral(vbCrLf & "    " & vbCrLf & "    "),
                hid_TfrmSettingsEditor_trial_customerNumber,
                NewLiteral(vbCrLf & "    "),
                hid_TfrmSettingsEditor_trial_licenseKey,
                NewLiteral(vbCrLf & "    "),
                hid_TfrmSettingsEditor_real_customerNumber,
                NewLiteral(vbCrLf & "    "),
                hid_TfrmSettingsEditor_real_licenseKey,
                NewLiteral(vbCrLf & "    " & vbCrLf & "    "),
                hid_TfrmLicenseSplash_trial_customerNumber,
                NewLiteral(vbCrLf & "    "),
                hid_TfrmLicenseSplash_trial_licenseKey,
                NewLiteral(vbCrLf & "    "),
                hid_TfrmLicenseSplash_real_customerNumber,
                NewLiteral(vbCrLf & "    "),
                hid_TfrmLicenseSplash_real_licenseKey,
                NewLiteral(vbCrLf & vbCrLf & "    "),
                BuildPreloader(),
                NewLiteral(vbCrLf & vbCrLf & "    "),
                BuildDeactivateDialog(),
                NewLiteral(vbCrLf & "    " & vbCrLf & "    "),
                BuildLicensesListDialog(),
                NewLiteral(vbCrLf & vbCrLf & "    "),
                BuildLicenseSplash(),
                NewLiteral(vbCrLf & "        " & vbCrLf & "    "),
                BuildSettingsEditor(),
                NewLiteral(vbCrLf & vbCrLf & vbCrLf & vbCrLf & "    "),
                BuildCheckPanel(),
                NewLiteral(vbCrLf & vbCrLf & "    " & vbCrLf))
            Return form1
        End Function

        'preloader
        Private Function BuildPreloader() As HtmlGenericControl
            git_section_preloader = NewElement("section", "git_section_preloader", "git_section_preloader w-100 h-100 fixed-top")
            preloader_text = NewElement("div", "preloader_text", "preloader_text git_common_center")
            AddParsed(git_section_preloader,
                NewLiteral(vbCrLf & "        <div class=""preloader_bg w-100 h-100""></div>" & vbCrLf &
                           "        <img class=""preloader_image git_common_center"" src=""styles/svg_801_preloader.svg"" />" & vbCrLf & "        "),
                preloader_text,
                NewLiteral(vbCrLf & "    "))
            Return git_section_preloader
        End Function

        'deactivate license dialog
        Private Function BuildDeactivateDialog() As HtmlGenericControl
            git_section_dialog_deactivate = NewElement("section", "git_section_dialog_deactivate", "modal fade")
            CType(git_section_dialog_deactivate, IAttributeAccessor).SetAttribute("role", "dialog")
            CType(git_section_dialog_deactivate, IAttributeAccessor).SetAttribute("aria-hidden", "true")

            div_dialog_deactivate_body = NewElement("div", "div_dialog_deactivate_body", "modal-body")
            lit_dialog_deactivate_cancel = NewServerLiteral("lit_dialog_deactivate_cancel")

            btn_dialog_deactivate = New HtmlButton()
            CType(btn_dialog_deactivate, IAttributeAccessor).SetAttribute("type", "button")
            CType(btn_dialog_deactivate, IAttributeAccessor).SetAttribute("class", "btn btn-primary")
            btn_dialog_deactivate.ID = "btn_dialog_deactivate"
            lit_dialog_deactivate_confirm = NewServerLiteral("lit_dialog_deactivate_confirm")
            AddParsed(btn_dialog_deactivate,
                NewLiteral("<i class=""fal fa-check""></i>"),
                lit_dialog_deactivate_confirm)

            AddParsed(git_section_dialog_deactivate,
                NewLiteral(vbCrLf & "        <div class=""modal-dialog modal-dialog-centered"" role=""document"">" & vbCrLf &
                           "            <div class=""modal-content"">" & vbCrLf & CommentedModalHeader),
                div_dialog_deactivate_body,
                NewLiteral(ModalFooterStart),
                lit_dialog_deactivate_cancel,
                NewLiteral("</button>" & vbCrLf & "                    "),
                btn_dialog_deactivate,
                NewLiteral(vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & "        </div>" & vbCrLf & "    "))
            Return git_section_dialog_deactivate
        End Function

        'show licenses list dialog
        Private Function BuildLicensesListDialog() As HtmlGenericControl
            git_section_dialog_licenses_list = NewElement("section", "git_section_dialog_licenses_list", "modal fade")
            CType(git_section_dialog_licenses_list, IAttributeAccessor).SetAttribute("role", "dialog")
            CType(git_section_dialog_licenses_list, IAttributeAccessor).SetAttribute("aria-hidden", "true")

            div_body_dialog_licenses_list = NewElement("div", "div_body_dialog_licenses_list", "modal-body")
            lit_close_licenses_list = NewServerLiteral("lit_close_licenses_list")

            AddParsed(git_section_dialog_licenses_list,
                NewLiteral(vbCrLf & "        <div class=""modal-dialog modal-dialog-centered modal-lg"" role=""document"">" & vbCrLf &
                           "            <div class=""modal-content"">" & vbCrLf & CommentedModalHeader),
                div_body_dialog_licenses_list,
                NewLiteral(ModalFooterStart),
                lit_close_licenses_list,
                NewLiteral("</button>" & vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & "        </div>" & vbCrLf & "    "))
            Return git_section_dialog_licenses_list
        End Function

        'license splash
        Private Function BuildLicenseSplash() As HtmlGenericControl
            git_TfrmLicenseSplash = NewElement("section", "git_TfrmLicenseSplash", "git_TfrmLicenseSplash container w-100 h-100")
            git_PotentialActivationKeys_wrapper = NewElement("div", "git_PotentialActivationKeys_wrapper", "git_PotentialActivationKeys_wrapper container")
            div_header_title = NewElement("div", "div_header_title", "header_text col align-self-center")
            lit_back = NewServerLiteral("lit_back")

            AddParsed(git_TfrmLicenseSplash,
                NewLiteral(vbCrLf & vbCrLf & "        "),
                BuildLicenseSplashLanding(),
                NewLiteral(vbCrLf & vbCrLf & "        "),
                git_PotentialActivationKeys_wrapper,
                NewLiteral(vbCrLf & vbCrLf & "        <div class=""git_TfrmLicenseSplash_inputs git_TfrmLicenseSplash_body"">" & vbCrLf &
                           "            <div class=""header"">" & vbCrLf &
                           "                <div class=""container h-100 position-relative"">" & vbCrLf &
                           "                    <div class=""row h-100"">" & vbCrLf & "                        "),
                div_header_title,
                NewLiteral(vbCrLf & "                    </div>" & vbCrLf &
                           "                    <div class=""git_TfrmLicenseSplash_back"">" & vbCrLf &
                           "                        <div id=""div_back"" class=""btn_back btn btn-outline""><i class=""fal fa-angle-left""></i>"),
                lit_back,
                NewLiteral("</div>" & vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            </div>" & vbCrLf & "            "),
                BuildInputs(),
                NewLiteral(vbCrLf & "        </div>" & vbCrLf & vbCrLf & vbCrLf & "        "),
                BuildLicenseSplashFooter(),
                NewLiteral(vbCrLf & vbCrLf & "    "))
            Return git_TfrmLicenseSplash
        End Function

        'landing layer
        Private Function BuildLicenseSplashLanding() As HtmlGenericControl
            git_TfrmLicenseSplash_landing = NewElement("div", "git_TfrmLicenseSplash_landing", "git_TfrmLicenseSplash_landing git_TfrmLicenseSplash_body container w-100")
            lnk_gotoActivateLicense = NewHyperLink("lnk_gotoActivateLicense")
            lnk_infoActivateLicense = NewHyperLink("lnk_infoActivateLicense")

            git_goto_license_trial_link = NewElement("div", "git_goto_license_trial_link", "main_text git_common_center w-100")
            lnk_gotoActivateTrial = NewHyperLink("lnk_gotoActivateTrial")
            AddParsed(git_goto_license_trial_link, lnk_gotoActivateTrial)

            Dim trialHint As HtmlGenericControl = BuildLicenseSplashTrialHint()
            lnk_startInDemoMode = NewHyperLink("lnk_startInDemoMode")

            AddParsed(git_TfrmLicenseSplash_landing,
                NewLiteral(vbCrLf & "            <div class=""git_goto_license_activation w-100 h-50"">" & vbCrLf &
                           "                <div class=""main_text git_common_center w-100"">"),
                lnk_gotoActivateLicense,
                NewLiteral("</div>" & vbCrLf & "                <div class=""sub_text"">"),
                lnk_infoActivateLicense,
                NewLiteral("</div>" & vbCrLf & "            </div>" & vbCrLf &
                           "            <div class=""git_goto_license_trial w-100 h-50"">" & vbCrLf & "                "),
                git_goto_license_trial_link,
                NewLiteral(vbCrLf & "                "),
                trialHint,
                NewLiteral(vbCrLf & "                <div class=""sub_text"">"),
                lnk_startInDemoMode,
                NewLiteral("</div>" & vbCrLf & "            </div>" & vbCrLf & "        "))
            Return git_TfrmLicenseSplash_landing
        End Function

        Private Function BuildLicenseSplashTrialHint() As HtmlGenericControl
            div_TfrmLicenseSplash_trial_hint = NewElement("div", "div_TfrmLicenseSplash_trial_hint", "div_TfrmLicenseSplash_trial_hint container")
            div_TfrmLicenseSplash_trial_hint_label = NewElement("div", "div_TfrmLicenseSplash_trial_hint_label", "div_TfrmLicenseSplash_trial_hint_label")
            AddParsed(div_TfrmLicenseSplash_trial_hint_label, NewLiteral(TrialHintText))
            div_TfrmLicenseSplash_trial_hint_countdown = NewElement("div", "div_TfrmLicenseSplash_trial_hint_countdown", "justify-content-center")

            AddParsed(div_TfrmLicenseSplash_trial_hint,
                NewLiteral(vbCrLf & "                    "),
                div_TfrmLicenseSplash_trial_hint_label,
                NewLiteral(vbCrLf & "                    "),
                div_TfrmLicenseSplash_trial_hint_countdown,
                NewLiteral(vbCrLf & "                "))
            Return div_TfrmLicenseSplash_trial_hint
        End Function

        'license inputs
        Private Function BuildInputs() As HtmlGenericControl
            div_inputs = NewElement("div", "div_inputs", "container")

            lbl_customerNumber = NewElement("label", "lbl_customerNumber", Nothing)
            CType(lbl_customerNumber, IAttributeAccessor).SetAttribute("for", "tbox_customerNumber")
            CType(lbl_customerNumber, IAttributeAccessor).SetAttribute("class", "git-form-label")
            tbox_customerNumber = NewTextBox("tbox_customerNumber")

            lbl_licenseKey = NewElement("label", "lbl_licenseKey", Nothing)
            CType(lbl_licenseKey, IAttributeAccessor).SetAttribute("for", "tbox_licenseKey")
            CType(lbl_licenseKey, IAttributeAccessor).SetAttribute("class", "git-form-label")
            tbox_licenseKey = NewTextBox("tbox_licenseKey")

            div_activateLicense = NewElement("div", "div_activateLicense", Nothing)
            btn_activateLicense = NewInputButton("btn_activateLicense", "btn btn-lg btn-primary w-100 btn_activateLicense")
            AddParsed(div_activateLicense, btn_activateLicense)

            div_deactivateLicense = NewElement("div", "div_deactivateLicense", Nothing)
            btn_deactivateLicense = NewInputButton("btn_deactivateLicense", "btn btn-lg btn-danger w-100 btn_deactivateLicense")
            AddParsed(div_deactivateLicense, btn_deactivateLicense)

            AddParsed(div_inputs,
                NewLiteral(vbCrLf & "                <div class=""form-group"">" & vbCrLf & "                    "),
                lbl_customerNumber,
                NewLiteral(vbCrLf & "                    "),
                tbox_customerNumber,
                NewLiteral(vbCrLf & "                </div>" & vbCrLf & "                <div class=""form-group"">" & vbCrLf & "                    "),
                lbl_licenseKey,
                NewLiteral(vbCrLf & "                    "),
                tbox_licenseKey,
                NewLiteral(vbCrLf & "                </div>" & vbCrLf & "                <div class=""git-form-submit row"">" & vbCrLf & "                    "),
                div_activateLicense,
                NewLiteral(vbCrLf & "                    "),
                div_deactivateLicense,
                NewLiteral(vbCrLf & "                </div>" & vbCrLf & "                <div style=""position:relative"">" & vbCrLf &
                           "                    <div class=""git_info_licid"">" & vbCrLf & "                        "),
                BuildLicenseIdInfo(),
                NewLiteral(vbCrLf & "                        "),
                BuildLicenseIdIcon(),
                NewLiteral(vbCrLf & "                    </div>" & vbCrLf & "                </div>" & vbCrLf & "            "))
            Return div_inputs
        End Function

        Private Function BuildLicenseIdInfo() As HtmlGenericControl
            git_info_licid_info = NewElement("div", "git_info_licid_info", "git_info_licid_info")
            git_info_licid_copy = NewElement("div", "git_info_licid_copy", "git_info_licid_copy")
            AddParsed(git_info_licid_copy, NewLiteral("<i class=""fal fa-copy fa-lg""></i>"))
            git_info_licid_value = NewElement("div", "git_info_licid_value", "git_info_licid_value")

            AddParsed(git_info_licid_info,
                NewLiteral(vbCrLf & "                            "),
                git_info_licid_copy,
                NewLiteral(vbCrLf & "                            "),
                git_info_licid_value,
                NewLiteral(vbCrLf & "                        "))
            Return git_info_licid_info
        End Function

        Private Function BuildLicenseIdIcon() As HtmlGenericControl
            git_info_licid_icon = NewElement("div", "git_info_licid_icon", "git_info_licid_icon")
            AddParsed(git_info_licid_icon,
                NewLiteral(vbCrLf & "                            <i class=""fal fa-info-circle fa-lg""></i>" & vbCrLf & "                        "))
            Return git_info_licid_icon
        End Function

        'footer
        Private Function BuildLicenseSplashFooter() As HtmlGenericControl
            git_TfrmLicenseSplash_footer = NewElement("div", "git_TfrmLicenseSplash_footer", "git_TfrmLicenseSplash_footer")
            div_TfrmLicenseSplash_footer_buy = NewElement("div", "div_TfrmLicenseSplash_footer_buy", "git_buy w-50 h-100 d-inline-block text-center")
            div_TfrmLicenseSplash_footer_terminate = NewElement("div", "div_TfrmLicenseSplash_footer_terminate", "git_terminate w-50 h-100 d-inline-block text-center")

            AddParsed(git_TfrmLicenseSplash_footer,
                NewLiteral(vbCrLf & "            "),
                div_TfrmLicenseSplash_footer_buy,
                div_TfrmLicenseSplash_footer_terminate,
                NewLiteral(vbCrLf & "        "))
            Return git_TfrmLicenseSplash_footer
        End Function

        'settings
        Private Function BuildSettingsEditor() As HtmlGenericControl
            git_TfrmSettingsEditor = NewElement("section", "git_TfrmSettingsEditor", "git_TfrmSettingsEditor h-100")
            AddParsed(git_TfrmSettingsEditor,
                NewLiteral(vbCrLf & "        "),
                BuildSettingsEditorWrapper(),
                NewLiteral(vbCrLf & "    "))
            Return git_TfrmSettingsEditor
        End Function

        Private Function BuildSettingsEditorWrapper() As HtmlGenericControl
            git_TfrmSettingsEditor_wrapper = NewElement("div", "git_TfrmSettingsEditor_wrapper", "git_TfrmSettingsEditor_wrapper h-100")
            div_inputs_wrapper = NewElement("div", "div_inputs_wrapper", "git_inputs_wrapper")

            AddParsed(git_TfrmSettingsEditor_wrapper,
                NewLiteral(vbCrLf & "            "),
                BuildLicenseStatus(),
                NewLiteral(vbCrLf & "            "),
                BuildLicenseSummary(),
                NewLiteral(vbCrLf & "            "),
                BuildLicenseInfo(),
                NewLiteral(vbCrLf & "            "),
                div_inputs_wrapper,
                NewLiteral(vbCrLf & vbCrLf & "            "),
                BuildSettingsEditorTrialHint(),
                NewLiteral(vbCrLf & "            " & vbCrLf & "            "),
                BuildPotentialActivationKeysPlaceholder(),
                NewLiteral(vbCrLf & "            " & vbCrLf & "            "),
                BuildSettingsEditorFooter(),
                NewLiteral(vbCrLf & vbCrLf &
                           "<!--" & vbCrLf &
                           "            <div>" & vbCrLf &
                           "                <button class=""g-recaptcha"" data-sitekey=""YOUR_RECAPTCHA_SITE_KEY"" data-callback='onSubmit' data-action='submit'>Submit</button>" & vbCrLf &
                           "                <input type=""text"" id=""g-recaptcha-response"" name=""g-recaptcha-response"" />" & vbCrLf &
                           "            </div>" & vbCrLf &
                           "            <script>" & vbCrLf &
                           "                /*" & vbCrLf &
                           "                grecaptcha.ready(function () {" & vbCrLf &
                           "                    console.log('grecaptcha.ready');" & vbCrLf &
                           "                    // do request for recaptcha token" & vbCrLf &
                           "                    // response is promise with passed token" & vbCrLf &
                           "                    //grecaptcha.execute('YOUR_RECAPTCHA_SITE_KEY', { action: 'validate_captcha' })" & vbCrLf &
                           "                    grecaptcha.execute('YOUR_RECAPTCHA_SITE_KEY', { action: 'submit' })" & vbCrLf &
                           "                        .then(function (token) {" & vbCrLf &
                           "                            // add token value to form" & vbCrLf &
                           "                            document.getElementById('g-recaptcha-response').value = token;" & vbCrLf &
                           "                        });" & vbCrLf &
                           "                });" & vbCrLf &
                           "                */" & vbCrLf &
                           "            </script>" & vbCrLf &
                           "-->" & vbCrLf & vbCrLf & "        "))
            Return git_TfrmSettingsEditor_wrapper
        End Function

        'status
        Private Function BuildLicenseStatus() As HtmlGenericControl
            git_license_status = NewElement("div", "git_license_status", "git_license_status container w-100")
            i_license_status = NewElement("i", "i_license_status", "fal fa-2x")
            lbl_license_status = NewLabel("lbl_license_status", Nothing)

            AddParsed(git_license_status,
                NewLiteral(StatusRowStart),
                i_license_status,
                NewLiteral(StatusRowMiddle),
                lbl_license_status,
                NewLiteral(RowEnd))
            Return git_license_status
        End Function

        'summary
        Private Function BuildLicenseSummary() As HtmlGenericControl
            git_license_summary = NewElement("div", "git_license_summary", "git_license_summary container w-100")
            lbl_summary_cnt_licenseCounter = NewLabel("lbl_summary_cnt_licenseCounter", Nothing)
            val_summary_cnt_licenseCounter = NewLabel("val_summary_cnt_licenseCounter", "summary_value blue")
            lbl_summary_cnt_registeredPhones = NewLabel("lbl_summary_cnt_registeredPhones", Nothing)
            val_summary_cnt_registeredPhones = NewLabel("val_summary_cnt_registeredPhones", "summary_value red")
            lbl_summary_cnt_available = NewLabel("lbl_summary_cnt_available", Nothing)
            val_summary_cnt_available = NewLabel("val_summary_cnt_available", "summary_value green")

            AddParsed(git_license_summary,
                NewLiteral(vbCrLf & "                <div class=""row align-items-center text-center h-100"">" & vbCrLf & "                    <div class=""col-4"">"),
                lbl_summary_cnt_licenseCounter,
                val_summary_cnt_licenseCounter,
                NewLiteral("</div>" & vbCrLf & "                    <div class=""col-4"">"),
                lbl_summary_cnt_registeredPhones,
                val_summary_cnt_registeredPhones,
                NewLiteral("</div>" & vbCrLf & "                    <div class=""col-4"">"),
                lbl_summary_cnt_available,
                val_summary_cnt_available,
                NewLiteral(RowEnd))
            Return git_license_summary
        End Function

        'info
        Private Function BuildLicenseInfo() As HtmlGenericControl
            git_license_info = NewElement("div", "git_license_info", "git_license_status container w-100")
            i_license_info = NewElement("i", "i_license_info", "fal fa-2x")
            lbl_license_info = NewLabel("lbl_license_info", Nothing)

            AddParsed(git_license_info,
                NewLiteral(StatusRowStart),
                i_license_info,
                NewLiteral(StatusRowMiddle),
                lbl_license_info,
                NewLiteral(RowEnd))
            Return git_license_info
        End Function

        'trial hint
        Private Function BuildSettingsEditorTrialHint() As HtmlGenericControl
            div_TfrmSettingsEditor_trial_hint = NewElement("div", "div_TfrmSettingsEditor_trial_hint", "div_TfrmSettingsEditor_trial_hint container text-center")
            div_TfrmSettingsEditor_trial_hint_label = NewElement("div", "div_TfrmSettingsEditor_trial_hint_label", Nothing)
            AddParsed(div_TfrmSettingsEditor_trial_hint_label, NewLiteral(TrialHintText))
            div_TfrmSettingsEditor_trial_hint_countdown = NewElement("div", "div_TfrmSettingsEditor_trial_hint_countdown", "justify-content-center")

            AddParsed(div_TfrmSettingsEditor_trial_hint,
                NewLiteral(vbCrLf & "                "),
                div_TfrmSettingsEditor_trial_hint_label,
                NewLiteral(vbCrLf & "                "),
                div_TfrmSettingsEditor_trial_hint_countdown,
                NewLiteral(vbCrLf & "            "))
            Return div_TfrmSettingsEditor_trial_hint
        End Function

        'potential license activation
        Private Function BuildPotentialActivationKeysPlaceholder() As HtmlGenericControl
            div_TfrmSettingsEditor_PotentialActivationKeys_placeholder = NewElement("div", "div_TfrmSettingsEditor_PotentialActivationKeys_placeholder", "container")
            git_PotentialActivationKeys_hint = NewElement("div", "git_PotentialActivationKeys_hint", "git_PotentialActivationKeys_hint")
            git_PotentialActivationKeys_link = NewElement("div", "git_PotentialActivationKeys_link", "git_PotentialActivationKeys_link")

            AddParsed(div_TfrmSettingsEditor_PotentialActivationKeys_placeholder,
                NewLiteral(vbCrLf & "                "),
                git_PotentialActivationKeys_hint,
                NewLiteral(vbCrLf & "                "),
                git_PotentialActivationKeys_link,
                NewLiteral(vbCrLf & "            "))
            Return div_TfrmSettingsEditor_PotentialActivationKeys_placeholder
        End Function

        Private Function BuildSettingsEditorFooter() As HtmlGenericControl
            git_TfrmSettingsEditor_footer = NewElement("div", "git_TfrmSettingsEditor_footer", "git_TfrmSettingsEditor_footer fixed-bottom")
            div_TfrmSettingsEditor_footer_buy = NewElement("div", "div_TfrmSettingsEditor_footer_buy", "git_buy h-100 text-center")

            AddParsed(git_TfrmSettingsEditor_footer,
                NewLiteral(vbCrLf & "                "),
                div_TfrmSettingsEditor_footer_buy,
                NewLiteral(vbCrLf & "            "))
            Return git_TfrmSettingsEditor_footer
        End Function

        'panel
        Private Function BuildCheckPanel() As HtmlGenericControl
            git_check = NewElement("section", "git_check", "git_check")
            div_check_wrapper = NewElement("div", "div_check_wrapper", "div_check_wrapper")
            span_check = NewElement("span", "span_check", "span_check")

            AddParsed(div_check_wrapper,
                NewLiteral(vbCrLf & "            "),
                span_check,
                NewLiteral(vbCrLf & "        "))
            AddParsed(git_check,
                NewLiteral(vbCrLf & "        "),
                div_check_wrapper,
                NewLiteral(vbCrLf & "    "))
            Return git_check
        End Function

        Private Shared Sub AddParsed(parent As Control, ParamArray children() As Object)
            Dim accessor As IParserAccessor = parent
            For Each child As Object In children
                accessor.AddParsedSubObject(child)
            Next
        End Sub

        Private Shared Function NewLiteral(text As String) As LiteralControl
            Return New LiteralControl(text)
        End Function

        Private Shared Function NewElement(tagName As String, controlId As String, cssClass As String) As HtmlGenericControl
            Dim element As New HtmlGenericControl(tagName)
            element.ID = controlId
            If cssClass IsNot Nothing Then
                CType(element, IAttributeAccessor).SetAttribute("class", cssClass)
            End If
            Return element
        End Function

        Private Shared Function NewHidden(controlId As String) As HiddenField
            Dim hidden As New HiddenField()
            hidden.ID = controlId
            Return hidden
        End Function

        Private Shared Function NewServerLiteral(controlId As String) As Literal
            Dim serverLiteral As New Literal()
            serverLiteral.ID = controlId
            Return serverLiteral
        End Function

        Private Shared Function NewInputButton(controlId As String, cssClass As String) As HtmlInputButton
            Dim button As New HtmlInputButton()
            button.ID = controlId
            CType(button, IAttributeAccessor).SetAttribute("type", "button")
            CType(button, IAttributeAccessor).SetAttribute("class", cssClass)
            Return button
        End Function

        Private Function NewHyperLink(controlId As String) As HyperLink
            Dim link As New HyperLink()
            link.ApplyStyleSheetSkin(Me)
            link.ID = controlId
            Return link
        End Function

        Private Function NewTextBox(controlId As String) As TextBox
            Dim box As New TextBox()
            box.ApplyStyleSheetSkin(Me)
            box.ID = controlId
            box.CssClass = "form-control form-control-lg"
            Return box
        End Function

        Private Function NewLabel(controlId As String, cssClass As String) As Label
            Dim lbl As New Label()
            lbl.ApplyStyleSheetSkin(Me)
            lbl.ID = controlId
            If cssClass IsNot Nothing Then
                lbl.CssClass = cssClass
            End If
            Return lbl
        End Function
    End Class
End Namespace
