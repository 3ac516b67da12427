Imports HelpersAutoprov
Imports HelpersObnorelPublic
Imports HelpersLicensing_2015
Imports HelpersLicensing_2015.PageTools
Imports HelpersLicenseForm
Imports HelpersLicenseForm.Formatting

Partial Public Class licensing_calranex_v2_license_TfrmSettingsEditor
	Inherits System.Web.UI.Page
	Implements System.Web.SessionState.IRequiresSessionState

#Region "Class variables"


	''' <summary>
	''' Server license object taken from application state in Init; it is used for the scheme
	''' redirect check and passed to GetPossibleLicenseKeys.
	''' </summary>
	Private pXLicense As AutoprovLibs.ServerLicense.Lic
	''' <summary>
	''' Parsed request parameters, created in Init before any other method runs; every later method
	''' reads session, license ID, brand and scheme values from here.
	''' </summary>
	Private pRequest As RequestUrlParams
	Private pHelpersKeysLicense As AutoprovLibs.v1.KeysLicense
	Private pHelpersKeysLicenseAutoprovisioning As AutoprovLibs.v1.KeysLicense.Autoprovisioning

	''' <summary>
	''' Set by LoadLabels; CheckQueryString and ResponseStatusScript both read it, so LoadLabels
	''' must have run before either.
	''' </summary>
	Private pRM As System.Resources.ResourceManager
	''' <summary>
	''' Passed unchanged to every generated jQueryAjax call as its timeout argument.
	''' </summary>
	Private pJS_ajax_timeout As Integer = 20
	''' <summary>
	''' Emitted as the client variable enable_xhr; when it is false, _fn_showMessage drops the
	''' bracketed HTTP status text from messages.
	''' </summary>
	Private pJS_enable_xhr As Boolean = True

	''' <summary>
	''' pCalranex supplies the scheme list checked for softphone schemes; pPageSettings collects all
	''' state shared between LoadLicense, ShowDivs2 and LoadJS; pLabels holds the localized texts
	''' filled by LoadLabels.
	''' </summary>
	Private pCalranex As New AutoprovLibs.v3.Calranex
	Private pPageSettings As New PageSettings
	Private pLabels As New Labels

