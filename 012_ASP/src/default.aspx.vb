' Renders the license page for a phone or softphone client. Page_Init first sends special schemes
' and brands to other license pages, then reads the request, loads localized texts and validates
' the query. LoadLicense looks up the license key for the request's LicID and classifies it as
' demo, lite, new, running or expired trial, or full license. It calls ShowDivs to toggle panels
' and SetSoftphoneAPI_Demo to put demo license data into hidden fields. LoadJS runs last and emits
' the client script whose click handlers call the .ashx handlers through generated jQuery ajax
' blocks, reading the hidden fields and flags that the earlier steps filled.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Resources

Imports AutoprovLibs
Imports HelpersAutoprov

Partial Public Class licensing_default_license
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Created with each page instance. Its Schemes list decides redirection in Page_Init and the
    ''' lite-style handling in LoadLabels and SetSoftphoneAPI_Demo. Its PhoneIds list narrows the
    ''' redirection to listed LicIDs.
    ''' </summary>
    Private pCalranex As New AutoprovLibs.v3.Calranex
    ''' <summary>
    ''' Server license taken from application state in Page_Init. Its customerGUID drives
    ''' redirection and the partner layout, and it is passed to the demo generator and to the
    ''' license sync. If the cast in Page_Init throws, this stays Nothing.
    ''' </summary>
    Private pXLicense As ServerLicense.Lic
    ''' <summary>
    ''' Built in Page_Init once trialDays is known. KeysLicense unregisters test phones of expired
    ''' trials, and the Autoprovisioning helper resolves license keys into JugglerKey records in
    ''' LoadLicense.
    ''' </summary>
    Private pHelpersKeysLicense As v1.KeysLicense
    Private pHelpersKeysLicenseAutoprovisioning As v1.KeysLicense.Autoprovisioning
    ''' <summary>
    ''' Parsed query parameters, created before anything else reads them. LoadLicense may overwrite
    ''' LicenseKey with an activation key looked up from the customer number.
    ''' </summary>
    Private pRequest As HelpersLicenseForm.RequestUrlParams
    ''' <summary>
    ''' True when the scheme parameter requests the XML license response. It switches the generated
    ''' script to the Qt WebChannel path, which hands license data to qtChannel and closes the
    ''' internal browser instead of only filling hidden fields.
    ''' </summary>
    Private pResponseMethod_XMLLicense As Boolean
    ''' <summary>
    ''' Chosen by LoadLabels from the request language. CheckQueryString and LoadJS also read it, so
    ''' LoadLabels has to run before both.
    ''' </summary>
    Private pRM As ResourceManager

    ''' <summary>
    ''' Handler URLs relative to this page. Each generated ajax call appends the current query
    ''' string, so the handler receives the same LicID, scheme and session parameters as this page.
    ''' </summary>
    Private Const pURL_ASHX_ActivateNewLicense = "../handlers/license_activate_new_trial.ashx"
    Private Const pURL_ASHX_RegisterPhone = "../handlers/license_register_phone.ashx"
    Private Const pURL_ASHX_UnregisterPhone = "../handlers/license_unregister_phone.ashx"
    Private Const pURL_ASHX_GenerateDemo = "../handlers/license_generate_demo.ashx"
    Private Const pURL_ASHX_ResetLite = "../handlers/license_reset_lite.ashx"

    ''' <summary>
    ''' Localized texts filled by LoadLabels and embedded into generated JavaScript inside
    ''' single-quoted string literals.
    ''' </summary>
    Private pt_handlerError As String
    Private plir_ERRORFormat As String
    Private plir_BadBrand As String
    Private plir_LicenseTooOld As String
    Private plir_ImportError As String

    ''' <summary>
    ''' ShowDivs formats the trial time with six arguments in this order: days, day plural, hours,
    ''' hour plural, minutes, minute plural, as {0} to {5}.
    ''' </summary>
    Private pt_formatTrialTimeSpan As String
    Private pt_formatTrialTimeSpanNotExpired As String
    Private pt_formatTrialTimeSpanExpired As String
    Private pt_pluralDays As String
    Private pt_pluralHours As String
    Private pt_pluralMinutes As String
    Private pt_confirmDeactivation As String
    Private pt_licenseDeactivated As String
    Private pt_trialExpired As String
    Private pt_phoneStarts As String
    Private pt_phoneRestarts As String

    ''' <summary>
    ''' Success messages written into the generated ajax success blocks; the register call picks
    ''' between the trial reactivation text and the activation text.
    ''' </summary>
    Private pt_trialActivationSuccess As String
    Private pt_trialReactivationSuccess As String
    Private pt_activationSuccess As String
    Private pt_deactivationSuccess As String

    Private pt_phoneSetInDemoMode As String
    Private pt_startAsDemo As String

    ''' <summary>
    ''' LoadJS uses pr_startAsLite for the disabled-trial start button when is_ninja is set.
    ''' LoadLabels uses pt_divStartGoLite and pt_btnGoLite to replace the start and expired go-demo
    ''' texts.
    ''' </summary>
    Private pr_startAsLite As String
    Private pt_divStartGoLite As String
    Private pt_btnGoLite As String

    ''' <summary>
    ''' Partner texts loaded in LoadLabels and applied by SetPartnerLayout.
    ''' </summary>
    Private pt_eldatro_legend As String
    Private pt_eldatro_customerNumber As String
    Private pt_eldatro_footer_buy As String

    ''' <summary>
    ''' Lite reset label and confirm text, used by ShowDivs in lite mode. pt_help labels the help
    ''' link that is added after status 3061.
    ''' </summary>
    Private pt_liteReset As String
    Private pt_liteConfirmReset As String
    Private pt_help As String

    ''' <summary>
    ''' Help link chosen by language: LangCode 1031 picks the first constant and every other code
    ''' the second. It is used for the info anchor, for the help link after status 3061 and for the
    ''' Qt external browser call.
    ''' </summary>
    Private Const pURI_help_1031 = "https://www.voip-help.example/pages/extras/faqs.aspx#Telefon fordert Neuaktivierung / Info \""Maximale Lizenzanzahl erreicht (Max Numbers Of Licenses reached)\""&guid=f12ce8f0dbbb4186946e2ce6e2b99d54"
    Private Const pURI_help_1033 = "https://www.voip-help.example/pages/extras/faqs.aspx#Software requires a license reactivation / Response \""Max Numbers of Licenses reached\""&guid=f12ce8f0dbbb4186946e2ce6e2b99d54"

    ''' <summary>
    ''' Summary texts that ShowDivs shows for demo, lite, registered and unregistered, plus the
    ''' loading text shown while a registered phone is re-registered.
    ''' </summary>
    Private ptStatus_demo As String
    Private ptStatus_lite As String
    Private ptStatus_registered As String
    Private ptStatus_unregistered As String
    Private ptTask_reregistering As String

    ''' <summary>
    ''' Emitted as the JavaScript global enable_xhr, which the generated error blocks pass to
    ''' AK_AjaxCheckError.
    ''' </summary>
    Private Const pJS_enable_xhr = True
    ''' <summary>
    ''' Timeout passed to every jQueryAjax builder call.
    ''' </summary>
    Private Const pJS_ajax_timeout = 60

    ''' <summary>
    ''' Set in LoadLicense when the request carries the fixed lite customer number and key and no
    ''' key record matches. ShowDivs then shows lite status, and the deactivate action posts to the
    ''' lite reset handler instead of unregister.
    ''' </summary>
    Private pIsInLiteMode As Boolean = False

    ''' <summary>
    ''' Per-request flags collected while loading and read by LoadJS. is_ninja picks the lite start
    ''' label, the two license flags pick the deactivated text, disable_td_start_have_no_license
    ''' turns the trial entry into a disabled notice, and trialDays feeds KeysLicense and text
    ''' formatting.
    ''' </summary>
    Private pPageSettings As New PageSettings
    Public Class PageSettings
        Public is_ninja As Boolean
        Public license_is_deleted As Boolean
        Public license_is_not_active As Boolean
        Public disable_td_start_have_no_license As Boolean
        Public trialDays As Integer
    End Class

    ''' <summary>
    ''' Input to ShowDivs: lite, trial_new and trial_not_expired colour the summary green and the
    ''' rest red; full_licensed hides the summary info line.
    ''' </summary>
    Private Enum LicenseStatus
        NotSet
        demo
        lite
        trial_new
        trial_not_expired
        trial_expired
        full_licensed
    End Enum

    ''' <summary>
    ''' Does all the page work during Init, in this order: register scripts and styles, read the
    ''' server license, parse the request, possibly stop or redirect, build the key helpers, load
    ''' texts, validate the query, then load the license state and emit script. Response.Redirect
    ''' and Response.End end the request, so nothing after them runs for redirected or rejected
    ''' requests.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.ak.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/json_parser.js", True)
        HelpersObnorelPublic.Styles.RegisterStyleFile(Page, "~/licensing/default/style.css", True)

        Response.Headers.Add("melvarex_provisioning", "valid")

        ' If the cast throws, the failure is logged and Init returns, so no query check, license
        ' lookup or script generation happens.
        Try
            pXLicense = CType(Application("AppVarName_License"), ServerLicense.Lic)
        Catch ex As Exception
            HelpersAutoprov.Log.WriteLog("license.aspx", "LIC = NOTHING" & ex.Message)
            Exit Sub
        End Try

        pRequest = New HelpersLicenseForm.RequestUrlParams(Page.Request, 1033)

        ' A request carrying this particular license key or LicID gets status 406 and an empty
        ' body; Response.End stops processing there.
        If pRequest.LicenseKey = "BA96F6858C78CCE13200" Or pRequest.LicID = "7e32dd9d-64ff-4f45-976b-75911f7d5dcc-50d2afbc98b10350d0b0817a0681452c00000000000000000000000000000000" Then Response.StatusCode = 406 : Response.Clear() : Response.End()

        ' A scheme listed in the server license's dalmeTro list goes to the dalmetro page. The
        ' appended __t timestamp, down to milliseconds, makes each redirect URL distinct.
        If pRequest.scheme.GUID > "" Then
            If pXLicense.dalmeTro.Find(Function(x As ServerLicense.LicDalmetro) x.SchemeGUID = pRequest.scheme.GUID) IsNot Nothing Then Response.Redirect("../dalmetro/license.aspx" & Request.Url.Query & "&__t=" & Format(Now(), "yyyyMMddHHmmssfff"))
            ' The Calranex page is used only when this server's customer GUID differs from the Calranex
            ' customer number and the scheme is a Calranex scheme. If the Calranex object lists phone
            ' ids, this LicID must also be among them.
            If pXLicense.customerGUID <> pCalranex.CustomerNumber AndAlso pCalranex.Schemes.Find(Function(x As AutoprovLibs.v3.Calranex.Scheme) x.GUID = pRequest.scheme.GUID) IsNot Nothing Then
                ' An empty PhoneIds list redirects every phone of the scheme. Otherwise only a
                ' LicID found in the list is redirected, and all other phones stay on this page.
                If pCalranex.PhoneIds.Count = 0 Then
                    Response.Redirect("../calranex/license.aspx" & Request.Url.Query)
                Else
                    If pCalranex.PhoneIds.Find(Function(x As AutoprovLibs.v3.Calranex.PhoneId) x.licid = pRequest.LicID) IsNot Nothing Then
                        Response.Redirect("../calranex/license.aspx" & Request.Url.Query)
                    End If
                End If
            End If
        End If

        ' These brand ids, or cloudRequestType 12051, are served by the devMIA page instead, again
        ' with a distinct timestamp.
        Dim brandids_502_development_MIA As New List(Of Integer)({90, 91, 92, 93, 94, 95, 96, 97, 98, 99, 600600, 600601})
        If ((brandids_502_development_MIA.Contains(pRequest.BrandID) Or pRequest.cloudRequestType = 12051)) Then
            Response.Redirect("../devMIA/license.aspx" & Request.Url.Query & "&__t=" & Format(Now(), "yyyyMMddHHmmssfff"))
        End If

        ' Trial length never drops below seven days: a scheme value of 0 or 5 becomes 7, while 14
        ' stays 14.
        pPageSettings.trialDays = Math.Max(pRequest.scheme.trialDays, 7)

        Dim tableLicensesConnection As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_inventory)
        Dim tableActivationCodesConnection As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_activation_codes)
        Dim tableLicenseKeysConnection As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes)
        ' The inventory, activation-code and license-code table names are resolved just above and
        ' handed to KeysLicense together with the trial length.
        pHelpersKeysLicense = New v1.KeysLicense(pPageSettings.trialDays, "3800400887653800", tableLicensesConnection, tableActivationCodesConnection, tableLicenseKeysConnection)
        pHelpersKeysLicenseAutoprovisioning = New v1.KeysLicense.Autoprovisioning

        ' When this scheme parameter is true, the page runs inside a Qt view. The WebChannel
        ' script is loaded, and a block connects to qt.webChannelTransport, exposes the channel
        ' object as window.qtChannel and calls jsSetFixedSize(0, 400). If the transport is
        ' missing, the user gets an alert instead.
        pResponseMethod_XMLLicense = pRequest.libParams.ParamValueIsTrue("\CompilerValue\License\ResponseMethod\XMLLicense")
        If pResponseMethod_XMLLicense Then
            'qt HTML_WebChannel
            HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/qwebchannel.js", True)
            Dim jsSB As New StringBuilder
            jsSB.AppendLine("if (typeof qt == 'undefined') {")
            jsSB.AppendLine("   alert('This version needs QT.WebChannelTransport');")
            jsSB.AppendLine("} else {")
            jsSB.AppendLine("   if (typeof qt.webChannelTransport == 'undefined') {")
            jsSB.AppendLine("       alert('qt.webChannelTransport is not defined');")
            jsSB.AppendLine("   } else {")
            jsSB.AppendLine("       new QWebChannel(qt.webChannelTransport, function(channel){")
            jsSB.AppendLine("           var webobj = channel.objects.webobj;")
            jsSB.AppendLine("           window.qtChannel = webobj;")
            jsSB.AppendLine("           qtChannel.jsSetFixedSize(0, 400);")
            jsSB.AppendLine("       });")
            jsSB.AppendLine("   }")
            jsSB.AppendLine("}")
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license_QT", jsSB.ToString, True)
        End If

        ' The session id is encrypted with itself as key and kept in a hidden field for the
        ' client.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)

        ' Must come first: it creates pRM, which CheckQueryString needs for its messages, and it
        ' sets is_ninja, which LoadJS reads.
        LoadLabels()

        ' When a required parameter is missing, the license lookup is skipped. Only the error
        ' script from CheckQueryString and the general script from LoadJS are emitted.
        If CheckQueryString() Then
            LoadObjects()
            LoadLicense()
            SetPartnerLayout(pRequest.SchemeGUID)
        End If

        ' Runs after LoadLicense because it reads the hidden trial values, the pPageSettings flags
        ' and pIsInLiteMode that LoadLicense sets.
        LoadJS()

    End Sub

    ''' <summary>
    ''' Checks session id, LicID, scheme GUID and brand id in that order and reports only the first
    ''' one that is missing. On failure it returns False and registers a script that shows the
    ''' message in a new infobox, hides the wrapper, shows the overlay and lifts the footer above it
    ''' with z-index 2001.
    ''' </summary>
    Private Function CheckQueryString() As Boolean
        Dim return_Value As Boolean = True
        Dim msg As String = ""

        If pRequest.SessionID = "" Then
            return_Value = False
            msg = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.SessionIdBad)
        ElseIf pRequest.LicID = "" Then
            return_Value = False
            msg = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.LicenseIdBad)
        ElseIf pRequest.scheme.GUID = "" Then
            return_Value = False
            msg = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.SchemeIdBad)
        ElseIf pRequest.BrandID = 0 Then
            return_Value = False
            msg = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.BadBrand)
        End If

        If Not return_Value Then
            Dim sb As New StringBuilder
            Dim nl As String = Environment.NewLine
            sb.Append(nl & "$(function(){")
            sb.Append(nl & "        $('<div />').addClass('infobox').appendTo($('body')).append(")
            ' The message is inserted into a single-quoted JavaScript string. Doubled braces in
            ' these formats produce literal braces in the output.
            sb.AppendFormat(nl & "      $('<span />').html('{0}').addClass('span_check span_check_error infobox_content')", msg)
            sb.Append(nl & "        );")
            sb.AppendFormat(nl & "  $('#{0}').hide();", div_wrapper.ClientID)
            sb.AppendFormat(nl & "  $('#{0}').show();", div_overlay.ClientID)
            sb.AppendFormat(nl & "  $('#{0}').appendTo($('body')).css({{ 'zIndex':'2001' }});", div_footer.ClientID)
            sb.Append(nl & "});")
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license_check_query_string", sb.ToString, True)
        End If

        Return return_Value
    End Function

    ''' <summary>
    ''' Applies when the server's customerGUID equals the listing GUID or the scheme GUID is one of
    ''' the four brand GUIDs. It swaps the legend, customer-number label and buy footer texts, shows
    ''' the hint row and footer, and adds partner CSS classes on the client. The hint row is hidden
    ''' first, so other schemes never show it.
    ''' </summary>
    Private Sub SetPartnerLayout(schemeGUID As String)
        tr_eldatro_cunr_hint.Visible = False

        Dim eldatro_guids_brands As String() = {"973d69c961174d7796d2042fb6ada20c", "766f0476a927435abe8a401af386363b", "e9a06be042034f458c57b45e3be4ec9d", "95ad24d9f16e4a79b2bfe1b76f61cea4"}
        Dim guid_eldatro_listing As String = "6147583a1be845a5b015058a12f2844c"
        If pXLicense.customerGUID = guid_eldatro_listing Or eldatro_guids_brands.Contains(schemeGUID) Then
            div_page_license_form_legend.Visible = True
            div_page_license_form_legend.InnerHtml = pt_eldatro_legend
            div_page_license_form_text.InnerHtml = pt_eldatro_legend
            lbl_customerNumber.Text = pt_eldatro_customerNumber
            div_footer_buy.InnerHtml = pt_eldatro_footer_buy
            tr_eldatro_cunr_hint.Visible = True
            div_footer.Visible = True
            Dim sb As New StringBuilder
            Dim nl As String = Environment.NewLine
            sb.Append(nl & "$(function(){")
            sb.AppendFormat(nl & "  $('#{0}').addClass('eldatro_legend');", div_page_license_form_legend.ClientID)
            sb.AppendFormat(nl & "  $('#{0}').addClass('eldatro_legend');", div_page_license_form_text.ClientID)
            sb.AppendFormat(nl & "  $('#{0}').addClass('eldatro_logo');", div_page_license_form.ClientID)
            sb.AppendFormat(nl & "  $('#{0}').addClass('eldatro_icon');", div_footer_buy.ClientID)
            ' In the settings editor the terminate footer is hidden, and the deactivate button is
            ' moved into the footer, floated right with its own colours.
            If pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                sb.AppendFormat(nl & "  $('#{0}').hide();", div_footer_terminate.ClientID)
                sb.AppendFormat(nl & "  $('#{0}').append($('#{1}').css({{ 'float':'right', 'width':'233px', 'background':'indianred', 'color':'white', 'cursor':'pointer' }}));", div_footer.ClientID, div_page_license_form_deactivate.ClientID)
            End If
            sb.Append(nl & "});")
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license_partner", sb.ToString, True)
        End If
    End Sub

    ''' <summary>
    ''' Loads localized strings into page fields and controls. Each SetString call pairs a resource
    ''' key with the field of the same name, and SetControlString applies resources to server
    ''' controls. It also decides is_ninja mode and puts the trial-day count into the start text.
    ''' </summary>
    Private Sub LoadLabels()
        pRM = HelpersAutoprov.Helpers.Resources.GetResourceManager(1033, pRequest.LangCode, "")

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "ptStatus_demo", ptStatus_demo)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "ptStatus_lite", ptStatus_lite)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "ptStatus_registered", ptStatus_registered)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "ptStatus_unregistered", ptStatus_unregistered)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_handlerError", pt_handlerError)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_ERRORFormat", plir_ERRORFormat)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_BadBrand", plir_BadBrand)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_LicenseTooOld", plir_LicenseTooOld)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_ImportError", plir_ImportError)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_formatTrialTimeSpan", pt_formatTrialTimeSpan)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_formatTrialTimeSpanNotExpired", pt_formatTrialTimeSpanNotExpired)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_formatTrialTimeSpanExpired", pt_formatTrialTimeSpanExpired)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralDays", pt_pluralDays)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralHours", pt_pluralHours)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralMinutes", pt_pluralMinutes)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_confirmDeactivation", pt_confirmDeactivation)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_licenseDeactivated", pt_licenseDeactivated)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trialExpired", pt_trialExpired)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneStarts", pt_phoneStarts)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneRestarts", pt_phoneRestarts)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trialActivationSuccess", pt_trialActivationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trialReactivationSuccess", pt_trialReactivationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_activationSuccess", pt_activationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_deactivationSuccess", pt_deactivationSuccess)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneSetInDemoMode", pt_phoneSetInDemoMode)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pr_startAsLite", pr_startAsLite)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_startAsDemo", pt_startAsDemo)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_divStartGoLite", pt_divStartGoLite)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_btnGoLite", pt_btnGoLite)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_liteReset", pt_liteReset)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_liteConfirmReset", pt_liteConfirmReset)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "ptTask_reregistering", ptTask_reregistering)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_help", pt_help)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_dialog_confirm_text)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, span_dialog_confirm_button_ok)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, span_dialog_confirm_button_cancel)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_eldatro_legend", pt_eldatro_legend)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_eldatro_customerNumber", pt_eldatro_customerNumber)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, td_eldatro_cunr_hint)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_eldatro_footer_buy", pt_eldatro_footer_buy)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_noscript)

        'section have_license
        'Have License? --- Show License-Infos
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_have_license_text)
        'Infos for Licenses
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, a_have_license_info)
        'Want Trial?
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, td_start_have_no_license)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_footer_buy)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_footer_terminate)
        'section have_license end

        'section go start
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_phone_starts)
        'section go start end

        'section trial form
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_form_back_button)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_form_header)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_form_text)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_customerNumber)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_licenseKey)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_form_activate)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_form_deactivate)
        'section trial form end

        'section summary
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_licenseCounter)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_registeredPhones)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_available)
        'section summary end

        'section register license (html activate new trial)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_new_info)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_new_go_demo)
        'section register license (html activate new trial) end

        'section register license (html aleady activated trial not expired)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_not_expired_info)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_not_expired_go_demo)
        'section register license (html aleady activated trial not expired) end

        'section register license (html aleady activated trial is expired)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_expired_info)
        'section register license (html aleady activated trial is expired) end

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_new_start)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_not_expired_start)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_expired_go_license_form)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_page_license_trial_expired_go_demo)

        'section trialform buttons
        If pRequest.BrandID = 12 Or pRequest.BrandID = 652 Or pCalranex.Schemes.Find(Function(x As AutoprovLibs.v3.Calranex.Scheme) x.GUID = pRequest.scheme.GUID And x.SoftwareType = AutoprovLibs.v3.Calranex.SoftwareTypes.none) IsNot Nothing Then
            pPageSettings.is_ninja = True
            td_start_have_no_license.InnerHtml = pt_divStartGoLite
            div_page_license_trial_expired_go_demo.InnerHtml = pt_btnGoLite
        Else
            div_page_license_trial_new_go_demo.Visible = False
            div_page_license_trial_not_expired_go_demo.Visible = False
        End If
        'section trialform buttons end

        'replace TrialDays
        td_start_have_no_license.InnerHtml = String.Format(td_start_have_no_license.InnerHtml, pPageSettings.trialDays)

    End Sub

    ''' <summary>
    ''' Sets input widths and length limits, and hides all three trial panels so that ShowDivs can
    ''' show exactly one. It also points the info link at the help page for the request language,
    ''' opened in a new tab.
    ''' </summary>
    Private Sub LoadObjects()

        'textboxes
        tbox_customerNumber.Columns = 32
        tbox_customerNumber.MaxLength = 32

        tbox_licenseKey.Columns = 32
        ' The license-key box shows 32 columns but accepts at most 24 characters, while the
        ' customer number accepts 32.
        tbox_licenseKey.MaxLength = 24

        'trial divs
        div_page_license_trial_new.Visible = False
        div_page_license_trial_not_expired.Visible = False
        div_page_license_trial_expired.Visible = False

        a_have_license_info.NavigateUrl = IIf(pRequest.LangCode = 1031, pURI_help_1031, pURI_help_1033)

        a_have_license_info.Target = "_blank"

    End Sub

    ''' <summary>
    ''' Sets panel visibility, colour classes and texts for one license status and phone status. The
    ''' time span to validUntil is split into absolute day, hour and minute parts, so one argument
    ''' array serves both running and expired trial texts.
    ''' </summary>
    Private Sub ShowDivs(licStatus As LicenseStatus, phoneStatus As HelpersAutoprov.Enums.PhoneStatus, validUntil As DateTime)

        ' A Nothing date equals the default DateTime; it is replaced by the current time, which
        ' gives a zero span.
        If validUntil = Nothing Then validUntil = Now()

        'Summary Trial Expires
        Dim timeSpan As TimeSpan = validUntil.Subtract(Now)

        ' A part equal to exactly 1 gets no plural suffix; 0 or more than 1 gets the localized
        ' plural text.
        Dim plDays As String = IIf(timeSpan.Days = 1, "", pt_pluralDays)
        Dim plHours As String = IIf(timeSpan.Hours = 1, "", pt_pluralHours)
        Dim plMinutes As String = IIf(timeSpan.Minutes = 1, "", pt_pluralMinutes)

        ' Example: validUntil two days and three hours in the past gives Days -2 and Hours -3,
        ' shown as 2 and 3. The same date in the future gives the same numbers.
        Dim days As Integer = IIf(timeSpan.Days < 0, -timeSpan.Days, timeSpan.Days)
        Dim hours As Integer = IIf(timeSpan.Hours < 0, -timeSpan.Hours, timeSpan.Hours)
        Dim minutes As Integer = IIf(timeSpan.Minutes < 0, -timeSpan.Minutes, timeSpan.Minutes)

        ' These six values fill placeholders {0} to {5} of the not-expired and expired formats.
        Dim pFormatArgs As String() = {days, plDays, hours, plHours, minutes, plMinutes}

        Dim infoIsGreen As Boolean = licStatus = LicenseStatus.lite Or licStatus = LicenseStatus.trial_new Or licStatus = LicenseStatus.trial_not_expired
        div_page_license_form_summary_info.Attributes.Add("class", "summary_info " & IIf(infoIsGreen, "summary_green", "summary_red"))

        Select Case licStatus
            Case LicenseStatus.full_licensed
                div_page_license_form_summary_info.Visible = False
            Case Else
                div_page_license_form_summary_info.Visible = True
        End Select

        ' A registered phone gets the deactivate button and shows the count summary only with a
        ' full license. For other phone statuses the summary keeps the visibility LoadLicense gave
        ' it.
        If phoneStatus = HelpersAutoprov.Enums.PhoneStatus.registered Then
            div_page_license_form_summary.Visible = licStatus = LicenseStatus.full_licensed
            div_page_license_form_deactivate.Visible = True
            div_page_license_form_summary_status.InnerHtml = ptStatus_registered
            div_page_license_form_summary_status.Attributes.Add("class", "summary_status summary_green")
        Else
            div_page_license_form_summary_status.InnerHtml = ptStatus_unregistered
            div_page_license_form_summary_status.Attributes.Add("class", "summary_status summary_red")
        End If

        ' When neither the info line nor the count summary is shown, a bottom margin keeps the
        ' status line apart from what follows.
        If Not div_page_license_form_summary_info.Visible And Not div_page_license_form_summary.Visible Then
            div_page_license_form_summary_status.Style.Add("margin-bottom", "40px")
        End If

        If licStatus = LicenseStatus.demo Then
            'Summary Status Text
            div_page_license_form_summary_info.InnerHtml = ptStatus_demo
        ElseIf licStatus = LicenseStatus.lite Then
            'Summary Status Text
            div_page_license_form_summary_info.InnerHtml = ptStatus_lite
            ' Lite mode reuses the deactivate button as a reset: its label and the confirm text
            ' are replaced, and jQueryAjax_UnegisterPhone posts to the lite reset handler.
            div_page_license_form_deactivate.Visible = True
            div_page_license_form_deactivate.InnerHtml = pt_liteReset
            div_dialog_confirm_text.InnerHtml = pt_liteConfirmReset
            'Summary Status Text end
        ElseIf licStatus = LicenseStatus.trial_new Then
            'page license 
            div_page_license_trial_new.Visible = True
            ' The new-trial text gets the trial day count in its placeholder.
            div_page_license_trial_new_info.InnerHtml = String.Format(div_page_license_trial_new_info.InnerHtml, pPageSettings.trialDays)
            'Summary Status Text
            div_page_license_form_summary_info.InnerHtml = String.Format(div_page_license_trial_new_info.InnerHtml, pPageSettings.trialDays)
            'Summary Status Text end
        ElseIf licStatus = LicenseStatus.trial_not_expired Then
            'page license end
            div_page_license_trial_not_expired.Visible = True

            ' The remaining time, for example 3 days, 4 hours and 10 minutes, goes into both the
            ' trial panel and the summary line.
            div_page_license_trial_not_expired_info.InnerHtml = String.Format(pt_formatTrialTimeSpanNotExpired, pFormatArgs)
            'Summary Status Text
            div_page_license_form_summary_info.InnerHtml = String.Format(pt_formatTrialTimeSpanNotExpired, pFormatArgs)
            'Summary Status Text end
        ElseIf licStatus = LicenseStatus.trial_expired Then
            'page license end
            div_page_license_trial_expired.Visible = True

            div_page_license_trial_expired_info.InnerHtml = String.Format(pt_formatTrialTimeSpanExpired, pFormatArgs)
            'Summary Status Text
            div_page_license_form_summary_info.InnerHtml = String.Format(pt_formatTrialTimeSpanExpired, pFormatArgs)
            'Summary Status Text end
        End If
    End Sub

    ''' <summary>
    ''' Prepares a demo start for the client. It generates demo license bytes for the given
    ''' credentials, stores them base64-encoded in hid_License and stores a demo_start softphone API
    ''' document in hid_SoftphoneApi. It also sets hid_disableSoftphoneApiStart to 1, so
    ''' fnPhoneLicCheck does not start the phone on the splash page until a user action clears the
    ''' flag.
    ''' </summary>
    Private Sub SetSoftphoneAPI_Demo(customerNumber As String, licenseKey As String)
        Dim hlprDoAction As New HelpersLicensing_2015.DoAction(pPageSettings.trialDays)
        Dim responseStatus As HelpersAutoprov.Enums.ResponseStatus = Nothing
        Dim xmlLicRes As Byte() = Nothing
        Dim errorMessage As String = ""
        ' For the lite-style brands and schemes, the given credentials are replaced by the same
        ' fixed strings that LoadLicense compares against to enter lite mode.
        If pRequest.BrandID = 12 Or pRequest.BrandID = 652 Or pCalranex.Schemes.Find(Function(x As AutoprovLibs.v3.Calranex.Scheme) x.GUID = pRequest.scheme.GUID And x.SoftwareType = AutoprovLibs.v3.Calranex.SoftwareTypes.none) IsNot Nothing Then
            customerNumber = "00000000"
            licenseKey = "00000000000000000000"
        End If
        HelpersLicensing_2015.GenarateDemoAPR(Request.PhysicalApplicationPath, customerNumber, licenseKey, pRequest.BrandID, pRequest.scheme.GUID, pXLicense.autoprovURL, pRequest.schemeParams, xmlLicRes, errorMessage)
        'qtChannel.lic = LIC
        hid_License.Value = Convert.ToBase64String(xmlLicRes)

        'qtChannel.softphoneApi = START
        hid_SoftphoneApi.Value = HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.demo_start, True, True)

        'do not start
        hid_disableSoftphoneApiStart.Value = 1
    End Sub

    ''' <summary>
    ''' Decides the license state for the request's LicID. The Do loop works as a block: each
    ''' decided case leaves with Exit Do, and the sync path can restart it with Continue Do. Panels
    ''' and inputs are reset first, a key is looked up, and requests without cunr and lickey are
    ''' handled. Then deleted, inactive, expired, test, lite and unknown keys are handled, and
    ''' finally the phone status on the key is evaluated.
    ''' </summary>
    Private Sub LoadLicense()
        ' An empty LicID leaves the page as LoadObjects set it up; CheckQueryString already stops
        ' that case before this call.
        If pRequest.LicID = "" Then
        Else
            div_loading_wrapper.Visible = False

            'other inner divs
            div_page_license_form_TfrmLicenseSplash.Visible = False
            div_page_license_form_TfrmSettingsEditor.Visible = False
            div_page_license_form_summary.Visible = False
            div_page_license_form_summary_info.Visible = False
            div_page_license_form_legend.Visible = False
            div_page_license_form_deactivate.Visible = False

            'form inputs
            tbox_customerNumber.Text = ""
            tbox_licenseKey.Text = ""
            'form inputs end

            'button
            div_page_license_form_activate.Visible = True

            'frm setting editor close button und autoactivate

            If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                div_page_license_form_TfrmLicenseSplash.Visible = True
            ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                div_footer.Visible = False
                div_page_start.Visible = False
                div_page_license_trial.Visible = False
                div_page_license_form_TfrmSettingsEditor.Visible = True
                div_page_license_form.Attributes.CssStyle.Add("display", "block")
                div_page_license_form.Attributes.CssStyle.Add("background", "white")
            End If

            Do

                Dim newLicenseKey As v1.KeysLicense.Autoprovisioning.JugglerKey = New v1.KeysLicense.Autoprovisioning.JugglerKey
                Dim licenseKey As String = ""
                ' A key from the query takes precedence; otherwise the key stored for this scheme
                ' and these LicIDs is looked up. Without a key, newLicenseKey stays the freshly
                ' created JugglerKey.
                If String.IsNullOrEmpty(pRequest.LicenseKey) Then
                    licenseKey = HelpersAutoprov.Queries.Licensing.GetLicenseKeyString(pRequest.scheme.GUID, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID, True)
                Else
                    licenseKey = pRequest.LicenseKey
                End If

                If Not String.IsNullOrEmpty(licenseKey) Then
                    newLicenseKey = pHelpersKeysLicenseAutoprovisioning.GetJugglerKey(licenseKey, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID)
                End If

                If CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey > "" Then
                    Dim newPhoneStatus As HelpersAutoprov.Enums.PhoneStatus = HelpersAutoprov.LICID.GetPhoneStatus(newLicenseKey, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID, False)
                End If

                'check queryString 'cunr' and 'lickey'
                If pRequest.LicenseKey = "" And pRequest.CuNr = "" Then

                    If licenseKey = "" Then
                        'keine neue Lizenz
                        'bis 2016.04.01 wurde SofphoneApi auf Demo gestellt für Brands mit iP-Phone Qt AP Clients
                        'ab 2016.04.01 wurde SofphoneApi auf Demo gestellt für Brands mit allen AP Clients
                        If HelpersAutoprov.Queries.Licensing.HasBrandLicense(pRequest.scheme.GUID, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID) Then
                            pPageSettings.disable_td_start_have_no_license = True

                            If pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                                'Keine Lizenz gefunden
                                ShowDivs(LicenseStatus.demo, Nothing, Nothing)
                            Else
                                'qtChannel.softphoneApi = START
                                SetSoftphoneAPI_Demo(CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                            End If
                        Else
                            If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                                ShowDivs(LicenseStatus.trial_new, HelpersAutoprov.Enums.PhoneStatus.unknown, Now())
                            Else
                                ShowDivs(LicenseStatus.demo, Nothing, Nothing)
                            End If
                        End If

                    ElseIf CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil >= Now() Then
                        'trial start trial is active
                        ShowDivs(LicenseStatus.trial_not_expired, HelpersAutoprov.Enums.PhoneStatus.unknown, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                        ' These hidden values make
                        ' onClick___div_page_license_trial_not_expired_start reactivate through
                        ' the register handler instead of only starting the phone.
                        hid_stillValidTrial_customerNumber.Value = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                        hid_stillValidTrial_licenseKey.Value = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey
                    Else
                        'trial start licensekey old demo
                        SetSoftphoneAPI_Demo(CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                        ShowDivs(LicenseStatus.trial_expired, HelpersAutoprov.Enums.PhoneStatus.unknown, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                    End If
                    Exit Do
                End If

                'check queryString 'cunr' and 'lickey' End

                If pRequest.LicenseKey = "" Then
                    'it was a demo license given
                    pRequest.LicenseKey = pHelpersKeysLicenseAutoprovisioning.GetActivationKeyString(pRequest.scheme.GUID, pRequest.CuNr, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID)
                End If

                ' From here on juggler_result, the key named by the request, drives the decision;
                ' newLicenseKey still holds the stored key found above.
                Dim juggler_result As v1.KeysLicense.Autoprovisioning.JugglerKey = pHelpersKeysLicenseAutoprovisioning.GetJugglerKey(pRequest.LicenseKey, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID)

                Dim setSoftwareAPI As Boolean = True
                ' A deleted key with ValidUntil in year 1899, or with a later date that has
                ' passed, is handled on the splash window: the trial entry is disabled, the
                ' license is flagged as deleted and demo is prepared. Other windows fall through
                ' to the phone status evaluation.
                If Not String.IsNullOrEmpty(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey) And CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).Deleted Then
                    'Keine Lizenz
                    If (CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil.Year = 1899 Or
                       CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil.Year > 1899 And CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil < Now) AndAlso
                       pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                        pPageSettings.disable_td_start_have_no_license = True
                        pPageSettings.license_is_deleted = True
                        SetSoftphoneAPI_Demo(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                        Exit Do
                    End If
                ElseIf Not String.IsNullOrEmpty(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey) And Not CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).IsActive Then
                    'Keine Lizenz
                    If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                        ' An inactive key on the splash window disables the trial entry and sets
                        ' license_is_not_active, which LoadJS turns into the deactivated text.
                        pPageSettings.disable_td_start_have_no_license = True
                        pPageSettings.license_is_not_active = True
                        SetSoftphoneAPI_Demo(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                        Exit Do
                    End If
                ElseIf CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil.Year > 1899 And
                   CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil < Now Then
                    'Trial - abgelaufen
                    setSoftwareAPI = False
                    ' For an expired trial, the key's test phones are unregistered and this
                    ' LicID's entries are marked unregistered. setSoftwareAPI is cleared so the
                    ' unregistered branch below does not prepare demo a second time. The splash
                    ' window finishes here with the expired panel.
                    pHelpersKeysLicense.UnregisterTestPhones(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                    For Each phoneDevice As v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID In juggler_result.PhoneIDs.FindAll(Function(x As v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) CType(x, v2.Structures.DB.ninja_keys_license_codes_phoneids).PhoneId = pRequest.LicID)
                        CType(phoneDevice, v2.Structures.DB.ninja_keys_license_codes_phoneids).PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.unregistered
                    Next

                    If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                        ShowDivs(LicenseStatus.trial_expired, HelpersAutoprov.Enums.PhoneStatus.unknown, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                        SetSoftphoneAPI_Demo(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                        Exit Do
                    End If

                ElseIf CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).IsTestKey Then
                    'license is online trial or test then
                    GoTo LoadLicense_TestLical
                ElseIf CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey = "" And pRequest.LicenseKey = "00000000000000000000" And pRequest.CuNr = "00000000" Then
                    ' A request with the fixed lite customer number and key that matches no record
                    ' switches to lite mode.
                    pIsInLiteMode = True
                ElseIf CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey = "" And pRequest.LicenseKey > "" And pRequest.CuNr > "" Then
                    ' A customer number and key that match no record are shown as a new trial,
                    ' with demo prepared from empty credentials.
                    ShowDivs(LicenseStatus.trial_new, HelpersAutoprov.Enums.PhoneStatus.unknown, Now())
                    SetSoftphoneAPI_Demo("", "")
                    Exit Do
                ElseIf String.IsNullOrEmpty(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey) And String.IsNullOrEmpty(CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey) Then
                    ' Neither the requested nor the stored key exists, so this is also treated as
                    ' a new trial.
                    ShowDivs(LicenseStatus.trial_new, HelpersAutoprov.Enums.PhoneStatus.unknown, Now())
                    SetSoftphoneAPI_Demo("", "")
                    Exit Do
                End If

' Test keys jump straight here, skipping the remaining branches of the chain.
LoadLicense_TestLical:

                If pIsInLiteMode Then
                    ShowDivs(LicenseStatus.lite, HelpersAutoprov.Enums.PhoneStatus.unknown, Nothing)
                Else

                    ' The phone status of this LicID on the key decides the panels below, and the
                    ' counts feed the summary.
                    Dim phoneStatus As HelpersAutoprov.Enums.PhoneStatus = HelpersAutoprov.LICID.GetPhoneStatus(juggler_result, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID, True)
                    'summary!
                    Dim cntLicPh_registered As Integer = juggler_result.PhoneIDs.FindAll(Function(x As v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) CType(x, v2.Structures.DB.ninja_keys_license_codes_phoneids).PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.registered).Count
                    Dim cntLicPh_unregistered As Integer = juggler_result.PhoneIDs.FindAll(Function(x As v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) CType(x, v2.Structures.DB.ninja_keys_license_codes_phoneids).PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.unregistered).Count
                    Dim cntLicPh_deleted As Integer = juggler_result.PhoneIDs.FindAll(Function(x As v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) CType(x, v2.Structures.DB.ninja_keys_license_codes_phoneids).PhoneStatus = HelpersAutoprov.Enums.PhoneStatus.deleted).Count

                    val_summary_cnt_licenseCounter.Text = juggler_result.LicenseCounterOrig
                    val_summary_cnt_registeredPhones.Text = cntLicPh_registered
                    ' Available seats never go below zero: a counter of 5 with 3 registered and 1
                    ' deleted gives 1, while 2 with 3 registered gives 0.
                    val_summary_cnt_available.Text = Math.Max(0, juggler_result.LicenseCounterOrig - cntLicPh_registered - cntLicPh_deleted)
                    'summary! end

                    Dim reRegistered As Boolean = False

                    Select Case phoneStatus
                        Case HelpersAutoprov.Enums.PhoneStatus.registered
                            ' These hidden fields are what the unregister and generate-demo calls
                            ' post as CustomerNumber and LicenseKey.
                            hid_customerNumber.Value = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                            hid_licenseKey.Value = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey

                            'BEGIN firmware upgrade
                            If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                                ' On the splash window a registered non-test key is re-registered
                                ' in the background. The loading text is shown, the other panels
                                ' are hidden and a script calls reregister_phone after 2000 ms.
                                ' Exit Do skips the rest of the license logic.
                                If Not CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).IsTestKey Then
                                    div_loading_wrapper.Visible = True
                                    div_footer.Visible = False
                                    div_page_start.Visible = False
                                    div_page_license_trial.Visible = False
                                    div_loading.InnerHtml = ptTask_reregistering

                                    With New Text.StringBuilder
                                        .AppendFormat("function reregister_phone(){{ {0} }}", jQueryAjax_ReRegisterPhone().ToString)
                                        .Append("$(function(){")
                                        .Append(" window.setTimeout(function(){ reregister_phone(); }, 2000);")
                                        .Append("});")
                                        Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license_reregister", .ToString, True)
                                    End With
                                    Exit Do
                                End If
                            ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                                Dim currentCustomerNumber As String = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                ' A customer number starting with 7107- is shown without that
                                ' prefix, and only the first occurrence is removed: 7107-12345
                                ' becomes 12345.
                                If currentCustomerNumber > "" AndAlso currentCustomerNumber.StartsWith("7107-") Then
                                    currentCustomerNumber = Replace(currentCustomerNumber, "7107-", "", 1, 1)
                                End If
                                tbox_customerNumber.Text = currentCustomerNumber
                                ' Test keys show the running trial with the readable key. Full
                                ' keys show full-license status with the key formatted by
                                ' FormatCodeHidden.
                                If CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).IsTestKey Then
                                    ShowDivs(LicenseStatus.trial_not_expired, phoneStatus, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                                    tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCode(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                Else
                                    ShowDivs(LicenseStatus.full_licensed, phoneStatus, Nothing)
                                    tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCodeHidden(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                End If
                                div_page_license_form_deactivate.Visible = True
                            End If
                            'END Firmware upgrade

                            'Start phone
                            If CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil.Year > 1899 And
                                CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil >= Now Then

                                If CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseCounter > cntLicPh_registered Then
                                    pHelpersKeysLicense.UnregisterTestPhones(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                    ShowDivs(LicenseStatus.trial_expired, phoneStatus, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                                    SetSoftphoneAPI_Demo(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                Else
                                    'Trial - online start trial
                                    If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
                                        ' On the splash window the running trial is shown, with
                                        ' the stored key's credentials put into the hidden fields
                                        ' for reactivation.
                                        ShowDivs(LicenseStatus.trial_not_expired, phoneStatus, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                                        hid_stillValidTrial_customerNumber.Value = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                        hid_stillValidTrial_licenseKey.Value = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey
                                    End If
                                End If
                            End If

                        Case HelpersAutoprov.Enums.PhoneStatus.unregistered

                            'Trial - Offline key
                            If CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).IsTestKey Then
                                ' An unregistered test key that is still valid shows the running
                                ' trial and keeps its credentials for reactivation; the settings
                                ' editor also puts them into the form.
                                If CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil >= Now() Then
                                    'Online - Trial activation aktiv
                                    ShowDivs(LicenseStatus.trial_not_expired, phoneStatus, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                                    hid_stillValidTrial_customerNumber.Value = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                    hid_stillValidTrial_licenseKey.Value = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey
                                    If pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                                        tbox_customerNumber.Text = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                        tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCode(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                    End If
                                Else
                                    'Online - Trial ABGELAUFEN
                                    tbox_customerNumber.Text = CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                    tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCode(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                    ' An expired test key fills the form and shows the expired
                                    ' panel. Demo is prepared unless the expired-trial branch
                                    ' above already did so, and a brand license disables the trial
                                    ' entry.
                                    ShowDivs(LicenseStatus.trial_expired, phoneStatus, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                                    If setSoftwareAPI Then SetSoftphoneAPI_Demo(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                    If HelpersAutoprov.Queries.Licensing.HasBrandLicense(pRequest.scheme.GUID, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID) Then
                                        pPageSettings.disable_td_start_have_no_license = True
                                    End If
                                End If
                            Else
                                ' Non-test keys fall back to the stored key: if it is still valid,
                                ' the running trial is shown from it; otherwise demo status is
                                ' shown.
                                If CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil >= Now() Then
                                    'Demo - Trial aktiv
                                    ShowDivs(LicenseStatus.trial_not_expired, phoneStatus, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                                    hid_stillValidTrial_customerNumber.Value = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                    hid_stillValidTrial_licenseKey.Value = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey
                                    If pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                                        tbox_customerNumber.Text = CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).CustomerNumber
                                        tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCode(CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)
                                    End If
                                Else
                                    ShowDivs(LicenseStatus.demo, phoneStatus, Nothing)
                                    If HelpersAutoprov.Queries.Licensing.HasBrandLicense(pRequest.scheme.GUID, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID) Then
                                        pPageSettings.disable_td_start_have_no_license = True
                                    End If

                                End If
                            End If

                        ' Deleted phone status leaves the page as it is.
                        Case HelpersAutoprov.Enums.PhoneStatus.deleted

                        Case HelpersAutoprov.Enums.PhoneStatus.unknown
                            'keine Lizenz gefunden

                            If Not String.IsNullOrEmpty(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey) And Not String.IsNullOrEmpty(pRequest.LicID) Then
                                ' On the first pass the license data for this key is synced with
                                ' counter setting 5. If the sync reports phone ids, Continue Do
                                ' reruns the lookup with the refreshed data; otherwise this LicID
                                ' is added through UnregisterPhoneForceAdd.
                                If Not reRegistered Then
                                    reRegistered = True

                                    Dim v2Config As v2.Structures.Config = v2.Config.GetConfig(False, 0)
                                    Dim sync_phoneLicenseCounting As Integer = 5
                                    Dim resSyncLic As List(Of v2.Structures.Sync.SyncResult) = HelpersAutoprov.dbSync.PhoneLicensing.SyncLicenses(pXLicense, v2Config, sync_phoneLicenseCounting, HelpersAutoprov.Enums.Sync.RequestType.LiteTrial_CheckPhoneLicenseCounter, CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey)

                                    If resSyncLic.Count > 0 AndAlso resSyncLic(0).CountLicenseCodesPhoneIDs > 0 Then
                                        Continue Do
                                    End If

                                End If
                                pHelpersKeysLicenseAutoprovisioning.UnregisterPhoneForceAdd(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).LicenseKey, pRequest.LicID)
                            End If

                            'Result vor dem automatisch unregister durchgeführten Lizenznehmer
                            If CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil.Year > 1899 And System.DateTime.Compare(CType(juggler_result, v2.Structures.DB.ninja_keys_license_codes).ValidUntil, DateTime.Now) < 0 Or
                                CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil.Year > 1899 And System.DateTime.Compare(CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil, DateTime.Now) < 0 Then
                                ' VB And binds tighter than Or, so the expired panel appears when
                                ' either the requested or the stored key has a ValidUntil after
                                ' year 1899 that has already passed; otherwise demo status is
                                ' shown.
                                ShowDivs(LicenseStatus.trial_expired, phoneStatus, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                            Else
                                ShowDivs(LicenseStatus.demo, phoneStatus, CType(newLicenseKey, v2.Structures.DB.ninja_keys_license_codes).ValidUntil)
                            End If

                    End Select
                End If

                ' A demo request in the settings editor replaces whatever was shown with demo
                ' status and empty inputs, unless an earlier branch already left the loop.
                If pRequest.isDemo And pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
                    ShowDivs(LicenseStatus.demo, HelpersAutoprov.Enums.PhoneStatus.unknown, Nothing)
                    tbox_customerNumber.Text = ""
                    tbox_licenseKey.Text = ""

                End If

                ' Ends the single pass; only Continue Do above repeats the body.
                Exit Do
            Loop

        End If
    End Sub

    ''' <summary>
    ''' Builds the ajax call behind reregister_phone, which posts the query string to the register
    ''' handler without form data. The block named headers reports the failure through
    ''' AK_AjaxCheckError and schedules reregister_phone again after 2000 ms, so each time it runs,
    ''' another attempt follows.
    ''' </summary>
    Private Function jQueryAjax_ReRegisterPhone() As StringBuilder
        Dim nl As String = Environment.NewLine
        Dim ResponseStatus_status_success As Integer = 9000

        Dim url As String = pURL_ASHX_RegisterPhone & Request.Url.Query

        Dim headers As New StringBuilder
        With headers
            .AppendFormat(nl & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError)
            .Append(nl & "       window.setTimeout(function(){ reregister_phone() }, 2000);")
        End With

        Dim success As New StringBuilder
        With success
            .Append(nl & "     var check_message = 'jqx no data (register phone)', check_class = 'span_check_error';")
            .Append(nl & "     if (data) {")
            ' Only a ResponseStatus above 9000 counts as success. For 9001 the success text is
            ' shown and the returned license and softphone API values are stored. For 9000 or
            ' lower the page shows data.Error, or the description from getResponseStatusString.
            .AppendFormat(nl & "   if ((data.ResponseStatus)>{0}) {{", ResponseStatus_status_success)
            .AppendFormat(nl & "       check_message = '{0}';", pt_activationSuccess)
            .Append(nl & "             check_class = 'span_check_ok';")
            .AppendFormat(nl & "       $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
            .AppendFormat(nl & "       $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
            .Append(nl & "         } else if (data.Error>'') {")
            .Append(nl & "             check_message = data.Error;")
            .Append(nl & "         } else {")
            .Append(nl & "             check_message = getResponseStatusString(data.ResponseStatus);")
            .Append(nl & "         }")
            .Append(nl & "     }")
            .AppendFormat(nl & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)
        End With

        Dim complete As New StringBuilder
        With complete
            .AppendFormat(nl & "  $('#{0}').fadeIn();", div_check_wrapper.ClientID)
            .AppendFormat(nl & "  $('#{0}').fadeOut();", div_loading_wrapper.ClientID)
        End With

        ' The complete fragment fades in the check area and fades out the loading overlay; the
        ' other builders pass none.
        Dim _jQueryAjax_ReRegisterPhone As StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, "", success.ToString, headers.ToString, complete.ToString)
        Return _jQueryAjax_ReRegisterPhone

    End Function

    ''' <summary>
    ''' Ajax call for the new-trial button. Both the failure block and the success block call
    ''' deoverlayButton with handler onClick___ plus the button's client id, so that id must match
    ''' the variable name LoadJS defines.
    ''' </summary>
    Private Function jQueryAjax_ActivateNewTrial() As StringBuilder
        Dim nl As String = Environment.NewLine
        Dim ResponseStatus_status_success As Integer = 9000

        Dim url As String = pURL_ASHX_ActivateNewLicense & Request.Url.Query

        Dim headers As New StringBuilder
        With headers
            .AppendFormat(nl & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError)
            .AppendFormat(nl & " $('#{0}').deoverlayButton({{ handler:onClick___{0} }});", div_page_license_trial_new_start.ClientID)
        End With

        Dim success As New StringBuilder
        With success
            .Append(nl & "     var check_message = 'jqx no data (new trial)', check_class = 'span_check_error';")
            .Append(nl & "     if (data) {")
            .AppendFormat(nl & "   if ((data.ResponseStatus)>{0}) {{", ResponseStatus_status_success)
            .AppendFormat(nl & "       check_message = '{0}';", pt_trialActivationSuccess)
            .Append(nl & "             check_class = 'span_check_ok';")
            .AppendFormat(nl & "       $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
            .AppendFormat(nl & "       $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)

            ' In Qt mode a successful response also hands the license to qtChannel.jsSetLicInfo,
            ' or logs it when qt is absent. closeInternalBrowser then reloads the page after 2500
            ' ms.
            If pResponseMethod_XMLLicense Then
                'QT 
                .Append(nl & "         if (typeof qt != 'undefined') { qtChannel.jsSetLicInfo(data.LicenseKey) } else { console.log('QT-Response', data.LicenseKey) }")
                .Append(nl & "         closeInternalBrowser();")
            End If

            .Append(nl & "         } else if (data.Error>'') {")
            .Append(nl & "             check_message = data.Error;")
            .Append(nl & "         } else {")
            .Append(nl & "             check_message = getResponseStatusString(data.ResponseStatus);")
            .Append(nl & "         }")
            .Append(nl & "     }")
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___{0} }});", div_page_license_trial_new_start.ClientID)
            .AppendFormat(nl & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)
        End With

        Dim _jQueryAjax_ActivateNewTrial As StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, "", success.ToString, headers.ToString, "")
        Return _jQueryAjax_ActivateNewTrial
    End Function

    ''' <summary>
    ''' Ajax call for activation, used twice by LoadJS. With stillValidTrial True it reads
    ''' credentials from the hidden trial fields and restores the running-trial start button; with
    ''' False it reads the form textboxes and restores the activate button. The values are read when
    ''' the call runs, not when the script is built.
    ''' </summary>
    Private Function jQueryAjax_RegisterPhone(stillValidTrial As Boolean) As StringBuilder
        Dim cunr_id As String = IIf(stillValidTrial, hid_stillValidTrial_customerNumber.ClientID, tbox_customerNumber.ClientID)
        Dim lickey_id As String = IIf(stillValidTrial, hid_stillValidTrial_licenseKey.ClientID, tbox_licenseKey.ClientID)
        Dim button_id As String = IIf(stillValidTrial, div_page_license_trial_not_expired_start.ClientID, div_page_license_form_activate.ClientID)
        Dim info As String = IIf(stillValidTrial, pt_trialReactivationSuccess, pt_activationSuccess)

        Dim nl As String = Environment.NewLine
        Dim ResponseStatus_status_success As Integer = 9000
        Dim url As String = pURL_ASHX_RegisterPhone & Request.Url.Query

        Dim form_data As String
        ' form_data becomes a JSON string with CustomerNumber and LicenseKey taken from the chosen
        ' inputs.
        form_data = String.Format("'form_data': JSON.stringify({{ CustomerNumber:$('#{0}').val(), LicenseKey:$('#{1}').val() }})", cunr_id, lickey_id)

        Dim headers As New StringBuilder
        With headers
            .AppendFormat(nl & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError)
            .AppendFormat(nl & " $('#{0}').deoverlayButton({{ handler:onClick___{0} }});", button_id)
        End With

        Dim success As New StringBuilder
        With success
            .Append(nl & "     var check_message = 'jqx no data (register phone)', check_class = 'span_check_error';")
            .Append(nl & "     if (data) {")
            .AppendFormat(nl & "   if ((data.ResponseStatus)>{0}) {{", ResponseStatus_status_success)
            .AppendFormat(nl & "       check_message = '{0}';", info)
            .Append(nl & "             check_class = 'span_check_ok';")
            .AppendFormat(nl & "       $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
            .AppendFormat(nl & "       $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
            If pResponseMethod_XMLLicense Then
                'QT 
                .Append(nl & "         if (typeof qt != 'undefined') { qtChannel.jsSetLicInfo(data.LicenseKey) } else { console.log('QT-Response', data.LicenseKey) }")
                .Append(nl & "         closeInternalBrowser();")
            End If
            .Append(nl & "         } else if (data.Error>'') {")
            .Append(nl & "             check_message = data.Error;")
            ' Inside the error branch, status 3061 also appends a help link for the page language
            ' to .div_check_wrapper. The activate handler removes that link before the next
            ' attempt.
            .AppendFormat(nl & "       if ((data.ResponseStatus)=={0}) {{", 3061) '3061: Product-Key is not valid: Lizenzkey ungültig, bzw. noch nicht gültig!
            .Append(nl & "                 $('.div_check_wrapper').append(")
            .AppendFormat(nl & "               $('<a/>').addClass('help').html('{0}').attr('href', '{1}').attr('target', '_blank')", pt_help, IIf(pRequest.LangCode = 1031, pURI_help_1031, pURI_help_1033))
            .Append(nl & "                 );")
            .Append(nl & "             }")
            .Append(nl & "         } else {")
            .Append(nl & "             check_message = getResponseStatusString(data.ResponseStatus);")
            .Append(nl & "         }")
            .Append(nl & "     }")
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___{0} }});", button_id)
            .AppendFormat(nl & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)
        End With

        Dim _jQueryAjax__jQueryAjax_RegisterPhone As StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, form_data, success.ToString, headers.ToString, "")
        Return _jQueryAjax__jQueryAjax_RegisterPhone
    End Function

    ''' <summary>
    ''' Ajax call for the confirmed deactivate action. In lite mode it targets the lite reset
    ''' handler instead of unregister, and since pIsInLiteMode is read here, LoadLicense must run
    ''' first. Credentials come from the hidden fields that LoadLicense sets only for registered
    ''' phones.
    ''' </summary>
    Private Function jQueryAjax_UnegisterPhone() As StringBuilder
        Dim nl As String = Environment.NewLine
        Dim ResponseStatus_status_success As Integer = 9000

        Dim url As String = IIf(pIsInLiteMode, pURL_ASHX_ResetLite, pURL_ASHX_UnregisterPhone) & Request.Url.Query

        Dim form_data As String
        form_data = String.Format("'form_data': JSON.stringify({{ CustomerNumber:$('#{0}').val(), LicenseKey:$('#{1}').val() }})", hid_customerNumber.ClientID, hid_licenseKey.ClientID)

        Dim headers As New StringBuilder
        With headers
            .AppendFormat(nl & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError)
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___{0} }});", div_page_license_form_deactivate.ClientID)
        End With

        Dim success As New StringBuilder
        With success
            .Append(nl & "     var check_message = 'jqx no data (unregister phone)', check_class = 'span_check_error';")
            .Append(nl & "     if (data) {")
            .AppendFormat(nl & "   if ((data.ResponseStatus)>{0}) {{", ResponseStatus_status_success)
            .AppendFormat(nl & "       check_message = '{0}';", pt_deactivationSuccess)
            .Append(nl & "             check_class = 'span_check_ok';")
            .AppendFormat(nl & "       $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
            .AppendFormat(nl & "       $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
            If pResponseMethod_XMLLicense Then
                'QT 
                .Append(nl & "         if (typeof qt != 'undefined') { qtChannel.jsSetLicInfo(data.LicenseKey) } else { console.log('QT-Response', data.LicenseKey) }")
                .Append(nl & "         closeInternalBrowser();")
            End If
            .Append(nl & "         } else if (data.Error>'') {")
            .Append(nl & "             check_message = data.Error;")
            .Append(nl & "         } else {")
            .Append(nl & "             check_message = getResponseStatusString(data.ResponseStatus);")
            .Append(nl & "         }")
            .Append(nl & "     }")
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___{0} }});", div_page_license_form_deactivate.ClientID)
            .AppendFormat(nl & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)
        End With

        Dim _jQueryAjax__jQueryAjax_UnregisterPhone As StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, form_data, success.ToString, headers.ToString, "")
        Return _jQueryAjax__jQueryAjax_UnregisterPhone
    End Function

    ''' <summary>
    ''' Ajax call behind both go-demo buttons. It posts the hidden credentials, and both the failure
    ''' and the success block rebind both buttons to onClick___div_page_license_trial_go_demo. On
    ''' success it shows the demo-mode text and stores the returned license.
    ''' </summary>
    Private Function jQueryAjax_GenerateDemo() As StringBuilder
        Dim nl As String = Environment.NewLine
        Dim ResponseStatus_status_success As Integer = 9000

        Dim url As String = pURL_ASHX_GenerateDemo & Request.Url.Query

        Dim form_data As String
        form_data = String.Format("'form_data': JSON.stringify({{ CustomerNumber:$('#{0}').val(), LicenseKey:$('#{1}').val() }})", hid_customerNumber.ClientID, hid_licenseKey.ClientID)

        Dim headers As New StringBuilder
        With headers
            .AppendFormat(nl & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError)
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___div_page_license_trial_go_demo }});", div_page_license_trial_new_go_demo.ClientID)
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___div_page_license_trial_go_demo }});", div_page_license_trial_not_expired_go_demo.ClientID)
        End With

        Dim success As New StringBuilder
        With success
            .Append(nl & "     var check_message = 'jqx no data (unregister phone)', check_class = 'span_check_error';")
            .Append(nl & "     if (data) {")
            .AppendFormat(nl & "   if ((data.ResponseStatus)>{0}) {{", ResponseStatus_status_success)
            .AppendFormat(nl & "       check_message = '{0}';", pt_phoneSetInDemoMode)
            .Append(nl & "             check_class = 'span_check_ok';")
            .AppendFormat(nl & "       $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
            .AppendFormat(nl & "       $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
            If pResponseMethod_XMLLicense Then
                'QT
                .Append(nl & "         if (typeof qt != 'undefined') { qtChannel.jsSetLicInfo(data.LicenseKey) } else { console.log('QT-Response', data.LicenseKey) }")
                .Append(nl & "         closeInternalBrowser();")
            End If
            .Append(nl & "         } else if (data.Error>'') {")
            .Append(nl & "             check_message = data.Error;")
            .Append(nl & "         } else {")
            .Append(nl & "             check_message = getResponseStatusString(data.ResponseStatus);")
            .Append(nl & "         }")
            .Append(nl & "     }")
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___div_page_license_trial_go_demo }});", div_page_license_trial_new_go_demo.ClientID)
            .AppendFormat(nl & "$('#{0}').deoverlayButton({{ handler:onClick___div_page_license_trial_go_demo }});", div_page_license_trial_not_expired_go_demo.ClientID)
            .AppendFormat(nl & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)
        End With

        Dim _jQueryAjax_GenerateDemo As StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, form_data, success.ToString, headers.ToString, "")
        Return _jQueryAjax_GenerateDemo
    End Function

    ''' <summary>
    ''' Emits one script block with globals, helper functions, click handlers and a ready function
    ''' that binds the handlers to the server controls by client id. Several parts depend on state
    ''' from LoadLicense: the hidden trial credentials, the pPageSettings flags and, through
    ''' jQueryAjax_UnegisterPhone, pIsInLiteMode.
    ''' </summary>
    Private Sub LoadJS()

        Dim StringBuilder As New StringBuilder
        Dim nl As String = Environment.NewLine


        ' An empty WebShopURL leaves the buy footer without a click handler.
        Dim WebShopURL As String = HelpersAutoprov.PhoneParams.GetAprParamValue(pRequest.schemeParams, "\CompilerValue\WebShopURL")

        '''#####################################################################
        '''###    BEGIN JS 1
        '''#####################################################################

        StringBuilder.AppendFormat(nl & "var enable_xhr = {0};", pJS_enable_xhr.ToString.ToLower)

        '''#####################################################################
        '''###    END JS 1
        '''#####################################################################



        '''#####################################################################
        '''###    BEGIN JS 2
        '''#####################################################################
        'qt phoneIdentity
        If pResponseMethod_XMLLicense Then
            'By default the whole QWebView is inserted in page (without old header/close button). Call window.qtChannel.jsSetFixedSize(0, 100); from js (after QWebChannel connection is set up) to make the header visible with (as example) 100px close to the left side.

            StringBuilder.AppendLine()
            ' In Qt mode the wrapper fills the whole view and the form gets its own background
            ' colour.
            StringBuilder.AppendLine("$(function(){")

            StringBuilder.AppendLine("     $('#div_wrapper').css({ 'display': 'block', 'height': '100%', 'width': '100%' });")


            StringBuilder.AppendLine("     $('.div_page_license_form').css('background', '#e0ffff');")
            StringBuilder.AppendLine("});")

        End If

        ' closeInternalBrowser waits 2500 ms, asks the Qt host to close the internal browser when
        ' qt exists, and then reloads the page in either case.
        StringBuilder.AppendLine("function closeInternalBrowser() {")
        StringBuilder.AppendLine(" window.setTimeout(function() {")
        StringBuilder.AppendLine("     if (typeof qt != 'undefined') qtChannel.jsCloseInternalBrowser();")
        StringBuilder.AppendLine("     window.location.reload();")
        StringBuilder.AppendLine(" }, 2500)")
        StringBuilder.AppendLine("}")

        ' enumResponseStatus lists every ResponseStatus value with its localized description, so
        ' getResponseStatusString can look it up on the client.
        StringBuilder.Append(nl & "var enumResponseStatus = [];")
        For Each rs As Integer In [Enum].GetValues(GetType(HelpersAutoprov.Enums.ResponseStatus))
            StringBuilder.AppendFormat(nl & "enumResponseStatus.push( {{ index:{0}, desc:'{1}' }} );", rs, HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, rs))
        Next

        ' fnPhoneLicCheck treats a missing or zero code as licensed and stores the licensed
        ' softphone API document. On the splash window it starts the phone unless
        ' hid_disableSoftphoneApiStart holds 1; in the settings editor it restarts the phone.
        ' Codes 1, 2 and 3 map to the bad brand, too old and import error texts, and other codes
        ' to an empty text, shown through plir_ERRORFormat after 10 ms.
        StringBuilder.Append(nl & "function fnPhoneLicCheck(lir) {")
        StringBuilder.AppendFormat(nl & "  if (!lir || lir=={0}) {{", 0)
        StringBuilder.AppendFormat(nl & "      $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.licensed, True, False))
        StringBuilder.AppendFormat(nl & "      var disableSoftphoneApiStart = ($('#{0}').val()=='1');", hid_disableSoftphoneApiStart.ClientID)


        If pRequest.Window = HelpersLicenseForm.ParentWindow.LicenseSplash Then
            StringBuilder.Append(nl & "        if (!disableSoftphoneApiStart) startPhone();")
        ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.SettingsEditor Then
            StringBuilder.Append(nl & "        restartPhone();")
        End If

        StringBuilder.Append(nl & "        } else {")
        StringBuilder.Append(nl & "            var txt = '';")
        StringBuilder.Append(nl & "            switch (lir) {")
        StringBuilder.AppendFormat(nl & "          case {0}: txt='{1}'; break;", 1, plir_BadBrand)
        StringBuilder.AppendFormat(nl & "          case {0}: txt='{1}'; break;", 2, plir_LicenseTooOld)
        StringBuilder.AppendFormat(nl & "          case {0}: txt='{1}'; break;", 3, plir_ImportError)
        StringBuilder.Append(nl & "            }")
        StringBuilder.AppendFormat(nl & "      window.setTimeout(function(){{ $('#{0}').AK_AjaxCheckError({{ html:'{1}'.format(lir, txt) }}); }}, 10);", span_check.ClientID, plir_ERRORFormat)
        StringBuilder.Append(nl & "        }")
        StringBuilder.Append(nl & "    }")

        ' restartPhone and startPhone show their message and, after the given timeout or 2000 ms
        ' by default, write the restart or start document into hid_SoftphoneApi. startPhone also
        ' hides the start panel.
        StringBuilder.Append(nl & "function restartPhone(timeout) {")
        StringBuilder.AppendFormat(nl & "  $('#{0}').html('{1}').fadeToggle();", div_phone_starts.ClientID, pt_phoneRestarts)
        StringBuilder.Append(nl & "        if (!timeout) timeout = 2000;")
        StringBuilder.Append(nl & "        window.setTimeout(function(){")
        StringBuilder.AppendFormat(nl & "      $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.restart, True, False))
        StringBuilder.Append(nl & "        }, timeout);")
        StringBuilder.Append(nl & "}")

        StringBuilder.Append(nl & "function startPhone(timeout) {")
        StringBuilder.AppendFormat(nl & "  $('#{0}').hide();", div_page_start.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').html('{1}').fadeToggle();", div_phone_starts.ClientID, pt_phoneStarts)
        StringBuilder.Append(nl & "        if (!timeout) timeout = 2000;")
        StringBuilder.Append(nl & "        window.setTimeout(function(){")
        StringBuilder.AppendFormat(nl & "      $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.start, True, False))
        StringBuilder.Append(nl & "        }, timeout);")
        StringBuilder.Append(nl & "}")

        ' An unknown index yields a fallback text containing the index.
        StringBuilder.Append(nl & "function getResponseStatusString(index){")
        StringBuilder.Append(nl & "    var result = $.grep(enumResponseStatus, function(e){ return e.index == index });")
        StringBuilder.Append(nl & "    if (result.length == 0) return 'No description found for ResponseStatus index ' + index;")
        StringBuilder.Append(nl & "    else return result[0].desc;")
        StringBuilder.Append(nl & "}")

        StringBuilder.Append(nl & "function showInfo(index){")
        StringBuilder.AppendFormat(nl & "  $('#{0}').AK_AjaxCheckReset();", span_check.ClientID)
        ' Uses the same success threshold as the ajax blocks: an index above 9000 is shown as OK
        ' and anything else as an error. Clicking the message resets it.
        StringBuilder.Append(nl & "        if (index>9000) {")
        StringBuilder.AppendFormat(nl & "      $('#{0}').AK_AjaxCheckOK({{ html:getResponseStatusString(index) }});", span_check.ClientID)
        StringBuilder.Append(nl & "        } else {")
        StringBuilder.AppendFormat(nl & "      $('#{0}').AK_AjaxCheckError({{ html:getResponseStatusString(index) }});", span_check.ClientID)
        StringBuilder.Append(nl & "        }")
        StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(){{ $(this).AK_AjaxCheckReset() }});", span_check.ClientID)
        StringBuilder.Append(nl & "}")

        ' Clearing hid_disableSoftphoneApiStart before each user action lets the next
        ' fnPhoneLicCheck start the phone, after SetSoftphoneAPI_Demo had blocked it.
        StringBuilder.Append(nl & "function enableSoftphoneApiStart(){")
        StringBuilder.AppendFormat(nl & "  $('#{0}').val('');", hid_disableSoftphoneApiStart.ClientID)
        StringBuilder.Append(nl & "}")


        'forms onclick - register trial
        StringBuilder.Append(nl & "var onClick___div_page_license_trial_new_start = function(e) {")
        StringBuilder.Append(nl & "    enableSoftphoneApiStart();")
        StringBuilder.Append(nl & "    $(this).overlayButton();")
        ' The ajax code is inlined into the handler body, right after the button is overlaid.
        StringBuilder.Append(jQueryAjax_ActivateNewTrial.ToString)
        StringBuilder.Append(nl & "}")

        'show still valid trial expires infos start phone
        StringBuilder.Append(nl & "var onClick___div_page_license_trial_not_expired_start = function(e) {")
        ' Decided while building the script: if LoadLicense stored still-valid trial credentials,
        ' the button reactivates them through the register handler; otherwise it only starts the
        ' phone.
        If hid_stillValidTrial_customerNumber.Value > "" And hid_stillValidTrial_licenseKey.Value > "" Then
            StringBuilder.Append(nl & "    enableSoftphoneApiStart();")
            StringBuilder.Append(nl & "    $(this).overlayButton();")
            StringBuilder.Append(jQueryAjax_RegisterPhone(True).ToString)
        Else
            StringBuilder.Append(nl & "    startPhone();")
        End If
        StringBuilder.Append(nl & "}")

        'forms onclick - register for time unlimited since #18.08.2015
        StringBuilder.Append(nl & "var onClick___div_page_license_form_activate = function(e) {")
        StringBuilder.AppendFormat(nl & "  var cunr = $.trim($('#{0}').val()), lickey = $.trim($('#{1}').val());", tbox_customerNumber.ClientID, tbox_licenseKey.ClientID)
        ' An empty trimmed customer number shows status 1015 and an empty key shows 1017; both
        ' return before any request is sent.
        StringBuilder.AppendFormat(nl & "  if (!cunr || cunr=='') {{ showInfo({0}); return; }};", 1015)
        StringBuilder.AppendFormat(nl & "  if (!lickey || lickey=='') {{ showInfo({0}); return; }};", 1017)
        StringBuilder.Append(nl & "        enableSoftphoneApiStart();")
        StringBuilder.Append(nl & "        $(this).overlayButton();")
        StringBuilder.AppendFormat(nl & "  $('#{0}').AK_AjaxCheckReset();", span_check.ClientID)
        StringBuilder.Append(nl & "        $('.div_check_wrapper .help').remove();")
        StringBuilder.Append(jQueryAjax_RegisterPhone(False).ToString)
        StringBuilder.Append(nl & "}")

        StringBuilder.Append(nl & "var onClick___div_page_license_trial_go_demo = function(e) {")
        StringBuilder.Append(nl & "        enableSoftphoneApiStart();")
        StringBuilder.AppendFormat(nl & "  $('#{0}').overlayButton();", div_page_license_trial_new_go_demo.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').overlayButton();", div_page_license_trial_not_expired_go_demo.ClientID)
        StringBuilder.Append(jQueryAjax_GenerateDemo.ToString)
        StringBuilder.Append(nl & "}")

        StringBuilder.Append(nl & "var onClick___div_page_license_form_deactivate = function(e) {")
        ' Deactivation only opens the confirm dialog. The dialog's OK button calls deactivate,
        ' which hides the dialog and sends the unregister or lite reset call.
        StringBuilder.Append(nl & "    showConfirm();")
        StringBuilder.Append(nl & "}")

        StringBuilder.Append(nl & "function deactivate() {")
        StringBuilder.Append(nl & "        hideConfirm();")
        StringBuilder.Append(nl & "        enableSoftphoneApiStart();")
        StringBuilder.AppendFormat(nl & "  $('#{0}').overlayButton();", div_page_license_form_deactivate.ClientID)
        StringBuilder.Append(jQueryAjax_UnegisterPhone.ToString)
        StringBuilder.Append(nl & "}")

        StringBuilder.AppendFormat(nl & "function showConfirm() {{ $('#{0}').show(); $('#{1}').show(); }}", div_overlay.ClientID, div_dialog.ClientID)
        StringBuilder.AppendFormat(nl & "function hideConfirm() {{ $('#{0}').hide(); $('#{1}').hide(); }}", div_overlay.ClientID, div_dialog.ClientID)

        StringBuilder.Append(nl & "function resetForm() {")
        StringBuilder.AppendFormat(nl & "  $('#{0}').AK_AjaxCheckReset(); $('#{1}').val(''); $('#{2}').val('');", span_check.ClientID, tbox_customerNumber.ClientID, tbox_licenseKey.ClientID)
        StringBuilder.Append(nl & "}")

        StringBuilder.Append(nl & "$(function(){")
        StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(e){{", a_have_license_info.ClientID)
        StringBuilder.Append(nl & "            e.stopPropagation();")
        If pResponseMethod_XMLLicense Then
            ' In Qt mode the help link is also opened through the host's external browser call.
            ' stopPropagation keeps the click from reaching handlers on parent elements.
            StringBuilder.AppendFormat(nl & "  if (typeof qt != 'undefined') qtChannel.jsOpenExternalBrowser('{0}');", IIf(pRequest.LangCode = 1031, pURI_help_1031, pURI_help_1033))

        End If

        StringBuilder.Append(nl & "        });")
        ' The buy footer opens WebShopURL through the Qt host or in a new window.
        If WebShopURL > "" Then
            StringBuilder.AppendFormat(nl & "$('#{0}').click(function(){{", div_footer_buy.ClientID)
            If pResponseMethod_XMLLicense Then
                StringBuilder.AppendFormat(nl & "  if (typeof qt != 'undefined') qtChannel.jsOpenExternalBrowser('{0}');", WebShopURL)
            Else
                StringBuilder.AppendFormat(nl & "  window.open('{0}');", WebShopURL)
            End If

            StringBuilder.Append(nl & "      });")
        End If
        ' The terminate footer asks the Qt host to terminate the phone. Without Qt it writes a
        ' softphone API document into hid_SoftphoneApi: start for brands 200 to 210 inclusive,
        ' terminate for all others.
        If pResponseMethod_XMLLicense Then
            StringBuilder.AppendFormat(nl & "$('#{0}').click(function(){{", div_footer_terminate.ClientID)
            StringBuilder.Append(nl & "        if (typeof qt != 'undefined') qtChannel.jsTerminatePhone()")
            StringBuilder.Append(nl & "    });")
        Else
            If pRequest.BrandID >= 200 And pRequest.BrandID <= 210 Then
                StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(){{ $('#{1}').val('{2}'); }});", div_footer_terminate.ClientID, hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.start, True, False))
            Else
                StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(){{ $('#{1}').val('{2}'); }});", div_footer_terminate.ClientID, hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.terminate, True, False))
            End If

        End If
        StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(){{", td_start_have_license.ClientID)
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_start.ClientID)
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_license_form.ClientID)
        StringBuilder.Append(nl & "        });")

        ' When LoadLicense disabled the trial entry, its cell is replaced by the deactivated or
        ' trial-expired text and a start button, labelled lite when is_ninja is set and demo
        ' otherwise. In Qt mode that button also runs the go-demo handler.
        If pPageSettings.disable_td_start_have_no_license Then
            'Start-Demo: deaktiviert
            StringBuilder.AppendFormat(nl & "  var $div_start_demo = $('<div/>').addClass('div_button').html('{0}').click(function(){{ startPhone(); }});", IIf(pPageSettings.is_ninja, pr_startAsLite, pt_startAsDemo))
            If pResponseMethod_XMLLicense Then
                StringBuilder.Append(nl & "    $div_start_demo.on('click', onClick___div_page_license_trial_go_demo);")
            Else
                StringBuilder.Append(nl & "    $div_start_demo.click(function(){ startPhone(); });")
            End If
            StringBuilder.AppendFormat(nl & "  $('#{0}').html('{1}').removeClass('td_start_have_no_license').addClass('td_start_have_no_license_disabled').append($div_start_demo);", td_start_have_no_license.ClientID, IIf(pPageSettings.license_is_not_active Or pPageSettings.license_is_deleted, pt_licenseDeactivated, pt_trialExpired))
        End If
        ' In the disabled state a return is inserted, so a click on the cell does not open the
        ' trial panel.
        StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(){{", td_start_have_no_license.ClientID)
        If pPageSettings.disable_td_start_have_no_license Then
            'activate-form: deaktiviert
            StringBuilder.Append(nl & "        return;")
        End If
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_start.ClientID)
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_license_trial.ClientID)
        StringBuilder.Append(nl & "        });")

        StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_form_deactivate);", div_page_license_form_deactivate.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_trial_go_demo);", div_page_license_trial_new_go_demo.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_trial_go_demo);", div_page_license_trial_not_expired_go_demo.ClientID)
        ' In Qt mode the expired panel's go-demo button generates a demo license; otherwise it
        ' only starts the phone.
        If pResponseMethod_XMLLicense Then
            StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_trial_go_demo);", div_page_license_trial_expired_go_demo.ClientID)
        Else
            StringBuilder.AppendFormat(nl & "  $('#{0}').click(function() {{ startPhone(); }});", div_page_license_trial_expired_go_demo.ClientID)
        End If

        StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_form_activate);", div_page_license_form_activate.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_trial_new_start);", div_page_license_trial_new_start.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').on('click', onClick___div_page_license_trial_not_expired_start);", div_page_license_trial_not_expired_start.ClientID)


        StringBuilder.AppendFormat(nl & "  $('#{0}').find('.confirm_button_cancel').click(function() {{ hideConfirm() }});", div_dialog.ClientID)
        StringBuilder.AppendFormat(nl & "  $('#{0}').find('.confirm_button_ok').click(function() {{ deactivate() }});", div_dialog.ClientID)

        ' From the expired panel the form is cleared and shown; the back button below clears the
        ' form and returns to the start panel.
        StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(){{", div_page_license_trial_expired_go_license_form.ClientID)
        StringBuilder.Append(nl & "            resetForm();")
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_license_trial.ClientID)
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_license_form.ClientID)
        StringBuilder.Append(nl & "        });")

        StringBuilder.AppendFormat(nl & "  $('#{0}').click(function(e){{", div_page_license_form_back_button.ClientID)
        StringBuilder.Append(nl & "            resetForm();")
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_start.ClientID)
        StringBuilder.AppendFormat(nl & "      $('#{0}').fadeToggle();", div_page_license_form.ClientID)
        StringBuilder.Append(nl & "        });")

        ' The customer number is checked on every keystroke and on blur; the license key is also
        ' reformatted on each keystroke.
        StringBuilder.AppendFormat(nl & "  $('#{0}')", tbox_customerNumber.ClientID)
        StringBuilder.Append(nl & "                .keyup(function(){ valid_chars(this) })")
        StringBuilder.Append(nl & "                .blur(function(){ valid_chars(this) });")

        StringBuilder.AppendFormat(nl & "  $('#{0}')", tbox_licenseKey.ClientID)
        StringBuilder.Append(nl & "                .keyup(function(){ valid_hex(this); formatLicenseString(this); })")
        StringBuilder.Append(nl & "                .blur(function(){ valid_hex(this) });")
        StringBuilder.Append(nl & "});")
        'page_day
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license", StringBuilder.ToString, True)

        '''#####################################################################
        '''###    END JS 2
        '''#####################################################################
    End Sub

End Class
