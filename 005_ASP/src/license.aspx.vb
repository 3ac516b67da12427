' Renders the license splash page that a provisioning client opens with encrypted URL parameters,
' offering the existing real or trial key for activation or showing a trial countdown. Page_Init
' parses the request, registers scripts and styles, reads the server license object from
' application state and validates the parameters. Only when validation passes does it run
' LoadLabels, LoadObjects and LoadLicense, in that order. LoadLicense gathers candidate keys into
' the shared PageSettings instance and then calls ShowDivs2, which decides visibility and hands
' off to the REAL/TRIAL draw methods. The nested RenderPotentialActivationKey builds a selectable
' key table when several keys apply.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports AutoprovLibs.v1
Imports AutoprovLibs.v2

Imports HelpersAutoprov
Imports HelpersLicensing_2015
Imports HelpersObnorelPublic

Partial Class licensing_classic_license_TfrmLicenseSplash
    Inherits System.Web.UI.Page


#Region "objects"
    ''' <summary>
    ''' Server license object taken from application state in Page_Init; it is passed to key lookup
    ''' and to the sync call in LoadLicense.
    ''' </summary>
    Private pXLicense As AutoprovLibs.ServerLicense.Lic
    ''' <summary>
    ''' Parsed URL parameters; created first in Page_Init because every later step reads it.
    ''' </summary>
    Private pRequest As HelpersLicenseForm.RequestUrlParams
    ''' <summary>
    ''' Resource manager for the requested language; it is assigned in LoadLabels and used by every
    ''' SetControlString/SetString call.
    ''' </summary>
    Private pRM As System.Resources.ResourceManager
    ''' <summary>
    ''' Key helper created only after CheckQueryString succeeds; LoadLicense uses it to look up keys
    ''' and to update phone-ID info.
    ''' </summary>
    Private pHelpersKeysLicenseAutoprovisioning As KeysLicense.Autoprovisioning
    ''' <summary>
    ''' Per-request state that LoadLicense writes and that ShowDivs2 and the draw methods read
    ''' afterwards.
    ''' </summary>
    Private pPageSettings As New PageSettings

    ''' <summary>
    ''' Help link targets, one per language; LoadObjects picks pURI_help_1031 for de_DE and
    ''' pURI_help_1033 for every other language.
    ''' </summary>
    Private Const pURI_help_1031 As String = "https://www.vendor.example/pages/extras/faqs.aspx#Telefon fordert Neuaktivierung / Info \""Maximale Lizenzanzahl erreicht (Max Numbers Of Licenses reached)\""&guid=f12ce8f0dbbb4186946e2ce6e2b99d54"
    Private Const pURI_help_1033 As String = "https://www.vendor.example/pages/extras/faqs.aspx#Software requires a license reactivation / Response \""Max Numbers of Licenses reached\""&guid=f12ce8f0dbbb4186946e2ce6e2b99d54"

#End Region

#Region "translation"
    ''' <summary>
    ''' Texts for the multi-key table; LoadLicense passes them to the labels constructor before the
    ''' table is drawn.
    ''' </summary>
    Private pt_availLicense_header As String
    Private pt_availLicense_h_cu As String
    Private pt_availLicense_h_key As String
    Private pt_availLicense_h_validUntil As String
    Private pt_availLicense_btn_activate As String
    Private pt_availLicense_btn_expired As String
    Private pt_availLicense_btn_addNew As String

    ''' <summary>
    ''' Plural suffixes chosen when a trial time-span component is not exactly 1.
    ''' </summary>
    Private pt_pluralDays As String
    Private pt_pluralHours As String
    Private pt_pluralMinutes As String

    Private ptStatus_demo As String
    Private ptStatus_lite As String

    ''' <summary>
    ''' Format string applied to the six-element time-span array when the trial has expired.
    ''' </summary>
    Private pt_formatTrialTimeSpanExpired As String
    Private pt_lnk_gotoActivateTrial_continueTrial As String

    ''' <summary>
    ''' Unit names inserted into the client countdown init call.
    ''' </summary>
    Private pt_countdown_days As String
    Private pt_countdown_hours As String
    Private pt_countdown_minutes As String
    Private pt_countdown_seconds As String

