' Sets up a license page for a softphone or iframe host. During Init the page reads the shared
' license object from application state, parses the request parameters and builds the key-license
' helpers. It then loads localized messages, validates the required query values and emits one
' client script that does the rest of the work in the browser. That script calls two handlers, one
' to register and one to read status, forwarding the page's own query string. It writes the
' results into hidden fields that the host reads. LoadLabels must run before CheckQueryString and
' LoadJS, because both embed its messages and use the resource manager it sets.
Imports AutoprovLibs, HelpersAutoprov, HelpersLicensing_2015, HelpersLicenseForm, HelpersObnorelPublic, Resources
Imports AutoprovConsts, HelpersAutoprov.Enums
Imports System.Text

Partial Class licensing_dalmetro_license
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Page Members"

    ''' <summary>
    ''' Read from application state at the start of Page_Init.
    ''' </summary>
    Private pXLicense As AutoprovLibs.ServerLicense.Lic
    Private pHelpersKeysLicense As AutoprovLibs.v1.KeysLicense
    Private pHelpersKeysLicenseAutoprovisioning As AutoprovLibs.v1.KeysLicense.Autoprovisioning
    Private pRequest As RequestUrlParams
    Private pRM As System.Resources.ResourceManager
    Private Const pURL_ASHX_RegisterDalmeTro As String = "../handlers/license_register_dalmetro.ashx"
    Private Const pURL_ASHX_GetStatus As String = "../handlers/license_dalmetro_get_status.ashx"
    ''' <summary>
    ''' Set only when CheckQueryString passes; LoadJS reads it to decide whether the ready handler
    ''' starts registration on its own.
    ''' </summary>
    Private pDoAutoLoadLicense As Boolean = False

    ' Messages
    Private pt_handlerError_dalmeTro As String
    ''' <summary>
    ''' Message fields below are filled by LoadLabels and pasted as literal text into the generated
    ''' script, so they must be loaded before any script is built.
    ''' </summary>
    Private plir_ERRORFormat As String
    Private plir_BadBrand As String
    Private plir_LicenseTooOld As String
    Private plir_ImportError As String
    Private pt_loading_status As String
    Private pt_registrationSuccess As String
    Private pt_phoneStarts As String
    Private pt_phoneRestarts As String

    ' Settings
    Private Const pJS_enable_xhr As Boolean = True
    ''' <summary>
    ''' Passed unchanged to the jQueryAjax helper for both handler calls.
    ''' </summary>
    Private Const pJS_ajax_timeout As Integer = 240
    Private pPageSettings As New PageSettings()

#End Region

