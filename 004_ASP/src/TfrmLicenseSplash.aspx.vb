Imports AutoprovLibs

''' <summary>
''' Page that does all of its work in Init. It reads the server license from Application state and
''' parses the query string. It may redirect to a sibling license page, loads localized labels, and
''' sorts the keys found for the request into a real key and a trial key. It then either emits
''' script that re-registers the phone at once, or shows the wizard with a countdown. All client
''' behavior is produced as script strings registered on the page, and the AJAX results are written
''' into hidden fields such as hid_License and hid_SoftphoneApi.
''' </summary>
Public Class licensing_calranex_v2_license_TfrmLicenseSplash

    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Controls"

    ''' <summary>
    ''' Set in Init to the request session ID encrypted with that same session ID as key; it stays
    ''' empty when Init stops early because the server license cannot be cast.
    ''' </summary>
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Client script writes data.LicenseKey here after any AJAX handler reports a status above OK;
    ''' the server never sets it in this class.
    ''' </summary>
    Protected WithEvents hid_License As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Receives softphone API XML on the client only: the session XML from fnPhoneLicCheck, the
    ''' start, restart or terminate XML, or data.SoftphoneAPI returned by a handler.
    ''' </summary>
    Protected WithEvents hid_SoftphoneApi As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' fnPhoneLicCheck reads this field, and a value of '1' stops it from calling startPhone;
    ''' nothing in this class assigns it.
    ''' </summary>
    Protected WithEvents hid_disableSoftphoneApiStart As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Filled by LoadLicense with the customer number and key of the chosen real key; keeps its
    ''' markup value when no real key is found.
    ''' </summary>
    Protected WithEvents hid_real_customerNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_real_licenseKey As Global.System.Web.UI.WebControls.HiddenField
    ''' <summary>
    ''' Same as the real fields, but for the chosen test (trial) key.
    ''' </summary>
    Protected WithEvents hid_trial_customerNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_trial_licenseKey As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents btn_terminateSoftware As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' ShowInfo places its message HTML here unescaped.
    ''' </summary>
    Protected WithEvents div_dialog_body As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lit_dialog_deactivate_cancel As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents lit_dialog_deactivate_confirm As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents btn_dialog_deactivate As Global.System.Web.UI.HtmlControls.HtmlButton
    Protected WithEvents div_dialog_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Modal used by ShowInfo; its ClientID is written into the generated script, so the script
    ''' follows whatever ID ASP.NET renders.
    ''' </summary>
    Protected WithEvents git_section_dialog As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_loading_body As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents img_loading_image As Global.System.Web.UI.WebControls.Image
    Protected WithEvents div_loading_image As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Modal that _fn_showLoading locks open and _fn_hideLoading closes; every AJAX action opens it
    ''' first.
    ''' </summary>
    Protected WithEvents git_section_loading As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_message_icon As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_message_body As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lit_error_close As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents div_section_message_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Result modal driven by _fn_showMessage; successful results lock it open with no footer.
    ''' </summary>
    Protected WithEvents git_section_message As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_wizard_goto_trial_master As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_wizard_goto_trial_sub As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btn_wizard_goto_trial As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Of this row and wizard_landing_row_lite_enabled, ShowDivs2 hides exactly one, chosen by
    ''' isNinja.
    ''' </summary>
    Protected WithEvents wizard_landing_row_lite_disabled As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_wizard_goto_lite_master As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_wizard_goto_lite_sub As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btn_wizard_goto_lite As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_or As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_wizard_goto_trial_2_master As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_wizard_goto_trial_2_sub As Global.System.Web.UI.WebControls.Label
    Protected WithEvents btn_wizard_goto_trial_2 As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents wizard_landing_row_lite_enabled As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btn_wizard_goto_real As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' The landing panel and wizard_options are switched on the client by the back, real and trial
    ''' click handlers in LoadJS; the server never changes their visibility.
    ''' </summary>
    Protected WithEvents wizard_landing As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lit_option_real_header As Global.System.Web.UI.WebControls.Literal
    Protected WithEvents lbl_customerNumber As Global.System.Web.UI.WebControls.Label
    ''' <summary>
    ''' The activate click handler reads this box and tbox_licenseKey directly; the data attributes
    ''' set on btn_activateSoftware are not what gets sent.
    ''' </summary>
    Protected WithEvents tbox_customerNumber As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents lbl_licenseKey As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbox_licenseKey As Global.System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents btn_wizard_back As Global.System.Web.UI.HtmlControls.HtmlButton
    Protected WithEvents btn_activateSoftware As Global.System.Web.UI.HtmlControls.HtmlButton
    Protected WithEvents wizard_option_real As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_trial_hint_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' Its ClientID is passed to _fn_ak_countdown.init; ShowDivs2 hides it only when countdown_SHOW
    ''' is false.
    ''' </summary>
    Protected WithEvents div_trial_hint_countdown As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    ''' <summary>
    ''' LoadLabels gives this button the already localized text of btn_wizard_back.
    ''' </summary>
    Protected WithEvents btn_wizard_back_dupl As Global.System.Web.UI.HtmlControls.HtmlButton
    ''' <summary>
    ''' ShowDivs2 hides it, or relabels it and adds data attributes; LoadJS then builds its click
    ''' handler according to whether a trial key exists.
    ''' </summary>
    Protected WithEvents btn_startTRIAL As Global.System.Web.UI.HtmlControls.HtmlButton
    Protected WithEvents wizard_option_trial As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents wizard_options As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

#End Region