#End Region


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Runs at page Init, so controls are populated before the page's later lifecycle stages; each
    ''' step depends on pRequest, which is built first.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        ' en_US is passed as the default language for the parsed request.
        pRequest = New HelpersLicenseForm.RequestUrlParams(Page.Request, HelpersAutoprov.Enums.DefaultLanguage.en_US)

        '   ##############################################################
        '   ### SOFTPHONE - STUFF
        '   ##############################################################
        Response.Headers.Add("melvarex_provisioning", "valid")
        ' The session ID is encrypted with itself as the key and stored in a hidden field for the
        ' client.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)
        '   ##############################################################


        '   ##############################################################
        '   ### REGISTER JS/CSS
        '   ##############################################################
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.ak.js", True)
        HelpersObnorelPublic.Scripts.RegisterFileHeader(Page, "~/js/jquery.ak_countdown_1_2.js", True)

        HelpersObnorelPublic.Styles.RegisterStyleFile(Page, "~/licensing/devMIA/font-awesome/font-awesome-all.css", True)
        ' The stylesheet depends on the browser query value; any value other than firefox takes
        ' the redirect branch.
        If Request.QueryString("browser") = "firefox" Then
            HelpersObnorelPublic.Styles.RegisterStyleFile(Page, "~/licensing/classic/styles/classic_browser.css", True)
        Else
            HelpersObnorelPublic.Styles.RegisterStyleFile(Page, "~/licensing/classic/styles/classic.css", True)
            ' Response.Redirect with one argument ends the response, so for non-firefox requests
            ' nothing below this line runs; the original query string is carried over to
            ' temp.aspx.
            Response.Redirect("temp.aspx" & (Request.Url.Query))
        End If
        '   ##############################################################

        Try
            ' DirectCast of a missing entry yields Nothing without throwing, so the catch only
            ' logs a value of the wrong type and stops initialization.
            pXLicense = DirectCast(Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)
        Catch ex As Exception
            HelpersAutoprov.Log.WriteLog("license.aspx", "LIC = NOTHING" & ex.Message)
            Exit Sub
        End Try

        ' Labels are loaded before objects because LoadObjects formats and copies texts that
        ' LoadLabels has set; LoadLicense comes last because the draw methods overwrite some of
        ' those texts.
        If CheckQueryString() = True Then
            pHelpersKeysLicenseAutoprovisioning = New KeysLicense.Autoprovisioning
            ' Trial days never drop below 7: a scheme value of 3 becomes 7, while 14 stays 14.
            pPageSettings.TrialDays = System.Math.Max(pRequest.scheme.trialDays, 7)

            '   ##############################################################
            '   ### REGISTER TRANSLATIONS IN JS
            '   ##############################################################
            LoadLabels()


            '   ##############################################################
            '   ### LOAD OBJECTS (transalted, queryObjects...)
            '   ##############################################################
            LoadObjects()

            '   ##############################################################
            '   ### LOAD ALL VISIBLE DIVs
            '   ##############################################################
            LoadLicense()
        End If
    End Sub


#Region "BASE SUB, FUN"
    ''' <summary>
    ''' Checks the parameters in a fixed order and reports only the first failure; on failure it
    ''' registers a client script that overlays an error box, and it returns whether all checks
    ''' passed.
    ''' </summary>
    Private Function CheckQueryString() As Boolean

        Dim IsOK As Boolean = True
        Dim Reason As String = ""

        ' A non-empty decryption error takes priority over all other checks.
        If Not String.IsNullOrEmpty(pRequest.AESDecryptionException) Then
            IsOK = False
            Reason = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.MissingParms)
            Reason &= Environment.NewLine
            Reason &= pRequest.AESDecryptionException
            ' Newlines become <br> so the reason stays on one line inside the single-quoted
            ' JavaScript string below and renders as line breaks in the HTML span.
            Reason = Replace(Reason, Environment.NewLine, "<br>")
        ElseIf pRequest.SessionID = "" Then
            IsOK = False
            Reason = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.SSL_SESSIONIDFailure)
        ElseIf pRequest.LicID = "" Then
            IsOK = False
            Reason = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.MissingLicIDParm)
        ElseIf pRequest.scheme.GUID = "" Then
            IsOK = False
            Reason = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.SchemeNotFound)
        ElseIf pRequest.BrandID = 0 Then
            IsOK = False
            Reason = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.MissingBrandID)
        End If

        ' The overlay is built on the client with jQuery at document ready; the server only emits
        ' the script text.
        If IsOK = False Then
            Dim strJS_ShowError As New Text.StringBuilder
            Dim nl As String = Environment.NewLine

            strJS_ShowError.Append(nl & "$(function(){")
            strJS_ShowError.Append(nl & "        $('<div />').addClass('error_overlay w-100 h-100 fixed-top').appendTo($('body'));")
            strJS_ShowError.Append(nl & "        $('<div />').addClass('error_infobox git_common_center').appendTo($('body'))")
            strJS_ShowError.Append(nl & "            .append( $('<i />').addClass('fal fa-2x fa-exclamation-triangle') )")
            ' Reason is inserted as HTML into a single-quoted JS literal, so it must not contain a
            ' raw single quote or newline.
            strJS_ShowError.AppendFormat(nl & "      .append( $('<span />').html('{0}') )", Reason)
            strJS_ShowError.Append(nl & "});")

            ' Registered under a fixed key, so the block is emitted at most once per page.
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_license_check_query_string", strJS_ShowError.ToString, True)
        End If


        Return IsOK
    End Function
    ''' <summary>
    ''' Sets the language resource manager and then applies translated texts to controls and to the
    ''' pt_ fields that later methods read.
    ''' </summary>
    Private Sub LoadLabels()

        ' Must run before any SetControlString or SetString call below, since they all take pRM.
        pRM = HelpersAutoprov.Helpers.Resources.GetResourceManager(HelpersAutoprov.Enums.DefaultLanguage.en_US, pRequest.LangCode, "classic")

        '   ##############################################################
        '   ### FOOTER LABELS
        '   ##############################################################
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, span_footer_buy)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, span_footer_terminate)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_gotoActivateLicense)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_infoActivateLicense)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lnk_gotoActivateTrial)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_real_license_header_text)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, span_real_license_header_back)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_real_license_main_text)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, div_trial_license_header_text)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, span_trial_license_header_back)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_customerNumber)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, lbl_licenseKey)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_activateLicense)

        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_startTrial)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_startDemo)
        HelpersAutoprov.Helpers.Resources.SetControlString(pRM, False, btn_startLite)

        ' These seven strings are later passed to RenderPotentialActivationKey.labels in
        ' LoadLicense.
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_header_TfrmLicenseSplash", pt_availLicense_header)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_h_cu", pt_availLicense_h_cu)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_h_key", pt_availLicense_h_key)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_h_validUntil", pt_availLicense_h_validUntil)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_btn_activate", pt_availLicense_btn_activate)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_btn_expired", pt_availLicense_btn_expired)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_btn_addNew", pt_availLicense_btn_addNew)

        ' These two calls pass True in the third argument, unlike the surrounding string loads.
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_lnk_gotoActivateTrial_continueTrial", pt_lnk_gotoActivateTrial_continueTrial)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, True, "pt_formatTrialTimeSpanExpired", pt_formatTrialTimeSpanExpired)

        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_days", pt_countdown_days)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_hours", pt_countdown_hours)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_minutes", pt_countdown_minutes)
        HelpersAutoprov.Helpers.Resources.SetString(pRM, False, False, "pt_countdown_seconds", pt_countdown_seconds)
    End Sub
    ''' <summary>
    ''' Configures the input boxes and links after LoadLabels has applied the resource texts.
    ''' </summary>
    Private Sub LoadObjects()

        ' Columns sets the visible width to 32 characters; MaxLength caps input at 24.
        tbox_customerNumber.Columns = 32
        tbox_customerNumber.MaxLength = 24

        tbox_licenseKey.Columns = 32
        tbox_licenseKey.MaxLength = 24

        '   ##############################################################
        '   ### FOOTER LABELS
        '   ##############################################################
        lnk_gotoActivateTrial.Text = String.Format(lnk_gotoActivateTrial.Text, pPageSettings.TrialDays)

        ' IIf returns Object and evaluates both branches; here both are constants, so only the
        ' language test matters.
        lnk_infoActivateLicense.NavigateUrl = IIf(pRequest.LangCode = HelpersAutoprov.Enums.DefaultLanguage.de_DE, pURI_help_1031, pURI_help_1033)
        lnk_infoActivateLicense.Target = "_blank"

        lnk_gotoActivateLicense.NavigateUrl = "#"
        lnk_gotoActivateTrial.NavigateUrl = "#"

        lnk_startInDemoMode.NavigateUrl = "#"

        ' The placeholders reuse the translated label texts, which LoadLabels must already have
        ' set.
        tbox_customerNumber.Attributes.Add("placeholder", lbl_customerNumber.Text)
        tbox_licenseKey.Attributes.Add("placeholder", lbl_licenseKey.Text)
    End Sub

#End Region

#Region "'License' - process"
    ''' <summary>
    ''' Collects the candidate keys, picks the real and trial key and the key actually in use, may
    ''' resync once and repeat, refreshes stored phone info, and finally hands off to ShowDivs2.
    ''' </summary>
    Private Sub LoadLicense()
        Dim plCount_REAL As Integer
        Dim plCount_TRIAL As Integer

        ' Runs once in the normal case; it repeats only through Continue Do after a sync. Because
        ' the sync flag is set before syncing, the loop makes at most two passes. pPageSettings is
        ' not reset between passes.
        Do
            Dim plPossibleLicenseKeys As List(Of KeysLicense.Autoprovisioning.JugglerKey) = pHelpersKeysLicenseAutoprovisioning.GetPossibleLicenseKeys(pRequest.SchemeGUID, pRequest.LicID, pRequest.PreviousLicID, pRequest.LicenseKey, pXLicense)

            ' Only keys that are not deleted and are active count; real and trial keys are told
            ' apart by IsTestKey.
            plCount_REAL = plPossibleLicenseKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And Not x.IsTestKey).Count
            plCount_TRIAL = plPossibleLicenseKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And x.IsTestKey).Count

            ' Two or more active keys of either kind switch the page to the selectable list; for
            ' example, 2 real keys and 0 trial keys qualify, but 1 real key and 1 trial key do
            ' not.
            If plCount_REAL >= 2 Or plCount_TRIAL >= 2 Then
                ' The constructor stores these texts in shared properties that the render methods
                ' read, so it has to run before DrawPotentialActivationKey.
                Dim pl As New RenderPotentialActivationKey.labels(pt_availLicense_header, pt_availLicense_h_cu, pt_availLicense_h_key, pt_availLicense_h_validUntil,
                                                                  pt_availLicense_btn_activate, pt_availLicense_btn_expired, pt_availLicense_btn_addNew)
                ' When the table is drawn, HaveManyLicenses later stops ShowDivs2 from filling the
                ' single-key form.
                RenderPotentialActivationKey.DrawPotentialActivationKey(pRequest.LicID, git_PotentialActivationKeys_wrapper, plPossibleLicenseKeys)
                pPageSettings.HaveManyLicenses = True
            End If


            ' Each active real key overwrites LicenseKey_REAL. The loop stops at the first one
            ' whose enabled phone ID matches LicID, otherwise the last key remains; with keys A, B
            ' and C where B is registered, the result is B.
            For Each i As KeysLicense.Autoprovisioning.JugglerKey In plPossibleLicenseKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And Not x.IsTestKey)
                pPageSettings.LicenseKey_REAL = i
                pPageSettings.Have_REAL_LicenseKey = True

                hid_REAL_customerNumber.Value = pPageSettings.LicenseKey_REAL.CustomerNumber
                hid_REAL_licenseKey.Value = pPageSettings.LicenseKey_REAL.LicenseKey

                ' A key counts as registered only if this LicID is present with the Enabled
                ' status; other statuses do not count.
                If i.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID And x.PhoneStatus = AutoprovLibs.ServerLicense.Lic.Lic_phoneIdStatus.ePhoneIdStatus_Enabled) IsNot Nothing Then
                    pPageSettings.RealLicenseKeyIsRegistered = True
                    Exit For
                End If
            Next

            ' The trial keys are handled the same way. TrialLicenseKeyExpired is rewritten on each
            ' pass, so it reflects whichever trial key the loop stopped on.
            For Each i As KeysLicense.Autoprovisioning.JugglerKey In plPossibleLicenseKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And x.IsTestKey)
                pPageSettings.LicenseKey_TRIAL = i
                pPageSettings.Have_TRIAL_LicenseKey = True
                ' A ValidUntil year of 1899 or earlier means no end date, so such a key is never
                ' expired; otherwise the key is expired once ValidUntil is past.
                pPageSettings.TrialLicenseKeyExpired = i.ValidUntil.Year > 1899 And i.ValidUntil < Now()

                hid_TRIAL_customerNumber.Value = pPageSettings.LicenseKey_TRIAL.CustomerNumber
                hid_TRIAL_licenseKey.Value = pPageSettings.LicenseKey_TRIAL.LicenseKey

                If i.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID And x.PhoneStatus = AutoprovLibs.ServerLicense.Lic.Lic_phoneIdStatus.ePhoneIdStatus_Enabled) IsNot Nothing Then
                    pPageSettings.TrialLicenseKeyIsRegistered = True
                    Exit For
                End If
            Next

            ' A key counts as in use only if it is registered to this LicID and its key equals the
            ' one in the request; the real key is checked first.
            If pPageSettings.RealLicenseKeyIsRegistered AndAlso pRequest.LicenseKey = pPageSettings.LicenseKey_REAL.LicenseKey Then
                pPageSettings.LicenseKey_ActuallyInUse = pPageSettings.LicenseKey_REAL
            ElseIf pPageSettings.TrialLicenseKeyIsRegistered AndAlso pRequest.LicenseKey = pPageSettings.LicenseKey_TRIAL.LicenseKey Then
                pPageSettings.LicenseKey_ActuallyInUse = pPageSettings.LicenseKey_TRIAL
            End If


            ' Only when neither key is registered: look for any key that merely lists this LicID,
            ' whatever its status, and consider a sync.
            If (pPageSettings.RealLicenseKeyIsRegistered = False And pPageSettings.TrialLicenseKeyIsRegistered = False) Then
                Dim potentialActivationLicenseKey As String = ""


                ' Real keys are searched first; the trial keys are searched only if no real key
                ' lists this LicID.
                For Each i As KeysLicense.Autoprovisioning.JugglerKey In plPossibleLicenseKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And Not x.IsTestKey)
                    If i.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID) IsNot Nothing Then
                        potentialActivationLicenseKey = i.LicenseKey
                        Exit For
                    End If
                Next
                ' The key found here is used only in the sync log message below.
                If String.IsNullOrEmpty(potentialActivationLicenseKey) Then
                    For Each i As KeysLicense.Autoprovisioning.JugglerKey In plPossibleLicenseKeys.FindAll(Function(x) Not x.Deleted And x.IsActive And x.IsTestKey)
                        If i.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID) IsNot Nothing Then
                            potentialActivationLicenseKey = i.LicenseKey
                            Exit For
                        End If
                    Next
                End If


                '   ##############################################################
                '   ### SYNC - get license phone-ids
                '   ##############################################################
                If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing Then
                    ' This flag limits the sync to one run per request and so also bounds the
                    ' number of loop passes.
                    If pPageSettings.foreignServerLicenseInfoCollected_lic2 = False Then
                        pPageSettings.foreignServerLicenseInfoCollected_lic2 = True

                        Dim syncConfig As AutoprovLibs.v2.Structures.Config = AutoprovLibs.v2.Config.GetConfig(False, 0)
                        Dim primaryMasterDb As Int32 = 5
                        HelpersAutoprov.Log.LicenseSDK(String.Format("SYNC: potentialActivationLicenseKey: {0}, LicenseKey_ActuallyInUse: {1}", potentialActivationLicenseKey, pPageSettings.LicenseKey_ActuallyInUse.LicenseKey))
                        ' Syncs the phone license-code IDs for the key in use and returns a list
                        ' of results.
                        Dim dbsyncResults As List(Of AutoprovLibs.v2.Structures.Sync.SyncResult) = HelpersAutoprov.dbSync.PhoneLicensing.SyncLicenses(pXLicense, syncConfig, primaryMasterDb, HelpersAutoprov.Enums.Sync.RequestType.SyncPhoneLicenseCodeIDs, pPageSettings.LicenseKey_ActuallyInUse.LicenseKey)

                        ' If the first result reports at least one phone ID, the key lookup is
                        ' repeated with the synced data; an empty list or a zero count ends the
                        ' loop.
                        If dbsyncResults.Count > 0 AndAlso dbsyncResults(0).CountLicenseCodesPhoneIDs > 0 Then
                            Continue Do
                        End If
                    End If
                End If
            End If

            ' Reached after every pass that does not continue, so the loop ends here.
            Exit Do
        Loop

        ' When a key is in use, this LicID's stored build number, Windows user and local IP are
        ' compared with the request, and any difference triggers one update call carrying all
        ' three current values.
        Dim thisInfoHasToBeUpdated As Boolean = False
        If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing Then
            Dim thisPhoneIdOut As KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID = pPageSettings.LicenseKey_ActuallyInUse.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID)

            If thisPhoneIdOut IsNot Nothing Then
                ' Common.StringsEqual decides equality here; each mismatch simply sets the shared
                ' flag.
                If Not Common.StringsEqual(thisPhoneIdOut.SoftwareVersion, pRequest.BuildNumber) Then
                    thisInfoHasToBeUpdated = True
                End If
                If Not Common.StringsEqual(thisPhoneIdOut.WinUser, pRequest.LocalPCUsername) Then
                    thisInfoHasToBeUpdated = True
                End If
                If Not Common.StringsEqual(thisPhoneIdOut.LocalIP, pRequest.LocalUserIPAddress) Then
                    thisInfoHasToBeUpdated = True
                End If
                If thisInfoHasToBeUpdated Then
                    pHelpersKeysLicenseAutoprovisioning.UpdatePhoneIdInfo(thisPhoneIdOut.GUID, pRequest.BuildNumber, pRequest.LocalUserIPAddress, pRequest.LocalPCUsername)
                End If


            End If
        End If

        ShowDivs2()
    End Sub
    ''' <summary>
    ''' Sets the visibility of the key list, landing area, trial hint and demo link, then fills the
    ''' single-key form unless the multi-key list is shown.
    ''' </summary>
    Private Sub ShowDivs2()
        Dim licenceKeyStatus_RegisteredToCurrentPhoneId As Boolean = False
        If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing Then
            Dim thisPhoneIdOut As KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID = pPageSettings.LicenseKey_ActuallyInUse.PhoneIDs.Find(Function(x) x.PhoneId = pRequest.LicID And x.PhoneStatus = AutoprovLibs.ServerLicense.Lic.Lic_phoneIdStatus.ePhoneIdStatus_Enabled)
            If thisPhoneIdOut IsNot Nothing Then
                licenceKeyStatus_RegisteredToCurrentPhoneId = True
            End If
        End If

        ' Six slots: days, day term, hours, hour term, minutes, minute term; the numbers become
        ' strings through implicit conversion.
        Dim arrTrialValidUntil() As String = {0, 0, 0, "", "", ""}

        If pPageSettings.LicenseKey_TRIAL IsNot Nothing Then
            If pPageSettings.LicenseKey_TRIAL.ValidUntil.Year > 1899 Then
                Dim diff As TimeSpan = pPageSettings.LicenseKey_TRIAL.ValidUntil.Subtract(Now)

                Dim strDayTerm As String = IIf(diff.Days = 1, "", pt_pluralDays)
                Dim strHourTerm As String = IIf(diff.Hours = 1, "", pt_pluralHours)
                Dim strMinuteTerm As String = IIf(diff.Minutes = 1, "", pt_pluralMinutes)
                Dim iDays As Integer = IIf(diff.Days < 0, -diff.Days, diff.Days)
                Dim iHours As Integer = IIf(diff.Hours < 0, -diff.Hours, diff.Hours)
                Dim iMinutes As Integer = IIf(diff.Minutes < 0, -diff.Minutes, diff.Minutes)
                arrTrialValidUntil = {iDays, strDayTerm, iHours, strHourTerm, iMinutes, strMinuteTerm}
            End If
        End If


        div_trial_hint.Visible = False

        ' The wrapper only has children if DrawPotentialActivationKey ran and found active keys;
        ' otherwise it is hidden, and when it has children the landing area is hidden instead.
        If git_PotentialActivationKeys_wrapper.Controls.Count = 0 Then
            git_PotentialActivationKeys_wrapper.Visible = False
        Else
            HTML.AddCssClass(git_landing, "git_common_hidden")
        End If
        If pPageSettings.Have_REAL_LicenseKey Then
            lnk_startInDemoMode.Visible = Not pPageSettings.RealLicenseKeyIsRegistered
        ElseIf pPageSettings.Have_TRIAL_LicenseKey Then
            lnk_startInDemoMode.Visible = pPageSettings.TrialLicenseKeyExpired
        End If

        ' This final assignment decides the demo link: hidden when a real key is registered;
        ' otherwise, if a trial key exists, shown only when it has expired; with neither, shown.
        Dim lnk_startInDemoMode_visible As Boolean = Not pPageSettings.RealLicenseKeyIsRegistered
        If lnk_startInDemoMode_visible AndAlso pPageSettings.Have_TRIAL_LicenseKey Then
            lnk_startInDemoMode_visible = pPageSettings.TrialLicenseKeyExpired
        End If
        lnk_startInDemoMode.Visible = lnk_startInDemoMode_visible


        ' With the multi-key list visible, neither form-filling method runs.
        If pPageSettings.HaveManyLicenses = False Then
            If pPageSettings.LicenseKey_ActuallyInUse IsNot Nothing AndAlso Not String.IsNullOrEmpty(pPageSettings.LicenseKey_ActuallyInUse.LicenseKey) Then
                If pPageSettings.LicenseKey_ActuallyInUse.IsTestKey Then
                    DrawDivs_ExistingLicenseInUse_TRIAL(pPageSettings.LicenseKey_ActuallyInUse, True)

                Else
                    DrawDivs_ExistingLicenseInUse_REAL(pPageSettings.LicenseKey_ActuallyInUse, True)

                End If
            Else
                ' With no key in use, the trial key is drawn first and then the real key, both as
                ' not in use.
                If pPageSettings.Have_TRIAL_LicenseKey Then
                    DrawDivs_ExistingLicenseInUse_TRIAL(pPageSettings.LicenseKey_TRIAL)
                End If
                If pPageSettings.Have_REAL_LicenseKey Then
                    DrawDivs_ExistingLicenseInUse_REAL(pPageSettings.LicenseKey_REAL, False)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Prefills the form and the activate button for a real key that is not yet in use; for a key
    ''' already in use it changes nothing.
    ''' </summary>
    Private Sub DrawDivs_ExistingLicenseInUse_REAL(ByVal thisActivationKey As KeysLicense.Autoprovisioning.JugglerKey, ByVal activationKeyInUse As Boolean)
        ' A real key already in use needs no activation data, so the form stays as LoadObjects
        ' left it.
        If activationKeyInUse Then
            Return
        End If

        tbox_customerNumber.Text = thisActivationKey.CustomerNumber
        ' The visible text box gets the key in FormatCodeHidden form, while the hidden field below
        ' keeps the full key.
        tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCodeHidden(thisActivationKey.LicenseKey)

        hid_REAL_customerNumber.Value = thisActivationKey.CustomerNumber
        hid_REAL_licenseKey.Value = thisActivationKey.LicenseKey

        ' The client script reads these data attributes to know which key to activate.
        btn_activateLicense.Attributes.Add("data-customer-number", thisActivationKey.CustomerNumber)
        btn_activateLicense.Attributes.Add("data-license-key", thisActivationKey.LicenseKey)
        btn_activateLicense.Attributes.Add("data-license-key-guid", thisActivationKey.GUID)
    End Sub

    ''' <summary>
    ''' Fills the trial link, the hint and the countdown for a trial key; activationKeyInUse chooses
    ''' between showing the key in the form and attaching activation data to the link.
    ''' </summary>
    Private Sub DrawDivs_ExistingLicenseInUse_TRIAL(ByVal thisActivationKey As KeysLicense.Autoprovisioning.JugglerKey, Optional ByVal activationKeyInUse As Boolean = False)
        ' Default when there is no end date; e.g. a diff of 2 days 5 hours 30 minutes becomes {2,
        ' plural, 5, plural, 30, plural}.
        Dim arrTrialValidUntil() As String = {0, 0, 0, "", "", ""}
        If thisActivationKey IsNot Nothing Then
            If thisActivationKey.ValidUntil.Year > 1899 Then
                Dim diff As TimeSpan = thisActivationKey.ValidUntil.Subtract(Now)

                ' The singular form (an empty suffix) is chosen only when the signed component is
                ' exactly 1; the counts below are made positive so that an expired key shows an
                ' elapsed span.
                Dim strDayTerm As String = IIf(diff.Days = 1, "", pt_pluralDays)
                Dim strHourTerm As String = IIf(diff.Hours = 1, "", pt_pluralHours)
                Dim strMinuteTerm As String = IIf(diff.Minutes = 1, "", pt_pluralMinutes)
                Dim iDays As Integer = IIf(diff.Days < 0, -diff.Days, diff.Days)
                Dim iHours As Integer = IIf(diff.Hours < 0, -diff.Hours, diff.Hours)
                Dim iMinutes As Integer = IIf(diff.Minutes < 0, -diff.Minutes, diff.Minutes)
                arrTrialValidUntil = {iDays, strDayTerm, iHours, strHourTerm, iMinutes, strMinuteTerm}
            End If
        End If

        ' A trial key in use is shown in the form in FormatCode form, not hidden.
        If activationKeyInUse Then
            tbox_customerNumber.Text = thisActivationKey.CustomerNumber
            tbox_licenseKey.Text = HelpersLicenseForm.Formatting.FormatCode(thisActivationKey.LicenseKey)
        End If

        ' The expired flag comes from LoadLicense, not from this key's own date.
        If pPageSettings.TrialLicenseKeyExpired Then
            pPageSettings.skip_script_lnk_gotoActivateTrial = True

            ' The string array is passed as the format arguments, so {0} to {5} take the six slots
            ' in order: day count, day term, hour count, hour term, minute count, minute term.
            lnk_gotoActivateTrial.Text = String.Format(pt_formatTrialTimeSpanExpired, arrTrialValidUntil)
        Else
            If Not activationKeyInUse Then
                lnk_gotoActivateTrial.Attributes.Add("data-customer-number", thisActivationKey.CustomerNumber)
                lnk_gotoActivateTrial.Attributes.Add("data-license-key", thisActivationKey.LicenseKey)
                lnk_gotoActivateTrial.Attributes.Add("data-license-key-guid", thisActivationKey.GUID)
            End If
        End If

        Dim clientID_div_trial_hint_countdown As String = String.Empty
        Dim cssClass_div_trial_hint_countdown As String = String.Empty
        Dim timeout_div_trial_hint_countdown As Integer = 0

        ' A trial that has not expired replaces the link text, shows the hint and sets up the
        ' countdown parameters.
        If pPageSettings.TrialLicenseKeyExpired = False Then
            lnk_gotoActivateTrial.Text = pt_lnk_gotoActivateTrial_continueTrial
            div_trial_hint.Visible = True

            clientID_div_trial_hint_countdown = div_trial_hint_countdown.ClientID
            cssClass_div_trial_hint_countdown = "div_ak_countdown div_ak_countdown_S"
            ' 35 is passed to the countdown init as its third argument.
            timeout_div_trial_hint_countdown = 35

            HTML.AddCssClass(git_goto_license_trial_link, "main_text_for_countdown")
        End If


        ' The countdown script is emitted only when the block above has set the element ID, that
        ' is, only for a trial that has not expired.
        If Not String.IsNullOrEmpty(clientID_div_trial_hint_countdown) Then
            Dim strJS_Countdown As New Text.StringBuilder
            strJS_Countdown.AppendLine("$(function(){")
            strJS_Countdown.AppendFormat("_fn_ak_countdown.init($('#{0}'), '{1}', {2}, '{3}', '{4}', '{5}', '{6}');", clientID_div_trial_hint_countdown, cssClass_div_trial_hint_countdown, timeout_div_trial_hint_countdown, pt_countdown_days, pt_countdown_hours, pt_countdown_minutes, pt_countdown_seconds)
            ' The format emits ValidUntil as six comma-separated numbers (year, month, day, hour,
            ' minute, second) for set_date.
            strJS_Countdown.AppendFormat("_fn_ak_countdown.set_date({0:yyyy, MM, dd, HH, mm, ss});", thisActivationKey.ValidUntil)
            strJS_Countdown.AppendLine("_fn_ak_countdown.start();")
            strJS_Countdown.AppendLine("});")
            ' A fixed registration key means a repeat registration with the same type and key is
            ' ignored.
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_trial_countdown", strJS_Countdown.ToString, True)
        End If
    End Sub
#End Region

#Region "class 'PageSettings'"
    ''' <summary>
    ''' Mutable per-request state: LoadLicense writes the key choices and flags, and ShowDivs2 and
    ''' the draw methods read them.
    ''' </summary>
    Public Class PageSettings
        Public is_ninja As Boolean
        Public license_is_deleted As Boolean
        Public license_is_not_active As Boolean
        Public disable_td_start_have_no_license As Boolean

        Public skip_script_lnk_gotoActivateTrial As Boolean
        Public LicenseKey_REAL As KeysLicense.Autoprovisioning.JugglerKey
        Public LicenseKey_TRIAL As KeysLicense.Autoprovisioning.JugglerKey
        ''' <summary>
        ''' Set only when a registered key matches the key in the request; it stays Nothing
        ''' otherwise.
        ''' </summary>
        Public LicenseKey_ActuallyInUse As KeysLicense.Autoprovisioning.JugglerKey

        Public IsDemo As Boolean

        ''' <summary>
        ''' True once the multi-key table has been drawn; it suppresses single-key form filling.
        ''' </summary>
        Public HaveManyLicenses As Boolean
        Public Have_REAL_LicenseKey As Boolean
        Public Have_TRIAL_LicenseKey As Boolean
        Public RealLicenseKeyIsRegistered As Boolean
        Public TrialLicenseKeyIsRegistered As Boolean
        Public TrialLicenseKeyExpired As Boolean

        Public foreignServerLicenseInfoCollected_lic1 As Boolean
        ''' <summary>
        ''' Guards the single sync call in LoadLicense and thus the loop repeat.
        ''' </summary>
        Public foreignServerLicenseInfoCollected_lic2 As Boolean

        Public TrialDays As Integer

        Public Sub New()

        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Builds the key chooser inside a wrapper div: a hint row, a table of active keys that list
    ''' this LicID, and a footer button.
    ''' </summary>
    Private Class RenderPotentialActivationKey
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The constructor copies its arguments into Shared properties, so one set of texts serves
        ''' every caller and each construction replaces the previous one.
        ''' </summary>
        Public Class labels
            Public Shared Property pt_availLicense_header As String
            Public Shared Property pt_availLicense_cunr As String
            Public Shared Property pt_availLicense_key As String
            Public Shared Property pt_availLicense_validUntil As String
            Public Shared Property pt_availLicense_btn_activate As String
            Public Shared Property pt_availLicense_btn_expired As String
            Public Shared Property pt_availLicense_btn_addNew As String
            Public Sub New(ByVal inHeader As String,
                           ByVal inCuNr As String,
                           ByVal inKey As String,
                           ByVal inValidUntil As String,
                           ByVal inBtnActivate As String,
                           ByVal inBtnExpired As String,
                           ByVal inBtnAddNew As String)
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
        ''' Creates a div with the given class, appends it to the wrapper and returns it so the
        ''' caller can fill it.
        ''' </summary>
        Private Shared Function AppendRow(ByVal wrapperControl As HtmlControls.HtmlGenericControl, ByVal cssClass As String) As HtmlControls.HtmlGenericControl
            Dim retDiv As New HtmlControls.HtmlGenericControl("div")
            retDiv.Attributes.Add("class", cssClass)
            wrapperControl.Controls.Add(retDiv)
            Return retDiv
        End Function
        ''' <summary>
        ''' Unlike AppendRow, the div is returned without being attached; the caller adds it.
        ''' </summary>
        Private Shared Function AppendCol(ByVal innerHTML As String, ByVal cssClass As String) As HtmlControls.HtmlGenericControl
            Dim retDiv As New HtmlControls.HtmlGenericControl("div")
            retDiv.InnerHtml = innerHTML
            retDiv.Attributes.Add("class", cssClass)
            Return retDiv
        End Function
        ''' <summary>
        ''' An expired key gets a disabled button with the expired label and no activation class;
        ''' the data attributes are added only for non-empty values.
        ''' </summary>
        Private Shared Function AppendActivateButton(ByVal customerNumber As String, ByVal licenseKey As String, ByVal licenseKeyGUID As String, ByVal disabled As Boolean) As HtmlControls.HtmlButton
            Dim retButton As New HtmlControls.HtmlButton
            ' Labels come from the shared properties, so the labels constructor must already have
            ' run.
            retButton.InnerHtml = IIf(disabled, RenderPotentialActivationKey.labels.pt_availLicense_btn_expired, RenderPotentialActivationKey.labels.pt_availLicense_btn_activate)
            retButton.Disabled = disabled

            If disabled Then
                retButton.Attributes.Add("class", "disabled")
            Else
                ' The client binds activation to this class, which disabled buttons do not get.
                retButton.Attributes.Add("class", "btn_activatePotentialLicense")
            End If
            If Not String.IsNullOrEmpty(customerNumber) Then
                retButton.Attributes.Add("data-customer-number", customerNumber)
            End If
            If Not String.IsNullOrEmpty(licenseKey) Then
                retButton.Attributes.Add("data-license-key", licenseKey)
            End If
            If Not String.IsNullOrEmpty(licenseKeyGUID) Then
                retButton.Attributes.Add("data-license-key-guid", licenseKeyGUID)
            End If

            Return retButton
        End Function
        Private Shared Function AppendCloseButton() As HtmlControls.HtmlButton
            Dim retButton As New HtmlControls.HtmlButton
            retButton.InnerHtml = RenderPotentialActivationKey.labels.pt_availLicense_btn_addNew
            retButton.Attributes.Add("class", "btn_addNewLicense")
            Return retButton
        End Function

        ''' <summary>
        ''' Returns without touching the wrapper when no key is active and not deleted; ShowDivs2
        ''' then sees zero children and hides the wrapper.
        ''' </summary>
        Friend Shared Sub DrawPotentialActivationKey(ByVal licid As String, ByVal wrapperControl As HtmlControls.HtmlGenericControl, ByVal potentialActivationKeys As List(Of KeysLicense.Autoprovisioning.JugglerKey))
            ' The table is built from this filtered list, not the full list that was passed in.
            Dim collActivePotentialActivationKeys As List(Of KeysLicense.Autoprovisioning.JugglerKey) = potentialActivationKeys.FindAll(Function(x) Not x.Deleted And x.IsActive)
            If collActivePotentialActivationKeys.Count = 0 Then
                Return
            End If


            '   ##############################################################
            '   ### reinit div + add hint
            '   ##############################################################
            wrapperControl.Controls.Clear()
            HTML.RemoveCssClass(wrapperControl, "git_common_hidden")
            Dim thisWrapper As HtmlControls.HtmlGenericControl
            ' Rows are added in a fixed order: hint, table, footer.
            thisWrapper = AppendRow(wrapperControl, "hint")
            thisWrapper.Controls.Add(AppendCol(RenderPotentialActivationKey.labels.pt_availLicense_header, "col"))

            '   ##############################################################
            '   ### add table
            '   ##############################################################
            thisWrapper = AppendRow(wrapperControl, "table_fixed")
            ' DrawTable adds a row only for keys that list this LicID, so the table can have just
            ' a header.
            thisWrapper.Controls.Add(DrawTable(licid, collActivePotentialActivationKeys))

            '   ##############################################################
            '   ### add close-btn
            '   ##############################################################
            thisWrapper = AppendRow(wrapperControl, "footer")
            thisWrapper.Controls.Add(AppendCloseButton())
        End Sub
        ''' <summary>
        ''' Builds a table with a header row and one row per active key that lists licid among its
        ''' phone IDs, whatever the phone-ID status.
        ''' </summary>
        Private Shared Function DrawTable(ByVal licid As String, ByVal activePotentialActivationKeys As List(Of KeysLicense.Autoprovisioning.JugglerKey)) As WebControls.Table
            Dim retTable As New WebControls.Table

            '   ##############################################################
            '   ### add td's
            '   ##############################################################
            Dim newRow As WebControls.TableRow
            Dim newTd As WebControls.TableCell

            ' Four header cells; the third is left empty to sit above the button column.
            Dim tr As New WebControls.TableHeaderRow
            retTable.Controls.Add(tr)
            With tr
                .Cells.Add(New WebControls.TableHeaderCell With {.Text = RenderPotentialActivationKey.labels.pt_availLicense_cunr})
                .Cells.Add(New WebControls.TableHeaderCell With {.Text = RenderPotentialActivationKey.labels.pt_availLicense_key})
                .Cells.Add(New WebControls.TableHeaderCell)
                .Cells.Add(New WebControls.TableHeaderCell With {.Text = RenderPotentialActivationKey.labels.pt_availLicense_validUntil})
            End With

            For Each i As KeysLicense.Autoprovisioning.JugglerKey In activePotentialActivationKeys
                ' Keys that do not list this licid are skipped entirely.
                Dim thisPhoneIdOut As KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID = i.PhoneIDs.Find(Function(x) x.PhoneId = licid)
                If thisPhoneIdOut IsNot Nothing Then
                    ' A test key is shown through FormatCode with its ValidUntil date, while a
                    ' real key is shown through FormatCodeHidden with an infinity sign.
                    Dim licenseKey_partlyVisible As String = IIf(i.IsTestKey, HelpersLicenseForm.Formatting.FormatCode(i.LicenseKey), HelpersLicenseForm.Formatting.FormatCodeHidden(i.LicenseKey))
                    Dim licenseKey_validUntil As String = IIf(i.IsTestKey, Common.MySqlDate(i.ValidUntil, True), "&infin;")

                    ' Only test keys can be expired here, which disables their button and marks
                    ' the date cell.
                    Dim licenseKey_isExpired As Boolean = i.IsTestKey AndAlso i.ValidUntil < Now

                    newRow = New WebControls.TableRow
                    retTable.Rows.Add(newRow)
                    With newRow
                        .Cells.Add(New WebControls.TableCell With {.Text = i.CustomerNumber})
                        .Cells.Add(New WebControls.TableCell With {.Text = licenseKey_partlyVisible})

                        newTd = New WebControls.TableCell
                        newTd.Controls.Add(AppendActivateButton(i.CustomerNumber, i.LicenseKey, i.GUID, licenseKey_isExpired))
                        .Cells.Add(newTd)

                        newTd = New WebControls.TableCell With {
                            .Text = licenseKey_validUntil,
                            .CssClass = IIf(licenseKey_isExpired, " red", "")
                        }
                        ' The date cell gets the " red" class only when the key has expired.
                        .Cells.Add(newTd)

                    End With
                End If
            Next

            Return retTable
        End Function
    End Class

End Class
