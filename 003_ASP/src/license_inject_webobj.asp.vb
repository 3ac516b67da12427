Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports HelpersLicensing_2015.dbTools
Imports HelpersLicensing_2015.PageTools

''' <summary>
''' Page class that serves the softphone licensing screen. It works out which license keys exist for
''' the calling phone, fills server controls and hidden fields from them, and writes all client-side
''' jQuery/Qt bridge script the screen needs, including the AJAX calls to the activation handlers.
''' </summary>
Public Class licensing_devMIA_license
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Server-wide license object read from application state in Page_Init. It supplies the
    ''' dalmeTro scheme list, the autoprovisioning URL and the input for key lookup and sync; every
    ''' later step assumes it was loaded.
    ''' </summary>
    Private pXLicense As AutoprovLibs.ServerLicense.Lic
    Private pRM As System.Resources.ResourceManager
    ''' <summary>
    ''' Parsed request parameters: session, LicID, scheme, brand, window type, language and build
    ''' data. Nearly every method branches on these values, so it must be built before LoadLabels or
    ''' anything after it runs.
    ''' </summary>
    Private pRequest As HelpersLicenseForm.RequestUrlParams
    ''' <summary>
    ''' Key-license helper built with the effective trial-day count and the three resolved table
    ''' names. Within this page it is only constructed, not called.
    ''' </summary>
    Private pHelpersKeysLicense As AutoprovLibs.v1.KeysLicense
    ''' <summary>
    ''' Autoprovisioning helper that LoadLicense uses to fetch candidate keys and to write back
    ''' changed phone details.
    ''' </summary>
    Private pHelpersKeysLicenseAutoprovisioning As AutoprovLibs.v1.KeysLicense.Autoprovisioning

    ''' <summary>
    ''' Timeout value handed unchanged to every generated jQuery AJAX call.
    ''' </summary>
    Private Const pJS_ajax_timeout As Integer = 60

    ''' <summary>
    ''' The handler paths are relative to this page's folder. Each AJAX builder appends the current
    ''' request's query string, so the handler receives the same parameters this page was opened
    ''' with.
    ''' </summary>
    Private Const pURL_ASHX_ActivateNewLicense As String = "../handlers/license_activate_new_trial.ashx"
    Private Const pURL_ASHX_RegisterPhone As String = "../handlers/license_register_phone.ashx"
    Private Const pURL_ASHX_UnregisterPhone As String = "../handlers/license_unregister_phone.ashx"
    Private Const pURL_ASHX_GenerateDemo As String = "../handlers/license_generate_demo.ashx"
    Private Const pURL_ASHX_ResetLite As String = "../handlers/license_reset_lite.ashx"

    ''' <summary>
    ''' Per-request state shared across methods. LoadLicense fills it, ShowDivs2 and the DrawDivs
    ''' methods read and extend it, and LoadJS reads it last to decide which click handlers to emit.
    ''' </summary>
    Private pPageSettings As New PageSettings

    ''' <summary>
    ''' Plain holder of flags and chosen keys; no logic of its own, and every field starts at its
    ''' type default for each request.
    ''' </summary>
    Public Class PageSettings
        ''' <summary>
        ''' Not assigned anywhere in the code shown here, so it keeps its default False.
        ''' </summary>
        Public is_ninja As Boolean
        Public license_is_deleted As Boolean
        Public license_is_not_active As Boolean
        Public disable_td_start_have_no_license As Boolean

        ''' <summary>
        ''' Set only when the trial key has expired. LoadJS then emits a trial-link click handler
        ''' that merely cancels navigation instead of starting an activation.
        ''' </summary>
        Public skip_script_lnk_gotoActivateTrial As Boolean

        ''' <summary>
        ''' Last active, non-deleted test key looked at in LoadLicense, or the first one already
        ''' registered to this LicID. It stays Nothing when no such key exists.
        ''' </summary>
        Public LicenseKey_TRIAL As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey
        ''' <summary>
        ''' Same selection rule as the trial slot, but over active, non-deleted non-test keys.
        ''' </summary>
        Public LicenseKey_REAL As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey

        ''' <summary>
        ''' Set only when a registered key also matches the license key sent in the request. The
        ''' real key is checked before the trial key, so it wins when both match.
        ''' </summary>
        Public LicenseKey_ActuallyInUse As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey

        Public IsDemo As Boolean

        ''' <summary>
        ''' Raised as soon as any candidate fills the matching slot, whether or not that key is
        ''' registered to this phone.
        ''' </summary>
        Public Have_REAL_LicenseKey As Boolean
        Public RealLicenseKeyIsRegistered As Boolean

        Public Have_TRIAL_LicenseKey As Boolean
        ''' <summary>
        ''' True only when the trial's ValidUntil lies after year 1899 and before now. A date in or
        ''' before 1899 is treated as having no expiry, so such a key never counts as expired.
        ''' </summary>
        Public TrialLicenseKeyExpired As Boolean
        Public TrialLicenseKeyIsRegistered As Boolean

        ''' <summary>
        ''' Guards the remote license sync in LoadLicense so it runs at most once per request, even
        ''' though the surrounding loop may repeat.
        ''' </summary>
        Public foreignServerLicenseInfoCollected_lic1 As Boolean
        Public foreignServerLicenseInfoCollected_lic2 As Boolean

        ''' <summary>
        ''' Effective trial length in days. Page_Init sets it to at least 7, and it feeds the key
        ''' helper, the demo action and the trial link text.
        ''' </summary>
        Public TrialDays As Integer
    End Class

    ''' <summary>
    ''' The pt_, plir_, pa_, pr_ and ptStatus_ strings below are localized texts filled by
    ''' LoadLabels. Several are injected into generated JavaScript inside single-quoted literals.
    ''' </summary>
    Private pt_handlerError As String

    Private plir_ERRORFormat As String
    Private plir_BadBrand As String
    Private plir_LicenseTooOld As String
    Private plir_ImportError As String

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

    Private pt_trialActivationSuccess As String
    Private pt_trialReactivationSuccess As String

    Private pt_activationSuccess As String
    Private pt_deactivationSuccess As String
    Private pt_phoneSetInDemoMode As String
    Private pt_startAsDemo As String

    Private pr_startAsLite As String

    Private pt_divStartGoLite As String
    Private pt_btnGoLite As String

    Private pt_lnk_gotoActivateTrial_coninueTrial As String

    Private pt_eldatro_legend As String

    Private pt_eldatro_customerNumber As String

    Private pt_eldatro_footer_buy As String
    Private pt_liteReset As String
    Private pt_liteConfirmReset As String
    Private pt_help As String

    ''' <summary>
    ''' Texts written into the preloader caption while an activation, deactivation, trial activation
    ''' or demo start is in progress.
    ''' </summary>
    Private pa_activation, pa_deactivation As String
    Private pa_trialActivation, pa_startingInDemoMode As String

    ''' <summary>
    ''' Unit names handed to the client countdown widget in DrawDivs_ExistingLicenseInUse_TRIAL.
    ''' </summary>
    Private pt_countdown_days As String
    Private pt_countdown_hours As String
    Private pt_countdown_minutes As String
    Private pt_countdown_seconds As String


    ''' <summary>
    ''' Labels for the table of available keys. They are passed into
    ''' RenderPotentialActivationKey.labels, one header per window type.
    ''' </summary>
    Private pt_availLicense_header_TfrmLicenseSplash As String
    Private pt_availLicense_header_TfrmSettingsEditor As String
    Private pt_availLicense_h_cu As String
    Private pt_availLicense_h_key As String
    Private pt_availLicense_h_validUntil As String
    Private pt_availLicense_btn_activate As String
    Private pt_availLicense_btn_expired As String
    Private pt_availLicense_btn_addNew As String


    ''' <summary>
    ''' Help addresses for the response-status case handled in jQueryAjax_RegisterPhone. Language
    ''' code 1031 selects the first address; any other code selects the second.
    ''' </summary>
    Private Const pURI_help_1031 As String = "https://www.softphone-help.example/pages/extras/faqs.aspx#Telefon fordert Neuaktivierung / Info \""Maximale Lizenzanzahl erreicht (Max Numbers Of Licenses reached)\""&guid=f12ce8f0dbbb4186946e2ce6e2b99d54"
    Private Const pURI_help_1033 As String = "https://www.softphone-help.example/pages/extras/faqs.aspx#Software requires a license reactivation / Response \""Max Numbers of Licenses reached\""&guid=f12ce8f0dbbb4186946e2ce6e2b99d54"

    ''' <summary>
    ''' Status texts shown by SetDiv_phone_status and SetDiv_license_info.
    ''' </summary>
    Private ptStatus_demo As String
    Private ptStatus_lite As String

    Private ptStatus_registered As String
    Private ptStatus_unregistered As String

    Private ptTask_reregistering As String


    ''' <summary>
    ''' CSS classes that SetDiv_phone_status and SetDiv_license_info pick between. The div gets a
    ''' colour class and the icon gets a check or cross glyph, depending on the OK flag.
    ''' </summary>
    Private Const css_div_ok As String = "green"
    Private Const css_div_nok As String = "red"
    Private Const css_i_ok As String = "fa-check-circle"
    Private Const css_i_nok As String = "fa-times-circle"

    ''' <summary>
    ''' Receives the session ID encrypted with itself as the key, in Page_Init.
    ''' </summary>
    Protected WithEvents hid_SoftphoneSession As HiddenField
    Protected WithEvents hid_SoftphoneApi As HiddenField
    ''' <summary>
    ''' Filled only by SetSoftphoneAPI_Demo, with the generated license bytes in Base64.
    ''' </summary>
    Protected WithEvents hid_License As HiddenField

    ''' <summary>
    ''' Filled by SetDiv_license_summary with the key in use. The demo AJAX call reads them, and so
    ''' does the register call when useHiddenFields is True.
    ''' </summary>
    Protected WithEvents hid_customerNumber As HiddenField
    Protected WithEvents hid_licenseKey As HiddenField
    ''' <summary>
    ''' GUID of the key chosen in the available-keys list. The list's activate handler writes it
    ''' client-side, and every register request posts it.
    ''' </summary>
    Protected WithEvents hid_licenseKeyGUID As HiddenField
    ''' <summary>
    ''' Written client-side by the activate buttons in the available-keys list, then read by
    ''' jQueryAjax_RegisterPhone when useTempHiddenField is True.
    ''' </summary>
    Protected WithEvents hid_TEMP_customerNumber As HiddenField
    Protected WithEvents hid_TEMP_licenseKey As HiddenField

    Protected WithEvents hid_havePotentialActivationKeysList As HiddenField

    ''' <summary>
    ''' Set to 1 only by SetSoftphoneAPI_Demo.
    ''' </summary>
    Protected WithEvents hid_disableSoftphoneApiStart As HiddenField

    ''' <summary>
    ''' The four trial and real field pairs are filled in LoadLicense from whichever key ends up in
    ''' each slot. DrawDivs_ExistingLicenseInUse_REAL rewrites the splash real pair.
    ''' </summary>
    Protected WithEvents hid_TfrmSettingsEditor_trial_customerNumber As HiddenField
    Protected WithEvents hid_TfrmSettingsEditor_trial_licenseKey As HiddenField

    Protected WithEvents hid_TfrmSettingsEditor_real_customerNumber As HiddenField
    Protected WithEvents hid_TfrmSettingsEditor_real_licenseKey As HiddenField

    Protected WithEvents hid_TfrmLicenseSplash_trial_customerNumber As HiddenField
    Protected WithEvents hid_TfrmLicenseSplash_trial_licenseKey As HiddenField

    Protected WithEvents hid_TfrmLicenseSplash_real_customerNumber As HiddenField
    Protected WithEvents hid_TfrmLicenseSplash_real_licenseKey As HiddenField

    ''' <summary>
    ''' Caption that each click handler sets just before calling showPreloader.
    ''' </summary>
    Protected WithEvents preloader_text As HtmlGenericControl
    Protected WithEvents git_section_preloader As HtmlGenericControl

    Protected WithEvents div_dialog_deactivate_body As HtmlGenericControl
    Protected WithEvents lit_dialog_deactivate_cancel As Literal
    Protected WithEvents lit_dialog_deactivate_confirm As Literal
    Protected WithEvents btn_dialog_deactivate As HtmlButton
    Protected WithEvents git_section_dialog_deactivate As HtmlGenericControl

    ''' <summary>
    ''' Dialog body that ShowDivs2 moves the available-keys wrapper into when the settings editor is
    ''' the caller.
    ''' </summary>
    Protected WithEvents div_body_dialog_licenses_list As HtmlGenericControl
    Protected WithEvents lit_close_licenses_list As Literal
    Protected WithEvents git_section_dialog_licenses_list As HtmlGenericControl


    ''' <summary>
    ''' These links render with NavigateUrl "#" (set in LoadObjects). Their actions come only from
    ''' the click handlers that LoadJS writes.
    ''' </summary>
    Protected WithEvents lnk_gotoActivateLicense As HyperLink
    Protected WithEvents lnk_infoActivateLicense As HyperLink
    Protected WithEvents lnk_gotoActivateTrial As HyperLink
    Protected WithEvents git_goto_license_trial_link As HtmlGenericControl

    Protected WithEvents div_TfrmLicenseSplash_trial_hint_label As HtmlGenericControl
    Protected WithEvents div_TfrmLicenseSplash_trial_hint_countdown As HtmlGenericControl
    Protected WithEvents div_TfrmLicenseSplash_trial_hint As HtmlGenericControl

    Protected WithEvents lnk_startInDemoMode As HyperLink
    Protected WithEvents git_TfrmLicenseSplash_landing As HtmlGenericControl

    ''' <summary>
    ''' Container that RenderPotentialActivationKey fills. ShowDivs2 and LoadJS treat its
    ''' child-control count and Visible flag as the sign that a key list exists.
    ''' </summary>
    Protected WithEvents git_PotentialActivationKeys_wrapper As HtmlGenericControl

    Protected WithEvents div_header_title As HtmlGenericControl
    Protected WithEvents lit_back As Literal

    Protected WithEvents lbl_customerNumber As HtmlGenericControl
    Protected WithEvents tbox_customerNumber As TextBox
    Protected WithEvents lbl_licenseKey As HtmlGenericControl
    Protected WithEvents tbox_licenseKey As TextBox
    Protected WithEvents btn_activateLicense As HtmlInputButton
    Protected WithEvents div_activateLicense As HtmlGenericControl
    Protected WithEvents btn_deactivateLicense As HtmlInputButton
    Protected WithEvents div_deactivateLicense As HtmlGenericControl

    Protected WithEvents git_info_licid_copy As HtmlGenericControl
    Protected WithEvents git_info_licid_value As HtmlGenericControl
    Protected WithEvents git_info_licid_info As HtmlGenericControl
    Protected WithEvents git_info_licid_icon As HtmlGenericControl


    ''' <summary>
    ''' Input block that LoadObjects re-parents into div_inputs_wrapper for the settings-editor
    ''' window.
    ''' </summary>
    Protected WithEvents div_inputs As HtmlGenericControl

    Protected WithEvents div_TfrmLicenseSplash_footer_buy As HtmlGenericControl
    Protected WithEvents div_TfrmLicenseSplash_footer_terminate As HtmlGenericControl
    Protected WithEvents git_TfrmLicenseSplash_footer As HtmlGenericControl
    Protected WithEvents git_TfrmLicenseSplash As HtmlGenericControl


    ''' <summary>
    ''' The status, summary and info blocks are switched by ShowDivs2. Summary and info are made
    ''' mutually exclusive there.
    ''' </summary>
    Protected WithEvents i_license_status As HtmlGenericControl
    Protected WithEvents lbl_license_status As Label
    Protected WithEvents git_license_status As HtmlGenericControl

    Protected WithEvents lbl_summary_cnt_licenseCounter As Label
    Protected WithEvents val_summary_cnt_licenseCounter As Label
    Protected WithEvents lbl_summary_cnt_registeredPhones As Label
    Protected WithEvents val_summary_cnt_registeredPhones As Label
    Protected WithEvents lbl_summary_cnt_available As Label
    Protected WithEvents val_summary_cnt_available As Label
    Protected WithEvents git_license_summary As HtmlGenericControl

    Protected WithEvents i_license_info As HtmlGenericControl
    Protected WithEvents lbl_license_info As Label
    Protected WithEvents git_license_info As HtmlGenericControl

    Protected WithEvents div_inputs_wrapper As HtmlGenericControl

    Protected WithEvents div_TfrmSettingsEditor_trial_hint_label As HtmlGenericControl
    Protected WithEvents div_TfrmSettingsEditor_trial_hint_countdown As HtmlGenericControl
    Protected WithEvents div_TfrmSettingsEditor_trial_hint As HtmlGenericControl
    Protected WithEvents git_PotentialActivationKeys_hint As HtmlGenericControl
    Protected WithEvents git_PotentialActivationKeys_link As HtmlGenericControl
    Protected WithEvents div_TfrmSettingsEditor_PotentialActivationKeys_placeholder As HtmlGenericControl
    Protected WithEvents div_TfrmSettingsEditor_footer_buy As HtmlGenericControl
    Protected WithEvents git_TfrmSettingsEditor_footer As HtmlGenericControl
    Protected WithEvents git_TfrmSettingsEditor_wrapper As HtmlGenericControl
    Protected WithEvents git_TfrmSettingsEditor As HtmlGenericControl

    ''' <summary>
    ''' Target of every generated AJAX result message. Its ClientID is baked into the scripts.
    ''' </summary>
    Protected WithEvents span_check As HtmlGenericControl
    Protected WithEvents div_check_wrapper As HtmlGenericControl
    Protected WithEvents git_check As HtmlGenericControl

    Protected WithEvents form1 As HtmlForm

    Private Enum LicenseStatus
        NotSet
        demo
        trial_new
        trial_not_expired
        trial_expired
        full_licensed
    End Enum


    Private Sub ImportIT()
    End Sub

    ''' <summary>
    ''' Entry point for the whole page. It registers client assets, loads the license object,
    ''' rejects or redirects certain requests, then loads labels and session data. The controls and
    ''' license state are prepared only when the query string passes CheckQueryString. The client
    ''' script is written last because LoadJS reads state left by the earlier steps.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' Scripts are registered in dependency order: jQuery first, then plugins, the Qt web
        ' channel, the countdown widget and the clipboard helper. All of these are used by script
        ' that LoadJS emits.
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.ak.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/licensing/devMIA/bootstrap/bootstrap.min.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/qwebchannel.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.ak_countdown_1_2.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.clipboard.js", True)

        HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, "~/licensing/devMIA/bootstrap/bootstrap.css", True)
        HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, "~/licensing/devMIA/font-awesome/font-awesome-all.css", True)
        HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, "~/licensing/devMIA/styles/styles.css", True)

        ' If reading application state throws, the error is logged and initialization stops, so
        ' none of the controls or scripts below are prepared.
        Try
            pXLicense = Application("AppVarName_License")
        Catch ex As Exception
            HelpersAutoprov.Log.WriteLog("license.aspx", "LIC = NOTHING" & ex.Message)
            Exit Sub
        End Try

        ' Request parameters are parsed with 1033 as the second argument; LoadLabels also passes
        ' 1033 when resolving resources.
        pRequest = New HelpersLicenseForm.RequestUrlParams(Me.Page.Request, 1033)

        'Die Seite nicht anzeigen Lizensierungsstatus "unregistriert
        If pRequest.LicenseKey = "BA96F6858C78CCE13200" Or
            pRequest.LicID = "7e32dd9d-64ff-4f45-976b-75911f7d5dcc-50d2afbc98b10350d0b0817a0681452c00000000000000000000000000000000" Then
            'Die folgenden Zeilen schicken den Statuscode 406 (inakzeptiert) zurück.
            Response.StatusCode = 406
            ' Clearing the buffer and ending the response sends the client only the 406 status for
            ' the two fixed identifiers checked above. Ending the response stops the rest of this
            ' page's processing for those requests.
            Response.Clear()
            Response.End()
        End If

        ' When the request's scheme GUID belongs to one of the dalmeTro schemes, the request is
        ' sent to the dalmetro license page with the same query string. Response.Redirect ends
        ' this request by default. With an empty GUID the lookup is skipped.
        If pRequest.scheme.GUID > "" AndAlso
           pXLicense.dalmeTro.Find(Function(x) x.SchemeGUID = pRequest.scheme.GUID) IsNot Nothing Then
            Response.Redirect("../dalmetro/license.aspx" & Request.Url.Query)
        End If

        ' The trial length can only be raised by the scheme, never lowered below 7. For example, a
        ' scheme value of 3 or 0 gives 7, and 14 gives 14.
        pPageSettings.TrialDays = Math.Max(pRequest.scheme.trialDays, 7)

        ' Labels have to load before LoadObjects, which copies label text into textbox
        ' placeholders. They also have to load before any script builder, since those embed the
        ' localized strings.
        LoadLabels()

        ' The session ID is encrypted using itself as the key before it goes into a hidden field.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)

        Response.Headers.Add("melvarex_provisioning", "valid")

        ' The three physical table names are resolved first so the key helper can be built against
        ' them.
        Dim ninja_keys_license_codes_table_name As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes)
        Dim ninja_keys_license_codes_keys_table_name As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_keys)
        Dim ninja_keys_license_codes_phoneids_table_name As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_phoneids)

        pHelpersKeysLicense = New AutoprovLibs.v1.KeysLicense(pPageSettings.TrialDays, "3800400887653800", ninja_keys_license_codes_table_name, ninja_keys_license_codes_keys_table_name, ninja_keys_license_codes_phoneids_table_name)
        pHelpersKeysLicenseAutoprovisioning = New AutoprovLibs.v1.KeysLicense.Autoprovisioning

        ' Controls and license state are prepared only for a valid query string. LoadJS still runs
        ' on failure, so it must cope with PageSettings left at its defaults.
        If CheckQueryString() Then
            LoadObjects()
            LoadLicense()
        End If

        LoadJS()
    End Sub

    ''' <summary>
    ''' Resolves the resource manager for the request language, then copies each localized string
    ''' into its field or straight into its control. The string fields must be set before any script
    ''' or label is built.
    ''' </summary>
    Private Sub LoadLabels()

        ' The resource manager comes from the request's language code with 1033 as the other
        ' argument. Every SetString and SetControlString call below reads from it.
        pRM = HelpersAutoprov.Helpers.Resources.GetResourceManager(1033, pRequest.LangCode)

        ' The SetString calls in this block pass False, True; the countdown and available-list
        ' strings further down pass False, False instead.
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

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_lnk_gotoActivateTrial_coninueTrial", pt_lnk_gotoActivateTrial_coninueTrial)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_help", pt_help)

        ' SetControlString fills a control's own text from the resources; the control's own
        ' identity selects the entry.
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_dialog_deactivate_body)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_dialog_deactivate_cancel)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_dialog_deactivate_confirm)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pa_activation", pa_activation)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pa_deactivation", pa_deactivation)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pa_trialActivation", pa_trialActivation)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pa_startingInDemoMode", pa_startingInDemoMode)

        ' The countdown unit texts are loaded with the third flag False, unlike the status and
        ' message texts above.
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_days", pt_countdown_days)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_hours", pt_countdown_hours)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_minutes", pt_countdown_minutes)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_seconds", pt_countdown_seconds)


        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, git_PotentialActivationKeys_hint)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, git_PotentialActivationKeys_link)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_close_licenses_list)

        ' These available-list texts are copied into RenderPotentialActivationKey.labels in
        ' LoadLicense before the table is drawn.
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_header_TfrmLicenseSplash", pt_availLicense_header_TfrmLicenseSplash)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_header_TfrmSettingsEditor", pt_availLicense_header_TfrmSettingsEditor)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_h_cu", pt_availLicense_h_cu)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_h_key", pt_availLicense_h_key)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_h_validUntil", pt_availLicense_h_validUntil)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_btn_activate", pt_availLicense_btn_activate)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_btn_expired", pt_availLicense_btn_expired)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_btn_addNew", pt_availLicense_btn_addNew)


        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_eldatro_legend", pt_eldatro_legend)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_eldatro_customerNumber", pt_eldatro_customerNumber)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_eldatro_footer_buy", pt_eldatro_footer_buy)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_gotoActivateLicense)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_infoActivateLicense)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_startInDemoMode)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_gotoActivateTrial)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_TfrmSettingsEditor_footer_buy)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_TfrmLicenseSplash_footer_buy)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_TfrmLicenseSplash_footer_terminate)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_back)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_header_title)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_customerNumber)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_licenseKey)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_activateLicense)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_deactivateLicense)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_licenseCounter)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_registeredPhones)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_available)

        ' This runs after SetControlString on the same link, so the localized text must contain a
        ' {0} placeholder; it is filled with the effective trial days, for example 7.
        lnk_gotoActivateTrial.Text = String.Format(lnk_gotoActivateTrial.Text, pPageSettings.TrialDays)

    End Sub

    ''' <summary>
    ''' Lays out the page for the calling window. The settings editor gets the inline inputs and
    ''' both buttons, the splash screen only the activate button. It also adds icons to the footer
    ''' links and sets input limits and placeholders.
    ''' </summary>
    Private Sub LoadObjects()
        ' Every window value other than Autoprovisioning, including SplashScreen, takes the splash
        ' layout here.
        Dim isSettingsEditor As Boolean = pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning
        git_TfrmSettingsEditor.Visible = isSettingsEditor
        git_TfrmLicenseSplash.Visible = Not isSettingsEditor

        If (isSettingsEditor) Then
            ' Moving div_inputs into div_inputs_wrapper re-parents the existing control, so it
            ' renders inside the settings-editor section rather than its original place.
            div_inputs_wrapper.Controls.Add(div_inputs)

            DisplayActivateDeactivateButtons(True, True)
        Else
            DisplayActivateDeactivateButtons(True, False)
        End If

        ' The limits are 32 characters for the customer number and 24 for the license key; the
        ' MaxLength property caps what the browser lets a user type.
        tbox_customerNumber.MaxLength = 32
        tbox_licenseKey.MaxLength = 24

        Using icon As New HtmlGenericControl("i")
            icon.Attributes.Add("class", "fal fa-lg fa-shopping-cart")
            ' Inserting at index 0 puts the icon ahead of the localized text that SetControlString
            ' already placed in the footer element.
            div_TfrmSettingsEditor_footer_buy.Controls.AddAt(0, icon)
        End Using

        Using icon As New HtmlGenericControl("i")
            icon.Attributes.Add("class", "fal fa-lg fa-shopping-cart")
            div_TfrmLicenseSplash_footer_buy.Controls.AddAt(0, icon)
        End Using

        Using icon As New HtmlGenericControl("i")
            icon.Attributes.Add("class", "fal fa-lg fa-window-close")
            div_TfrmLicenseSplash_footer_terminate.Controls.AddAt(0, icon)
        End Using

        lnk_gotoActivateLicense.NavigateUrl = "#"
        lnk_gotoActivateTrial.NavigateUrl = "#"
        lnk_startInDemoMode.NavigateUrl = "#"

        ' This reads the label text filled in LoadLabels, so that call must come first or the
        ' placeholders would be empty.
        tbox_customerNumber.Attributes.Add("placeholder", lbl_customerNumber.InnerText)
        tbox_licenseKey.Attributes.Add("placeholder", lbl_licenseKey.InnerText)

        'We don't updating the license info here, but only where the license used in the software get's updated
        lnk_infoActivateLicense.Visible = False

    End Sub

    ''' <summary>
    ''' Toggles the two button containers and sizes them. When both are shown each takes half the
    ''' row (col-6); when only one is shown both get col-12, so the visible one fills the row. For
    ''' example, (True, False) yields col-12 with only activate visible.
    ''' </summary>
    Private Sub DisplayActivateDeactivateButtons(showActivate As Boolean, showDeactivate As Boolean)
        div_activateLicense.Visible = showActivate
        div_deactivateLicense.Visible = showDeactivate

        ' IIf evaluates both branches and returns Object; here both are plain string literals.
        Dim activateCSS As String = IIf(showActivate And showDeactivate, "col-6", "col-12")
        div_activateLicense.Attributes.Add("class", activateCSS)
        div_deactivateLicense.Attributes.Add("class", activateCSS)
    End Sub

    ''' <summary>
    ''' Validates the parsed request in a fixed order and returns False at the first failing check.
    ''' The checks are: decryption error, missing scheme GUID, empty session ID, empty LicID, then
    ''' BrandID 0. On failure it hides the page sections, keeps only the footer, and registers a
    ''' script that overlays the localized error message.
    ''' </summary>
    Private Function CheckQueryString() As Boolean
        Dim result As Boolean = True
        Dim errorStatusName As String = ""

        ' When decryption fails, the generic message is followed by the exception text, and each
        ' newline becomes <br> because the text is later inserted with jQuery .html().
        If Not String.IsNullOrEmpty(pRequest.AESDecryptionException) Then

            result = False
            errorStatusName = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.Autoprovisioning_InvalidSPURIMParams)
            errorStatusName += Environment.NewLine
            errorStatusName += pRequest.AESDecryptionException
            errorStatusName = Replace(errorStatusName, Environment.NewLine, "<br>")

        ElseIf String.IsNullOrEmpty(pRequest.scheme.GUID) Then
            result = False
            errorStatusName = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.Autoprovisioning_CannotDecryptScheme)
        ElseIf pRequest.SessionID = "" Then
            result = False
            errorStatusName = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.Autoprovisioning_EmptySessionID)
            ' Only this case writes a log entry; it records the full request URL.
            HelpersAutoprov.Log.LicenseSDK($"Empty Session ID on: {Request.Url.ToString()}")
        ElseIf pRequest.LicID = "" Then
            result = False
            errorStatusName = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.PhoneStatus_NoLicID)
        ElseIf pRequest.BrandID = 0 Then
            result = False
            errorStatusName = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.Autoprovisioning_InvalidSPPArams)
        End If

        If Not result Then
            git_section_preloader.Visible = False
            git_TfrmLicenseSplash.Visible = False
            git_TfrmSettingsEditor.Visible = False


            ' The footer is moved directly under the form so it stays visible while its original
            ' parent sections are hidden.
            Me.Form.Controls.Add(git_TfrmLicenseSplash_footer)

            HelpersObnorelPublic.HTML.AddCssClass(git_TfrmLicenseSplash_footer, "fixed-bottom")
            ' The footer is pinned to the bottom with a high z-index so it sits above the fixed
            ' error overlay the script creates.
            git_TfrmLicenseSplash_footer.Style.Add("z-index", "2003")

            Dim script_QueryStringCheck As New Text.StringBuilder
            Dim crlf As String = Environment.NewLine

            script_QueryStringCheck.Append(crlf & "$(function(){")
            script_QueryStringCheck.Append(crlf & "        $('<div />').addClass('error_overlay w-100 h-100 fixed-top').appendTo($('body'));")
            script_QueryStringCheck.Append(crlf & "        $('<div />').addClass('error_infobox git_common_center').appendTo($('body'))")
            script_QueryStringCheck.Append(crlf & "            .append( $('<i />').addClass('fal fa-2x fa-exclamation-triangle') )")

            ' The message is inserted into a single-quoted JavaScript string and then parsed as
            ' HTML, which is why newlines were converted to <br> earlier.
            script_QueryStringCheck.AppendFormat(crlf & "      .append( $('<span />').html('{0}') )", errorStatusName)

            script_QueryStringCheck.Append(crlf & "});")
            ' RegisterClientScriptBlock with True adds the script tags. The fixed key means this
            ' block is registered once per page.
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_license_check_query_string", script_QueryStringCheck.ToString, True)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Picks which of the phone's candidate keys are real or trial, whether each is registered to
    ''' this LicID, and which one matches the key the client reports. It optionally syncs remote
    ''' license data and repeats the evaluation, then stores changed phone details and hands off to
    ''' ShowDivs2.
    ''' </summary>
    Private Sub LoadLicense()
        If pRequest.LicID = "" Then
            Exit Sub
        End If

        Dim currentPhoneStatus As HelpersAutoprov.Enums.PhoneStatus

        Dim keepChecking As Boolean = True
        ' The loop repeats only when the remote sync below reports phone IDs. Because the sync
        ' flag stays set, there is at most one extra pass. PageSettings values set in the first
        ' pass remain set during the second.
        While keepChecking
            keepChecking = False


            currentPhoneStatus = HelpersAutoprov.Enums.PhoneStatus.NotSet

            ' Candidate keys come from the scheme, current LicID, previous LicID, the client's
            ' license key and the server license. The same list drives the available-keys table,
            ' the real/trial selection and the fallback search.
            Dim potentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey) = pHelpersKeysLicenseAutoprovisioning.GetPossibleLicenseKeys(pRequest.SchemeGUID, pRequest.LicID, pRequest.PreviousLicID, pRequest.LicenseKey, pXLicense)
            ' On the splash screen the available-keys table is drawn only when at least two
            ' active, non-deleted non-test keys or at least two such test keys exist. For example,
            ' one of each draws nothing, while two test keys draw the table.
            If pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen Then

                Dim activeTrialPotentialActivationKeys As Integer = potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And Not x.IsTestKey).Count
                Dim activeRealPotentialActivationKeys As Integer = potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And x.IsTestKey).Count
                If activeTrialPotentialActivationKeys < 2 And activeRealPotentialActivationKeys < 2 Then
                Else
                    ' Creating the labels object sets the shared label properties that the static
                    ' renderer reads, so this must happen before DrawPotentialActivationKey. It
                    ' replaces any labels set earlier.
                    Dim label_ As New RenderPotentialActivationKey.labels(pt_availLicense_header_TfrmLicenseSplash,
                                                                              pt_availLicense_h_cu,
                                                                              pt_availLicense_h_key,
                                                                              pt_availLicense_h_validUntil,
                                                                              pt_availLicense_btn_activate,
                                                                              pt_availLicense_btn_expired,
                                                                              pt_availLicense_btn_addNew)
                    ' DrawPotentialActivationKey itself exits without touching the wrapper when no
                    ' active, non-deleted key exists.
                    RenderPotentialActivationKey.DrawPotentialActivationKey(pRequest.LicID,
                                                                            git_PotentialActivationKeys_wrapper,
                                                                            potentialActivationKeys)


                End If

            ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning Then

                ' In the settings editor the table is always attempted, with the settings-editor
                ' header text; the count rule used by the splash screen does not apply.
                Dim label_ As New RenderPotentialActivationKey.labels(pt_availLicense_header_TfrmSettingsEditor,
                                                                          pt_availLicense_h_cu,
                                                                          pt_availLicense_h_key,
                                                                          pt_availLicense_h_validUntil,
                                                                          pt_availLicense_btn_activate,
                                                                          pt_availLicense_btn_expired,
                                                                          pt_availLicense_btn_addNew)
                RenderPotentialActivationKey.DrawPotentialActivationKey(pRequest.LicID,
                                                                        git_PotentialActivationKeys_wrapper,
                                                                        potentialActivationKeys)

            End If

            'Jetzt erst wählen wir die wahren kandidaten aus, um uns zu entscheiden, welche Daten checken wir zuerst

            'Prüfen ob wir einen echten Lizenzcode auf diesm Handy haben
            For Each activationKey_license_code As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey In potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And Not x.IsTestKey)
                ' Each candidate overwrites the real slot and its hidden fields until one has an
                ' active registration for this LicID, which ends the loop. Without a registered
                ' key, the slot keeps the last active, non-deleted non-test key in list order.
                pPageSettings.LicenseKey_REAL = activationKey_license_code
                pPageSettings.Have_REAL_LicenseKey = True

                hid_TfrmLicenseSplash_real_customerNumber.Value = pPageSettings.LicenseKey_REAL.CustomerNumber
                hid_TfrmLicenseSplash_real_licenseKey.Value = pPageSettings.LicenseKey_REAL.LicenseKey

                hid_TfrmSettingsEditor_real_customerNumber.Value = pPageSettings.LicenseKey_REAL.CustomerNumber
                hid_TfrmSettingsEditor_real_licenseKey.Value = pPageSettings.LicenseKey_REAL.LicenseKey

                ' Registration here means a PhoneIDs entry whose PhoneId equals the request's
                ' LicID and whose status is the active usage status; entries in other states do
                ' not count.
                If activationKey_license_code.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID And x.PhoneStatus = AutoprovConsts.ninja_keys_license_codes_phone_status.phone_licensing_usage_status_active) IsNot Nothing Then
                    pPageSettings.RealLicenseKeyIsRegistered = True
                    Exit For
                End If
            Next

            ' Same overwrite-until-registered selection as the real keys, applied to active,
            ' non-deleted test keys.
            For Each activationKey_license_code As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey In potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And x.IsTestKey)

                pPageSettings.LicenseKey_TRIAL = activationKey_license_code
                pPageSettings.Have_TRIAL_LicenseKey = True
                ' The year test treats ValidUntil values up to year 1899 as unset. This flag later
                ' chooses between the expired and not-expired trial texts and suppresses the trial
                ' activation script.
                pPageSettings.TrialLicenseKeyExpired = pPageSettings.LicenseKey_TRIAL.ValidUntil.Year > 1899 And pPageSettings.LicenseKey_TRIAL.ValidUntil < Now()

                hid_TfrmLicenseSplash_trial_customerNumber.Value = pPageSettings.LicenseKey_TRIAL.CustomerNumber
                hid_TfrmLicenseSplash_trial_licenseKey.Value = pPageSettings.LicenseKey_TRIAL.LicenseKey

                hid_TfrmSettingsEditor_trial_customerNumber.Value = pPageSettings.LicenseKey_TRIAL.CustomerNumber
                hid_TfrmSettingsEditor_trial_licenseKey.Value = pPageSettings.LicenseKey_TRIAL.LicenseKey

                If activationKey_license_code.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID And x.PhoneStatus = AutoprovConsts.ninja_keys_license_codes_phone_status.phone_licensing_usage_status_active) IsNot Nothing Then
                    pPageSettings.TrialLicenseKeyIsRegistered = True
                    Exit For
                End If
            Next


            ' A key counts as in use only if it is registered to this LicID and also equals the
            ' license key the client sent. A registered key that differs from the client's key
            ' leaves LicenseKey_ActuallyInUse as Nothing.
            If pPageSettings.RealLicenseKeyIsRegistered AndAlso pRequest.LicenseKey = CType(pPageSettings.LicenseKey_REAL, AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey).LicenseKey Then
                pPageSettings.LicenseKey_ActuallyInUse = pPageSettings.LicenseKey_REAL
            ElseIf pPageSettings.TrialLicenseKeyIsRegistered AndAlso pRequest.LicenseKey = CType(pPageSettings.LicenseKey_TRIAL, AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey).LicenseKey Then
                pPageSettings.LicenseKey_ActuallyInUse = pPageSettings.LicenseKey_TRIAL
            End If


            ' Entered only when neither slot found an active registration for this LicID.
            If Not pPageSettings.RealLicenseKeyIsRegistered And Not pPageSettings.TrialLicenseKeyIsRegistered Then

                'Ein Problem, das vielleicht wichtig sein könnte, buchen wir die falsche TrialKey auf ein gleich SchemeGUID
                'Wir holen uns ohne Rücksicht auf Realkey oder Trailkey die Rückgabe
                Dim licenseKey As String = ""

                ' Searches active non-test keys, then active test keys, for any PhoneIDs entry
                ' with this LicID regardless of its status, and keeps the first matching key's
                ' code.
                For Each activationKey_license_code As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey In potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And Not x.IsTestKey)
                    If activationKey_license_code.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID) IsNot Nothing Then
                        licenseKey = activationKey_license_code.LicenseKey
                        Exit For
                    End If
                Next

                If String.IsNullOrEmpty(licenseKey) Then
                    For Each activationKey_license_code As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey In potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And x.IsTestKey)
                        If activationKey_license_code.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID) IsNot Nothing Then
                            licenseKey = activationKey_license_code.LicenseKey
                            Exit For
                        End If
                    Next
                End If

                ' The remote sync runs only if a key in use was already picked, and at most once
                ' per request because of the flag below.
                If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing Then
                    If Not pPageSettings.foreignServerLicenseInfoCollected_lic2 Then
                        pPageSettings.foreignServerLicenseInfoCollected_lic2 = True
                        ' The sync uses the v2 configuration, a 5-second timeout and the
                        ' retrieve-license request type for the in-use key's code.
                        Dim config_license As AutoprovLibs.v2.Structures.Config = AutoprovLibs.v2.Config.GetConfig(False)
                        Dim timeoutSeconds As Integer = 5
                        Dim result As List(Of AutoprovLibs.v2.Structures.Sync.SyncResult) = HelpersAutoprov.dbSync.PhoneLicensing.SyncLicenses(pXLicense, config_license, timeoutSeconds, HelpersAutoprov.Enums.Sync.RequestType.PhoneLicensing_RetrieveLicense, pPageSettings.LicenseKey_ActuallyInUse.LicenseKey)
                        ' A first result reporting more than zero phone-ID rows restarts the loop
                        ' via Continue While, so candidates are fetched again from the synced
                        ' data.
                        If result.Count > 0 AndAlso result.Item(0).CountLicenseCodesPhoneIDs > 0 Then
                            keepChecking = True
                            Continue While
                        End If
                    End If
                End If
            End If

        End While

        ' After the loop, the stored details of this phone's entry on the in-use key are compared
        ' with the request. Any difference in build number, Windows user or local IP sends all
        ' three current values in a single update.
        Dim needsUpdate As Boolean = False
        If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing Then
            ' Matches on LicID alone, so the entry is found whatever its usage status.
            Dim activationKey_license_code_phoneids As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID = pPageSettings.LicenseKey_ActuallyInUse.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID)

            If activationKey_license_code_phoneids IsNot Nothing Then
                If Not HelpersObnorelPublic.Common.StringsEqual(activationKey_license_code_phoneids.SoftwareVersion, pRequest.BuildNumber) Then
                    needsUpdate = True
                End If

                If Not HelpersObnorelPublic.Common.StringsEqual(activationKey_license_code_phoneids.WinUser, pRequest.LocalPCUsername) Then
                    needsUpdate = True
                End If

                If Not HelpersObnorelPublic.Common.StringsEqual(activationKey_license_code_phoneids.LocalIP, pRequest.LocalUserIPAddress) Then
                    needsUpdate = True
                End If

                If needsUpdate Then
                    pHelpersKeysLicenseAutoprovisioning.UpdatePhoneIdInfo(activationKey_license_code_phoneids.GUID, pRequest.BuildNumber, pRequest.LocalUserIPAddress, pRequest.LocalPCUsername)
                End If
            End If
        End If

        ' Display logic runs only after key selection and the optional update have finished,
        ' because it reads the flags and slots set above.
        ShowDivs2()

    End Sub

    ''' <summary>
    ''' Builds a demo license for the client. It generates the license bytes through the licensing
    ''' helper, stores them Base64-encoded, writes a keep-alive softphone API response and flags the
    ''' client not to start the API. The DoAction instance is built with the effective trial days.
    ''' </summary>
    Private Sub SetSoftphoneAPI_Demo(customerNumber As String, licenseKey As String)
        'Zuerst hier ein APR für die KeepAlive Ausstellen
        Dim doAction As New HelpersLicensing_2015.DoAction(pPageSettings.TrialDays)
        Dim responseStatus As HelpersAutoprov.Enums.ResponseStatus = HelpersAutoprov.Enums.ResponseStatus.OK
        Dim license() As Byte = Nothing
        Dim licenseKeyMissed As String = ""


        ' For these two brand IDs the supplied customer number and license key are replaced by
        ' fixed values before the demo is generated.
        If pRequest.BrandID = 12 Or pRequest.BrandID = 652 Then
            customerNumber = "00000000"
            licenseKey = "00000000000000000000"
        End If

        ' The helper receives the application's physical path, the key pair, brand, scheme GUID,
        ' autoprovisioning URL and scheme parameters. It returns the license bytes and a
        ' missed-key string through its last two arguments.
        HelpersLicensing_2015.GenarateDemoAPR(Request.PhysicalApplicationPath,
                                              customerNumber, licenseKey, pRequest.BrandID, pRequest.scheme.GUID,
                                              pXLicense.autoprovURL,
                                              pRequest.schemeParams,
                                              license, licenseKeyMissed)

        ' Convert.ToBase64String throws on Nothing, so this depends on the helper having filled
        ' the license byte array.
        hid_License.Value = Convert.ToBase64String(license, Base64FormattingOptions.None)
        hid_SoftphoneApi.Value = HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.KeepAlive, True, True)
        hid_disableSoftphoneApiStart.Value = 1

    End Sub

    ''' <summary>
    ''' Thin wrapper that asks the LICID helper for a key's phone status using the current LicID,
    ''' its left part and the previous LicID, with False as the final argument.
    ''' </summary>
    Private Function GetPhoneStatus(activationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey) As HelpersAutoprov.Enums.PhoneStatus

        Return HelpersAutoprov.LICID.GetPhoneStatus(activationKey, pRequest.LicID, pRequest.LicID_Left, pRequest.PreviousLicID, False)
    End Function

    ''' <summary>
    ''' Sets visibility, status texts and prefilled values from the key selection. It decides
    ''' whether a key is really active for this phone, where the available-keys list appears,
    ''' whether demo mode is offered, and which DrawDivs method renders key details.
    ''' </summary>
    Private Sub ShowDivs2()
        Dim activationKeyInUse As Boolean = False
        ' A key counts as in use only when it was picked in LoadLicense and still has an active
        ' registration for this LicID.
        If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing AndAlso
           pPageSettings.LicenseKey_ActuallyInUse.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID And x.PhoneStatus = AutoprovConsts.ninja_keys_license_codes_phone_status.phone_licensing_usage_status_active) IsNot Nothing Then
            activationKeyInUse = True
        End If

        Dim countdown_days As Integer, countdown_hours As Integer, countdown_minutes As Integer
        Dim lit_countdown_days As String, lit_countdown_hours As String, lit_countdown_minutes As String
        Dim countdownFormatArgs() As String = {"0", "0", "0", "", "", ""}


        If pPageSettings.LicenseKey_TRIAL IsNot Nothing Then
            If pPageSettings.LicenseKey_TRIAL.ValidUntil.Year > 1899 Then
                Dim TrialA As Date = pPageSettings.LicenseKey_TRIAL.ValidUntil
                Dim diffTimespan As TimeSpan = TrialA.Subtract(Now)

                lit_countdown_days = IIf(diffTimespan.Days = 1, "", pt_pluralDays)
                lit_countdown_hours = IIf(diffTimespan.Hours = 1, "", pt_pluralHours)
                lit_countdown_minutes = IIf(diffTimespan.Minutes = 1, "", pt_pluralMinutes)

                countdown_days = IIf(diffTimespan.Days < 0, 0 - diffTimespan.Days, diffTimespan.Days)
                countdown_hours = IIf(diffTimespan.Hours < 0, 0 - diffTimespan.Hours, diffTimespan.Hours)
                countdown_minutes = IIf(diffTimespan.Minutes < 0, 0 - diffTimespan.Minutes, diffTimespan.Minutes)

                countdownFormatArgs = {CStr(countdown_days), lit_countdown_days, CStr(countdown_hours), lit_countdown_hours, CStr(countdown_minutes), lit_countdown_minutes}
            End If
        End If

        ' All hint and info blocks start hidden; the code below and the DrawDivs methods turn on
        ' only the ones that apply.
        div_TfrmLicenseSplash_trial_hint.Visible = False
        div_TfrmSettingsEditor_trial_hint.Visible = False
        div_TfrmSettingsEditor_PotentialActivationKeys_placeholder.Visible = False

        git_license_info.Visible = False
        git_license_summary.Visible = False

        ' An empty wrapper means DrawPotentialActivationKey drew nothing, so the list is hidden.
        ' LoadJS reads the resulting Visible flag when it builds the back-link handler.
        If git_PotentialActivationKeys_wrapper.Controls.Count = 0 Then
            git_PotentialActivationKeys_wrapper.Visible = False
        Else
            If pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning Then
                ' In the settings editor the list moves into the dialog body. It stays visible
                ' when the request is a demo or no key is in use, and the placeholder that opens
                ' the dialog follows the same flag.
                div_body_dialog_licenses_list.Controls.Add(git_PotentialActivationKeys_wrapper)
                git_PotentialActivationKeys_wrapper.Visible = pRequest.isDemo Or Not activationKeyInUse
                div_TfrmSettingsEditor_PotentialActivationKeys_placeholder.Visible = git_PotentialActivationKeys_wrapper.Visible
            End If

            If pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen Then
                ' On the splash screen, the landing section is hidden with a CSS class so that the
                ' key list takes its place.
                HelpersObnorelPublic.HTML.AddCssClass(git_TfrmLicenseSplash_landing, "git_common_hidden")
            End If
        End If

        ' Demo start is offered when no real key is registered, unless an unexpired trial exists.
        ' For example: real registered gives hidden; no keys gives shown; unexpired trial only
        ' gives hidden; expired trial only gives shown.
        Dim showStartInDemoMode As Boolean = Not pPageSettings.RealLicenseKeyIsRegistered
        If showStartInDemoMode AndAlso pPageSettings.Have_TRIAL_LicenseKey Then
            showStartInDemoMode = pPageSettings.TrialLicenseKeyExpired
        End If
        lnk_startInDemoMode.Visible = showStartInDemoMode

        ' The info block and the license summary are mutually exclusive: the summary shows only
        ' while a key is in use.
        git_license_info.Visible = Not activationKeyInUse
        git_license_summary.Visible = activationKeyInUse

        ' Deactivation is offered only in a non-splash window, and only while a key is in use.
        Dim showDeactivateButton As Boolean = activationKeyInUse And pRequest.Window <> HelpersLicenseForm.ParentWindow.SplashScreen

        DisplayActivateDeactivateButtons(True, showDeactivateButton)

        ' The status line turns green with the registered text or red with the unregistered text,
        ' according to the in-use flag.
        SetDiv_phone_status(activationKeyInUse, IIf(activationKeyInUse, ptStatus_registered, ptStatus_unregistered))

        If Not git_license_info.Visible And Not git_license_summary.Visible Then git_license_status.Style.Add("margin-bottom", "40px")
        If pPageSettings.IsDemo Then SetDiv_license_info(False, ptStatus_demo)

        ' A key in use is rendered as trial or real depending on IsTestKey. Otherwise, on the
        ' splash screen only, any trial and real keys found are drawn as not in use so the user
        ' can activate them.
        If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing AndAlso Not String.IsNullOrEmpty(pPageSettings.LicenseKey_ActuallyInUse.LicenseKey) Then

            If pPageSettings.LicenseKey_ActuallyInUse.IsTestKey Then
                DrawDivs_ExistingLicenseInUse_TRIAL(pPageSettings.LicenseKey_ActuallyInUse, True)
            Else
                DrawDivs_ExistingLicenseInUse_REAL(pPageSettings.LicenseKey_ActuallyInUse, True)

            End If
        ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen Then
            If pPageSettings.Have_TRIAL_LicenseKey Then
                DrawDivs_ExistingLicenseInUse_TRIAL(pPageSettings.LicenseKey_TRIAL, False)
            End If

            If pPageSettings.Have_REAL_LicenseKey Then
                DrawDivs_ExistingLicenseInUse_REAL(pPageSettings.LicenseKey_REAL, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders a real key. When it is in use, the license counts go into the summary block.
    ''' Otherwise the form is prefilled and the raw key data is attached to the activate button for
    ''' the client script.
    ''' </summary>
    Private Sub DrawDivs_ExistingLicenseInUse_REAL(thisActivationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey, activationKeyInUse As Boolean)

        If activationKeyInUse Then
            SetDiv_license_summary(thisActivationKey)
        Else

            ' The textbox gets the masked form of the key, so the raw key travels in the hidden
            ' fields and data attributes. The activate handler sends those attribute values
            ' instead of the textbox text.
            tbox_customerNumber.Text = thisActivationKey.CustomerNumber
            tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCodeHidden(thisActivationKey.LicenseKey)

            hid_TfrmLicenseSplash_real_customerNumber.Value = thisActivationKey.CustomerNumber
            hid_TfrmLicenseSplash_real_licenseKey.Value = thisActivationKey.LicenseKey

            ' These attributes are read into the g_data globals by the activate-button click
            ' handler that LoadJS writes.
            btn_activateLicense.Attributes.Add("data-customer-number", thisActivationKey.CustomerNumber)
            btn_activateLicense.Attributes.Add("data-license-key", thisActivationKey.LicenseKey)
            btn_activateLicense.Attributes.Add("data-license-key-guid", thisActivationKey.GUID)


        End If

    End Sub

    ''' <summary>
    ''' Renders a trial key. It builds the remaining or elapsed time text, shows it as an info line,
    ''' prepares the trial link for activation or marks it expired, and registers a live countdown
    ''' script for the current window.
    ''' </summary>
    Private Sub DrawDivs_ExistingLicenseInUse_TRIAL(thisActivationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey, activationKeyInUse As Boolean)
        ' The settings-editor trial hint is switched on before the window type is checked, so this
        ' happens for splash calls too.
        div_TfrmSettingsEditor_trial_hint.Visible = True
        Dim countdownElementID As String, countdownCSSClass As String
        Dim countdownInitialSeconds As Integer
        Dim countdownInitialization As System.Text.StringBuilder

        Dim countdown_days As Integer, countdown_hours As Integer, countdown_minutes As Integer
        Dim lit_countdown_days As String, lit_countdown_hours As String, lit_countdown_minutes As String
        Dim countdownFormatArgs() As String = {"0", "0", "0", "", "", ""}

        If thisActivationKey IsNot Nothing Then
            ' Countdown arguments are built only for a ValidUntil after year 1899; otherwise they
            ' stay "0", "0", "0" with empty unit labels.
            If thisActivationKey.ValidUntil.Year > 1899 Then
                Dim TrialA As Date = thisActivationKey.ValidUntil
                Dim diffTimespan As TimeSpan = TrialA.Subtract(Now)


                ' A unit label is empty when its component is exactly 1, so localized formats can
                ' attach the plural suffix only for other values. For example, 1 day 5 hours gives
                ' "", pluralHours.
                lit_countdown_days = IIf(diffTimespan.Days = 1, "", pt_pluralDays)
                lit_countdown_hours = IIf(diffTimespan.Hours = 1, "", pt_pluralHours)
                lit_countdown_minutes = IIf(diffTimespan.Minutes = 1, "", pt_pluralMinutes)

                ' Negative components, meaning the trial already ended, are shown as positive
                ' numbers. For example, ended 2 days 3 hours ago gives 2 and 3.
                countdown_days = IIf(diffTimespan.Days < 0, 0 - diffTimespan.Days, diffTimespan.Days)
                countdown_hours = IIf(diffTimespan.Hours < 0, 0 - diffTimespan.Hours, diffTimespan.Hours)
                countdown_minutes = IIf(diffTimespan.Minutes < 0, 0 - diffTimespan.Minutes, diffTimespan.Minutes)

                ' Order matches the format placeholders: {0} days, {1} day suffix, {2} hours, {3}
                ' hour suffix, {4} minutes, {5} minute suffix.
                countdownFormatArgs = {CStr(countdown_days), lit_countdown_days, CStr(countdown_hours), lit_countdown_hours, CStr(countdown_minutes), lit_countdown_minutes}
            End If
        End If


        ' A trial key in use is shown unmasked in the textboxes, unlike a real key, which is
        ' always masked.
        If activationKeyInUse Then
            tbox_customerNumber.Text = thisActivationKey.CustomerNumber
            tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCode(thisActivationKey.LicenseKey)
        End If

        ' For an expired trial, the info line turns red and the trial link text becomes the
        ' expired message. LoadJS is also told to emit a handler that only cancels the click.
        If pPageSettings.TrialLicenseKeyExpired Then
            SetDiv_license_info(False, String.Format(pt_formatTrialTimeSpanExpired, countdownFormatArgs))

            pPageSettings.skip_script_lnk_gotoActivateTrial = True

            lnk_gotoActivateTrial.Text = String.Format(pt_formatTrialTimeSpanExpired, countdownFormatArgs)

        Else
            SetDiv_license_info(True, String.Format(pt_formatTrialTimeSpanNotExpired, countdownFormatArgs))
            ' Only a trial key not yet in use gets data attributes, which the trial-link handler
            ' copies into the g_data globals before registering the phone.
            If Not activationKeyInUse Then
                lnk_gotoActivateTrial.Attributes.Add("data-customer-number", thisActivationKey.CustomerNumber)
                lnk_gotoActivateTrial.Attributes.Add("data-license-key", thisActivationKey.LicenseKey)
                lnk_gotoActivateTrial.Attributes.Add("data-license-key-guid", thisActivationKey.GUID)

            End If
        End If


        countdownElementID = String.Empty
        countdownCSSClass = String.Empty
        countdownInitialSeconds = 0

        ' In the settings editor the countdown always runs, with 45 as its initial-seconds
        ' argument. On the splash screen it runs only for an unexpired trial, with 35, a smaller
        ' CSS variant and a changed link text.
        If pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning Then
            div_TfrmSettingsEditor_trial_hint.Visible = True
            countdownElementID = div_TfrmSettingsEditor_trial_hint_countdown.ClientID
            countdownCSSClass = "div_ak_countdown"
            countdownInitialSeconds = 45

        ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen AndAlso
           (Not pPageSettings.TrialLicenseKeyExpired) Then

            lnk_gotoActivateTrial.Text = pt_lnk_gotoActivateTrial_coninueTrial
            div_TfrmLicenseSplash_trial_hint.Visible = True
            countdownElementID = div_TfrmLicenseSplash_trial_hint_countdown.ClientID
            countdownCSSClass = "div_ak_countdown div_ak_countdown_S"
            countdownInitialSeconds = 35
            HelpersObnorelPublic.HTML.AddCssClass(git_goto_license_trial_link, "main_text_for_countdown")
        End If

        ' An empty element ID means no window matched, so no countdown script is registered.
        If Not String.IsNullOrEmpty(countdownElementID) Then
            countdownInitialization = New Text.StringBuilder
            countdownInitialization.AppendLine("$(function(){")

            ' Doubled braces are not needed here, because this format string has no literal
            ' braces; the single quotes around the unit texts assume they contain no quote
            ' characters.
            countdownInitialization.AppendFormat("_fn_ak_countdown.init($('#{0}'), '{1}', {2}, '{3}', '{4}', '{5}', '{6}');", countdownElementID, countdownCSSClass, countdownInitialSeconds,
                                                          pt_countdown_days,
                                                          pt_countdown_hours,
                                                          pt_countdown_minutes,
                                                          pt_countdown_seconds)

            ' The date is written as six comma-separated numbers: year, two-digit month, day,
            ' 24-hour hour, minute and second, in the server's local time.
            countdownInitialization.AppendFormat("_fn_ak_countdown.set_date({0:yyyy, MM, dd, HH, mm, ss});", thisActivationKey.ValidUntil)
            countdownInitialization.AppendLine("_fn_ak_countdown.start();")
            countdownInitialization.AppendLine("});")
            ' The block is registered under a fixed key, so within one page only the first
            ' countdown registration takes effect.
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_trial_countdown", countdownInitialization.ToString(), True)
        End If
    End Sub

    ''' <summary>
    ''' Shows the status line with the given text and adds the OK or failure colour and icon
    ''' classes; classes are added, never removed.
    ''' </summary>
    Private Sub SetDiv_phone_status(isOK As Boolean, text As String)
        git_license_status.Visible = True
        lbl_license_status.Text = text

        HelpersObnorelPublic.HTML.AddCssClass(git_license_status, IIf(isOK, css_div_ok, css_div_nok))
        HelpersObnorelPublic.HTML.AddCssClass(i_license_status, IIf(isOK, css_i_ok, css_i_nok))
    End Sub

    ''' <summary>
    ''' Same pattern as SetDiv_phone_status, applied to the info label and its icon.
    ''' </summary>
    Private Sub SetDiv_license_info(isOK As Boolean, text As String)
        lbl_license_info.Visible = True
        lbl_license_info.Text = text

        HelpersObnorelPublic.HTML.AddCssClass(git_license_info, IIf(isOK, css_div_ok, css_div_nok))
        HelpersObnorelPublic.HTML.AddCssClass(i_license_info, IIf(isOK, css_i_ok, css_i_nok))
    End Sub

    ''' <summary>
    ''' Fills the license summary for an in-use key. Total is the key's original counter, registered
    ''' is the number of active entries, and available is the total minus active minus
    ''' not-yet-activated entries, never below zero. For example, 5, 2 and 1 give 2 available; 3, 3
    ''' and 1 give 0.
    ''' </summary>
    Private Sub SetDiv_license_summary(thisActivationKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey)
        Dim cnt_registeredPhones As Integer = thisActivationKey.PhoneIDs.FindAll(Function(x) x.PhoneStatus = AutoprovConsts.ninja_keys_license_codes_phone_status.phone_licensing_usage_status_active).Count
        Dim cnt_available As Integer
        Dim cnt_planned As Integer = thisActivationKey.PhoneIDs.FindAll(Function(x) x.PhoneStatus = AutoprovConsts.ninja_keys_license_codes_phone_status.phone_licensing_usage_status_not_activated).Count

        cnt_available = thisActivationKey.PhoneIDs.FindAll(Function(x) x.PhoneStatus = AutoprovConsts.ninja_keys_license_codes_phone_status.phone_licensing_usage_status_stopped).Count
        cnt_available = Math.Max(0, thisActivationKey.LicenseCounterOrig - cnt_registeredPhones - cnt_planned)

        val_summary_cnt_licenseCounter.Text = thisActivationKey.LicenseCounterOrig
        val_summary_cnt_registeredPhones.Text = cnt_registeredPhones
        val_summary_cnt_available.Text = cnt_available


        ' These hidden fields feed the demo request and the register request built with
        ' useHiddenFields.
        hid_customerNumber.Value = thisActivationKey.CustomerNumber
        hid_licenseKey.Value = thisActivationKey.LicenseKey

        ' The customer number is taken from the real-key slot, while the masked key text comes
        ' from the key passed in.
        tbox_customerNumber.Text = pPageSettings.LicenseKey_REAL.CustomerNumber
        tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCodeHidden(thisActivationKey.LicenseKey)
    End Sub

#Region "jQuery Code"


    ''' <summary>
    ''' Builds the JavaScript error-callback body. It passes the localized handler error text, the
    ''' page-wide enable_xhr flag and the status fields of a variable named xhr to the
    ''' AK_AjaxCheckError plugin on the result span.
    ''' </summary>
    Private Function jQueryAjax_OnError() As String
        Dim functionCode As New System.Text.StringBuilder

        ' Doubled braces in AppendFormat become the literal braces of the JavaScript object.
        functionCode.AppendFormat("$('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});",
                                  span_check.ClientID, pt_handlerError)
        Return functionCode.ToString
    End Function

    ''' <summary>
    ''' Builds the completion-callback body: it fades in the result area and fades out the
    ''' preloader, whatever the outcome.
    ''' </summary>
    Private Function jQueryAjax_OnComplete() As String
        Dim functionCode As New System.Text.StringBuilder
        functionCode.AppendFormat("$('#{0}').fadeIn();", git_check.ClientID)
        functionCode.AppendFormat("$('#{0}').fadeOut();", git_section_preloader.ClientID)

        Return functionCode.ToString
    End Function

    ''' <summary>
    ''' Builds the AJAX call that asks the new-trial handler to create and activate a trial key,
    ''' sending no form data. A ResponseStatus above 9000 counts as success. Otherwise the handler's
    ''' Error text is shown, or failing that the localized description of the status.
    ''' </summary>
    Private Function jQueryAjax_ActivateNewTrial() As System.Text.StringBuilder
        Dim crlf As String = Environment.NewLine

        Dim targetURL As String = pURL_ASHX_ActivateNewLicense & Request.Url.Query

        Dim onSuccess As New Text.StringBuilder
        onSuccess.Append(crlf & "     var check_message = 'jqx no data (new trial)', check_class = 'span_check_error';")
        onSuccess.Append(crlf & "     if (data) {")
        onSuccess.AppendFormat(crlf & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        onSuccess.AppendFormat(crlf & "       check_message = '{0}';", pt_trialActivationSuccess)
        onSuccess.Append(crlf & "             check_class = 'span_check_ok';")
        ' On success the returned key is handed to the host application and the internal browser
        ' is closed with reload requested.
        onSuccess.Append(crlf & "             ak__qtChannel__jsSetLicInfo(data.LicenseKey);")
        onSuccess.Append(crlf & "             QT___CloseInternalBrowser(true);")

        onSuccess.Append(crlf & "         } else if (data.Error>'') {")
        onSuccess.Append(crlf & "             console.log('data.Error', data.Error);")
        onSuccess.Append(crlf & "             check_message = data.Error;")
        onSuccess.Append(crlf & "         } else {")
        onSuccess.Append(crlf & "             console.log('data.ResponseStatus', data.ResponseStatus);")
        onSuccess.Append(crlf & "             check_message = getResponseStatusString(data.ResponseStatus);")
        onSuccess.Append(crlf & "         }")
        onSuccess.Append(crlf & "     }")
        ' Runs after every branch, so the result span always receives a message and a class; the
        ' defaults cover a response with no data.
        onSuccess.AppendFormat(crlf & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );",
                               span_check.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(targetURL,
                                          pJS_ajax_timeout,
                                          "",
                                          onSuccess.ToString(),
                                          jQueryAjax_OnError(),
                                          jQueryAjax_OnComplete())

    End Function

    ''' <summary>
    ''' Builds the AJAX call that registers this phone on a key. The three flags choose where the
    ''' customer number and license key are read from, checked in order:
    ''' hid_customerNumber/hid_licenseKey, the TEMP fields, the splash trial fields, and otherwise
    ''' the textboxes. The GUID field is always hid_licenseKeyGUID.
    ''' </summary>
    Private Function jQueryAjax_RegisterPhone(useHiddenFields As Boolean, useTempHiddenField As Boolean, use_hid_TfrmLicenseSplash_trial As Boolean) As System.Text.StringBuilder
        Dim targetCustomerNumber As String = tbox_customerNumber.ClientID
        Dim targetLicenseKey As String = tbox_licenseKey.ClientID
        Dim targetLicenseKeyGUID As String = hid_licenseKeyGUID.ClientID


        If useHiddenFields Then
            targetCustomerNumber = hid_customerNumber.ClientID
            targetLicenseKey = hid_licenseKey.ClientID
        ElseIf useTempHiddenField Then
            targetCustomerNumber = hid_TEMP_customerNumber.ClientID
            targetLicenseKey = hid_TEMP_licenseKey.ClientID
        ElseIf use_hid_TfrmLicenseSplash_trial Then
            targetCustomerNumber = hid_TfrmLicenseSplash_trial_customerNumber.ClientID
            targetLicenseKey = hid_TfrmLicenseSplash_trial_licenseKey.ClientID
        End If

        ' The re-activation text is used only when the hidden fields are the source; every other
        ' source reports the normal activation success text.
        Dim litSuccess As String = IIf(useHiddenFields, pt_trialReactivationSuccess, pt_activationSuccess)

        Dim crlf As String = Environment.NewLine

        Dim targetURL As String = pURL_ASHX_RegisterPhone & Request.Url.Query

        Dim postData As String
        Dim onSuccess As New Text.StringBuilder
        postData = String.Format("'form_data': " &
                                    "JSON.stringify({{ " &
                                        "CustomerNumber:$('#{0}').val(), " &
                                        "LicenseKey:$('#{1}').val(), " &
                                        "LicenseKeyGUID:$('#{2}').val() " &
                                    "}})", targetCustomerNumber, targetLicenseKey, targetLicenseKeyGUID)

        Dim postData_2 As New Text.StringBuilder
        ' The form data is a function, so values are read when the request is sent rather than
        ' when the script is written. It sends the g_data globals when set by a click handler, and
        ' otherwise the values of the selected fields.
        postData_2.Append("'form_data': function() {")
        postData_2.Append("     if (typeof g_dataCustomerNumber != 'undefined' && g_dataLicenseKey != 'undefined' && g_dataLicenseKeyGUID != 'undefined') {")
        postData_2.Append("         console.log('1', JSON.stringify({ CustomerNumber:g_dataCustomerNumber, LicenseKey:g_dataLicenseKey, LicenseKeyGUID:g_dataLicenseKeyGUID }) );")
        postData_2.Append("         return JSON.stringify({ CustomerNumber:g_dataCustomerNumber, LicenseKey:g_dataLicenseKey, LicenseKeyGUID:g_dataLicenseKeyGUID })")
        postData_2.Append("     } else {")
        postData_2.AppendFormat("   console.log('2', JSON.stringify({{ CustomerNumber:$('#{0}').val(), LicenseKey:$('#{1}').val(), LicenseKeyGUID:$('#{2}').val() }}) );", targetCustomerNumber, targetLicenseKey, targetLicenseKeyGUID)
        postData_2.AppendFormat("   return JSON.stringify({{ CustomerNumber:$('#{0}').val(), LicenseKey:$('#{1}').val(), LicenseKeyGUID:$('#{2}').val() }})", targetCustomerNumber, targetLicenseKey, targetLicenseKeyGUID)
        postData_2.Append("     }")
        postData_2.Append("}")

        ' Only this function-style form data reaches the request.
        postData = postData_2.ToString()


        onSuccess.Append(crlf & "     var check_message = 'jqx no data (register phone)', check_class = 'span_check_error';")
        onSuccess.Append(crlf & "     if (data) {")
        onSuccess.AppendFormat(crlf & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        onSuccess.AppendFormat(crlf & "       check_message = '{0}';", litSuccess)
        onSuccess.Append(crlf & "             check_class = 'span_check_ok';")
        onSuccess.Append(crlf & "             ak__qtChannel__jsSetLicInfo(data.LicenseKey);")
        ' data.UriReplaced is passed on, so in the settings editor the browser can reload a URL
        ' supplied by the handler instead of the current one.
        onSuccess.Append(crlf & "             QT___CloseInternalBrowser(true, data.UriReplaced);")
        onSuccess.Append(crlf & "         } else if (data.Error>'') {")
        onSuccess.Append(crlf & "             check_message = data.Error;")

        ' For ResponseStatus 3061, a help link is appended next to the error message. Its address
        ' depends on the request language as described at the constants.
        onSuccess.AppendFormat(crlf & "       if ((data.ResponseStatus)=={0}) {{", 3061)
        onSuccess.Append(crlf & "                 $('.div_check_wrapper').append(")
        onSuccess.AppendFormat(crlf & "               $('<a/>').addClass('help').html('{0}').attr('href', '{1}').attr('target', '_blank')", pt_help, IIf(pRequest.LangCode = 1031, pURI_help_1031, pURI_help_1033))
        onSuccess.Append(crlf & "                 );")
        onSuccess.Append(crlf & "             }")


        onSuccess.Append(crlf & "         } else {")
        onSuccess.Append(crlf & "             check_message = getResponseStatusString(data.ResponseStatus);")
        onSuccess.Append(crlf & "         }")
        onSuccess.Append(crlf & "     }")
        onSuccess.AppendFormat(crlf & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );",
                               span_check.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(targetURL,
                                          pJS_ajax_timeout,
                                          postData,
                                          onSuccess.ToString(),
                                          jQueryAjax_OnError(),
                                          jQueryAjax_OnComplete())

    End Function

    ''' <summary>
    ''' Builds the AJAX call that removes this phone from its key, posting the customer number and
    ''' key taken from the request rather than from any field.
    ''' </summary>
    Private Function jQueryAjax_UnegisterPhone() As System.Text.StringBuilder
        Dim postData As String
        Dim crlf As String = Environment.NewLine

        Dim targetURL As String = pURL_ASHX_UnregisterPhone & Request.Url.Query

        ' Both values are JavaScript-string-encoded because they are placed inside single-quoted
        ' literals in the generated script.
        postData = String.Format("'form_data': JSON.stringify({{ CustomerNumber:'{0}', LicenseKey:'{1}' }})",
                                 System.Web.HttpUtility.JavaScriptStringEncode(pRequest.CuNr),
                                 System.Web.HttpUtility.JavaScriptStringEncode(pRequest.LicenseKey))

        Dim onSuccess As New Text.StringBuilder
        onSuccess.Append(crlf & "     var check_message = 'jqx no data (unregister phone)', check_class = 'span_check_error';")
        onSuccess.Append(crlf & "     if (data) {")
        onSuccess.AppendFormat(crlf & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        onSuccess.AppendFormat(crlf & "       check_message = '{0}';", pt_deactivationSuccess)
        onSuccess.Append(crlf & "             check_class = 'span_check_ok';")
        onSuccess.Append(crlf & "             ak__qtChannel__jsSetLicInfo(data.LicenseKey);")
        onSuccess.Append(crlf & "             QT___CloseInternalBrowser(true);")
        onSuccess.Append(crlf & "         } else if (data.Error>'') {")
        onSuccess.Append(crlf & "             check_message = data.Error;")
        onSuccess.Append(crlf & "         } else {")
        onSuccess.Append(crlf & "             check_message = getResponseStatusString(data.ResponseStatus);")
        onSuccess.Append(crlf & "         }")
        onSuccess.Append(crlf & "     }")
        onSuccess.AppendFormat(crlf & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );",
                               span_check.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(targetURL,
                                          pJS_ajax_timeout,
                                          postData,
                                          onSuccess.ToString(),
                                          jQueryAjax_OnError(),
                                          jQueryAjax_OnComplete())

    End Function


    ''' <summary>
    ''' Builds a register call with no form data, using the plain activation success text. On
    ''' success it neither informs the host nor closes the browser.
    ''' </summary>
    Private Function jQueryAjax_ReRegisterPhone() As System.Text.StringBuilder
        Dim crlf As String = Environment.NewLine

        Dim targetURL As String = pURL_ASHX_RegisterPhone & Request.Url.Query

        Dim onSuccess As New Text.StringBuilder
        onSuccess.Append(crlf & "     var check_message = 'jqx no data (register phone)', check_class = 'span_check_error';")
        onSuccess.Append(crlf & "     if (data) {")
        onSuccess.AppendFormat(crlf & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        onSuccess.AppendFormat(crlf & "       check_message = '{0}';", pt_activationSuccess)
        onSuccess.Append(crlf & "             check_class = 'span_check_ok';")

        onSuccess.Append(crlf & "         } else if (data.Error>'') {")
        onSuccess.Append(crlf & "             check_message = data.Error;")
        onSuccess.Append(crlf & "         } else {")
        onSuccess.Append(crlf & "             check_message = getResponseStatusString(data.ResponseStatus);")
        onSuccess.Append(crlf & "         }")
        onSuccess.Append(crlf & "     }")
        onSuccess.AppendFormat(crlf & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );",
                               span_check.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(targetURL,
                                          pJS_ajax_timeout,
                                          "",
                                          onSuccess.ToString(),
                                          jQueryAjax_OnError(),
                                          jQueryAjax_OnComplete())

    End Function

    ''' <summary>
    ''' Builds the AJAX call that switches this phone to demo mode. It posts the values that
    ''' SetDiv_license_summary stored in the hidden fields, and on success tells the host to close
    ''' the browser without reloading.
    ''' </summary>
    Private Function jQueryAjax_GenerateDemo() As System.Text.StringBuilder
        Dim postData As String
        Dim crlf As String = Environment.NewLine

        Dim targetURL As String = pURL_ASHX_GenerateDemo & Request.Url.Query

        postData = String.Format("'form_data': JSON.stringify({{ CustomerNumber:$('#{0}').val(), LicenseKey:$('#{1}').val() }})",
                                 hid_customerNumber.ClientID, hid_licenseKey.ClientID)

        Dim onSuccess As New Text.StringBuilder
        onSuccess.Append(crlf & "     var check_message = 'jqx no data (unregister phone)', check_class = 'span_check_error';")
        onSuccess.Append(crlf & "     if (data) {")
        onSuccess.AppendFormat(crlf & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        onSuccess.AppendFormat(crlf & "       check_message = '{0}';", pt_phoneSetInDemoMode)
        onSuccess.Append(crlf & "             check_class = 'span_check_ok';")
        onSuccess.Append(crlf & "             ak__qtChannel__jsSetLicInfo(data.LicenseKey);")
        onSuccess.Append(crlf & "             QT___CloseInternalBrowser(false);")
        onSuccess.Append(crlf & "         } else if (data.Error>'') {")
        onSuccess.Append(crlf & "             check_message = data.Error;")
        onSuccess.Append(crlf & "         } else {")
        onSuccess.Append(crlf & "             check_message = getResponseStatusString(data.ResponseStatus);")
        onSuccess.Append(crlf & "         }")
        onSuccess.Append(crlf & "     }")
        onSuccess.AppendFormat(crlf & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );",
                               span_check.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(targetURL,
                                          pJS_ajax_timeout,
                                          postData,
                                          onSuccess.ToString(),
                                          jQueryAjax_OnError(),
                                          jQueryAjax_OnComplete())


    End Function


    ''' <summary>
    ''' Writes the single client script block for the page. It connects to the Qt host, defines
    ''' lookup tables and helper functions, and wires every link and button to the AJAX builders
    ''' above. It reads Visible flags, window type and PageSettings values left by LoadLicense and
    ''' ShowDivs2, so it must run after them.
    ''' </summary>
    Private Sub LoadJS()
        Dim script_license As New System.Text.StringBuilder
        Dim crlf As String = Environment.NewLine
        ' The web shop address comes from the scheme parameters; when it is empty, no buy-link
        ' click handler is written.
        Dim WebShopURL As String = HelpersAutoprov.PhoneParams.GetAprParamValue(pRequest.schemeParams, "\CompilerValue\WebShopURL")

        ' Inside a Qt web view that exposes webChannelTransport, the page obtains the host object
        ' webobj, stores it as window.qtChannel and sets the window to 620 by 420; in a normal
        ' browser this block does nothing.
        script_license.AppendLine("if (typeof qt != 'undefined') {")
        script_license.AppendLine("     if (typeof qt.webChannelTransport != 'undefined') {")
        script_license.AppendLine("         new QWebChannel(qt.webChannelTransport, function(channel){")
        script_license.AppendLine("             var webobj = channel.objects.webobj;")
        script_license.AppendLine("             window.qtChannel = webobj;")
        script_license.AppendFormat("           ak__qtChannel__jsSetFixedSize({0}, {1});", 620, 420)
        script_license.AppendLine()

        script_license.AppendLine("       });")
        script_license.AppendLine("   }")
        script_license.AppendLine("}")


        ' Each ResponseStatus value is pushed with its localized description;
        ' getResponseStatusString uses this list to turn a numeric status into text.
        script_license.AppendLine(" var enumResponseStatus = [];")

        For Each resp As Integer In [Enum].GetValues(GetType(HelpersAutoprov.Enums.ResponseStatus))
            script_license.AppendFormat("   enumResponseStatus.push( {{ index:{0}, desc:'{1}' }} );", resp, HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, resp))
            script_license.AppendLine()
        Next

        ' Declares the enable_xhr flag that the generated error callbacks pass to
        ' AK_AjaxCheckError.
        script_license.AppendFormat(crlf & "  var enable_xhr = {0};", True.ToString.ToLower)
        script_license.AppendLine()

        ' The g_data globals are set by click handlers from data attributes and read by the
        ' register request's form_data function.
        script_license.AppendLine(" var g_dataCustomerNumber, g_dataLicenseKey, g_dataLicenseKeyGUID;")
        script_license.AppendLine()
        script_license.AppendLine()

        ' Waits 500 ms before acting. In the splash screen it closes the internal browser whatever
        ' the arguments. In the settings editor it reloads only when asked: to navigateTo when
        ' given, otherwise to the current URL with an extra isInternalRealod parameter.
        script_license.AppendLine(" function QT___CloseInternalBrowser(doRaloadPage, navigateTo) {")
        script_license.AppendLine("     window.setTimeout(function() {")

        If pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen Then
            script_license.AppendLine("     ak__qtChannel__jsCloseInternalBrowser();")
        ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning Then
            script_license.AppendLine("     if (doRaloadPage) {")
            script_license.AppendLine("         if (typeof navigateTo !== 'undefined') {")
            script_license.AppendLine("             console.log(navigateTo);")
            script_license.AppendLine("             ak__qtChannel__jsOpenInInternalBrowser(navigateTo);")
            script_license.AppendLine("         } else {")
            script_license.AppendLine("             ak__qtChannel__jsOpenInInternalBrowser(window.location.href + '&isInternalRealod=1');")
            script_license.AppendLine("         }")
            script_license.AppendLine("     }")
        End If

        script_license.AppendLine("     }, 500)")
        script_license.AppendLine(" }")

        script_license.AppendLine(" function getResponseStatusString(index){")
        script_license.AppendLine("     var result = $.grep(enumResponseStatus, function(e){ return e.index == index });")
        ' Unknown status values produce a readable fallback text that includes the index.
        script_license.AppendLine("     if (result.length == 0) return 'No description found for ResponseStatus index ' + index;")
        script_license.AppendLine("     else return result[0].desc;")
        script_license.AppendLine(" }")

        ' Selects the span by the literal id span_check, while the AJAX snippets use span_check's
        ' ClientID; both target the same element only if the rendered id is span_check.
        script_license.AppendLine("function clear_span_check(){")
        script_license.AppendLine("     $('#span_check').removeClass().addClass('span_check').html('');")
        script_license.AppendLine("     $('.git_check').hide();")
        script_license.AppendLine("}")


        ' Clears any previous result before showing the preloader. With autoHide the preloader
        ' disappears after 2000 ms; the callers here pass no argument, so it stays until the
        ' completion callback fades it out.
        script_license.AppendLine(" function showPreloader(autoHide){")
        script_license.AppendLine("     clear_span_check();")
        script_license.AppendLine("     $preloader = $('#git_section_preloader');")
        script_license.AppendLine("     $preloader.show();")
        script_license.AppendLine("     if (autoHide) {")
        script_license.AppendLine("         window.setTimeout(function () {")
        script_license.AppendLine("             $preloader.hide();")
        script_license.AppendLine("         }, 2000);")
        script_license.AppendLine("     }")
        script_license.AppendLine(" }")


        script_license.AppendLine(" function hidePreloader() {")
        script_license.AppendLine("     $('#git_section_preloader').hide();")
        script_license.AppendLine("     $('#preloader_text').html('');")
        script_license.AppendLine(" }")


        script_license.AppendLine("$(function(){")

        ' On the splash screen the page height is fixed at 420, matching the height given to the
        ' Qt window.
        If pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen Then
            script_license.AppendLine("     $('html, body, form').each(function(){")
            script_license.AppendFormat("       $(this).height({0});", 420)
            script_license.AppendLine("     });")
        End If

        ' After a copy, the copy icon turns into a check and the value is marked copied for 2000
        ' ms. At 3000 ms the info icon is clicked, which toggles the info box.
        script_license.AppendLine("     var clipboard = new Clipboard('.git_info_licid_copy');")
        script_license.AppendLine("     clipboard.on('success', function(e){")

        script_license.AppendFormat("       $('#{0} i').removeClass('fa-copy').addClass('fa-check-circle');", git_info_licid_copy.ClientID)
        script_license.AppendFormat("       $('#{0}').addClass('copied');", git_info_licid_value.ClientID)
        script_license.AppendLine("         window.setTimeout(function(){")
        script_license.AppendFormat("           $('#{0} i').removeClass('fa-check-circle').addClass('fa-copy');", git_info_licid_copy.ClientID)
        script_license.AppendFormat("           $('#{0}').removeClass('copied');", git_info_licid_value.ClientID)
        script_license.AppendLine("         }, 2000);")
        script_license.AppendLine("         window.setTimeout(function(){")
        script_license.AppendFormat("           $('#{0}').click();", git_info_licid_icon.ClientID)
        script_license.AppendLine("         }, 3000);")
        script_license.AppendLine("     });")
        ' The LicID is shown as text and set as the text to copy; it is JavaScript-string-encoded
        ' because it sits inside single quotes.
        script_license.AppendFormat("   $('#{0}').text('{1}');", git_info_licid_value.ClientID, System.Web.HttpUtility.JavaScriptStringEncode(pRequest.LicID))
        script_license.AppendLine()
        script_license.AppendFormat("   $('#{0}').attr('data-clipboard-text', '{1}');", git_info_licid_copy.ClientID, System.Web.HttpUtility.JavaScriptStringEncode(pRequest.LicID))
        script_license.AppendLine()
        ' Clicking the info icon toggles the info box and swaps the icon between info and close
        ' glyphs according to the box's current visibility.
        script_license.AppendFormat("   $('#{0}').on('click', function(e) {{", git_info_licid_icon.ClientID)
        script_license.AppendLine()
        script_license.AppendFormat("       var git_info_licid_info = $('#{0}');", git_info_licid_info.ClientID)
        script_license.AppendLine()
        script_license.AppendFormat("       var isVisible = $('#{0}').is(':visible');", git_info_licid_info.ClientID)
        script_license.AppendLine()
        script_license.AppendLine("         if ( isVisible === true ) {")
        script_license.AppendLine("             git_info_licid_info.css('display', 'none');")
        script_license.AppendFormat("           $('#{0} i').removeClass('fa-times-circle').addClass('fa-info-circle');", git_info_licid_icon.ClientID)
        script_license.AppendLine("         } else {")
        script_license.AppendLine("             git_info_licid_info.css('display', 'inline-block');")
        script_license.AppendFormat("           $('#{0} i').removeClass('fa-info-circle').addClass('fa-times-circle');", git_info_licid_icon.ClientID)
        script_license.AppendLine("         }")
        script_license.AppendLine("     });")

        ' Both footer buy links open the web shop in the external browser. The URL is inserted as
        ' written in the scheme parameters.
        If Not String.IsNullOrEmpty(WebShopURL) Then
            script_license.AppendFormat("     $('#{0}, #{1}').click(function(){{", div_TfrmLicenseSplash_footer_buy.ClientID, div_TfrmSettingsEditor_footer_buy.ClientID)
            script_license.AppendLine("")
            script_license.AppendFormat("         ak__qtChannel__jsOpenExternalBrowser('{0}');", WebShopURL)
            script_license.AppendLine("")
            script_license.AppendLine("     });")
        End If


        ' The activate link and back buttons switch between the inputs and either the key list or
        ' the landing section. The choice depends on whether ShowDivs2 left the key list visible.
        script_license.AppendLine("     $('#lnk_gotoActivateLicense, .btn_back').click(function (e) {")
        script_license.AppendLine("         e.preventDefault();")
        ' This Visible check is evaluated on the server while the script is built, not in the
        ' browser.
        If git_PotentialActivationKeys_wrapper.Visible Then
            script_license.AppendFormat("         $('#{0}').toggle();", git_PotentialActivationKeys_wrapper.ClientID)
        Else
            script_license.AppendLine("         $('.git_TfrmLicenseSplash_landing').toggle();")
        End If
        script_license.AppendLine("         $('.git_TfrmLicenseSplash_inputs').toggle();")
        script_license.AppendLine("     });")

        script_license.AppendLine("     $('.git_check').click(function(e) {")
        script_license.AppendLine("         clear_span_check();")
        script_license.AppendLine("     });")

        ' The terminate footer asks the host application to end the phone.
        script_license.AppendFormat("   $('#{0}').click(function(){{", div_TfrmLicenseSplash_footer_terminate.ClientID)
        script_license.AppendLine("")
        script_license.AppendLine("         ak__qtChannel__jsTerminatePhone()")
        script_license.AppendLine("     });")


        ' Starting demo mode shows the activation caption and preloader, then sends the demo
        ' request.
        script_license.AppendLine("     $('#lnk_startInDemoMode').on('click', function(e){")
        script_license.AppendLine("         e.preventDefault();")
        script_license.AppendFormat("       $('#{0}').html('{1}');", preloader_text.ClientID, pa_activation)
        script_license.AppendLine("         showPreloader();")
        script_license.Append(jQueryAjax_GenerateDemo())
        script_license.AppendLine("     });")

        ' The trial link always cancels navigation. Unless the trial has expired, it shows the
        ' preloader and waits 1000 ms. It then registers the phone on the existing trial key or
        ' asks for a new trial, depending on whether LoadLicense found one.
        script_license.AppendFormat(crlf & "  $('#{0}').on('click', function(e) {{", lnk_gotoActivateTrial.ClientID)
        script_license.AppendLine("         e.preventDefault();")

        If Not pPageSettings.skip_script_lnk_gotoActivateTrial Then
            script_license.AppendFormat(crlf & "  $('#{0}').html('{1}');", preloader_text.ClientID, pa_trialActivation)
            script_license.AppendLine("         showPreloader();")

            script_license.AppendLine("         let $thisButton = $(this);")
            script_license.AppendLine("         window.setTimeout(function(){")

            ' For an existing trial, the g_data globals come from the link's data attributes. If
            ' they are absent, the register request falls back to the splash trial hidden fields.
            If pPageSettings.Have_TRIAL_LicenseKey Then
                script_license.AppendLine("         g_dataCustomerNumber = $thisButton.attr('data-customer-number');")
                script_license.AppendLine("         g_dataLicenseKey = $thisButton.attr('data-license-key');")
                script_license.AppendLine("         g_dataLicenseKeyGUID = $thisButton.attr('data-license-key-guid');")

                script_license.Append(jQueryAjax_RegisterPhone(False, False, True))
            Else
                script_license.Append(jQueryAjax_ActivateNewTrial())
            End If

            script_license.AppendLine("         }, 1000);")
        End If
        script_license.AppendLine("     });")

        ' The activate button copies its data attributes into the g_data globals before
        ' registering. When those attributes are absent, the form_data function reads the customer
        ' number and key from the textboxes instead.
        script_license.AppendFormat("   $('#{0}').on('click', function(e){{", btn_activateLicense.ClientID)
        script_license.AppendLine("         e.preventDefault();")
        script_license.AppendFormat(crlf & "  $('#{0}').html('{1}');", preloader_text.ClientID, pa_activation)
        script_license.AppendLine("         showPreloader();")    'Loader anzeigen, der nicht auto versteckt wird
        script_license.AppendLine("         g_dataCustomerNumber = $(this).attr('data-customer-number');")
        script_license.AppendLine("         g_dataLicenseKey = $(this).attr('data-license-key');")
        script_license.AppendLine("         g_dataLicenseKeyGUID = $(this).attr('data-license-key-guid');")
        script_license.Append(jQueryAjax_RegisterPhone(False, False, False))
        script_license.AppendLine("     });")


        ' Deactivation happens in two steps: the button opens a confirmation dialog, and only the
        ' dialog's confirm button sends the unregister request. Both handlers select elements by
        ' literal id, so they depend on the rendered ids matching those names.
        script_license.AppendLine("     $('#btn_deactivateLicense').on('click', function(e){")
        script_license.AppendLine("         e.preventDefault();")
        script_license.AppendLine("         $('#git_section_dialog_deactivate').modal('show');")
        script_license.AppendLine("     });")

        script_license.AppendLine("     $('#btn_dialog_deactivate').on('click', function(e){")
        script_license.AppendLine("         e.preventDefault();")
        script_license.AppendLine("         $('#git_section_dialog_deactivate').modal('hide');")
        script_license.AppendFormat(crlf & "  $('#{0}').html('{1}');", preloader_text.ClientID, pa_deactivation)
        script_license.AppendLine("         showPreloader();")
        'Loader anzeigen, der nicht auto versteckt wird
        script_license.Append(jQueryAjax_UnegisterPhone())
        script_license.AppendLine("     });")


        ' Hiding the key list means hiding the wrapper on the splash screen, but closing the list
        ' dialog in the settings editor, since ShowDivs2 moved the wrapper into that dialog there.
        script_license.AppendLine(" function show_git_PotentialActivationKeys(){")
        script_license.AppendFormat("   $('#{0}').show();", git_PotentialActivationKeys_wrapper.ClientID)
        script_license.AppendLine(" }")

        script_license.AppendLine(" function hide_git_PotentialActivationKeys() {")

        If pRequest.Window = HelpersLicenseForm.ParentWindow.SplashScreen Then
            script_license.AppendFormat("   $('#{0}').hide();", git_PotentialActivationKeys_wrapper.ClientID)
        ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning Then
            script_license.AppendFormat(crlf & "  $('#{0}').modal('hide');", git_section_dialog_licenses_list.ClientID)
        End If

        script_license.AppendLine(" }")


        ' The list footer button carries the add-new text. It hides the list and opens empty
        ' inputs so a different key can be typed in.
        script_license.AppendFormat(crlf & "$('#{0} .footer .btn_deactivateLicense').on('click', function(e){{", git_PotentialActivationKeys_wrapper.ClientID)
        script_license.AppendLine("         e.preventDefault();")

        script_license.AppendLine("         hide_git_PotentialActivationKeys();")
        script_license.AppendLine("         //$('#lnk_gotoActivateLicense').click();")
        script_license.AppendLine("         $('.git_TfrmLicenseSplash_landing').hide();")
        script_license.AppendLine("         $('.git_TfrmLicenseSplash_inputs').show();")


        script_license.AppendFormat(crlf & "  $('#{0}').val('');", tbox_customerNumber.ClientID)
        script_license.AppendFormat(crlf & "  $('#{0}').val('');", tbox_licenseKey.ClientID)


        script_license.AppendLine("     });")


        ' Activate buttons in the key list copy their customer number and key into the TEMP hidden
        ' fields and their GUID into hid_licenseKeyGUID. The register request then reads the TEMP
        ' fields.
        script_license.AppendFormat(crlf & "$('#{0} .btn_activateLicense').on('click', function(e){{", git_PotentialActivationKeys_wrapper.ClientID)
        script_license.AppendLine("         e.preventDefault();")

        ' Only the settings editor closes the list dialog first; on the splash screen the list
        ' stays where it is while the request runs.
        If pRequest.Window = HelpersLicenseForm.ParentWindow.Autoprovisioning Then
            script_license.AppendLine("         hide_git_PotentialActivationKeys();")
        End If

        script_license.AppendLine("         let dataCustomerNumber = $(this).attr('data-customer-number');")
        script_license.AppendLine("         let dataLicenseKey = $(this).attr('data-license-key');")
        script_license.AppendLine("         let dataLicenseKeyGUID = $(this).attr('data-license-key-guid');")

        ' Each value is copied only when its attribute is non-empty; otherwise the hidden field
        ' keeps what it already held.
        script_license.AppendFormat(crlf & "  if (dataCustomerNumber.length > 0) $('#{0}').val(dataCustomerNumber);", hid_TEMP_customerNumber.ClientID)
        script_license.AppendFormat(crlf & "  if (dataLicenseKey.length > 0) $('#{0}').val(dataLicenseKey);", hid_TEMP_licenseKey.ClientID)

        script_license.AppendFormat(crlf & "  if (dataLicenseKeyGUID.length > 0) $('#{0}').val(dataLicenseKeyGUID);", hid_licenseKeyGUID.ClientID)

        script_license.AppendFormat(crlf & "  $('#{0}').html('{1}');", preloader_text.ClientID, pa_activation)
        script_license.AppendLine("         showPreloader();")    'Loader anzeigen, der nicht auto versteckt wird
        script_license.Append(jQueryAjax_RegisterPhone(False, True, False))
        script_license.AppendLine("     });")


        ' The potential-keys link in the settings editor opens the dialog that holds the key list.
        script_license.AppendFormat(crlf & "$('#{0}').on('click', function(e){{", git_PotentialActivationKeys_link.ClientID)
        script_license.AppendLine("         e.preventDefault();")
        script_license.AppendFormat(crlf & "  $('#{0}').modal('show');", git_section_dialog_licenses_list.ClientID)
        script_license.AppendLine("     });")

        ' Each bridge wrapper calls the Qt host object when qt exists. Outside Qt, most only log
        ' to the console, while the two open-browser wrappers fall back to window.open.
        script_license.AppendLine(" ak__qtChannel__jsSetFixedSize = function(width, height) {")
        script_license.AppendLine("     (typeof qt !== 'undefined') ? qtChannel.jsSetFixedSize(width, height) : console.log('QT-SetFixedSize', width + ':' + height);")
        script_license.AppendLine(" }")
        script_license.AppendLine(" ak__qtChannel__jsSetLicInfo = function(data) {")
        script_license.AppendLine("     (typeof qt !== 'undefined') ? qtChannel.jsSetLicInfo(data) : console.log('QT-SetLicInfo', data);")
        script_license.AppendLine(" }")
        script_license.AppendLine(" ak__qtChannel__jsCloseInternalBrowser = function() {")
        script_license.AppendLine("     (typeof qt !== 'undefined') ? qtChannel.jsCloseInternalBrowser() : console.log('QT-CloseInternalBrowser');")
        script_license.AppendLine(" }")
        script_license.AppendLine(" ak__qtChannel__jsTerminatePhone = function() {")
        script_license.AppendLine("     (typeof qt !== 'undefined') ? qtChannel.jsTerminatePhone() : console.log('QT-TerminatePhone');")
        script_license.AppendLine(" }")
        script_license.AppendLine(" ak__qtChannel__jsOpenExternalBrowser = function(uri) {")
        script_license.AppendLine("     (typeof qt !== 'undefined') ? qtChannel.jsOpenExternalBrowser(uri) : window.open(uri);")
        script_license.AppendLine(" }")
        script_license.AppendLine(" ak__qtChannel__jsOpenInInternalBrowser = function(uri) {")
        script_license.AppendLine("     (typeof qt !== 'undefined') ? qtChannel.jsOpenInInternalBrowser(uri) : window.open(uri);")
        script_license.AppendLine(" }")
        script_license.AppendLine("});")

        ' The whole script is registered once under a fixed key, with script tags added by the
        ' framework.
        Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_license", script_license.ToString, True)
    End Sub

    ''' <summary>
    ''' Static helper that renders the available-keys list for this phone into a wrapper control: a
    ''' header row, a table of keys with activate buttons, and a footer button.
    ''' </summary>
    Private Class RenderPotentialActivationKey
        ''' <summary>
        ''' Constructing an instance only writes the shared properties, so every renderer call
        ''' afterwards uses the labels from the latest construction.
        ''' </summary>
        Public Class labels
            Public Shared Property pt_availLicense_header As String
            Public Shared Property pt_availLicense_cunr As String
            Public Shared Property pt_availLicense_key As String
            Public Shared Property pt_availLicense_validUntil As String
            Public Shared Property pt_availLicense_btn_activate As String
            Public Shared Property pt_availLicense_btn_expired As String
            Public Shared Property pt_availLicense_btn_addNew As String


            Public Sub New(inHeader As String, inCuNr As String, inKey As String, inValidUntil As String, inBtnActivate As String, inBtnExpired As String, inBtnAddNew As String)
                pt_availLicense_header = inHeader
                pt_availLicense_cunr = inCuNr
                pt_availLicense_key = inKey
                pt_availLicense_validUntil = inValidUntil
                pt_availLicense_btn_activate = inBtnActivate
                pt_availLicense_btn_expired = inBtnExpired
                pt_availLicense_btn_addNew = inBtnAddNew
            End Sub
        End Class

        ''' <summary>
        ''' Adds a Bootstrap row with vertical spacing, centred alignment and an extra class to the
        ''' wrapper, and returns it so content can be added.
        ''' </summary>
        Private Shared Function AppendRow(wrapperControl As HtmlGenericControl, cssClass As String) As HtmlGenericControl
            Dim div_row As New HtmlGenericControl("div")
            div_row.Attributes.Add("class", "row my-2 align-items-center " & cssClass)
            wrapperControl.Controls.Add(div_row)
            Return div_row
        End Function

        ''' <summary>
        ''' Creates a div with the given inner HTML and class; it does not attach the div to any
        ''' parent.
        ''' </summary>
        Private Shared Function AppendCol(innerHTML As String, cssClass As String) As HtmlGenericControl
            Dim col As New HtmlGenericControl("div")
            col.InnerHtml = innerHTML
            With col
                .Attributes.Add("class", cssClass)
            End With
            Return col
        End Function

        ''' <summary>
        ''' Creates an activate button labelled for active or expired use, disabled for expired
        ''' keys. Only non-empty values become data attributes, and the client handler reads these
        ''' attributes. This variant includes a col-2 column class.
        ''' </summary>
        Private Shared Function AppendActivateButton(customerNumber As String, licenseKey As String, licenseKeyGUID As String, disabled As Boolean) As HtmlButton
            Dim btn As New HtmlButton
            btn.InnerHtml = IIf(disabled, labels.pt_availLicense_btn_expired, labels.pt_availLicense_btn_activate)
            btn.Disabled = disabled

            With btn
                .Attributes.Add("class", "col-2 btn btn-sm btn-primary btn_activateLicense " & IIf(disabled, "disabled", ""))
                If Not String.IsNullOrEmpty(customerNumber) Then .Attributes.Add("data-customer-number", customerNumber)
                If Not String.IsNullOrEmpty(licenseKey) Then .Attributes.Add("data-license-key", licenseKey)
                If Not String.IsNullOrEmpty(licenseKeyGUID) Then .Attributes.Add("data-license-key-guid", licenseKeyGUID)
            End With
            Return btn
        End Function


        ''' <summary>
        ''' Same button as AppendActivateButton without the column class, for use inside table
        ''' cells.
        ''' </summary>
        Private Shared Function AppendActivateButton_WithoutColClass(customerNumber As String, licenseKey As String, licenseKeyGUID As String, disabled As Boolean) As HtmlButton
            Dim btn As New HtmlButton
            btn.InnerHtml = IIf(disabled, labels.pt_availLicense_btn_expired, labels.pt_availLicense_btn_activate)
            btn.Disabled = disabled

            With btn
                .Attributes.Add("class", "btn btn-sm btn-primary btn_activateLicense " & IIf(disabled, "disabled", ""))
                If Not String.IsNullOrEmpty(customerNumber) Then .Attributes.Add("data-customer-number", customerNumber)
                If Not String.IsNullOrEmpty(licenseKey) Then .Attributes.Add("data-license-key", licenseKey)
                If Not String.IsNullOrEmpty(licenseKeyGUID) Then .Attributes.Add("data-license-key-guid", licenseKeyGUID)
            End With
            Return btn
        End Function

        ''' <summary>
        ''' Creates the full-width footer button. Its btn_deactivateLicense class is what the
        ''' list-footer click handler in LoadJS binds to, even though the label is the add-new text.
        ''' </summary>
        Private Shared Function AppendCloseButton() As HtmlGenericControl
            Dim thisDiv As New HtmlGenericControl("div")
            thisDiv.InnerHtml = labels.pt_availLicense_btn_addNew
            With thisDiv
                .Attributes.Add("class", "col btn btn-sm btn-primary w-100 btn_deactivateLicense")
            End With
            Return thisDiv
        End Function

        ''' <summary>
        ''' Draws the list from active, non-deleted keys only. Without any, it returns before
        ''' clearing, so an untouched wrapper keeps zero children and ShowDivs2 hides it. Otherwise
        ''' existing content is replaced by the three rows.
        ''' </summary>
        Friend Shared Sub DrawPotentialActivationKey(licid As String, wrapperControl As HtmlGenericControl, potentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey))
            Dim activePotentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey) = potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive)
            If activePotentialActivationKeys.Count = 0 Then Exit Sub

            wrapperControl.Controls.Clear()

            Dim div As HtmlGenericControl

            div = AppendRow(wrapperControl, "hint")
            div.Controls.Add(AppendCol(labels.pt_availLicense_header, "col"))

            div = AppendRow(wrapperControl, "div_table_fixed")
            div.Controls.Add(DrawTable(licid, activePotentialActivationKeys))

            div = AppendRow(wrapperControl, "footer")
            div.Controls.Add(AppendCloseButton)
        End Sub

        ''' <summary>
        ''' Builds the key table with one row per active key that has a PhoneIDs entry for this
        ''' LicID in any status; keys without such an entry are left out.
        ''' </summary>
        Private Shared Function DrawTable(licid As String, activePotentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey)) As Table
            Dim tbl As New Table

            Dim header As New TableHeaderRow
            tbl.Controls.Add(header)
            With header
                .Cells.Add(New TableHeaderCell With {.Text = labels.pt_availLicense_cunr})
                .Cells.Add(New TableHeaderCell With {.Text = labels.pt_availLicense_key})
                ' The unlabelled third header cell belongs to the button column.
                .Cells.Add(New TableHeaderCell)
                .Cells.Add(New TableHeaderCell With {.Text = labels.pt_availLicense_validUntil})
            End With

            For Each act As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey In activePotentialActivationKeys
                If act.PhoneIDs.Find(Function(x) x.PhoneId = licid) IsNot Nothing Then
                    ' Test keys show the full code and their ValidUntil date, other keys show a
                    ' masked code and an infinity sign. For example, a non-test key gets the
                    ' masked key and an infinity sign in the last column.
                    Dim formattedKey As String = IIf(act.IsTestKey,
                                                     HelpersLicenseForm.Formatting.FormatCode(act.LicenseKey),
                                                     HelpersLicenseForm.Formatting.FormatCodeHidden(act.LicenseKey))

                    Dim formattedValidUntil As String = IIf(act.IsTestKey, HelpersObnorelPublic.Common.MySqlDate(act.ValidUntil, True), "&infin;")
                    ' Only test keys can count as expired; an expired key gets a disabled button
                    ' with the expired label and a red date cell.
                    Dim isExpired As Boolean = act.IsTestKey AndAlso act.ValidUntil < Now
                    Dim row As New TableRow

                    tbl.Rows.Add(row)
                    row.Cells.Add(New TableCell With {.Text = act.CustomerNumber})
                    row.Cells.Add(New TableCell With {.Text = formattedKey})

                    Dim cell_btn As New TableCell
                    cell_btn.Controls.Add(AppendActivateButton_WithoutColClass(act.CustomerNumber, act.LicenseKey, act.GUID, isExpired))
                    row.Cells.Add(cell_btn)

                    row.Cells.Add(New TableCell With {.Text = formattedValidUntil, .CssClass = IIf(isExpired, " red", "")})
                End If
            Next

            Return tbl
        End Function

    End Class

#End Region

End Class