#Region "Fields"

    ''' <summary>
    ''' Cast from Application state in Init; if the cast throws, Init shows a locked dialog and
    ''' stops before anything else runs.
    ''' </summary>
    Private pXLicense As ServerLicense.Lic
    ''' <summary>
    ''' Built from the page request in Init. LoadLabels, CheckQueryString, LoadLicense and LoadJS
    ''' all read it, so it must exist before any of them is called.
    ''' </summary>
    Private pRequest As HelpersLicenseForm.RequestUrlParams
    Private pHelpersKeysLicense As v1.KeysLicense
    ''' <summary>
    ''' Used by LoadLicense to fetch candidate keys and to write changed phone-ID details back.
    ''' </summary>
    Private pHelpersKeysLicenseAutoprovisioning As v1.KeysLicense.Autoprovisioning
    ''' <summary>
    ''' Set by LoadLabels. CheckQueryString also uses it for its error texts, which is why Init
    ''' loads the labels before validating the query string.
    ''' </summary>
    Private pRM As System.Resources.ResourceManager

    ''' <summary>
    ''' Passed as the timeout argument to every AJAX call built by the jQueryAjax helper.
    ''' </summary>
    Private pJS_ajax_timeout As Integer = 20
    ''' <summary>
    ''' Emitted as the JS variable enable_xhr; when it is false, _fn_showMessage drops the bracketed
    ''' HTTP status text from the messages.
    ''' </summary>
    Private pJS_enable_xhr As Boolean = True

    ''' <summary>
    ''' Every element with this CSS class gets the client handler that returns from the options
    ''' panel to the landing panel.
    ''' </summary>
    Private pCss_btn_back As String = "btn-back"
    ''' <summary>
    ''' Only its Schemes list is read, in LoadLicense, to decide isNinja.
    ''' </summary>
    Private pCalranex As New v3.Calranex

    ''' <summary>
    ''' Per-request state. Init sets TrialDays, LoadLicense fills the rest, and ShowDivs2 and LoadJS
    ''' read it; LoadJS runs last in Init, so it sees the final values.
    ''' </summary>
    Private pPageSettings As New PageSettings
    ''' <summary>
    ''' Plain holder of Friend fields; every flag starts False and every key starts Nothing until
    ''' LoadLicense sets it.
    ''' </summary>
    Private Class PageSettings

        'js settings
        Friend WebShopURL As String

        ''' <summary>
        ''' True for brand 12 or 652, or when pCalranex has a scheme with the request's GUID and
        ''' SoftwareType 0; it decides which lite row ShowDivs2 keeps.
        ''' </summary>
        Friend isNinja As Boolean

        'countdown settings
        Friend countdown_SHOW As Boolean
        ''' <summary>
        ''' True only when a trial key exists. The client countdown then ticks; otherwise it only
        ''' shows the initial date.
        ''' </summary>
        Friend countdown_START As Boolean
        ''' <summary>
        ''' The trial's ValidUntil when a trial key exists. With no key at all it is now plus
        ''' TrialDays plus one second (TrialDays 7 at 10:00:00 gives 10:00:01 seven days later).
        ''' With only a real key it is now, meaning no time left.
        ''' </summary>
        Friend countdown_DATE As DateTime

        'new license trial
        Friend TrialDays As Integer

        'licenses in DB
        Friend REAL_LicenseKey As v1.KeysLicense.Autoprovisioning.JugglerKey
        ''' <summary>
        ''' Set when at least one active, non-deleted, non-test key is found; REAL_IsRegistered also
        ''' requires this phone's LicID to be on that key with PhoneStatus 0.
        ''' </summary>
        Friend REAL_HaveLicenseKey As Boolean
        Friend REAL_IsRegistered As Boolean

        ''' <summary>
        ''' Chosen from active, non-deleted test keys by the same last-wins or first-registered rule
        ''' used for the real key.
        ''' </summary>
        Friend TRIAL_LicenseKey As v1.KeysLicense.Autoprovisioning.JugglerKey
        Friend TRIAL_HaveLicenseKey As Boolean
        Friend TRIAL_IsRegistered As Boolean
        ''' <summary>
        ''' False whenever ValidUntil has a year of 1899 or earlier, so such a trial counts as not
        ''' expired.
        ''' </summary>
        Friend TRIAL_IsExpired As Boolean

        'actually in use phone license
        Friend ACTUALLYINUSE_LicenseKey As v1.KeysLicense.Autoprovisioning.JugglerKey


    End Class

    Private pLabels As New Labels
    ''' <summary>
    ''' Localized strings loaded once by LoadLabels. Most are written into generated JavaScript as
    ''' single-quoted literals, and some are written as HTML.
    ''' </summary>
    Private Class Labels

        'processing request
        Friend pt_handlerError As String
        Friend pt_processingRequest As String

        'Invalid license errors
        Friend plir_ERRORFormat As String
        ''' <summary>
        ''' These three texts are the only statuses fnPhoneLicCheck maps to a message; any other
        ''' status leaves the mapped text empty.
        ''' </summary>
        Friend plir_BadBrand As String
        Friend plir_LicenseTooOld As String
        Friend plir_ImportError As String

        'plural of date components
        Friend pt_pluralDays As String
        Friend pt_pluralHours As String
        Friend pt_pluralMinutes As String
        Friend pt_pluralSeconds As String

        'countdown
        Friend pt_countdown_days As String
        Friend pt_countdown_hours As String
        Friend pt_countdown_minutes As String
        Friend pt_countdown_seconds As String

        Friend pt_trial_continue As String
        Friend pt_stopTrial_startLite As String
        Friend pt_stopTrial_startDemo As String

        'texts above trial registration buttons
        Friend pt_trial_hint_text_startTrial As String
        Friend pt_trial_hint_text_notExpired As String
        Friend pt_trial_hint_text_expired As String
        Friend pt_trial_hint_text_disabled As String

        Friend pt_phoneStarts As String
        Friend pt_phoneRestarts As String

        ''' <summary>
        ''' GLOBAL_messageSuccess is set to one of these by the click handlers, and the re-register
        ''' and unregister handlers use their own fixed text.
        ''' </summary>
        Friend pt_trialActivationSuccess As String
        Friend pt_trialReactivationSuccess As String
        Friend pt_activationSuccess As String
        Friend pt_deactivationSuccess As String
        Friend pt_phoneSetInLiteMode As String
        Friend pt_phoneSetInDemoMode As String
        Friend pt_reactivationSuccess As String
        Friend pt_confirm_deactivate As String

    End Class

#End Region

#Region "ASP.NET Methods"

    ''' <summary>Event - Page Init</summary>
    Private Sub licensing_calranex_license_TfrmLicenseSplash_Init(ByVal sender As Object, e As EventArgs) Handles Me.Init

        'HELPER - License Config
        Response.Headers.Add("melvarex_provisioning", "valid")

        'device counter
        Consts.Licensing.TEMP_Counter = 0

        'register javascript file - jQuery
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", True)
        ' More jQuery-based files, registered after jquery.js with the same final flag.
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.ak.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.ak_countdown_1_1.js", True)

        'register javascript file - Bootstrap
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/licensing/calranex/assets/bootstrap-3.4.1.js", True)

        'register style file - Bootstrap
        HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, "~/licensing/calranex/assets/bootstrap-3.4.1.css", True)

        'register style file - page
        HelpersObnorelPublic.Styles.RegisterStyleFile(Me.Page, "~/licensing/calranex-v2/assets/styles.css", True)

        'HELPER - Get License

        'get application license
        Try
            ' CType throws when the stored object is not a ServerLicense.Lic; a missing entry
            ' yields Nothing instead of an exception.
            pXLicense = CType(Application("AppVarName_License"), ServerLicense.Lic)
        Catch ex As Exception
            ' The text is a fixed literal because the labels are not loaded yet; disableClose True
            ' makes the dialog static.
            ShowInfo(False, False, True, "Exception while trying to load Server-License")
            ' Leaving here also skips LoadJS, so the page gets only the self-contained dialog
            ' script from ShowInfo and none of the helper functions.
            Exit Sub
        End Try

        'HELPER - Page Request Settings

        pRequest = New HelpersLicenseForm.RequestUrlParams(Me.Page.Request, 1033)

        'set softphone session id
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)

        'dalmetro
        If (pRequest.scheme.GUID > "") AndAlso (pXLicense.dalmeTro.Find(Function(x) x.SchemeGUID = pRequest.scheme.GUID) IsNot Nothing) Then
            ' Schemes listed in the server license are sent to the sibling page with the original
            ' query string (which starts with '?') plus __t, a 17-digit timestamp down to
            ' milliseconds; Response.Redirect(String) ends the response, so Init does not go on.
            Response.Redirect(String.Format("../dalmetro/license.aspx{0}&__t={1:yyyyMMddHHmmssfff}", Request.Url.Query, Now))
        End If

        'devMIA
        Dim devMIA_BrandIDs As New Generic.List(Of Integer)(New Integer() {90, 91, 92, 93, 94, 95, 96, 97, 98, 99, 600600, 600601})
        ' Or does not short-circuit, so both tests always run; a matching brand ID or that cloud
        ' request type causes the same kind of redirect as above.
        If (devMIA_BrandIDs.Contains(pRequest.BrandID)) Or pRequest.cloudRequestType = Consts.CloudRequestTypes.WFTB_CP Then 'WFTB_CP=12051
            Response.Redirect(String.Format("../devMIA/license.aspx{0}&__t={1:yyyyMMddHHmmssfff}", Request.Url.Query, Now))
        End If

        'trial days
        pPageSettings.TrialDays = Math.Max(pRequest.scheme.trialDays, 7)

        'HELPER - Page Request Settings (License Helper)

        Dim tnameLicenseCodes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ldkl_license_codes)
        ' Physical names for the three license tables come from the DB helper rather than
        ' literals, so the KeysLicense helper works with whatever names that helper returns.
        Dim tnameLicenseCodesPhoneIDs As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ldkl_license_codes_phoneids)
        Dim tnameLicenseCodesOrdercodes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ldkl_license_codes_ordercodes)
        ' TrialDays here is the scheme's trial days with a floor of 7, set just above; a scheme
        ' value of 3 gives 7 and 30 gives 30.
        pHelpersKeysLicense = New v1.KeysLicense(pPageSettings.TrialDays, "ENCRYPTION_KEY_PLACEHOLDER", tnameLicenseCodes, tnameLicenseCodesPhoneIDs, tnameLicenseCodesOrdercodes)
        pHelpersKeysLicenseAutoprovisioning = New v1.KeysLicense.Autoprovisioning

        'load labels
        LoadLabels()

        'if the page request is good, continue
        If Me.CheckQueryString Then
            ' On a bad query string CheckQueryString has already shown its dialog and PageSettings
            ' stays at defaults. countdown_SHOW is then false, so LoadJS emits no countdown.
            LoadObjects()
            ' Must run before LoadJS, because LoadJS writes the countdown, the trial button
            ' behavior and the web shop URL from the settings filled here.
            LoadLicense()
        End If

        'load js
        LoadJS()

    End Sub

#End Region

#Region "Show Info"

    ''' <summary>Show Log on screen</summary>
    Private Sub ShowInfo(ByVal isBool As Boolean, ByVal showFooter As Boolean, ByVal disableClose As Boolean, ByVal bodyHtml As String)

        'dialog
        div_dialog_footer.Visible = showFooter
        ' The text goes in as raw HTML, so callers pass either markup or plain text.
        div_dialog_body.InnerHtml = bodyHtml

        'js
        Dim sbJs As New Text.StringBuilder
        ' The dialog is opened from a jQuery ready handler, so it runs only after the markup and
        ' the jQuery files have loaded.
        sbJs.AppendLine("$(function(){")
        If disableClose Then
            ' A static backdrop with the keyboard turned off means the dialog cannot be closed by
            ' clicking outside it or by pressing Escape.
            sbJs.AppendFormat("   $('#{0}').modal({{ backdrop: 'static', keyboard: false }});", git_section_dialog.ClientID)
        End If
        sbJs.AppendFormat("   $('#{0}').modal('show');", git_section_dialog.ClientID)
        sbJs.AppendLine("});")

        ' The script key is fixed, so ASP.NET keeps only the first registration in a request,
        ' while the body HTML always reflects the latest call.
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_license_show_info", sbJs.ToString(), True)

    End Sub