#Region "Clases"
    ''' <summary>
    ''' Carries the trial length worked out in Page_Init into the KeysLicense helper.
    ''' </summary>
    Public Class PageSettings
        Public trialDays As Integer
    End Class

#End Region

#Region "Page Events"

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Scripts.RegisterFileHeader(Page, "~/js/jquery.js", True)
        Scripts.RegisterFileHeader(Page, "~/js/jquery.ak.js", True)
        Scripts.RegisterFileHeader(Page, "~/js/json_parser.js", True)
        Styles.RegisterStyleFile(Page, "~/licensing/dalmetro/style.css", True)
        ' Adds a custom header to every response from this page, including the ones where
        ' validation fails.
        Response.Headers.Add("melvarex_provisioning", "valid")
        Dim sBrands As String
        Dim sLicGene As String
        Dim sKeysLicGeneration As String

        ' 1. Retrieve the application license
        Try
            ' If this read throws, the error is logged and Init stops here, so no helpers, labels
            ' or script are set up for the request.
            pXLicense = Application("AppVarName_License")
        Catch ex As Exception
            HelpersAutoprov.Log.WriteLog("license.aspx", "LIC = NOTHING" & ex.Message)
            Exit Sub
        End Try

        ' Parses the values used below from the current request: session, license id, scheme,
        ' brand, window and language.
        pRequest = New RequestUrlParams(Page.Request, 1033)
        Try
            ' Trial length is never below 7: a scheme value of 3 gives 7, and 30 gives 30. If
            ' reading the scheme throws, the length falls back to 7.
            pPageSettings.trialDays = Math.Max(pRequest.scheme.trialDays, 7)
        Catch ex As Exception
            pPageSettings.trialDays = 7
        End Try
        sBrands = DB.GetTableName(dbTables.tblBrands)
        sKeysLicGeneration = DB.GetTableName(dbTables.KeysLicGeneration)
        sLicGene = DB.GetTableName(dbTables.tblLicGeneration)
        pHelpersKeysLicense = New AutoprovLibs.v1.KeysLicense(pPageSettings.trialDays, "3800400887653800", sBrands, sKeysLicGeneration, sLicGene)
        pHelpersKeysLicenseAutoprovisioning = New AutoprovLibs.v1.KeysLicense.Autoprovisioning()

        ' The session id is encrypted with itself as the key and handed to the client through a
        ' hidden field.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)

        ' Order matters: labels set pRM and the message fields, the query check needs pRM, and
        ' LoadJS needs both the messages and pDoAutoLoadLicense.
        LoadLabels()
        If CheckQueryString() Then
            pDoAutoLoadLicense = True
        End If
        LoadJS()
    End Sub

    ''' <summary>
    ''' Checks the required values in a fixed order and reports only the first one missing. For
    ''' example, with both session and brand absent, only the missing-session message is shown.
    ''' </summary>
    Private Function CheckQueryString() As Boolean
        Dim bOK As Boolean = True, sMessage As String = ""

        If pRequest.SessionID = "" Then
            bOK = False
            sMessage = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, ResponseStatus.MissingLicSession)
        ElseIf pRequest.LicID = "" Then
            bOK = False
            sMessage = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, ResponseStatus.MissingLicID_ProviderHeader)
        ElseIf pRequest.scheme.GUID = "" Then
            bOK = False
            sMessage = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, ResponseStatus.MissingLicVar_ProviderHeader)
        ElseIf pRequest.BrandID = 0 Then
            bOK = False
            sMessage = HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, ResponseStatus.MissingBrand_ProviderHeader)
        End If

        ' On failure, the script shows the message box, hides the main wrapper and shows the
        ' overlay. It moves the footer to the body at z-index 2001 so it stays visible above the
        ' overlay.
        If Not bOK Then
            Dim sJS As New StringBuilder, n As String = Environment.NewLine
            sJS.Append(n & "$(function(){")
            sJS.Append(n & "        $('<div />').addClass('infobox').appendTo($('body')).append(")
            sJS.AppendFormat(n & "      $('<span />').html('{0}').addClass('span_check span_check_error infobox_content')", sMessage)
            sJS.Append(n & "        );")
            sJS.AppendFormat(n & "  $('#{0}').hide();", div_wrapper.ClientID)
            sJS.AppendFormat(n & "  $('#{0}').show();", div_overlay.ClientID)
            sJS.AppendFormat(n & "  $('#{0}').appendTo($('body')).css({{ 'zIndex':'2001' }});", div_footer.ClientID)
            sJS.Append(n & "});")
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license_check_query_string", sJS.ToString(), True)
        End If
        ' In iframe mode the loading panel gets the loading text whether or not validation passed.
        If pRequest.Window = ParentWindow.IFRAME Then
            div_loading.InnerHtml = pt_loading_status
        End If
        Return bOK
    End Function

    ''' <summary>
    ''' pRM is created here, so this must run before any call that looks up enum descriptions.
    ''' </summary>
    Private Sub LoadLabels()
        pRM = Helpers.Resources.GetResourceManager(1033, pRequest.LangCode)

        'messages
        Helpers.Resources.SetString(pRM, False, True, "pt_handlerError_dalmeTro", pt_handlerError_dalmeTro)
        Helpers.Resources.SetString(pRM, False, True, "plir_ERRORFormat", plir_ERRORFormat)
        Helpers.Resources.SetString(pRM, False, True, "plir_BadBrand", plir_BadBrand)
        Helpers.Resources.SetString(pRM, False, True, "plir_LicenseTooOld", plir_LicenseTooOld)
        Helpers.Resources.SetString(pRM, False, True, "plir_ImportError", plir_ImportError)
        Helpers.Resources.SetString(pRM, False, True, "pt_phoneStarts", pt_phoneStarts)
        Helpers.Resources.SetString(pRM, False, True, "pt_phoneRestarts", pt_phoneRestarts)
        Helpers.Resources.SetString(pRM, False, True, "pt_registrationSuccess", pt_registrationSuccess)
        Helpers.Resources.SetString(pRM, False, True, "pt_loading_status", pt_loading_status)
        ' Fills the two controls' text from the same resource manager.
        Helpers.Resources.SetControlString(pRM, False, div_loading)
        Helpers.Resources.SetControlString(pRM, False, div_footer_terminate)

    End Sub

    ''' <summary>
    ''' Builds the script that calls the registration handler. The query string is forwarded as is,
    ''' so the handler sees the same parameters this page got.
    ''' </summary>
    Private Function jQueryAjax_RegisterDalmeTro() As StringBuilder
        Dim sb As StringBuilder, sbError As StringBuilder, sbOK As StringBuilder
        Dim n As String = Environment.NewLine
        Dim url As String = pURL_ASHX_RegisterDalmeTro & Request.Url.Query

        sbError = New StringBuilder
        ' On a failed request the handler-error message is shown and loadLicense is retried after
        ' 2000 ms. This keeps repeating for as long as the handler fails.
        sbError.AppendFormat(n & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError_dalmeTro)
        sbError.Append(n & "       window.setTimeout(function(){ loadLicense() }, 2000);")

        sbOK = New StringBuilder
        ' With no data the error class and a fixed text stay in place. A ResponseStatus above 9000
        ' (for example 9001) counts as success: it shows the success text and copies LicenseKey
        ' and SoftphoneAPI into the hidden fields. For 9000 or below, a non-empty data.Error is
        ' shown, otherwise the localized status description.
        sbOK.Append(n & "     var check_message = 'jqx no data (new trial)', check_class = 'span_check_error';")
        sbOK.Append(n & "     if (data) {")
        sbOK.AppendFormat(n & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        sbOK.AppendFormat(n & "       check_message = '{0}';", pt_registrationSuccess)
        sbOK.Append(n & "             check_class = 'span_check_ok';")
        sbOK.AppendFormat(n & "       $('#{0}').val(data.LicenseKey);", hid_License.ClientID)
        sbOK.AppendFormat(n & "       $('#{0}').val(data.SoftphoneAPI);", hid_SoftphoneApi.ClientID)
        sbOK.Append(n & "         } else if (data.Error>'') {")
        sbOK.Append(n & "             check_message = data.Error;")
        sbOK.Append(n & "         } else {")
        sbOK.Append(n & "             check_message = getResponseStatusString(data.ResponseStatus);")
        sbOK.Append(n & "         }")
        sbOK.Append(n & "     }")
        sbOK.AppendFormat(n & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)

        sb = New StringBuilder
        ' Final block passed to the helper: it swaps the loading panel back for the result panel.
        sb.AppendFormat(n & "  $('#{0}').fadeIn();", div_check_wrapper.ClientID)
        sb.AppendFormat(n & "  $('#{0}').fadeOut();", div_loading_wrapper.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, "", sbOK.ToString, sbError.ToString, sb.ToString)

    End Function

    ''' <summary>
    ''' Same structure as the registration call, but it targets the status handler and retries
    ''' getLicenseStatus after 3000 ms. On success it shows the status description instead of a
    ''' fixed message, and it writes no hidden fields.
    ''' </summary>
    Private Function jQueryAjax_GetStatus() As StringBuilder
        Dim sb As StringBuilder, sbError As StringBuilder, sbOK As StringBuilder
        Dim n As String = Environment.NewLine
        Dim url As String = pURL_ASHX_GetStatus & Request.Url.Query

        sbError = New StringBuilder
        sbError.AppendFormat(n & " $('#{0}').AK_AjaxCheckError({{ html:'{1}', enable_xhr:enable_xhr, status:xhr.status, statusText:xhr.statusText }});", span_check.ClientID, pt_handlerError_dalmeTro)
        sbError.Append(n & "       window.setTimeout(function(){ getLicenseStatus() }, 3000);")

        sbOK = New StringBuilder
        sbOK.Append(n & "     var check_message = 'jqx no data (new trial)', check_class = 'span_check_error';")
        sbOK.Append(n & "     if (data) {")
        sbOK.AppendFormat(n & "   if ((data.ResponseStatus)>{0}) {{", 9000)
        sbOK.Append(n & "             check_message = getResponseStatusString(data.ResponseStatus);")
        sbOK.Append(n & "             check_class = 'span_check_ok';")
        sbOK.Append(n & "         } else if (data.Error>'') {")
        sbOK.Append(n & "             check_message = data.Error;")
        sbOK.Append(n & "         } else {")
        sbOK.Append(n & "             check_message = getResponseStatusString(data.ResponseStatus);")
        sbOK.Append(n & "         }")
        sbOK.Append(n & "     }")
        sbOK.AppendFormat(n & "$('#{0}').AK_AjaxCheckOK( {{ html:check_message, addClass:check_class }} );", span_check.ClientID)

        sb = New StringBuilder
        sb.AppendFormat(n & "  $('#{0}').fadeIn();", div_check_wrapper.ClientID)
        sb.AppendFormat(n & "  $('#{0}').fadeOut();", div_loading_wrapper.ClientID)

        Return HelpersObnorelPublic.jQuery.jQueryAjax(url, pJS_ajax_timeout, "", sbOK.ToString, sbError.ToString, sb.ToString)

    End Function

    Private Sub LoadJS()
        Dim sJS As New StringBuilder, n As String = Environment.NewLine
        Dim SoftphoneResponseType As SoftphoneApiResponses
        ' The response type chosen here is what interractPhone later writes: the softphone window
        ' gets error_wrongcredentials, any other window gets error_frontidentity.
        SoftphoneResponseType = IIf(pRequest.Window = ParentWindow.SOFTPHONE,
                                    SoftphoneApiResponses.error_wrongcredentials,
                                    SoftphoneApiResponses.error_frontidentity)

        sJS.AppendFormat(n & "var enable_xhr = {0};", pJS_enable_xhr.ToString.ToLower)
        sJS.Append(n & "var enumResponseStatus = new Array();")
        ' Emits every ResponseStatus value with its localized description so the client lookup
        ' matches the server enum. An index with no entry returns the fallback text built below.
        For Each rs As Integer In System.[Enum].GetValues(GetType(ResponseStatus))
            sJS.AppendFormat(n & "    enumResponseStatus.push( {{ index:{0}, desc:'{1}' }} );", rs, HelpersLicensing_2015.PageTools.GetEnumDescription(pRM, rs))
        Next
        sJS.Append(n & "function getResponseStatusString(index){")
        sJS.Append(n & "    var result = $.grep(enumResponseStatus, function(e){ return e.index == index });")
        sJS.Append(n & "    if (result.length == 0) return 'No description found for ResponseStatus index ' + index;")
        sJS.Append(n & "    else return result[0].desc;")
        sJS.Append(n & "}")

        ' A missing value or 0 writes the "starting" XML to the hidden field and runs
        ' interractPhone. The values 1 to 3 pick the brand, age or import message. Any other value
        ' leaves the text empty, and the result is shown through the error format with the code
        ' and text.
        sJS.Append(n & "function fnPhoneLicCheck(lir) {")
        sJS.AppendFormat(n & "  if (!lir || lir=={0}) {{", 0)
        sJS.AppendFormat(n & "      $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, SoftphoneApiResponses.starting, True, False))
        sJS.Append(n & "            interractPhone()")
        sJS.Append(n & "        } else {")
        sJS.Append(n & "            var txt = '';")
        sJS.Append(n & "            switch (lir) {")
        sJS.AppendFormat(n & "          case {0}: txt='{1}'; break;", 1, plir_BadBrand)
        sJS.AppendFormat(n & "          case {0}: txt='{1}'; break;", 2, plir_LicenseTooOld)
        sJS.AppendFormat(n & "          case {0}: txt='{1}'; break;", 3, plir_ImportError)
        sJS.Append(n & "            }")
        sJS.AppendFormat(n & "      $('#{0}').AK_AjaxCheckError({{ html:'{1}'.format(lir, txt) }});", span_check.ClientID, plir_ERRORFormat)
        sJS.Append(n & "        }")
        sJS.Append(n & "    }")

        ' Uses two nested waits of the same length, 2000 ms by default. The start message appears
        ' after the first, and the response-type XML is written after the second, about 4000 ms in
        ' total.
        sJS.Append(n & "function interractPhone(timeout) {")
        sJS.Append(n & "        if (!timeout) timeout = 2000;")
        sJS.Append(n & "        window.setTimeout(function(){")
        sJS.AppendFormat(n & "      $('#{0}').hide();", span_check.ClientID)
        sJS.AppendFormat(n & "      $('#{0}').AK_AjaxCheckOK({{ html:'{1}' }});", span_check.ClientID, pt_phoneStarts)
        sJS.AppendFormat(n & "      $('#{0}').fadeIn();", span_check.ClientID)
        sJS.Append(n & "            window.setTimeout(function(){")
        sJS.AppendFormat(n & "          $('#{0}').val('{1}');", hid_SoftphoneApi.ClientID, HelpersLicensing_2015.BuildXmlSoftphoneApi(pRequest.SessionID, SoftphoneResponseType, True, False))
        sJS.Append(n & "            }, timeout);")
        sJS.Append(n & "        }, timeout);")
        sJS.Append(n & "}")

        ' Shows the loading panel, then calls the status handler after 3000 ms.
        sJS.Append(n & "function getLicenseStatus() {")
        sJS.AppendFormat(n & "  $('#{0}').fadeIn();", div_loading_wrapper.ClientID)
        sJS.AppendFormat(n & "  $('#{0}').fadeOut();", div_check_wrapper.ClientID)
        sJS.Append(n & "        window.setTimeout(function(){")
        sJS.Append(jQueryAjax_GetStatus.ToString)
        sJS.Append(n & "        }, 3000);")
        sJS.Append(n & "}")

        ' Same pattern as getLicenseStatus, but it calls the registration handler.
        sJS.Append(n & "function loadLicense(){")
        sJS.AppendFormat(n & "  $('#{0}').fadeIn();", div_loading_wrapper.ClientID)
        sJS.AppendFormat(n & "  $('#{0}').fadeOut();", div_check_wrapper.ClientID)
        sJS.Append(n & "        window.setTimeout(function(){")
        sJS.Append(jQueryAjax_RegisterDalmeTro.ToString)
        sJS.Append(n & "        }, 3000);")
        sJS.Append(n & "}")

        sJS.Append(n & "$(function(){")
        ' The context menu is blocked across the page.
        sJS.Append(n & "        $(this).on('contextmenu', function(e){ e.preventDefault() });")
        ' The terminate footer writes the logoff XML into the same hidden field the host reads.
        sJS.AppendFormat(n & "  $('#{0}').click(function(){{ $('#{1}').val('{2}'); }});", div_footer_terminate.ClientID, hid_SoftphoneApi.ClientID, BuildXmlSoftphoneApi(pRequest.SessionID, SoftphoneApiResponses.logoff, True, False))
        ' Iframe mode hides the footer and only reads status, and never registers. Other windows
        ' register only when the query check passed.
        If pRequest.Window = ParentWindow.IFRAME Then
            sJS.AppendFormat(n & "  $('#{0}').hide();", div_footer.ClientID)
            sJS.Append(n & "        getLicenseStatus();")
        ElseIf pDoAutoLoadLicense Then
            sJS.Append(n & "    loadLicense();")
        End If
        sJS.Append(n & "});")    ' ready
        ' The script is registered under a key different from the query-check block, so both can
        ' appear on the page.
        Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "js_licensing_license", sJS.ToString, True)
    End Sub

#End Region

End Class