#End Region

	''' <summary>
	''' Runs on Init, so everything below happens before Load. The order matters: the server license
	''' and request are parsed first, then the page may redirect away. After that, labels load
	''' before the query check, because CheckQueryString needs pRM. License data loads only for a
	''' valid query, and LoadJS always runs at the end.
	''' </summary>
	Private Sub licensing_calranex_license_TfrmLicenseSplash_Init(sender As Object, e As EventArgs) Handles Me.Init

		' Response header added to every response from this page, including the error and redirect
		' cases below.
		Me.Response.Headers.Add("melvarex_provisioning", "valid")

		' The generated scripts call $, Bootstrap's .modal() and _fn_ak_countdown, so these
		' registrations have to stay in place for the client code built in LoadJS and ShowInfo to
		' run.
		Scripts.RegisterFileHeader(Page, "~/js/jquery.js", True)
		Scripts.RegisterFileHeader(Page, "~/js/jquery.ak.js", True)
		Scripts.RegisterFileHeader(Page, "~/js/jquery.ak_countdown_1_1.js", True)

		Scripts.RegisterFileHeader(Me.Page, "~/licensing/calranex/assets/bootstrap-3.4.1.js", True)

		Styles.RegisterStyleFile(Page, "~/licensing/calranex/assets/bootstrap-3.4.1.css", True)
		Styles.RegisterStyleFile(Page, "~/licensing/calranex/assets/styles.css", True)

		Try
			' If the cast fails, a dialog that cannot be closed is shown and Init stops here.
			' LoadJS then never runs, so only the ShowInfo script reaches the page.
			pXLicense = CType(Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)
		Catch ex As Exception
			ShowInfo(False, False, True, "Exception while trying to load Server-License")
			Exit Sub
		End Try

		' Every later query value comes from this object, so it must be built before the
		' redirects, LoadLabels and CheckQueryString.
		pRequest = New RequestUrlParams(Page.Request, 1033)

		' The session ID is passed as both arguments to EncryptString; the result goes into a
		' hidden field for the client side.
		hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)

		' The scheme GUID is compared as a string, so an empty GUID never redirects. A match in
		' the license's dalmeTro list sends the request on with the same query plus a millisecond
		' timestamp, and Response.Redirect ends the response, so nothing below runs.
		If (pRequest.scheme.GUID > "") AndAlso (pXLicense.dalmeTro.Find(Function(x As AutoprovLibs.ServerLicense.LicDalmetro) x.SchemeGUID = pRequest.scheme.GUID) IsNot Nothing) Then
			Response.Redirect("../dalmetro/license.aspx" & Request.Url.Query & "&__t=" & Format(Now, "yyyyMMddHHmmssfff"))
		End If

		' Brands in this fixed list, or the given cloud request type, are sent to the devMIA page.
		' That redirect also ends the response, just like the dalmetro branch above.
		Dim isDevMIA As Boolean = (New List(Of Integer)({90, 91, 92, 93, 94, 95, 96, 97, 98, 99, 600600, 600601})).Contains(pRequest.BrandID) Or pRequest.cloudRequestType = 12051
		If (isDevMIA) Then
			Response.Redirect("../devMIA/license.aspx" & Request.Url.Query & "&__t=" & Format(Now, "yyyyMMddHHmmssfff"))
		End If

		' Daten werden aus dem Request gezogen
		pPageSettings.TrialDays = Math.Max(pRequest.scheme.trialDays, 7)

		Dim strTablename_Licenses As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes)
		Dim strTablename_LicensePhones As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_keys_license_codes_phoneids)
		Dim strTablename_LicenseScheme As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ninja_autoprovisioning_schemes)

		' KeysLicense receives TrialDays, which the line above clamps to at least 7 days: a scheme
		' with 3 trial days gets 7, while one with 30 keeps 30.
		pHelpersKeysLicense = New AutoprovLibs.v1.KeysLicense(pPageSettings.TrialDays, "<LICENSE_SEED>", strTablename_Licenses, strTablename_LicensePhones, strTablename_LicenseScheme)
		pHelpersKeysLicenseAutoprovisioning = New AutoprovLibs.v1.KeysLicense.Autoprovisioning


		' Must come before CheckQueryString, which builds its error texts through pRM set here.
		LoadLabels()

		' On a failed check, ShowInfo has already queued the error dialog, and the license panels
		' keep their default state. LoadJS still runs, so the client functions exist either way.
		If CheckQueryString() Then
			LoadObjects()

			LoadLicense()
		End If

		LoadJS()
	End Sub

	''' <summary>
	''' Puts bodyHtml into the shared dialog and registers a startup script that opens it.
	''' CheckQueryString passes showFooter False and disableClose True: the footer is hidden and the
	''' backdrop is static with the keyboard off, so the user cannot dismiss the dialog. The script
	''' key is fixed, and ASP.NET registers only the first block per type and key, so only the first
	''' call in a request opens the dialog.
	''' </summary>
	Private Sub ShowInfo(isBool As Boolean, showFooter As Boolean, disableClose As Boolean, bodyHtml As String)
		div_dialog_body.InnerHtml = bodyHtml


		Dim sb As New Text.StringBuilder()
		sb.AppendLine("$(function(){")
		If (showFooter = False) Then sb.AppendFormat("   $('#{0}').hide();", div_dialog_footer.ClientID)
		If (disableClose) Then sb.AppendFormat("   $('#{0}').modal({{ backdrop: 'static', keyboard: false }});", git_section_dialog.ClientID)

		sb.AppendFormat("   $('#{0}').modal('show');", git_section_dialog.ClientID)
		sb.AppendLine("});")

		Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_license_show_info", sb.ToString, True)
	End Sub


	''' <summary>
	''' Checks run in a fixed order and stop at the first failure. If both SessionID and LicID are
	''' empty, only the session message is shown. BrandID 0 is reported only when session, license
	''' ID and scheme GUID are all present.
	''' </summary>
	Private Function CheckQueryString() As Boolean

		Dim allOK = True
		Dim errorMessage = ""

		If pRequest.SessionID = "" Then
			allOK = False
			errorMessage = GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.InvalidSoftphoneSession)
		ElseIf pRequest.LicID = "" Then
			allOK = False
			errorMessage = GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.MissingLicenseID)
		ElseIf pRequest.scheme.GUID = "" Then 'neu, da BrandID nicht vorhanden
			allOK = False
			errorMessage = GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.MissingBrand)
		ElseIf pRequest.BrandID = 0 Then 'neu für Calranex, da BrandID nicht vorhanden
			allOK = False
			errorMessage = GetEnumDescription(pRM, HelpersAutoprov.Enums.ResponseStatus.Bad_Brand)
		End If

		If allOK = False Then ShowInfo(False, False, True, errorMessage)

		Return allOK
	End Function

	Private Sub LoadLabels()
		' The resource manager is chosen by the request language code; every SetString below
		' copies one resource into the matching pLabels field.
		pRM = Helpers.Resources.GetResourceManager(1033, pRequest.LangCode, "calranex")

		Helpers.Resources.SetString(pRM, False, True, "pt_handlerError", pLabels.pt_handlerError)
		Helpers.Resources.SetString(pRM, False, True, "pt_processingRequest", pLabels.pt_processingRequest)

		Helpers.Resources.SetString(pRM, False, True, "plir_ERRORFormat", pLabels.plir_ERRORFormat)
		Helpers.Resources.SetString(pRM, False, True, "plir_BadBrand", pLabels.plir_BadBrand)
		Helpers.Resources.SetString(pRM, False, True, "plir_LicenseTooOld", pLabels.plir_LicenseTooOld)
		Helpers.Resources.SetString(pRM, False, True, "plir_ImportError", pLabels.plir_ImportError)

		Helpers.Resources.SetString(pRM, False, True, "pt_pluralDays", pLabels.pt_pluralDays)
		Helpers.Resources.SetString(pRM, False, True, "pt_pluralHours", pLabels.pt_pluralHours)
		Helpers.Resources.SetString(pRM, False, True, "pt_pluralMinutes", pLabels.pt_pluralMinutes)
		Helpers.Resources.SetString(pRM, False, True, "pt_pluralSeconds", pLabels.pt_pluralSeconds)

		Helpers.Resources.SetString(pRM, False, True, "pt_countdown_days", pLabels.pt_countdown_days)
		Helpers.Resources.SetString(pRM, False, True, "pt_countdown_hours", pLabels.pt_countdown_hours)
		Helpers.Resources.SetString(pRM, False, True, "pt_countdown_minutes", pLabels.pt_countdown_minutes)
		Helpers.Resources.SetString(pRM, False, True, "pt_countdown_seconds", pLabels.pt_countdown_seconds)

		Helpers.Resources.SetString(pRM, False, True, "pt_trial_continue", pLabels.pt_trial_continue)
		Helpers.Resources.SetString(pRM, False, True, "pt_stopTrial_startLite", pLabels.pt_stopTrial_startLite)
		Helpers.Resources.SetString(pRM, False, True, "pt_stopTrial_startDemo", pLabels.pt_stopTrial_startDemo)
		Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_startTrial", pLabels.pt_trial_hint_text_startTrial)
		Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_notExpired", pLabels.pt_trial_hint_text_notExpired)
		Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_expired", pLabels.pt_trial_hint_text_expired)
		Helpers.Resources.SetString(pRM, False, True, "pt_trial_hint_text_disabled", pLabels.pt_trial_hint_text_disabled)

		Helpers.Resources.SetString(pRM, False, True, "pt_phoneStarts", pLabels.pt_phoneStarts)
		Helpers.Resources.SetString(pRM, False, True, "pt_phoneRestarts", pLabels.pt_phoneRestarts)

		Helpers.Resources.SetString(pRM, False, True, "pt_trialActivationSuccess", pLabels.pt_trialActivationSuccess)
		Helpers.Resources.SetString(pRM, False, True, "pt_trialReactivationSuccess", pLabels.pt_trialReactivationSuccess)
		Helpers.Resources.SetString(pRM, False, True, "pt_activationSuccess", pLabels.pt_activationSuccess)
		Helpers.Resources.SetString(pRM, False, True, "pt_deactivationSuccess", pLabels.pt_deactivationSuccess)
		Helpers.Resources.SetString(pRM, False, True, "pt_phoneSetInDemoMode", pLabels.pt_phoneSetInDemoMode)
		Helpers.Resources.SetString(pRM, False, True, "pt_confirm_deactivate", pLabels.pt_confirm_deactivate)

		Helpers.Resources.SetString(pRM, False, True, "ptStatus_registered", pLabels.ptStatus_registered)
		Helpers.Resources.SetString(pRM, False, True, "ptStatus_unregistered", pLabels.ptStatus_unregistered)
		Helpers.Resources.SetString(pRM, False, True, "ptStatus_lite", pLabels.ptStatus_lite)
		Helpers.Resources.SetString(pRM, False, True, "ptStatus_demo", pLabels.ptStatus_demo)

		Helpers.Resources.SetString(pRM, False, False, "pt_availLicense_header", pLabels.pt_availLicense_header)
		Helpers.Resources.SetString(pRM, False, True, "pt_availLicense_h_cu", pLabels.pt_availLicense_h_cu)
		Helpers.Resources.SetString(pRM, False, True, "pt_availLicense_h_key", pLabels.pt_availLicense_h_key)
		Helpers.Resources.SetString(pRM, False, True, "pt_availLicense_h_validUntil", pLabels.pt_availLicense_h_validUntil)
		Helpers.Resources.SetString(pRM, False, True, "pt_availLicense_btn_activate", pLabels.pt_availLicense_btn_activate)
		Helpers.Resources.SetString(pRM, False, True, "pt_availLicense_btn_expired", pLabels.pt_availLicense_btn_expired)
		Helpers.Resources.SetString(pRM, False, True, "pt_availLicense_btn_addNew", pLabels.pt_availLicense_btn_addNew)


		' SetControlString writes resource text straight into page controls, so these need no
		' pLabels field.
		Helpers.Resources.SetControlString(pRM, False, btn_webLink)
		Helpers.Resources.SetControlString(pRM, False, btn_activateSoftware)
		Helpers.Resources.SetControlString(pRM, False, btn_deactivateSoftware)
		Helpers.Resources.SetControlString(pRM, False, btn_dropLITE)
		Helpers.Resources.SetControlString(pRM, False, lit_dialog_deactivate_cancel)
		Helpers.Resources.SetControlString(pRM, False, lit_dialog_deactivate_confirm)
		Helpers.Resources.SetControlString(pRM, False, lit_error_close)

		Helpers.Resources.SetControlString(pRM, False, lbl_customerNumber)
		Helpers.Resources.SetControlString(pRM, False, lbl_licenseKey)

		Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_licenseCounter)
		Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_registeredPhones)
		Helpers.Resources.SetControlString(pRM, False, lbl_summary_cnt_available)

		Helpers.Resources.SetControlString(pRM, False, lbl_info_available_keys)
		Helpers.Resources.SetControlString(pRM, False, lnk_info_available_keys)
	End Sub

	Private Sub LoadObjects()
		' The link target is "#", and the click handler in LoadJS prevents navigation and opens
		' the key list modal instead.
		lnk_info_available_keys.NavigateUrl = "#"
		img_loading_image.ImageUrl = Consts.URLs.Images.calranex.img_loading
	End Sub

	''' <summary>
	''' Finds the real and trial keys for this phone and decides which one the client is actually
	''' using. It refreshes the stored phone info when it has changed, then lets ShowDivs2 choose
	''' the visible panels. Everything it sets in pPageSettings is read later by ShowDivs2 and
	''' LoadJS.
	''' </summary>
	Private Sub LoadLicense()

		Dim kPA = pHelpersKeysLicenseAutoprovisioning

		' Candidate keys for this scheme, phone and current/previous license key; the full list is
		' kept for DrawAvailableLicenses.
		Dim Licenses = kPA.GetPossibleLicenseKeys(pRequest.SchemeGUID, pRequest.LicID, pRequest.PreviousLicID, pRequest.LicenseKey, pXLicense)
		pPageSettings.PotentialActivationKeys = Licenses


		' isNinja is set for the two listed brand IDs, or when the request's scheme GUID matches a
		' scheme with software type Softphone.
		If (pRequest.BrandID = 12) Or (pRequest.BrandID = 652) Or (pCalranex.Schemes.Find(Function(x As AutoprovLibs.v3.Calranex.Scheme) x.GUID = pRequest.scheme.GUID And x.SoftwareType = AutoprovLibs.v3.Calranex.SoftwareTypes.Softphone) IsNot Nothing) Then
			pPageSettings.isNinja = True
		End If


		' Read from the scheme parameters and later written unchanged into the window.open call of
		' _fn_gotoWebShop.
		pPageSettings.WebShopURL = PhoneParams.GetAprParamValue(pRequest.schemeParams, "\CompilerValue\WebShopURL")


		' Lite mode is flagged only when both the key and the customer number equal the fixed
		' literals compared here.
		If pRequest.LicenseKey = "00000000000000000000" And pRequest.CuNr = "00000000" Then
			pPageSettings.isInLiteMode = True
		End If


		'------------------------------------------------------------------------------------------------------------

		For Each rkey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey In Licenses.FindAll(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey) x.Deleted = False And x.IsActive = True And x.IsTestKey = False)
			' Every active, non-deleted, non-test key overwrites REAL_LicenseKey and the hidden
			' fields, so the last one wins unless a key has this phone with PhoneStatus 0. With
			' keys A, B, C where only B lists the phone, REAL is B and registered; if none lists
			' it, REAL is C and unregistered.
			pPageSettings.REAL_LicenseKey = rkey
			pPageSettings.REAL_HaveLicenseKey = True

			hid_real_customerNumber.Value = pPageSettings.REAL_LicenseKey.CustomerNumber
			hid_real_licenseKey.Value = pPageSettings.REAL_LicenseKey.LicenseKey


			If rkey.PhoneIDs.Find(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) x.PhoneId = pRequest.LicID And x.PhoneStatus = 0) IsNot Nothing Then
				pPageSettings.REAL_IsRegistered = True
				Exit For
			End If
		Next
		' Same selection for test keys: the last active key wins, unless one has this phone
		' registered, which stops the loop with that key.
		For Each tkey In Licenses.FindAll(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey) x.Deleted = False And x.IsActive = True And x.IsTestKey = True)
			pPageSettings.TRIAL_LicenseKey = tkey
			pPageSettings.TRIAL_HaveLicenseKey = True
			' A ValidUntil in year 1899 or earlier never counts as expired; any later date before
			' now does.
			pPageSettings.TRIAL_IsExpired = (pPageSettings.TRIAL_LicenseKey.ValidUntil.Year > 1899 And pPageSettings.TRIAL_LicenseKey.ValidUntil < Now)

			hid_trial_customerNumber.Value = pPageSettings.TRIAL_LicenseKey.CustomerNumber
			hid_trial_licenseKey.Value = pPageSettings.TRIAL_LicenseKey.LicenseKey


			If tkey.PhoneIDs.Find(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) x.PhoneId = pRequest.LicID And x.PhoneStatus = 0) IsNot Nothing Then
				pPageSettings.TRIAL_IsRegistered = True
				Exit For
			End If


		Next


		' The key in use is the one whose code equals the key sent in the request, checked against
		' the real key first and then the trial key. If neither matches, it stays Nothing and
		' ShowDivs2 shows the unregistered panel. ACTUALLYINUSE_IsExpired is only set from a trial
		' key; for a real key it stays False.
		If pPageSettings.REAL_HaveLicenseKey AndAlso pRequest.LicenseKey = pPageSettings.REAL_LicenseKey.LicenseKey Then
			pPageSettings.ACTUALLYINUSE_LicenseKey = pPageSettings.REAL_LicenseKey
			pPageSettings.ACTUALLYINUSE_IsRegistered = pPageSettings.REAL_IsRegistered
		ElseIf pPageSettings.TRIAL_HaveLicenseKey AndAlso pRequest.LicenseKey = pPageSettings.TRIAL_LicenseKey.LicenseKey Then
			pPageSettings.ACTUALLYINUSE_LicenseKey = pPageSettings.TRIAL_LicenseKey
			pPageSettings.ACTUALLYINUSE_IsRegistered = pPageSettings.TRIAL_IsRegistered
			pPageSettings.ACTUALLYINUSE_IsExpired = pPageSettings.TRIAL_IsExpired
		End If


		Dim data_update As Boolean = False
		' Stored phone data is compared only when the in-use key has an entry for this phone ID,
		' whatever its status.
		If (pPageSettings.ACTUALLYINUSE_LicenseKey Is Nothing) = False Then
			Dim phoneid = pPageSettings.ACTUALLYINUSE_LicenseKey.PhoneIDs.Find(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) x.PhoneId = pRequest.LicID)

			If phoneid IsNot Nothing Then

				' Any single difference in build number, Windows user or local IP sets the flag.
				' All three request values are then written in one UpdatePhoneIdInfo call.
				If Common.StringsEqual(phoneid.SoftwareVersion, pRequest.BuildNumber) = False Then data_update = True
				If Common.StringsEqual(phoneid.WinUser, pRequest.LocalPCUsername) = False Then data_update = True
				If Common.StringsEqual(phoneid.LocalIP, pRequest.LocalUserIPAddress) = False Then data_update = True

				'aktualisierte Wert in phoneid schreiben
				If data_update Then
					pHelpersKeysLicenseAutoprovisioning.UpdatePhoneIdInfo(phoneid.GUID, pRequest.BuildNumber, pRequest.LocalUserIPAddress, pRequest.LocalPCUsername)
				End If

			End If

		End If

		' Must come after the selection above, because ShowDivs2 reads only the values stored in
		' pPageSettings.
		ShowDivs2()

	End Sub

	''' <summary>
	''' Hides every optional panel and both optional buttons first, then shows one of two layouts. A
	''' registered in-use key gets the key details, plus either the trial countdown or the seat
	''' summary. Anything else gets the lite or demo status and, if any key was found, the list of
	''' keys that can be activated.
	''' </summary>
	Private Sub ShowDivs2()

		div_license_info.Visible = False
		div_license_summary.Visible = False
		div_license_trial.Visible = False
		section_info_available_keys.Visible = False
		btn_deactivateSoftware.Visible = False
		btn_dropLITE.Visible = False

		If (pPageSettings.ACTUALLYINUSE_LicenseKey Is Nothing = False) And pPageSettings.ACTUALLYINUSE_IsRegistered Then
			Dim licenseKey = pPageSettings.ACTUALLYINUSE_LicenseKey
			Dim isRegistered = pPageSettings.ACTUALLYINUSE_IsRegistered
			Dim isExpired = pPageSettings.ACTUALLYINUSE_IsExpired

			' In this branch ACTUALLYINUSE_IsRegistered is part of the condition, so these IIf
			' calls pick their registered values.
			Dim strLicenseStatus = CStr(IIf(isRegistered, pLabels.ptStatus_registered, pLabels.ptStatus_unregistered))
			Dim classLicenseStatus = CStr(IIf(isRegistered, "git_ok", "git_nok"))
			img_license_state.ImageUrl = CStr(IIf(isRegistered, Consts.URLs.Images.calranex.ico32_white_OK, Consts.URLs.Images.calranex.ico32_white_NOK))
			val_license_state.Text = strLicenseStatus
			HTML.AddCssClass(div_license_state, classLicenseStatus)

			' Test keys are shown with FormatCode, all others with FormatCodeHidden. IIf evaluates
			' both arguments, so both formatters run on every request.
			Dim strLicCode = licenseKey.LicenseKey
			' нельзя страить тестовый код лицензии, чтобы его могли скопировать и передать другим лицам
			strLicCode = CStr(IIf(licenseKey.IsTestKey, FormatCode(strLicCode), FormatCodeHidden(strLicCode)))

			tbox_customerNumber.Value = licenseKey.CustomerNumber
			tbox_licenseKey.Value = strLicCode


			' The data attributes carry the unformatted key and customer number; the deactivate
			' click handler reads these, not the possibly hidden text box value.
			btn_deactivateSoftware.Visible = True
			btn_deactivateSoftware.Attributes.Add("data-customer-number", licenseKey.CustomerNumber)
			btn_deactivateSoftware.Attributes.Add("data-license-key", licenseKey.LicenseKey)


			' Only test keys get the trial panel; the countdown fields set here decide what LoadJS
			' emits.
			If (licenseKey.IsTestKey) Then
				div_license_trial.Visible = True

				' Trial and expired
				' -> Show expire date and hint text
				If (isExpired) Then
					' An expired trial shows the countdown fixed at the current time without
					' starting it.
					pPageSettings.countdown_SHOW = True
					pPageSettings.countdown_START = False
					pPageSettings.countdown_DATE = Now
					val_trial_info.Text = pLabels.pt_trial_hint_text_expired
				Else
					' Trial and not-expired
					pPageSettings.countdown_SHOW = True
					pPageSettings.countdown_START = True
					' A running trial counts down to ValidUntil, read from TRIAL_LicenseKey
					' through a cast to the ninja_keys_license_codes structure.
					pPageSettings.countdown_DATE = CType(pPageSettings.TRIAL_LicenseKey, AutoprovLibs.v2.Structures.DB.ninja_keys_license_codes).ValidUntil
					val_trial_info.Text = pLabels.pt_trial_hint_text_notExpired
				End If
			Else
				' REAL keys only
				div_license_summary.Visible = True

				Dim usedPhoneIDs As Integer
				Dim usedPhoneIDs_reg, usedPhoneIDs_lite As Integer
				' Phone entries are counted by PhoneStatus: 0 for registered and 2 for lite; the
				' status 1 count is computed as well.
				usedPhoneIDs_reg = licenseKey.PhoneIDs.FindAll(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) x.PhoneStatus = 0).Count
				usedPhoneIDs = licenseKey.PhoneIDs.FindAll(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) x.PhoneStatus = 1).Count
				usedPhoneIDs_lite = licenseKey.PhoneIDs.FindAll(Function(x As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID) x.PhoneStatus = 2).Count

				val_summary_cnt_licenseCounter.Text = CStr(licenseKey.LicenseCounterOrig)
				val_summary_cnt_registeredPhones.Text = CStr(usedPhoneIDs_reg)
				' Available equals the license counter minus registered and lite phones, floored
				' at zero. A counter of 10 with 6 registered and 2 lite gives 2; a counter of 5
				' with 4 and 3 gives 0, not -2.
				val_summary_cnt_available.Text = CStr(Math.Max(0, licenseKey.LicenseCounterOrig - usedPhoneIDs_reg - usedPhoneIDs_lite))
			End If
		Else

			' Reached when there is no in-use key or it is not registered for this phone; the main
			' status is always shown as unregistered here.
			div_license_info.Visible = True
			img_license_state.ImageUrl = Consts.URLs.Images.calranex.ico32_white_NOK
			val_license_state.Text = pLabels.ptStatus_unregistered
			HTML.AddCssClass(div_license_state, "git_nok")

			' Lite mode shows an OK status and the drop-LITE button; otherwise the status is demo
			' with a NOK icon.
			If pPageSettings.isInLiteMode Then
				val_license_info.Text = pLabels.ptStatus_lite
				img_license_info.ImageUrl = Consts.URLs.Images.calranex.ico32_white_OK
				HTML.AddCssClass(div_license_info, "git_ok")
				btn_dropLITE.Visible = True
			Else
				val_license_info.Text = pLabels.ptStatus_demo
				img_license_info.ImageUrl = Consts.URLs.Images.calranex.ico32_white_NOK
				HTML.AddCssClass(div_license_info, "git_nok")
			End If

			' The key list is drawn when a real or trial key was found, even if the request used
			' neither.
			If pPageSettings.REAL_HaveLicenseKey Or pPageSettings.TRIAL_HaveLicenseKey Then DrawAvailableLicenses()

		End If

	End Sub

	''' <summary>
	''' Makes the key list section visible and lets RenderPotentialActivationKeys write rows for all
	''' candidate keys into the dialog body, using the localized headers and button texts.
	''' </summary>
	Private Sub DrawAvailableLicenses()
		section_info_available_keys.Visible = True

		Dim labels = New RenderPotentialActivationKeys.c_labels(pLabels.pt_availLicense_header, pLabels.pt_availLicense_h_cu, pLabels.pt_availLicense_h_key, pLabels.pt_availLicense_h_validUntil, pLabels.pt_availLicense_btn_activate, pLabels.pt_availLicense_btn_expired, pLabels.pt_availLicense_btn_addNew)
		Dim r As New RenderPotentialActivationKeys(labels)

		' The buttons it renders must carry the classes btn_activateLicense or
		' btn_deactivateLicense and the data-license-key-guid and data-customer-number attributes,
		' because LoadJS binds its handlers by these.
		r.DrawPotentialActivationKey(pRequest.LicID, div_body_dialog_licenses_list, pPageSettings.PotentialActivationKeys)
	End Sub

	''' <summary>
	''' Builds one client script block: globals, the phone API helpers, the modal helpers, and a
	''' ready handler that defines the AJAX functions and binds every button. The countdown goes
	''' into its own block. Server values and labels are written straight into single-quoted
	''' JavaScript strings, so they must not contain unescaped quotes.
	''' </summary>
	Private Sub LoadJS()
		Dim js = New Text.StringBuilder



		' Boolean.ToString gives "True"/"False", so it is lowercased to form a valid JavaScript
		' literal.
		js.AppendFormat("var enable_xhr = {0};", pJS_enable_xhr.ToString.ToLower)
		js.AppendLine()
		' Shared retry counter for jQuery_OnError; each user action resets it before starting a
		' request, so retries are counted per action.
		js.AppendFormat("var {0} = 0;", "cnt_ajax_request")
		js.AppendLine()
		js.AppendLine(" var _fn_reset_requestCounterVariableName = function(){")
		js.AppendFormat("   {0} = 0;", "cnt_ajax_request")
		js.AppendLine(" };")


		' COUNTDOWN
		If pPageSettings.countdown_SHOW Then
			' Emitted only when ShowDivs2 set countdown_SHOW, meaning a registered test key is in
			' use.
			Dim js_countdown As New Text.StringBuilder
			js_countdown.AppendLine("$(function(){")
			js_countdown.AppendFormat("_fn_ak_countdown.init($('#{0}'), '{1}', '{2}', '{3}', '{4}', '{5}');", div_trial_countdown.ClientID, "div_ak_countdown", pLabels.pt_countdown_days, pLabels.pt_countdown_hours, pLabels.pt_countdown_minutes, pLabels.pt_countdown_seconds)
			' The custom format writes the date as comma-separated numeric fields, which become
			' the set_date arguments.
			js_countdown.AppendFormat("_fn_ak_countdown.set_date({0:yyyy, MM, dd, HH, mm, ss});", pPageSettings.countdown_DATE)
			' For an expired trial the countdown is only shown at its date and never started.
			If pPageSettings.countdown_START Then
				js_countdown.AppendLine("_fn_ak_countdown.start();")
			Else
				js_countdown.AppendLine("_fn_ak_countdown.show_init_date();")
			End If

			js_countdown.AppendLine("});")
			Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_licensing_trial_countdown", js_countdown.ToString, True)
		End If

		' Supplies the client function getResponseStatusString that the AJAX success handlers use
		' when the handler gives no error text.
		js.Append(ResponseStatusScript(pRM))


		' A missing or zero result writes the OK softphone-API XML into the hidden field and
		' restarts the phone, unless hid_disableSoftphoneApiStart holds '1'. Codes 1 to 3 pick a
		' label; any other code leaves the text empty.
		js.AppendLine("function fnPhoneLicCheck(lir) {")
		js.AppendFormat("   if (!lir || lir=={0}) {{", 0)
		js.AppendFormat("       $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.Ok, True, False))
		js.AppendFormat("       var disableSoftphoneApiStart = ($('#{0}').val()=='1') ? true : false;", hid_disableSoftphoneApiStart.ClientID)
		js.AppendLine("         if (!disableSoftphoneApiStart) restartPhone();")
		js.AppendLine("     } else {")
		js.AppendLine("         var txt = '';")
		js.AppendLine("         switch (lir) {")
		js.AppendFormat("           case {0}: txt='{1}'; break;", 1, pLabels.plir_BadBrand)
		js.AppendFormat("           case {0}: txt='{1}'; break;", 2, pLabels.plir_LicenseTooOld)
		js.AppendFormat("           case {0}: txt='{1}'; break;", 3, pLabels.plir_ImportError)
		js.AppendLine("         }")
		' The format label receives the code as argument 0 and the text as argument 1; the short
		' timeout defers showing the message.
		js.AppendFormat("       window.setTimeout(function(){{ _fn_showMessage({{ html:'{0}'.format(lir, txt) }}); }}, 10);", pLabels.plir_ERRORFormat)
		js.AppendLine("     }")
		js.AppendLine(" }")

		' Adds the restart text to the open message, then writes the Restarted XML into the hidden
		' API field after the timeout, which defaults to 2000 ms.
		js.AppendLine("function restartPhone(timeout) {")
		js.AppendFormat("   _fn_updateMessage('{0}');", pLabels.pt_phoneRestarts)
		js.AppendLine("     if (!timeout) timeout = 2000;")
		js.AppendLine("     window.setTimeout(function(){")
		js.AppendFormat("       $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.Restarted, True, False))
		js.AppendLine("     }, timeout);")
		js.AppendLine("}")
		' Same as restartPhone but with the Started response; it also shows the starting text in
		' an alert.
		js.AppendLine("function startPhone(timeout) {")
		js.AppendFormat("   _fn_updateMessage('{0}');", pLabels.pt_phoneStarts)
		js.AppendFormat("   alert('{0}');", pLabels.pt_phoneStarts)
		js.AppendLine("     if (!timeout) timeout = 2000;")
		js.AppendLine("     window.setTimeout(function(){")
		js.AppendFormat("       $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.Started, True, False))
		js.AppendLine("     }, timeout);")
		js.AppendLine("}")


		js.AppendLine(" var _fn_hideLoading = function(){")
		js.AppendFormat("   $('#{0}').modal('hide');", git_section_loading.ClientID)
		js.AppendLine(" };")

		' The loading modal is static with the keyboard off, so only _fn_hideLoading or
		' _fn_showMessage closes it.
		js.AppendLine(" var _fn_showLoading = function(){")

		js.AppendFormat("   $('#{0}').modal({{ backdrop: 'static', keyboard: false }});", git_section_loading.ClientID)
		js.AppendFormat("   $('#{0}').html('{1}');", div_loading_body.ClientID, pLabels.pt_processingRequest)
		js.AppendFormat("   $('#{0}').modal('show');", git_section_loading.ClientID)
		js.AppendLine(" };")

		' Bootstrap function to hide message-pane
		js.AppendLine(" var _fn_hideMessage = function(){")
		js.AppendFormat("   $('#{0}').modal('hide');", git_section_message.ClientID)
		js.AppendLine(" };")

		' Bootstrap function to show message-pane
		js.AppendLine(" var _fn_showMessage = function(options){")
		js.AppendLine("     var config = $.extend({")
		js.AppendLine("         html: '',")
		js.AppendLine("         status: 0,")
		js.AppendLine("         statusText: '',")
		js.AppendLine("         isSuccess: false,")
		js.AppendLine("         disableClose: false,")
		js.AppendLine("         temp: ''")
		js.AppendLine("     }, options);")
		' The caller's disableClose is always overwritten: success messages can't be dismissed and
		' hide their footer, while failures keep the footer and can be closed.
		js.AppendLine("     config.disableClose = config.isSuccess;")

		js.AppendFormat("   $('#{0}').empty();", div_message_icon.ClientID)
		js.AppendFormat("   $icon = $('<img>').attr('src', (config.isSuccess) ? '{0}' : '{1}' );", Consts.URLs.Images.calranex.ico32_green_OK, Consts.URLs.Images.calranex.ico32_red_NOK)
		js.AppendFormat("   $('#{0}').append($icon);", div_message_icon.ClientID)
		js.AppendFormat("   $('#{0}').show();", div_section_message_footer.ClientID)

		' Status 500 with text 'Internal Server Error' becomes ' [500: Internal Server Error]'; it
		' is cleared again when enable_xhr is false.
		js.AppendLine("     if (config.statusText.length > 0) config.statusText = ' [{0}: {1}]'.format(config.status, config.statusText);")
		js.AppendLine("     if (!enable_xhr) config.statusText = '';")
		js.AppendFormat("   $('#{0}').html('{{0}}{{1}}'.format(config.html, config.statusText));", div_message_body.ClientID)

		js.AppendLine("     if (config.disableClose) {")
		js.AppendFormat("       $('#{0}').modal({{ backdrop: 'static', keyboard: false }});", git_section_message.ClientID)
		js.AppendFormat("       $('#{0}').hide();", div_section_message_footer.ClientID)
		js.AppendLine("     }")
		' Any message replaces the loading modal, so every AJAX path ends with the spinner hidden.
		js.AppendLine("     _fn_hideLoading();")

		js.AppendFormat("   $('#{0}').modal('show');", git_section_message.ClientID)
		js.AppendLine(" };")
		' Appends a line to the current message instead of replacing it, so restart and start
		' notices stack under the result.
		js.AppendLine(" var _fn_updateMessage = function(message){")
		js.AppendFormat("   var $elem = $('#{0}');", div_message_body.ClientID)
		js.AppendLine("     $elem.html( $elem.html() + '<br>' + message);")
		js.AppendLine(" };")

		' onready
		js.AppendLine("$(function(){")

		' These values live inside the ready closure; the AJAX functions defined below read them
		' when they build their post data and success messages.
		js.AppendLine(" var GLOBAL_licenseKeyGUID, GLOBAL_customerNumber, GLOBAL_licenseKey, GLOBAL_messageSuccess;")
		' Assigned without var, so it becomes a page-wide global. Calling it with no options
		' resets all four values to empty strings.
		js.AppendLine(" _fn_setVarValues = function(options){")
		js.AppendLine("     var config = $.extend({")
		js.AppendLine("         licenseKeyGUID: '',")
		js.AppendLine("         customerNumber: '',")
		js.AppendLine("         licenseKey: '',")
		js.AppendLine("         messageSuccess: ''")
		js.AppendLine("     }, options);")
		js.AppendLine("     GLOBAL_licenseKeyGUID = config.licenseKeyGUID;")
		js.AppendLine("     GLOBAL_customerNumber = config.customerNumber;")
		js.AppendLine("     GLOBAL_licenseKey = config.licenseKey;")
		js.AppendLine("     GLOBAL_messageSuccess = config.messageSuccess;")
		js.AppendLine(" };")


		' Each generated AJAX call is inlined as a function body, so retries in jQuery_OnError can
		' call it again by the same name.
		js.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_ActivateNewTrial", jQueryAjax_ActivateNewTrial.ToString)
		js.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_RegisterPhone", jQueryAjax_RegisterPhone.ToString)
		js.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_UnegisterPhone", jQueryAjax_UnegisterPhone.ToString)
		js.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_GenerateDemo", jQueryAjax_GenerateDemo.ToString)
		js.AppendFormat("   var {0} = function(){{ {1} }};", "_fn_jQueryAjax_ResetLITE", jQueryAjax_ResetLITE.ToString)

		' Writes the Stopped softphone-API XML into the hidden field.
		js.AppendFormat("   var _fn_terminatePhone = function(){{ $('#{0}').val('{1}'); }};", hid_SoftphoneApi.ClientID, BuildXmlSoftphoneApi(pRequest.SessionID, HelpersLicenseForm.SoftphoneApiResponses.Stopped, True, False))
		js.AppendFormat("   var _fn_gotoWebShop = function(){{  window.open('{0}'); }};", pPageSettings.WebShopURL)
		js.AppendFormat("   $('#{0}').click(function(e){{", btn_webLink.ClientID)
		js.AppendLine("         e.preventDefault();")
		js.AppendLine("         _fn_gotoWebShop();")
		js.AppendLine("     });")

		' Drop LITE sends no key data: _fn_setVarValues() clears the globals before the reset
		' request.
		js.AppendFormat("   $('#{0}').click(function(e){{", btn_dropLITE.ClientID)
		js.AppendLine("         e.preventDefault();")
		js.AppendLine("         _fn_reset_requestCounterVariableName();")
		js.AppendLine("         _fn_showLoading();")
		js.AppendLine("         _fn_setVarValues();")
		js.AppendFormat("       {0}();", "_fn_jQueryAjax_ResetLITE")
		js.AppendLine("     });")

		' Activation posts the customer number and key as typed in the text boxes, with no GUID.
		js.AppendFormat("   $('#{0}').click(function(e){{", btn_activateSoftware.ClientID)
		js.AppendLine("         e.preventDefault();")
		js.AppendLine("         _fn_reset_requestCounterVariableName();")
		js.AppendLine("         _fn_showLoading();")

		js.AppendLine("         _fn_setVarValues({")
		js.AppendFormat("           customerNumber: $('#{0}').val(),", tbox_customerNumber.ClientID)
		js.AppendFormat("           licenseKey: $('#{0}').val(),", tbox_licenseKey.ClientID)
		js.AppendFormat("           messageSuccess: '{0}'", pLabels.pt_activationSuccess)
		js.AppendLine("         });")

		js.AppendFormat("       {0}();", "_fn_jQueryAjax_RegisterPhone")
		js.AppendLine("     });")

		' This handler only stores the key from the button's data attributes and opens the confirm
		' dialog; the request itself is sent by the dialog's confirm button.
		js.AppendFormat("   $('#{0}').click(function(e){{", btn_deactivateSoftware.ClientID)
		js.AppendLine("         e.preventDefault();")

		js.AppendLine("         var cu = $(this).attr('data-customer-number');")
		js.AppendLine("         var lkey = $(this).attr('data-license-key');")

		js.AppendLine("         _fn_setVarValues({")
		js.Append("                 customerNumber: cu,")
		js.Append("                 licenseKey: lkey,")
		js.AppendFormat("           messageSuccess: '{0}'", pLabels.pt_deactivationSuccess)
		js.AppendLine("         });")
		js.AppendFormat("       $('#{0}').html('{1}');", div_dialog_body.ClientID, pLabels.pt_confirm_deactivate)
		js.AppendFormat("       $('#{0}').modal('show');", git_section_dialog.ClientID)
		js.AppendLine("     });")

		' das Abfragefenster "Wollen sie deinstallieren lassen???" wurde mit "Ja" beantwortet
		js.AppendFormat("   $('#{0}').click(function(e){{", btn_dialog_deactivate.ClientID)
		js.AppendLine("         e.preventDefault();")
		' The unregister call reads the GLOBAL_ values stored by the deactivate click, so that
		' click must come before this one.
		js.AppendFormat("       $('#{0}').modal('hide');", git_section_dialog.ClientID)
		js.AppendLine("         _fn_reset_requestCounterVariableName();")
		js.AppendLine("         _fn_showLoading();")
		js.AppendFormat("       {0}();", "_fn_jQueryAjax_UnegisterPhone")
		js.AppendLine("     });")


		' Opens the key list modal that DrawAvailableLicenses filled on the server.
		js.AppendFormat("   $('#{0}').on('click', function(e){{", lnk_info_available_keys.ClientID)
		js.AppendLine("         e.preventDefault();")
		js.AppendFormat("       $('#{0}').modal('show');", git_section_dialog_licenses_list.ClientID)
		js.AppendLine("     });")

		' Handlers are bound to the rendered buttons when the page is ready; rows added later by
		' script would not get them.
		js.AppendFormat("   $('#{0} .btn_deactivateLicense').on('click', function(e){{", git_section_dialog_licenses_list.ClientID)
		js.AppendLine("         e.preventDefault();")
		js.AppendFormat("       $('#{0}').modal('hide');", git_section_dialog_licenses_list.ClientID)
		js.AppendLine("     });")

		' Keys from the list are activated by GUID and customer number; licenseKey stays empty.
		js.AppendFormat("   $('#{0} .btn_activateLicense').on('click', function(e){{", git_section_dialog_licenses_list.ClientID)
		js.AppendLine("         e.preventDefault();")
		js.AppendLine("         _fn_reset_requestCounterVariableName();")
		js.AppendLine("         _fn_showLoading();")

		js.AppendLine("         var keyguid = $(this).attr('data-license-key-guid');")
		js.AppendLine("         var cu = $(this).attr('data-customer-number');")

		js.AppendLine("         _fn_setVarValues({")
		js.Append("                 licenseKeyGUID: keyguid,")
		js.Append("                 customerNumber: cu,")
		js.AppendFormat("           messageSuccess: '{0}'", pLabels.pt_activationSuccess)
		js.AppendLine("         });")
		js.AppendFormat("       {0}();", "_fn_jQueryAjax_RegisterPhone")
		js.AppendFormat("       $('#{0}').modal('hide');", git_section_dialog_licenses_list.ClientID)
		js.AppendLine("     });")

		js.AppendLine("});")

		' Fixed key, so the block is registered once per request.
		Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "js_license", js.ToString, True)
	End Sub

	''' <summary>
	''' Builds the jQuery AJAX call to the register handler, passing on the current query string. It
	''' posts the GLOBAL_ values as a JSON string in form_data. A ResponseStatus above 9000 counts
	''' as success and copies the returned license key and softphone-API XML into the hidden fields.
	''' </summary>
	Private Function jQueryAjax_RegisterPhone() As Text.StringBuilder
		'----------------------------------------------------------------------------------------------------------------
		Dim handler_url = "~/licensing/handlers/license_register_phone.ashx" & Me.Request.Url.Query


		Dim post_data = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey, LicenseKeyGUID:GLOBAL_licenseKeyGUID })"

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onerror = New Text.StringBuilder
		' Transport failures retry this same function through jQuery_OnError.
		sb_onerror.Append(jQuery_OnError("_fn_jQueryAjax_RegisterPhone"))

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onsuccess = New Text.StringBuilder
		sb_onsuccess.AppendLine("  var check_message = 'jqx no data (register phone)';")
		sb_onsuccess.AppendLine("  var isSuccess = false;")
		sb_onsuccess.AppendLine("  if (data) {")
		sb_onsuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
		sb_onsuccess.AppendLine("          isSuccess = true;")
		sb_onsuccess.AppendLine("          check_message = GLOBAL_messageSuccess;")
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
		' A non-empty Error string from the handler takes priority over the status-code text.
		sb_onsuccess.AppendLine("      } else if (data.Error>'') {")
		sb_onsuccess.AppendLine("          check_message = data.Error;")
		sb_onsuccess.AppendFormat("        if ((data.ResponseStatus) == {0}) {{", 3061)
		sb_onsuccess.AppendLine("          }")
		sb_onsuccess.AppendLine("      } else {")

		' With no error text, the message comes from the ResponseStatus lookup table.
		sb_onsuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
		sb_onsuccess.AppendLine("      }")
		sb_onsuccess.AppendLine("  }")
		sb_onsuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

		'----------------------------------------------------------------------------------------------------------------
		Dim js = jQuery.jQueryAjax(handler_url, pJS_ajax_timeout, post_data, sb_onsuccess.ToString, sb_onerror.ToString, "")


		Return js
	End Function

	''' <summary>
	''' Same pattern as RegisterPhone, but it posts no data and shows whatever GLOBAL_messageSuccess
	''' holds on success.
	''' </summary>
	Private Function jQueryAjax_ActivateNewTrial() As Text.StringBuilder
		'----------------------------------------------------------------------------------------------------------------
		Dim handler_url = "~/licensing/handlers/license_activate_new_trial.ashx" & Me.Request.Url.Query

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onerror = New Text.StringBuilder
		sb_onerror.Append(jQuery_OnError("_fn_jQueryAjax_ActivateNewTrial"))

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onsuccess = New Text.StringBuilder
		sb_onsuccess.AppendLine("  var check_message = 'jqx no data (new trial)';")
		sb_onsuccess.AppendLine("  var isSuccess = false;")
		sb_onsuccess.AppendLine("  if (data) {")
		sb_onsuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
		sb_onsuccess.AppendLine("          isSuccess = true;")
		sb_onsuccess.AppendLine("          check_message = GLOBAL_messageSuccess;")
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
		sb_onsuccess.AppendLine("      } else if (data.Error>'') {")
		sb_onsuccess.AppendLine("          check_message = data.Error;")
		sb_onsuccess.AppendLine("      } else {")
		sb_onsuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
		sb_onsuccess.AppendLine("      }")
		sb_onsuccess.AppendLine("  }")
		sb_onsuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

		'----------------------------------------------------------------------------------------------------------------
		Dim js = jQuery.jQueryAjax(handler_url, pJS_ajax_timeout, "", sb_onsuccess.ToString, sb_onerror.ToString, "")


		Return js
	End Function

	''' <summary>
	''' Posts only customer number and key; on success the deactivation label is shown regardless of
	''' GLOBAL_messageSuccess.
	''' </summary>
	Private Function jQueryAjax_UnegisterPhone() As Text.StringBuilder
		'----------------------------------------------------------------------------------------------------------------
		Dim handler_url = "~/licensing/handlers/license_unregister_phone.ashx" & Me.Request.Url.Query


		Dim post_data = "'form_data': JSON.stringify({ CustomerNumber:GLOBAL_customerNumber, LicenseKey:GLOBAL_licenseKey })"

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onerror = New Text.StringBuilder
		sb_onerror.Append(jQuery_OnError("_fn_jQueryAjax_UnegisterPhone"))

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onsuccess = New Text.StringBuilder
		sb_onsuccess.AppendLine("  var check_message = 'jqx no data (unregister phone)';")
		sb_onsuccess.AppendLine("  var isSuccess = false;")
		sb_onsuccess.AppendLine("  if (data) {")
		sb_onsuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
		sb_onsuccess.AppendLine("          isSuccess = true;")
		sb_onsuccess.AppendFormat("        check_message = '{0}';", pLabels.pt_deactivationSuccess)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
		sb_onsuccess.AppendLine("      } else if (data.Error>'') {")
		sb_onsuccess.AppendLine("          check_message = data.Error;")
		sb_onsuccess.AppendLine("      } else {")
		sb_onsuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
		sb_onsuccess.AppendLine("      }")
		sb_onsuccess.AppendLine("  }")
		sb_onsuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

		'----------------------------------------------------------------------------------------------------------------
		Dim js = jQuery.jQueryAjax(handler_url, pJS_ajax_timeout, post_data, sb_onsuccess.ToString, sb_onerror.ToString, "")


		Return js
	End Function

	''' <summary>
	''' Posts nothing; the handler works from the forwarded query string. On success it shows the
	''' demo-mode label and updates both hidden fields.
	''' </summary>
	Private Function jQueryAjax_ResetLITE() As Text.StringBuilder
		Dim handler_url = "~/licensing/handlers/license_reset_lite.ashx" & Me.Request.Url.Query

		'--------------------------------------------------------------------------------------------------
		Dim sb_onerror = New Text.StringBuilder
		sb_onerror.Append(jQuery_OnError("_fn_jQueryAjax_ResetLITE"))

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onsuccess = New Text.StringBuilder
		sb_onsuccess.AppendLine("  var check_message = 'jqx no data (unregister phone)';")
		sb_onsuccess.AppendLine("  var isSuccess = false;")
		sb_onsuccess.AppendLine("  if (data) {")
		sb_onsuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
		sb_onsuccess.AppendFormat("        check_message = '{0}';", pLabels.pt_phoneSetInDemoMode)
		sb_onsuccess.AppendLine("          isSuccess = true;")
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
		sb_onsuccess.AppendLine("      } else if (data.Error>'') {")
		sb_onsuccess.AppendLine("          check_message = data.Error;")
		sb_onsuccess.AppendLine("      } else {")
		sb_onsuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
		sb_onsuccess.AppendLine("      }")
		sb_onsuccess.AppendLine("  }")
		sb_onsuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

		'----------------------------------------------------------------------------------------------------------------
		Dim js = jQuery.jQueryAjax(handler_url, pJS_ajax_timeout, "", sb_onsuccess.ToString, sb_onerror.ToString, "")


		Return js
	End Function

	''' <summary>
	''' Posts a placeholder form_data object; success handling matches ResetLITE.
	''' </summary>
	Private Function jQueryAjax_GenerateDemo() As Text.StringBuilder
		'----------------------------------------------------------------------------------------------------------------
		Dim handler_url = "~/licensing/handlers/license_generate_demo.ashx" & Me.Request.Url.Query

		Dim post_data = "'form_data': JSON.stringify({ temp:'' })"


		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onerror = New Text.StringBuilder
		sb_onerror.Append(jQuery_OnError("_fn_jQueryAjax_GenerateDemo"))

		'----------------------------------------------------------------------------------------------------------------
		Dim sb_onsuccess = New Text.StringBuilder
		sb_onsuccess.AppendLine("  var check_message = 'jqx no data (generate demo)';")
		sb_onsuccess.AppendLine("  var isSuccess = false;")
		sb_onsuccess.AppendLine("  if (data) {")
		sb_onsuccess.AppendFormat("    if ((data.ResponseStatus)>{0}) {{", 9000)
		sb_onsuccess.AppendLine("          isSuccess = true;")
		sb_onsuccess.AppendFormat("        check_message = '{0}';", pLabels.pt_phoneSetInDemoMode)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
		sb_onsuccess.AppendFormat("        $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
		sb_onsuccess.AppendLine("      } else if (data.Error>'') {")
		sb_onsuccess.AppendLine("          check_message = data.Error;")
		sb_onsuccess.AppendLine("      } else {")
		sb_onsuccess.AppendLine("          check_message = getResponseStatusString(data.ResponseStatus);")
		sb_onsuccess.AppendLine("      }")
		sb_onsuccess.AppendLine("  }")
		sb_onsuccess.AppendLine("  _fn_showMessage({ html: check_message, isSuccess: isSuccess });")

		'----------------------------------------------------------------------------------------------------------------
		Dim js = jQuery.jQueryAjax(handler_url, pJS_ajax_timeout, post_data, sb_onsuccess.ToString, sb_onerror.ToString, "")


		Return js
	End Function

	''' <summary>
	''' Builds the error callback body. Each failure increases cnt_ajax_request and calls the named
	''' function again after 2 seconds, until the counter reaches 10. The counter starts at 0, so a
	''' request that keeps failing runs 11 times before the handler error message, with the xhr
	''' status, is shown.
	''' </summary>
	Private Function jQuery_OnError(recallFunctionName As String) As Text.StringBuilder
		Dim js = New Text.StringBuilder
		js.AppendFormat("if ({0} < {1}) {{", "cnt_ajax_request", 10)
		js.AppendFormat("  {0} +=1;", "cnt_ajax_request")
		js.AppendLine("    window.setTimeout(function(){")
		js.AppendFormat("        {0}()", recallFunctionName)
		js.AppendFormat("  }}, {0} * 1000);", 2)
		js.AppendLine("} else {")
		js.AppendLine("    _fn_hideLoading()")
		js.AppendFormat("  _fn_showMessage({{ html:'{0}', status:xhr.status, statusText:xhr.statusText }});", pLabels.pt_handlerError)
		js.AppendLine("}")
		Return js
	End Function

#Region "Helper classes"

	''' <summary>
	''' Plain holder for the localized texts; every field is filled by LoadLabels and read while
	''' building controls and scripts.
	''' </summary>
	Private Class Labels
		Friend pt_handlerError,
			   pt_processingRequest,
			   plir_ERRORFormat, plir_BadBrand, plir_LicenseTooOld, plir_ImportError,
			   pt_pluralDays, pt_pluralHours, pt_pluralMinutes, pt_pluralSeconds,
			   pt_countdown_days, pt_countdown_hours, pt_countdown_minutes, pt_countdown_seconds,
			   pt_trial_continue, pt_stopTrial_startLite, pt_stopTrial_startDemo, pt_trial_hint_text_startTrial, pt_trial_hint_text_notExpired, pt_trial_hint_text_expired, pt_trial_hint_text_disabled,
			   pt_phoneStarts, pt_phoneRestarts,
			   pt_trialActivationSuccess, pt_trialReactivationSuccess, pt_activationSuccess, pt_deactivationSuccess, pt_phoneSetInDemoMode, pt_confirm_deactivate,
			   ptStatus_registered, ptStatus_unregistered, ptStatus_lite, ptStatus_demo,
			   pt_availLicense_header, pt_availLicense_h_cu, pt_availLicense_h_key, pt_availLicense_h_validUntil, pt_availLicense_btn_activate, pt_availLicense_btn_expired, pt_availLicense_btn_addNew As String
	End Class

	''' <summary>
	''' Per-request state passed from Init and LoadLicense to ShowDivs2 and LoadJS; a new instance
	''' is created for each page request.
	''' </summary>
	Private Class PageSettings

		Friend WebShopURL As String
		Friend isNinja As Boolean


		Friend isInLiteMode As Boolean

		''' <summary>
		''' Set only by ShowDivs2 for a registered test key; LoadJS reads them to emit the countdown
		''' script.
		''' </summary>
		Friend countdown_SHOW, countdown_START As Boolean
		Friend countdown_DATE As Date

		Friend TrialDays As Integer

		''' <summary>
		''' Full candidate list from GetPossibleLicenseKeys, including inactive, deleted and expired
		''' keys, for DrawAvailableLicenses.
		''' </summary>
		Friend PotentialActivationKeys As List(Of AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey)

		''' <summary>
		''' The last active non-test key found, or the one registered for this phone.
		''' </summary>
		Friend REAL_LicenseKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey
		Friend REAL_HaveLicenseKey As Boolean
		Friend REAL_IsRegistered As Boolean

		''' <summary>
		''' The same selection rule applied to active test keys, plus their expiry state.
		''' </summary>
		Friend TRIAL_LicenseKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey
		Friend TRIAL_HaveLicenseKey As Boolean
		Friend TRIAL_IsRegistered As Boolean
		Friend TRIAL_IsExpired As Boolean

		''' <summary>
		''' Whichever of the real or trial key matches the key sent in the request; Nothing when
		''' neither matches.
		''' </summary>
		Friend ACTUALLYINUSE_LicenseKey As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey
		Friend ACTUALLYINUSE_IsRegistered As Boolean
		Friend ACTUALLYINUSE_IsExpired As Boolean
	End Class

#End Region

End Class