#End Region

    'HELPER - Check QueryString

    ''' <summary>Check request query string (Function)</summary>
    ''' <returns>Boolean</returns> 
    Private Function CheckQueryString() As Boolean

        ' Checks run in a fixed order and only the first failing one is reported; for example, a
        ' request missing both session and LicID shows only the lost-session text.
        Dim isGood As Boolean = True
        Dim errorString As String = ""
        If pRequest.SessionID = "" Then
            isGood = False
            ' The text is the enum's description looked up through pRM, which is why LoadLabels
            ' must already have run.
            errorString = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.LOST_SESSION)
        ElseIf pRequest.LicID = "" Then
            isGood = False
            errorString = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.E_PhoneID_ParamRequired)
        ElseIf pRequest.scheme.GUID = "" Then
            isGood = False
            errorString = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.E_SchemeGUID_ParamRequired)
        ElseIf pRequest.BrandID = 0 Then
            isGood = False
            ' A BrandID of 0 is treated as missing or invalid.
            errorString = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.E_INVALIDBRANDID)
        End If

        'if an error has occured, show message
        If Not isGood Then
            ' The dialog is shown without a footer and locked, so the visitor cannot close it.
            ShowInfo(False, False, True, errorString)
        End If

        'return
        Return isGood

    End Function

    'HELPER - Load Labels

    ''' <summary>Load Labels</summary>
    Private Sub LoadLabels()

        'labels
        pRM = HelpersAutoprov.Helpers.Resources.GetResourceManager(1033, pRequest.LangCode, "calranex")

        'processing request
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_handlerError", pLabels.pt_handlerError)
        ' Each call looks up the resource named by the string and stores it in the Labels field
        ' passed after it; the order of the calls does not matter.
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_processingRequest", pLabels.pt_processingRequest)

        'Invalid license errors
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_ERRORFormat", pLabels.plir_ERRORFormat)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_BadBrand", pLabels.plir_BadBrand)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_LicenseTooOld", pLabels.plir_LicenseTooOld)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "plir_ImportError", pLabels.plir_ImportError)

        'plural of date components
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralDays", pLabels.pt_pluralDays)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralHours", pLabels.pt_pluralHours)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralMinutes", pLabels.pt_pluralMinutes)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_pluralSeconds", pLabels.pt_pluralSeconds)

        'countdown
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_countdown_days", pLabels.pt_countdown_days)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_countdown_hours", pLabels.pt_countdown_hours)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_countdown_minutes", pLabels.pt_countdown_minutes)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_countdown_seconds", pLabels.pt_countdown_seconds)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trial_continue", pLabels.pt_trial_continue)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_stopTrial_startLite", pLabels.pt_stopTrial_startLite)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_stopTrial_startDemo", pLabels.pt_stopTrial_startDemo)

        'texts above trial registration buttons
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_startTrial", pLabels.pt_trial_hint_text_startTrial)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_notExpired", pLabels.pt_trial_hint_text_notExpired)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_expired", pLabels.pt_trial_hint_text_expired)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_disabled", pLabels.pt_trial_hint_text_disabled)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneStarts", pLabels.pt_phoneStarts)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneRestarts", pLabels.pt_phoneRestarts)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trialActivationSuccess", pLabels.pt_trialActivationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_trialReactivationSuccess", pLabels.pt_trialReactivationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_activationSuccess", pLabels.pt_activationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_deactivationSuccess", pLabels.pt_deactivationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneSetInLiteMode", pLabels.pt_phoneSetInLiteMode)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_phoneSetInDemoMode", pLabels.pt_phoneSetInDemoMode)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_reactivationSuccess", pLabels.pt_reactivationSuccess)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_confirm_deactivate", pLabels.pt_confirm_deactivate)

        ' Each call localizes that control's text from pRM.
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_wizard_goto_real)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_wizard_back)
        ' Must follow the btn_wizard_back call; otherwise the duplicate button would copy
        ' unlocalized text.
        btn_wizard_back_dupl.InnerHtml = btn_wizard_back.InnerHtml
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_activateSoftware)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_dialog_deactivate_cancel)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_dialog_deactivate_confirm)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_error_close)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lit_option_real_header)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_customerNumber)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_licenseKey)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_startTRIAL)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_or)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_wizard_goto_lite_master)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_wizard_goto_lite_sub)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_wizard_goto_trial_master)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_wizard_goto_trial_sub)
        ' The localized trial headline is a format string whose {0} receives TrialDays, so a text
        ' containing {0} shows 7 there for a seven-day trial.
        lbl_wizard_goto_trial_master.Text = String.Format(lbl_wizard_goto_trial_master.Text, pPageSettings.TrialDays)
        ' Copied after formatting so the second trial headline also carries the number; ShowDivs2
        ' later builds the trial hint from these two copies.
        lbl_wizard_goto_trial_2_master.Text = lbl_wizard_goto_trial_master.Text
        lbl_wizard_goto_trial_2_sub.Text = lbl_wizard_goto_trial_sub.Text

    End Sub


    'HELPER - License

    ''' <summary>Load page objects</summary>
    Private Sub LoadObjects()

        ' Only the loading image needs a value set in code; the other controls keep their markup
        ' or the values from LoadLabels.
        img_loading_image.ImageUrl = Consts.URLs.Images.calranex.img_loading

    End Sub

    ''' <summary>Load Clienat License for QueryString and preselect devices</summary>
    Private Sub LoadLicense()

        'request

        'license
        Dim lir As HelpersAutoprov.Enums.PhoneStatus = -1

        'get possible license keys
        Dim possible_JugglerKeys As Generic.List(Of v1.KeysLicense.Autoprovisioning.JugglerKey) = pHelpersKeysLicenseAutoprovisioning.GetPossibleLicenseKeys(pRequest.SchemeGUID, pRequest.LicID, pRequest.PreviousLicID, pRequest.LicenseKey, pXLicense)

        'get isninja from schemes
        If pRequest.BrandID = 12 Or pRequest.BrandID = 652 Or (pCalranex.Schemes.Find(Function(x) (x.GUID = pRequest.scheme.GUID) And (x.SoftwareType = 0)) IsNot Nothing) Then
            ' Inside the lambda, And does not short-circuit, so both the GUID test and the
            ' SoftwareType test run for every scheme.
            pPageSettings.isNinja = True
        End If

        'WebShopURL
        pPageSettings.WebShopURL = HelpersAutoprov.PhoneParams.GetAprParamValue(pRequest.schemeParams, "\CompilerValue\WebShopURL")

        'get license for customerNumber and licenseKey
        For Each possible_JugglerKey As v1.KeysLicense.Autoprovisioning.JugglerKey In possible_JugglerKeys.FindAll(Function(x) (Not x.Deleted And x.IsActive And Not x.IsTestKey))

            ' Every iteration overwrites the chosen real key. If this phone is registered on none
            ' of the keys, the last one wins; otherwise the loop stops at the first key that has
            ' it. For keys A, B, C with the phone on B, the result is B with REAL_IsRegistered
            ' True.
            pPageSettings.REAL_LicenseKey = possible_JugglerKey
            pPageSettings.REAL_HaveLicenseKey = True

            ' Rewritten in every iteration, so these fields always match the key that was kept.
            hid_real_customerNumber.Value = pPageSettings.REAL_LicenseKey.CustomerNumber
            hid_real_licenseKey.Value = pPageSettings.REAL_LicenseKey.LicenseKey

            '---------------------------------------------

            If (possible_JugglerKey.PhoneIDs.Find(Function(x) (x.PhoneId = pRequest.LicID) And (x.PhoneStatus = 0)) IsNot Nothing) Then
                ' PhoneStatus 0 for this LicID is what counts as registered here and in ShowDivs2.
                pPageSettings.REAL_IsRegistered = True
                Exit For
            End If

        Next

        'get license for customerNumber and licenseKey
        For Each possible_JugglerKey As v1.KeysLicense.Autoprovisioning.JugglerKey In possible_JugglerKeys.FindAll(Function(x) (Not x.Deleted And x.IsActive And x.IsTestKey))

            ' Same last-wins or first-registered selection as for the real key, but among test
            ' keys.
            pPageSettings.TRIAL_LicenseKey = possible_JugglerKey
            pPageSettings.TRIAL_HaveLicenseKey = True
            ' For example, a ValidUntil one hour in the past gives True, while an unset ValidUntil
            ' with a year of 1899 or earlier gives False.
            pPageSettings.TRIAL_IsExpired = (possible_JugglerKey.ValidUntil.Year > 1899) And (possible_JugglerKey.ValidUntil < Now)

            hid_trial_customerNumber.Value = pPageSettings.TRIAL_LicenseKey.CustomerNumber
            hid_trial_licenseKey.Value = pPageSettings.TRIAL_LicenseKey.LicenseKey

            '---------------------------------------------

            If (possible_JugglerKey.PhoneIDs.Find(Function(x) (x.PhoneId = pRequest.LicID) And (x.PhoneStatus = 0)) IsNot Nothing) Then
                ' Registration on the trial key is recorded, but the re-register test below looks
                ' only at the real key.
                pPageSettings.TRIAL_IsRegistered = True
                Exit For
            End If

        Next

        'get the license which is actually in use for this phone
        If pPageSettings.REAL_HaveLicenseKey AndAlso (pRequest.LicenseKey = pPageSettings.REAL_LicenseKey.LicenseKey) Then
            ' The real key is checked first, so if both keys carried the key in the request, the
            ' real key would be taken as the one in use.
            pPageSettings.ACTUALLYINUSE_LicenseKey = pPageSettings.REAL_LicenseKey
        ElseIf pPageSettings.TRIAL_HaveLicenseKey AndAlso (pRequest.LicenseKey = pPageSettings.TRIAL_LicenseKey.LicenseKey) Then
            pPageSettings.ACTUALLYINUSE_LicenseKey = pPageSettings.TRIAL_LicenseKey
        End If

        '--------------------------------------------------------------
        '-- Handle different scenarios

        If pPageSettings.REAL_HaveLicenseKey And pPageSettings.REAL_IsRegistered AndAlso (pRequest.LicenseKey = pPageSettings.REAL_LicenseKey.LicenseKey) Then
            'Re-Register
            'INPUTS
            '       - license in use is the same like real license
            'Purpose: 
            '       - reregister license
            'Result: 
            '       - send xml for reregistering the license

            'MSG
            Dim sbJS As New Text.StringBuilder
            ' Re-register path: the phone is registered on the real key and the request already
            ' uses that key. Loading is shown at once and the AJAX call follows after 500 ms, by
            ' which time all ready handlers, including the one in LoadJS that assigns the
            ' function, have run.
            sbJS.AppendLine("$(function(){")

            'Reset request counter variable
            sbJS.AppendLine("     _fn_reset_requestCounterVariableName();")

            'Show loading
            sbJS.AppendLine("     _fn_showLoading();")

            'JS - ajax call
            sbJS.AppendFormat("   window.setTimeout(function(){{ {0}(); }}, 500);", "_fn_jQueryAjax_ReRegisterPhone")

            ' The And is evaluated before the AndAlso, so REAL_LicenseKey is not read when no
            ' registered real key exists.
            sbJS.AppendLine("});")
            ' Because this is a startup script registered separately, it can reach only the global
            ' _fn_jQueryAjax_ReRegisterPhone. In this branch ShowDivs2 is not called and
            ' countdown_SHOW stays False, so the wizard keeps its markup state.
            Page.ClientScript.RegisterStartupScript(Me.GetType, "js_licensing_license_reregister", sbJS.ToString, True)


        Else

            '-------------------------------------------------------
            'COUNTDOWN

            'set countdown settings
            If pPageSettings.TRIAL_HaveLicenseKey Then
                'countdown - trial is active
                pPageSettings.countdown_SHOW = True
                ' Any trial key, expired or not, makes the countdown run toward its ValidUntil.
                pPageSettings.countdown_START = True
                pPageSettings.countdown_DATE = pPageSettings.TRIAL_LicenseKey.ValidUntil
            ElseIf Not pPageSettings.REAL_HaveLicenseKey Then
                'countdown - real license does not exist
                pPageSettings.countdown_SHOW = True
                ' With no key at all, a fixed countdown shows the full length a new trial would
                ' have.
                pPageSettings.countdown_START = False
                pPageSettings.countdown_DATE = Now.AddDays(pPageSettings.TrialDays).AddSeconds(1)
            Else
                pPageSettings.countdown_SHOW = True
                ' With only a real key, the fixed countdown shows no time left.
                pPageSettings.countdown_START = False
                pPageSettings.countdown_DATE = Now
            End If
            'END - COUNTDOWN

            '-------------------------------------------------------
            'update ActuallyInUse PhoneID info if it has changed
            'should be after we "LOAD" the license

            'variables - check for PhoneID in TRIAL
            Dim updatePhoneID As Boolean = False
            ' Every branch above sets countdown_SHOW True, so on this path the countdown is always
            ' emitted.
            Dim phoneID As v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID

            'continue if a license is in use
            If pPageSettings.ACTUALLYINUSE_LicenseKey IsNot Nothing Then
                ' The phone entry is matched by LicID alone, whatever its PhoneStatus.
                phoneID = pPageSettings.ACTUALLYINUSE_LicenseKey.PhoneIDs.Find(Function(x) (x.PhoneId = pRequest.LicID))

                'continue if PhoneID is found
                If phoneID IsNot Nothing Then

                    'check for PhoneID SoftwareVersion
                    If Not HelpersObnorelPublic.Common.StringsEqual(phoneID.SoftwareVersion, pRequest.BuildNumber) Then 'because of queryString change
                        ' Any difference in build, Windows user or local IP marks the entry for
                        ' update; StringsEqual decides what counts as equal.
                        updatePhoneID = True
                    End If

                    'check for PhoneID WinUser
                    If Not HelpersObnorelPublic.Common.StringsEqual(phoneID.WinUser, pRequest.LocalPCUsername) Then 'because of queryString change
                        ' Compared with the same helper as the build number, and it sets the same
                        ' flag.
                        updatePhoneID = True
                    End If

                    'check for PhoneID LocalIP
                    If Not HelpersObnorelPublic.Common.StringsEqual(phoneID.LocalIP, pRequest.LocalUserIPAddress) Then 'because of queryString change
                        ' Last of the three checks; one flag covers all of them, so a change in
                        ' any one leads to a single write.
                        updatePhoneID = True
                    End If

                    'DB - update phoneid (it has changed)
                    If updatePhoneID Then
                        ' One write stores all three current values from the request under the
                        ' entry's GUID, including those that did not change.
                        pHelpersKeysLicenseAutoprovisioning.UpdatePhoneIdInfo(phoneID.GUID, pRequest.BuildNumber, pRequest.LocalUserIPAddress, pRequest.LocalPCUsername)
                    End If

                End If

            End If
            'END - update ActuallyInUse PhoneID info if it has changed
            '-------------------------------------------------------

            'show/hide divs exept countdown divs
            ShowDivs2()

        End If

        '--------------------------------------------------------------

    End Sub


    ''' <summary>Show/Hide buttons and set countdown</summary>
    Private Sub ShowDivs2()

        '-------------------------------------------------------
        'show/hide divs

        'hide divCountdown if not necessary
        If Not pPageSettings.countdown_SHOW Then
            ' Only LoadLicense calls ShowDivs2, and it sets countdown_SHOW True first, so this
            ' hiding does not happen on that path.
            div_trial_hint_text.Visible = False
            div_trial_hint_countdown.Visible = False
        End If

        'trial hint text and trial button
        If pPageSettings.TRIAL_HaveLicenseKey Then
            ' An expired trial removes the trial button, so the trial option offers no action.
            If pPageSettings.TRIAL_IsExpired Then
                'trial has expired
                div_trial_hint_text.InnerHtml = pLabels.pt_trial_hint_text_expired
                ' Only the hint text stays, using the expired wording.
                btn_startTRIAL.Visible = False
            Else
                'trial is still valid - continue it
                div_trial_hint_text.InnerHtml = pLabels.pt_trial_hint_text_notExpired
                ' Continuing a trial: the button is relabelled and carries the trial key's
                ' numbers, which the click handler built by LoadJS reads when a trial key exists.
                btn_startTRIAL.InnerHtml = pLabels.pt_trial_continue
                btn_startTRIAL.Attributes.Add("data-customer-number", pPageSettings.TRIAL_LicenseKey.CustomerNumber)
                btn_startTRIAL.Attributes.Add("data-license-key", pPageSettings.TRIAL_LicenseKey.LicenseKey)
            End If
        ElseIf pPageSettings.REAL_HaveLicenseKey Then
            'real license exists - no trial
            div_trial_hint_text.InnerHtml = pLabels.pt_trial_hint_text_disabled
            ' A real key hides the trial button, so a trial cannot be started next to it.
            btn_startTRIAL.Visible = False
        Else
            'trial can be started
            div_trial_hint_text.InnerHtml = pLabels.pt_trial_hint_text_startTrial
            ' The hint ends up as two lines built from the trial labels formatted in LoadLabels:
            ' the headline with TrialDays filled in, above the sub text.
            div_trial_hint_text.InnerHtml = String.Format("<div class='div_trial_hint_text_line1'>{0}</div><div class='div_trial_hint_text_line2'>{1}</div>", lbl_wizard_goto_trial_2_master.Text, lbl_wizard_goto_trial_2_sub.Text)
        End If

        'real license data on activate button
        If pPageSettings.REAL_HaveLicenseKey Then
            ' Data attributes with the real key's numbers go on the activate button; the generated
            ' click handler reads the text boxes instead.
            btn_activateSoftware.Attributes.Add("data-customer-number", pPageSettings.REAL_LicenseKey.CustomerNumber)
            btn_activateSoftware.Attributes.Add("data-license-key", pPageSettings.REAL_LicenseKey.LicenseKey)
        End If

        'lite row
        If pPageSettings.isNinja Then
            ' Exactly one lite row stays visible: the disabled one is dropped for isNinja, and the
            ' enabled one otherwise.
            wizard_landing_row_lite_disabled.Visible = False
        Else
            wizard_landing_row_lite_enabled.Visible = False
        End If

        'is the phone registered with the license in use
        Dim isPhoneRegistered As Boolean = False
        ' True only when the key in use lists this LicID with PhoneStatus 0; AndAlso keeps
        ' PhoneIDs from being read on Nothing.
        If pPageSettings.ACTUALLYINUSE_LicenseKey IsNot Nothing AndAlso pPageSettings.ACTUALLYINUSE_LicenseKey.PhoneIDs.Find(Function(x) (x.PhoneId = pRequest.LicID) And (x.PhoneStatus = 0)) IsNot Nothing Then
            isPhoneRegistered = True
        End If

        '-------------------------------------------------------
        'get product information

        'VARS
        '   get a List of formatted strings
        Dim formated_strings() As String = {0, 0, 0, "", "", ""}

        'for trial start - set formated_strings
        'default as 0 and ""
        'if trial is active, then get checkValidTo
        If pPageSettings.TRIAL_LicenseKey IsNot Nothing Then

            'get checkValidTo

            Dim checkValidTo As DateTime = pPageSettings.TRIAL_LicenseKey.ValidUntil
            ' A year of 1899 or earlier marks an unset ValidUntil, and the remaining time is then
            ' not computed.
            If checkValidTo.Year > 1899 Then

                'get formated strings (until trial ends)
                Dim remaining As TimeSpan = pPageSettings.TRIAL_LicenseKey.ValidUntil.Subtract(Now)
                ' IIf evaluates both branches; a suffix is empty only when its part is exactly 1.
                ' For example, 1 day, 5 hours and 1 minute gives an empty day suffix, a plural
                ' hour suffix and an empty minute suffix.
                Dim suffixDay As String = IIf(remaining.Days = 1, "", Me.pLabels.pt_pluralDays)
                Dim suffixHour As String = IIf(remaining.Hours = 1, "", Me.pLabels.pt_pluralHours)
                Dim suffixMinute As String = IIf(remaining.Minutes = 1, "", Me.pLabels.pt_pluralMinutes)
                ' After expiry the TimeSpan parts are negative and are turned positive; for
                ' example, expiry 2 days and 3 hours ago gives Days -2 and Hours -3, stored as 2
                ' and 3.
                Dim daysPart As Integer = IIf(remaining.Days < 0, -remaining.Days, remaining.Days)
                Dim hoursPart As Integer = IIf(remaining.Hours < 0, -remaining.Hours, remaining.Hours)
                Dim minutesPart As Integer = IIf(remaining.Minutes < 0, -remaining.Minutes, remaining.Minutes)
                ' The integers go into a String array by implicit conversion, in the same order as
                ' the defaults above.
                formated_strings = {daysPart, suffixDay, hoursPart, suffixHour, minutesPart, suffixMinute}

            End If

        End If

    End Sub

#Region "Load Reusable JS"

    Private Sub LoadJS()

        ' Builds one block of global variables and helper functions, registered once under the key
        ' js_license, so a second call in the same request would add nothing.
        Dim sbJs As New Text.StringBuilder

        'enable xhr
        sbJs.AppendFormat("var enable_xhr = {0};", pJS_enable_xhr.ToString.ToLower)
        sbJs.AppendLine()

        'ajax request counter
        sbJs.AppendFormat("var {0} = 0;", "cnt_ajax_request")
        ' A single request counter is shared by every AJAX retry. Each user action resets it, so
        ' each action gets its own retry budget.
        sbJs.AppendLine()
        ' Defined as a global so the re-register startup script can call it.
        sbJs.AppendLine(" var _fn_reset_requestCounterVariableName = function(){")
        sbJs.AppendFormat("   {0} = 0;", "cnt_ajax_request")
        sbJs.AppendLine(" };")

        'load countdown js
        If pPageSettings.countdown_SHOW Then

            ' The countdown goes in its own block with its own key, so it registers next to
            ' js_license rather than replacing it.
            Dim sbJsCountdown As New Text.StringBuilder
            sbJsCountdown.AppendLine("$(function(){")
            sbJsCountdown.AppendFormat("_fn_ak_countdown.init($('#{0}'), '{1}', '{2}', '{3}', '{4}', '{5}');", _
                 div_trial_hint_countdown.ClientID, "div_ak_countdown", _
                 pLabels.pt_countdown_days, _
                 pLabels.pt_countdown_hours, _
                 pLabels.pt_countdown_minutes, _
                 pLabels.pt_countdown_seconds)
            ' The custom format writes six comma-separated numbers as the call's arguments
            ' (four-digit year, then two-digit month, day, hour, minute and second), with the
            ' month written as 1-based.
            sbJsCountdown.AppendFormat("_fn_ak_countdown.set_date({0:yyyy, MM, dd, HH, mm, ss});", pPageSettings.countdown_DATE)
            ' A live countdown only for an existing trial; otherwise the date is shown without
            ' ticking.
            If pPageSettings.countdown_START Then
                sbJsCountdown.AppendLine("_fn_ak_countdown.start();")
            Else
                sbJsCountdown.AppendLine("_fn_ak_countdown.show_init_date();")
            End If
            sbJsCountdown.AppendLine("});")

            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_trial_countdown", sbJsCountdown.ToString, True)

        End If

        ' Adds response-status script built from pRM to the same block as the helpers that follow.
        sbJs.Append(HelpersLicensing_2015.PageTools.ResponseStatusScript(pRM))
        'check for pLic value
        sbJs.AppendLine("function fnPhoneLicCheck(lir) {")
        ' A falsy lir or 0 takes the success path: the session XML goes into hid_SoftphoneApi,
        ' then the phone starts unless the disable field holds '1'.
        sbJs.AppendFormat("   if (!lir || lir=={0}) {{", 0)
        sbJs.AppendFormat("       $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.SoftphoneSession, True, False))
        sbJs.AppendFormat("       var disableSoftphoneApiStart = ($('#{0}').val()=='1');", hid_disableSoftphoneApiStart.ClientID)
        sbJs.AppendLine("         if (!disableSoftphoneApiStart) startPhone();")
        sbJs.AppendLine("     } else {")
        sbJs.AppendLine("         var txt = '';")
        sbJs.AppendLine("         switch (lir) {")
        ' Each known status maps to its localized text; an unknown status keeps txt empty, but the
        ' error is still shown with its code.
        sbJs.AppendFormat("           case {0}: txt='{1}'; break;", CInt(HelpersAutoprov.Enums.PhoneStatus.BadBrand), pLabels.plir_BadBrand)
        sbJs.AppendFormat("           case {0}: txt='{1}'; break;", CInt(HelpersAutoprov.Enums.PhoneStatus.LicenseTooOld), pLabels.plir_LicenseTooOld)
        sbJs.AppendFormat("           case {0}: txt='{1}'; break;", CInt(HelpersAutoprov.Enums.PhoneStatus.ImportError), pLabels.plir_ImportError)
        sbJs.AppendLine("         }")
        ' The format label becomes a JS literal and receives lir and txt through .format. The 10
        ' ms timer lets the rest of the function finish before the message opens.
        sbJs.AppendFormat("       window.setTimeout(function(){{ _fn_showMessage({{ html:'{0}'.format(lir, txt) }}); }}, 10);", pLabels.plir_ERRORFormat)
        sbJs.AppendLine("     }")
        sbJs.AppendLine(" }")

        'restart phone
        sbJs.AppendLine("function restartPhone(timeout) {")
        ' The notice is appended to the open message. Any falsy timeout, including 0, becomes 2000
        ' ms before the restart XML is written.
        sbJs.AppendFormat("   _fn_updateMessage('{0}');", pLabels.pt_phoneRestarts)
        sbJs.AppendLine("     if (!timeout) timeout = 2000;")
        sbJs.AppendLine("     window.setTimeout(function(){")
        sbJs.AppendFormat("       $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.RestartPhone, True, False))
        sbJs.AppendLine("     }, timeout);")
        sbJs.AppendLine("}")

        'start phone
        sbJs.AppendLine("function startPhone(timeout) {")
        ' Same pattern as restartPhone, but it writes the start XML.
        sbJs.AppendFormat("   _fn_updateMessage('{0}');", pLabels.pt_phoneStarts)
        sbJs.AppendLine("     if (!timeout) timeout = 2000;")
        sbJs.AppendLine("     window.setTimeout(function(){")
        sbJs.AppendFormat("       $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.StartPhone, True, False))
        sbJs.AppendLine("     }, timeout);")
        sbJs.AppendLine("}")

        'hide loading
        sbJs.AppendLine(" var _fn_hideLoading = function(){")
        ' Closes the loading modal; the error path of jQuery_OnError and _fn_showMessage both call
        ' this.
        sbJs.AppendFormat("   $('#{0}').modal('hide');", git_section_loading.ClientID)
        sbJs.AppendLine(" };")

        'show loading
        sbJs.AppendLine(" var _fn_showLoading = function(){")
        ' The options are applied before 'show', so the loading modal cannot be dismissed by the
        ' user and stays until a result or an error closes it.
        sbJs.AppendFormat("   $('#{0}').modal({{ backdrop: 'static', keyboard: false }});", git_section_loading.ClientID)
        ' The body is refilled with the processing text every time it opens.
        sbJs.AppendFormat("   $('#{0}').html('{1}');", div_loading_body.ClientID, pLabels.pt_processingRequest)
        sbJs.AppendFormat("   $('#{0}').modal('show');", git_section_loading.ClientID)
        sbJs.AppendLine(" };")

        'hide message
        sbJs.AppendLine(" var _fn_hideMessage = function(){")
        sbJs.AppendFormat("   $('#{0}').modal('hide');", git_section_message.ClientID)
        sbJs.AppendLine(" };")

        'show success/error message
        sbJs.AppendLine(" var _fn_showMessage = function(options){")
        ' Missing options fall back to these defaults through $.extend.
        sbJs.AppendLine("     var config = $.extend({")
        sbJs.AppendLine("         html: '',")
        sbJs.AppendLine("         status: 0,")
        sbJs.AppendLine("         statusText: '',")
        sbJs.AppendLine("         isSuccess: false,")
        sbJs.AppendLine("         disableClose: false,")
        sbJs.AppendLine("         temp: ''")
        sbJs.AppendLine("     }, options);")
        ' disableClose is overridden by isSuccess, so successful results lock the modal with the
        ' footer hidden and failures stay closable.
        sbJs.AppendLine("     config.disableClose = config.isSuccess;")
        sbJs.AppendFormat("   $('#{0}').empty();", div_message_icon.ClientID)
        ' The icon is rebuilt each time: green for success, red otherwise.
        sbJs.AppendFormat("   $icon = $('<img>').attr('src', (config.isSuccess) ? '{0}' : '{1}' );", Consts.URLs.Images.calranex.ico32_green_OK, Consts.URLs.Images.calranex.ico32_red_NOK)
        sbJs.AppendFormat("   $('#{0}').append($icon);", div_message_icon.ClientID)
        ' The footer is shown first and hidden again below only for locked messages.
        sbJs.AppendFormat("   $('#{0}').show();", div_section_message_footer.ClientID)
        ' A status text becomes a suffix; for example, status 500 with 'Internal Server Error'
        ' gives ' [500: Internal Server Error]'.
        sbJs.AppendLine("     if (config.statusText.length > 0) config.statusText = ' [{0}: {1}]'.format(config.status, config.statusText);")
        sbJs.AppendLine("     if (!enable_xhr) config.statusText = '';")
        ' The doubled braces escape .NET formatting, so the JavaScript receives
        ' '{0}{1}'.format(html, statusText).
        sbJs.AppendFormat("   $('#{0}').html('{{0}}{{1}}'.format(config.html, config.statusText));", div_message_body.ClientID)
        sbJs.AppendLine("     if (config.disableClose) {")
        sbJs.AppendFormat("       $('#{0}').modal({{ backdrop: 'static', keyboard: false }});", git_section_message.ClientID)
        sbJs.AppendFormat("       $('#{0}').hide();", div_section_message_footer.ClientID)
        sbJs.AppendLine("     }")
        ' Hides the loading modal before showing the message, so the two modals are not open at
        ' the same time.
        sbJs.AppendLine("     _fn_hideLoading();")
        sbJs.AppendFormat("   $('#{0}').modal('show');", git_section_message.ClientID)
        sbJs.AppendLine(" };")

        'update success/error message
        sbJs.AppendLine(" var _fn_updateMessage = function(message){")
        sbJs.AppendFormat("   var $elem = $('#{0}');", div_message_body.ClientID)
        ' Appends with a line break instead of replacing, so the start and restart notices follow
        ' the result text.
        sbJs.AppendLine("     $elem.html( $elem.html() + '<br>' + message);")
        sbJs.AppendLine(" };")

        'button actions
        sbJs.AppendLine("$(function(){")
        ' Back handling is bound by class, so every back button with that class shares this one
        ' handler.
        sbJs.AppendFormat("   $('.{0}').click(function(e){{", pCss_btn_back)
        sbJs.AppendLine("         e.preventDefault();")
        sbJs.AppendFormat("       $('#{0}').show();", wizard_landing.ClientID)
        sbJs.AppendFormat("       $('#{0}').hide();", wizard_options.ClientID)
        sbJs.AppendLine("     });")
        ' Real option: the options panel opens showing only the real-key form.
        sbJs.AppendFormat("   $('#{0}').click(function(e){{", btn_wizard_goto_real.ClientID)
        sbJs.AppendLine("         e.preventDefault();")
        sbJs.AppendFormat("       $('#{0}').hide();", wizard_landing.ClientID)
        sbJs.AppendFormat("       $('#{0}').show();", wizard_options.ClientID)
        sbJs.AppendFormat("       $('#{0}').show();", wizard_option_real.ClientID)
        sbJs.AppendFormat("       $('#{0}').hide();", wizard_option_trial.ClientID)
        sbJs.AppendLine("     });")
        ' Both trial buttons share one handler that opens the options panel with only the trial
        ' form.
        sbJs.AppendFormat("   $('#{0}, #{1}').click(function(e){{", btn_wizard_goto_trial.ClientID, btn_wizard_goto_trial_2.ClientID)
        sbJs.AppendLine("         e.preventDefault();")
        sbJs.AppendFormat("       $('#{0}').hide();", wizard_landing.ClientID)
        sbJs.AppendFormat("       $('#{0}').show();", wizard_options.ClientID)
        sbJs.AppendFormat("       $('#{0}').hide();", wizard_option_real.ClientID)
        sbJs.AppendFormat("       $('#{0}').show();", wizard_option_trial.ClientID)
        sbJs.AppendLine("     });")
        sbJs.AppendLine(" });")

        'define re-register phone name
        sbJs.AppendFormat("var {0};", "_fn_jQueryAjax_ReRegisterPhone")
        sbJs.AppendLine()

        sbJs.AppendLine("$(function(){")

        'define variables
        sbJs.AppendLine(" var GLOBAL_customerNumber, GLOBAL_licenseKey, GLOBAL_messageSuccess;")

        'set re-register phone
        sbJs.AppendFormat("   {0} = function(){{ {1} }};", "_fn_jQueryAjax_ReRegisterPhone", jQueryAjax_ReRegisterPhone())
        sbJs.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_ActivateNewTrial", jQueryAjax_ActivateNewTrial())
        sbJs.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_RegisterPhone", jQueryAjax_RegisterPhone())
        ' The name given here must match the one passed to jQuery_OnError in
        ' jQueryAjax_UnegisterPhone, or retries would call an undefined function.
        sbJs.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_UnegisterPhone", jQueryAjax_UnegisterPhone())
        sbJs.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_GenerateDemo", jQueryAjax_GenerateDemo())
        ' Writes the terminate XML into hid_SoftphoneApi when called.
        sbJs.AppendFormat("   var _fn_terminatePhone = function(){{ $('#{0}').val('{1}'); }};", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.TerminatePhone, True, False))
        ' WebShopURL comes from the scheme parameters in LoadLicense and is Nothing when
        ' LoadLicense did not run.
        sbJs.AppendFormat("   var _fn_gotoWebShop = function(){{  window.open('{0}'); }};", pPageSettings.WebShopURL)

        'activate real license - register the phone
        sbJs.AppendFormat("   $('#{0}').click(function(e){{", btn_activateSoftware.ClientID)
        sbJs.AppendLine("         e.preventDefault();")
        sbJs.AppendLine("         _fn_reset_requestCounterVariableName();")
        sbJs.AppendLine("         _fn_showLoading();")
        ' The success text is chosen before the call; the register handler shows
        ' GLOBAL_messageSuccess on success.
        sbJs.AppendFormat("       GLOBAL_messageSuccess = '{0}';", pLabels.pt_activationSuccess)
        sbJs.AppendFormat("       GLOBAL_customerNumber = $('#{0}').val();", tbox_customerNumber.ClientID)
        ' The values typed into the boxes are sent, not the real key's data attributes.
        sbJs.AppendFormat("       GLOBAL_licenseKey = $('#{0}').val();", tbox_licenseKey.ClientID)
        sbJs.AppendFormat("       {0}();", "_fn_jQueryAjax_RegisterPhone")
        sbJs.AppendLine("     });")

        'activate trial license - activate
        sbJs.AppendFormat("   $('#{0}').click(function(e){{", btn_startTRIAL.ClientID)
        sbJs.AppendLine("         e.preventDefault();")
        sbJs.AppendLine("         _fn_reset_requestCounterVariableName();")
        sbJs.AppendLine("         _fn_showLoading();")
        ' Decided on the server: with a trial key, the button re-registers using its data
        ' attributes; otherwise it asks for a new trial with no form data.
        If pPageSettings.TRIAL_HaveLicenseKey Then
            'we already have activated license key - register
            sbJs.AppendFormat("   GLOBAL_messageSuccess = '{0}';", pLabels.pt_trialReactivationSuccess)
            sbJs.AppendLine("     GLOBAL_customerNumber = $(this).attr('data-customer-number');")
            sbJs.AppendLine("     GLOBAL_licenseKey = $(this).attr('data-license-key');")
            sbJs.AppendFormat("   {0}();", "_fn_jQueryAjax_RegisterPhone")

        Else
            'we don't have activated license yet - activate
            sbJs.AppendFormat("   GLOBAL_messageSuccess = '{0}';", pLabels.pt_trialActivationSuccess)
            ' No customer number or key is set on this path, because the new-trial handler
            ' receives only the query string.
            sbJs.AppendFormat("   {0}();", "_fn_jQueryAjax_ActivateNewTrial")
        End If
        sbJs.AppendLine("     });")

        'activate lite license
        sbJs.AppendFormat("   $('#{0}').click(function(e){{", btn_wizard_goto_lite.ClientID)
        sbJs.AppendLine("         e.preventDefault();")
        sbJs.AppendLine("         _fn_reset_requestCounterVariableName();")
        sbJs.AppendLine("         _fn_showLoading();")
        sbJs.AppendFormat("       GLOBAL_messageSuccess = '{0}';", pLabels.pt_phoneSetInLiteMode)
        ' Lite mode sends empty customer number and key to the demo handler.
        sbJs.AppendLine("         GLOBAL_customerNumber = '';")
        sbJs.AppendLine("         GLOBAL_licenseKey = '';")
        sbJs.AppendFormat("       {0}();", "_fn_jQueryAjax_GenerateDemo")
        sbJs.AppendLine("     });")

        sbJs.AppendLine("});")

        ' Registered as a client script block, which ASP.NET renders before the startup script
        ' from LoadLicense.
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_license", sbJs.ToString, True)

    End Sub

    ''' <summary>
    ''' Returns the body of a client function; LoadJS places it inside 'function(){ ... }' through
    ''' AppendFormat.
    ''' </summary>
    Private Function jQueryAjax_RegisterPhone() As Text.StringBuilder

        'register phone
        Dim url As String = "~/licensing/handlers/license_register_phone.ashx" & Request.Url.Query
        ' The GLOBAL_ values are read when the request is made, after a click handler has set
        ' them.
        Dim data As String = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey })"

        'retry on error
        Dim sbOnError As New Text.StringBuilder
        ' A retry calls this same function by name, which sends the current GLOBAL_ values again.
        sbOnError.Append(jQuery_OnError("_fn_jQueryAjax_RegisterPhone"))

        'on success
        Dim sbOnSuccess As New Text.StringBuilder
        sbOnSuccess.AppendLine("  var check_message = 'jqx no data (register phone)';")
        sbOnSuccess.AppendLine("  var isSuccess = false;")
        sbOnSuccess.AppendLine("  if (data) {")
        ' Success requires a status strictly greater than OK's value, so a status equal to OK
        ' falls through to the error branches.
        sbOnSuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", CInt(HelpersAutoprov.Enums.ResponseStatus.OK))
        sbOnSuccess.AppendLine("          isSuccess = true;")
        sbOnSuccess.AppendLine("          check_message = GLOBAL_messageSuccess;")
        ' Key and API data go into the hidden fields only on success.
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
        ' In JavaScript, any non-empty string compares greater than '', so the handler's own error
        ' text is preferred over the status mapping.
        sbOnSuccess.AppendLine("      } else if (data.Error>'') {")
        sbOnSuccess.AppendLine("          check_message = data.Error;")
        sbOnSuccess.AppendFormat("        if ((data.ResponseStatus) == {0}) {{", CInt(HelpersAutoprov.Enums.ResponseStatus.E_PHONE_MULTIPLEONSAMEPC))
        sbOnSuccess.AppendLine("          }")
        sbOnSuccess.AppendLine("      } else {")
        ' With no error text, the message comes from getResponseStatusString for the status code.
        sbOnSuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
        sbOnSuccess.AppendLine("      }")
        sbOnSuccess.AppendLine("  }")

        'show message
        sbOnSuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

        'build AJAX
        Dim sbAjax As Text.StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, data, sbOnSuccess.ToString, sbOnError.ToString, "")

        'function
        Return sbAjax

    End Function

    ''' <summary>
    ''' Sends no form data and uses a fixed success text, because the re-register startup script
    ''' never sets GLOBAL_messageSuccess.
    ''' </summary>
    Private Function jQueryAjax_ReRegisterPhone() As Text.StringBuilder

        'register phone
        Dim url As String = "~/licensing/handlers/license_register_phone.ashx" & Request.Url.Query

        'retry on error
        Dim sbOnError As New Text.StringBuilder
        ' The retry name matches the global assigned in LoadJS, so retries reach the same
        ' function.
        sbOnError.Append(jQuery_OnError("_fn_jQueryAjax_ReRegisterPhone"))

        'on success
        Dim sbOnSuccess As New Text.StringBuilder
        ' Shown as a failure when the handler returns no data.
        sbOnSuccess.AppendLine("  var check_message = 'jqx no data (re-register phone)';")
        sbOnSuccess.AppendLine("  var isSuccess = false;")
        sbOnSuccess.AppendLine("  if (data) {")
        ' Same greater-than-OK success rule as the other handlers.
        sbOnSuccess.AppendFormat("   if ((data.ResponseStatus)>{0}) {{", CInt(HelpersAutoprov.Enums.ResponseStatus.OK))
        sbOnSuccess.AppendLine("          isSuccess = true;")
        ' A localized literal placed directly in the generated script.
        sbOnSuccess.AppendFormat("        check_message = '{0}';", pLabels.pt_reactivationSuccess)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
        sbOnSuccess.AppendLine("      } else if (data.Error>'') {")
        sbOnSuccess.AppendLine("          check_message = data.Error;")
        sbOnSuccess.AppendLine("      } else {")
        sbOnSuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
        sbOnSuccess.AppendLine("      }")
        sbOnSuccess.AppendLine("  }")

        'show message
        sbOnSuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

        'build AJAX
        Dim sbAjax As Text.StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, "", sbOnSuccess.ToString, sbOnError.ToString, "")

        'function
        Return sbAjax

    End Function

    ''' <summary>
    ''' Posts the same customer-number and key shape as register, to the unregister handler, with a
    ''' fixed deactivation text on success.
    ''' </summary>
    Private Function jQueryAjax_UnegisterPhone() As Text.StringBuilder

        'unregister phone - get license key and send deactivation request
        Dim url As String = "~/licensing/handlers/license_unregister_phone.ashx" & Request.Url.Query
        Dim data As String = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey })"

        'retry on error
        Dim sbOnError As New Text.StringBuilder
        ' Retries through the same name under which LoadJS stores this function.
        sbOnError.Append(jQuery_OnError("_fn_jQueryAjax_UnegisterPhone"))

        'on success
        Dim sbOnSuccess As New Text.StringBuilder
        ' Shown as a failure when the handler returns no data.
        sbOnSuccess.AppendLine("  var check_message = 'jqx no data (unregister phone)';")
        sbOnSuccess.AppendLine("  var isSuccess = false;")
        sbOnSuccess.AppendLine("  if (data) {")
        ' Same greater-than-OK success rule as the other handlers.
        sbOnSuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", CInt(HelpersAutoprov.Enums.ResponseStatus.OK))
        sbOnSuccess.AppendLine("          isSuccess = true;")
        ' A fixed success text instead of GLOBAL_messageSuccess.
        sbOnSuccess.AppendFormat("        check_message = '{0}';", pLabels.pt_deactivationSuccess)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
        sbOnSuccess.AppendLine("      } else if (data.Error>'') {")
        sbOnSuccess.AppendLine("          check_message = data.Error;")
        sbOnSuccess.AppendLine("      } else {")
        sbOnSuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
        sbOnSuccess.AppendLine("      }")
        sbOnSuccess.AppendLine("  }")

        'show message
        sbOnSuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

        'build AJAX
        Dim sbAjax As Text.StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, data, sbOnSuccess.ToString, sbOnError.ToString, "")

        'function
        Return sbAjax

    End Function

    ''' <summary>
    ''' Used for lite mode; the click handler sends empty customer number and key.
    ''' </summary>
    Private Function jQueryAjax_GenerateDemo() As Text.StringBuilder

        'activate demo trial
        Dim url As String = "~/licensing/handlers/license_generate_demo.ashx" & Request.Url.Query
        Dim data As String = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey })"

        'on error
        Dim sbOnError As New Text.StringBuilder
        ' Retries through the same name under which LoadJS stores this function.
        sbOnError.Append(jQuery_OnError("_fn_jQueryAjax_GenerateDemo"))

        'on success
        Dim sbOnSuccess As New Text.StringBuilder
        ' Shown as a failure when the handler returns no data.
        sbOnSuccess.AppendLine("  var check_message = 'jqx no data (generate demo)';")
        sbOnSuccess.AppendLine("  var isSuccess = false;")
        sbOnSuccess.AppendLine("  if (data) {")
        ' Same greater-than-OK success rule as the other handlers.
        sbOnSuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", CInt(HelpersAutoprov.Enums.ResponseStatus.OK))
        sbOnSuccess.AppendLine("          isSuccess = true;")
        sbOnSuccess.AppendLine("          check_message = GLOBAL_messageSuccess;")
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
        sbOnSuccess.AppendLine("      } else if (data.Error>'') {")
        sbOnSuccess.AppendLine("          check_message = data.Error;")
        sbOnSuccess.AppendLine("      } else {")
        sbOnSuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
        sbOnSuccess.AppendLine("      }")
        sbOnSuccess.AppendLine("  }")

        'show message
        sbOnSuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

        'build AJAX call
        Dim sbAfterCall As New Text.StringBuilder
        ' sbAfterCall is empty, so this call matches the others that pass "".
        Dim sbAjax As Text.StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, data, sbOnSuccess.ToString, sbOnError.ToString, sbAfterCall.ToString)

        'function
        Return sbAjax

    End Function

    ''' <summary>
    ''' Sends no form data; the handler identifies the phone from the query string alone.
    ''' </summary>
    Private Function jQueryAjax_ActivateNewTrial() As Text.StringBuilder

        'activate trial license
        Dim url As String = "~/licensing/handlers/license_activate_new_trial.ashx" & Request.Url.Query

        'on error
        Dim sbOnError As New Text.StringBuilder
        ' Retries through the same name under which LoadJS stores this function.
        sbOnError.Append(jQuery_OnError("_fn_jQueryAjax_ActivateNewTrial"))

        'on success
        Dim sbOnSuccess As New Text.StringBuilder
        ' Shown as a failure when the handler returns no data.
        sbOnSuccess.AppendLine("  var check_message = 'jqx no data (new trial)';")
        sbOnSuccess.AppendLine("  var isSuccess = false;")
        sbOnSuccess.AppendLine("  if (data) {")
        ' Same greater-than-OK success rule as the other handlers.
        sbOnSuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", CInt(HelpersAutoprov.Enums.ResponseStatus.OK))
        sbOnSuccess.AppendLine("          isSuccess = true;")
        sbOnSuccess.AppendLine("          check_message = GLOBAL_messageSuccess;")
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
        sbOnSuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
        sbOnSuccess.AppendLine("      } else if (data.Error>'') {")
        sbOnSuccess.AppendLine("          check_message = data.Error;")
        sbOnSuccess.AppendLine("      } else {")
        sbOnSuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
        sbOnSuccess.AppendLine("      }")
        sbOnSuccess.AppendLine("  }")

        'show message
        sbOnSuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

        'build AJAX call
        Dim sbAjax As Text.StringBuilder = HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, "", sbOnSuccess.ToString, sbOnError.ToString, "")

        'function
        Return sbAjax

    End Function

    ''' <summary>
    ''' Builds the error callback shared by all AJAX functions. It retries through the named
    ''' function up to 10 times, 2 s apart, then shows the handler error. The counter starts at 0,
    ''' so 11 requests fail in total before the message appears. The code uses an xhr variable that
    ''' must be in scope where the jQueryAjax helper places it.
    ''' </summary>
    Private Function jQuery_OnError(ByVal recallFunctionName As String) As Text.StringBuilder

        Dim sbRetryHelper As New Text.StringBuilder

        ' The counter is global and reset by each user action, so retries from one action do not
        ' reduce the budget of a later one.
        sbRetryHelper.AppendFormat("if ({0} < {1}) {{", "cnt_ajax_request", 10)
        sbRetryHelper.AppendFormat("  {0} +=1;", "cnt_ajax_request")
        sbRetryHelper.AppendLine("    window.setTimeout(function(){")
        sbRetryHelper.AppendFormat("        {0}()", recallFunctionName)
        ' The text is written as '2 * 1000', which JavaScript evaluates to a 2000 ms delay.
        sbRetryHelper.AppendFormat("  }}, {0} * 1000);", 2)
        sbRetryHelper.AppendLine("} else {")
        ' Closes the loading modal before the error is shown.
        sbRetryHelper.AppendLine("    _fn_hideLoading()")
        ' The HTTP status and text are passed along, and _fn_showMessage shows them only when
        ' enable_xhr is true.
        sbRetryHelper.AppendFormat("  _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)
        sbRetryHelper.AppendLine("}")

        Return sbRetryHelper

    End Function

#End Region

End Class
