' Supports the license web pages. RequestUrlParams turns an incoming request into one flat set of
' fields: either an AES-encrypted LicenseUpdate payload or plain query keys. It also loads the
' matching scheme profile. CheckQueryString then validates those fields in a fixed order and, on
' failure, replaces the page form with an error and logs it. Messages.ShowMessage renders a
' localized status into alert cells and positions the alert with a startup script. SET_UriReplaced
' rebuilds an encrypted reload URL with a new key and customer number, using the ';'-separated
' format and salt that the constructor decodes; Formatting turns raw keys into dashed
' four-character groups.
Imports System.Web
Imports System.Web.UI
Imports AutoprovLibs.ServerLicense
Imports HelpersAutoprov
Imports HelpersAutoprov.Enums
Imports HelpersAutoprov.PhoneParams
Imports AutoprovLibs.v2017.Cloud
Imports HelpersObnorelPublic

Public Class HelpersLicenseForm

    Public Class Formatting
        ''' <summary>
        ''' Emits complete four-character groups joined by dashes, up to five groups (20
        ''' characters). Any trailing partial group and anything past 20 characters is dropped. For
        ''' example, "ABCDEFGHIJ" gives "ABCD-EFGH", and keys of three or fewer characters, empty or
        ''' Nothing give "".
        ''' </summary>
        Public Shared Function FormatCode(licenseKey As String) As String
            Dim sb As New System.Text.StringBuilder()

            If licenseKey > "" Then
                If licenseKey.Length > 3 Then
                    sb.Append(licenseKey.Substring(0, 4))
                End If
                If licenseKey.Length > 7 Then
                    sb.AppendFormat("-{0}", licenseKey.Substring(4, 4))
                End If
                If licenseKey.Length > 11 Then
                    sb.AppendFormat("-{0}", licenseKey.Substring(8, 4))
                End If
                If licenseKey.Length > 15 Then
                    sb.AppendFormat("-{0}", licenseKey.Substring(12, 4))
                End If
                If licenseKey.Length > 19 Then
                    sb.AppendFormat("-{0}", licenseKey.Substring(16, 4))
                End If
            End If

            Return sb.ToString()
        End Function

        <Obsolete>
        Public Shared Function FormatCodeHidden___OBSOLETE(licenseKey As String) As String
            Dim sb As New System.Text.StringBuilder()
            If licenseKey > "" Then
                If licenseKey.Length > 3 Then
                    sb.Append(licenseKey.Substring(0, 4))
                End If
                If licenseKey.Length > 7 Then
                    sb.AppendFormat("-{0}", licenseKey.Substring(4, 4))
                End If
                If licenseKey.Length > 11 Then
                    sb.Append("-XXXX")
                End If
                If licenseKey.Length > 15 Then
                    sb.Append("-XXXX")
                End If
                If licenseKey.Length > 19 Then
                    sb.AppendFormat("-XX{0}", licenseKey.Substring(18, 2))
                End If
            End If

            Return sb.ToString()
        End Function


        ''' <summary>
        ''' Keys of 18 characters or fewer come back unchanged and ungrouped. Longer keys have
        ''' characters 8 to 17 masked and are then split into groups of four. For example,
        ''' "ABCDEFGHIJKLMNOPQRST" becomes "ABCD-EFGH-●●●●-●●●●-●●ST".
        ''' </summary>
        Public Shared Function FormatCodeHidden(licenseKey As String) As String
            Dim sb As New System.Text.StringBuilder(licenseKey)

            If sb.Length > 18 Then
                ' Removes the ten characters at positions 8 to 17 and inserts ten mask characters
                ' in their place, so the length and the positions of the last characters are kept.
                sb.Remove(8, 10).Insert(8, "●", 10)

                Dim sb2 As New System.Text.StringBuilder()
                For i As Integer = 0 To sb.Length - 1
                    ' Puts a dash before every index that is a multiple of four except zero, so 20
                    ' characters yield five groups and a 19-character key ends with a
                    ' three-character group.
                    If i > 0 And i Mod 4 = 0 Then
                        sb2.Append("-")
                    End If
                    sb2.Append(sb(i))
                Next

                Return sb2.ToString()
            Else
                Return sb.ToString()
            End If
        End Function

    End Class


    Public Class Messages

        ''' <summary>
        ''' Looks up a localized text for the status, writes an icon and the text into the given
        ''' cells, and registers a script that moves the alert div directly below the anchor cell.
        ''' The two client IDs must be the rendered IDs of those elements.
        ''' </summary>
        Public Shared Sub ShowMessage(responseStatus As ResponseStatus, request As RequestUrlParams, td_alert_image As HtmlControls.HtmlTableCell,
                                      td_alert_message As HtmlControls.HtmlTableCell, div_alert_clientID As String, td_alertAnchor_clientID As String)

            Dim rm As System.Resources.ResourceManager = Helpers.Resources.GetResourceManager(1033, request.LangCode, "messages")

            Dim String_message As String = ""
            Select Case responseStatus
                Case ResponseStatus.pa_Empty_phone_id
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Empty_phone_id")

                Case ResponseStatus.pa_Customer_does_not_match
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Customer_does_not_match")

                Case ResponseStatus.pa_Phone_license_combination_not_found
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Phone_license_combination_not_found")

                Case ResponseStatus.pa_Scheme_does_not_match
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Scheme_does_not_match")

                Case ResponseStatus.pa_Scheme_brand_id_has_a_wrong_format
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Scheme_brand_id_has_a_wrong_format")

                Case ResponseStatus.pa_Scheme_brand_id_has_a_negative_value
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Scheme_brand_id_has_a_negative_value")

                Case ResponseStatus.pa_Brand_id_is_not_authorized
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Brand_id_is_not_authorized")

                Case ResponseStatus.pa_No_corresponding_license_found_into_db
                    String_message = Helpers.Resources.GetString(rm, False, "pa_No_corresponding_license_found_into_db")

                Case ResponseStatus.pa_Could_not_load_APR_template
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Could_not_load_APR_template")

                Case ResponseStatus.pa_Error_while_generating_license
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Error_while_generating_license")

                Case ResponseStatus.pa_License_is_not_active
                    String_message = Helpers.Resources.GetString(rm, False, "pa_License_is_not_active")

                Case ResponseStatus.pa_License_has_been_deleted
                    String_message = Helpers.Resources.GetString(rm, False, "pa_License_has_been_deleted")

                Case ResponseStatus.pa_License_counter_0_cause_of_update
                    String_message = Helpers.Resources.GetString(rm, False, "pa_License_counter_0_cause_of_update")

                Case ResponseStatus.pa_License_is_expired
                    String_message = Helpers.Resources.GetString(rm, False, "pa_License_is_expired")

                Case ResponseStatus.pa_Max_number_of_licenses_reached
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Max_number_of_licenses_reached")

                Case ResponseStatus.pa_Phone_banned
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Phone_banned")

                Case ResponseStatus.registered_OK, ResponseStatus.registered_updated, ResponseStatus.registered_updated_AddLic
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Phone_registeration_succeeded")

                Case ResponseStatus.deregistered_OK, ResponseStatus.deregistered_updated
                    String_message = Helpers.Resources.GetString(rm, False, "pa_Phone_deregisteration_succeeded")

            End Select

            ' Statuses with no mapped key, or whose resource lookup returns empty, fall back to
            ' the enum name with underscores turned into spaces.
            If String_message = "" Then String_message = Replace([Enum].GetName(GetType(ResponseStatus), responseStatus), "_", " ")
            ' The "ERROR [code]" prefix is added for every status, including the registration and
            ' deregistration success cases above.
            String_message = String.Format("ERROR [{0}] {1}", CInt(responseStatus), String_message)

            Dim image As String = "images/ico32_info.png"
            ' Codes below 9001 get the alert icon and a license error log entry. Higher codes only
            ' get the info icon and are not logged.
            If responseStatus < 9001 Then
                image = "images/ico32_alert.png"

                Queries2.NinjaLicensing.AddLicenseErrorLog(responseStatus, request.scheme.GUID, request.CuNr, request.LicenseKey, request.LicID, request.BrandID)
            End If

            Dim image_Error As New System.Web.UI.WebControls.Image
            td_alert_image.Controls.Add(image_Error)

            image_Error.ImageUrl = image
            td_alert_message.InnerHtml = String_message

            Dim sb As New System.Text.StringBuilder
            Dim nl As String = Environment.NewLine
            sb.Append(nl + "$(function(){")
            ' The doubled braces are how AppendFormat writes a literal "{" or "}" into the
            ' generated jQuery css object.
            sb.AppendFormat(nl + "  $('#{0}').css({{", div_alert_clientID)
            sb.Append(nl + "            'position':'absolute',")
            sb.AppendFormat(nl + "      'top':$('#{0}').position().top + $('#{0}').height(),", td_alertAnchor_clientID)
            sb.AppendFormat(nl + "      'left':$('#{0}').position().left", td_alertAnchor_clientID)
            sb.Append(nl + "        });")
            sb.Append(nl + "});")

            HelpersObnorelPublic.Scripts.RegStartupScript(sb.ToString, "key_js_license_ShowMessage")

        End Sub


    End Class


    ''' <summary>
    ''' Rebuilds the encrypted reload URL from the current request data and stores it in
    ''' pRequest.UriReplaced. Every public property of IncomingParams.Licensing becomes a
    ''' "name=value" pair, with LicenseKey and CustomerNumber replaced by the new values.
    ''' </summary>
    Public Shared Sub SET_UriReplaced(pRequest As RequestUrlParams, newLicenseKey As String, newCustomerNumber As String)
        Dim al As New ArrayList

        For Each p As System.Reflection.PropertyInfo In GetType(IncomingParams.Licensing).GetProperties().ToList()
            If Common.StringsEqual(p.Name, "LicenseKey") Then
                al.Add((String.Format("{0}={1}", p.Name, newLicenseKey)))

            ElseIf Common.StringsEqual(p.Name, "CustomerNumber") Then
                al.Add((String.Format("{0}={1}", p.Name, newCustomerNumber)))

            Else
                ' Other values are read by reflection from the decoded cloudRequestData, so they
                ' repeat what the client originally sent.
                Dim val As Object = p.GetValue(pRequest.cloudRequestData)
                If TypeOf val Is Boolean Then
                    ' Booleans are written as 1 or 0 rather than True or False.
                    val = IIf(val, 1, 0)
                End If

                al.Add((String.Format("{0}={1}", p.Name, val)))

            End If
        Next

        Dim s2 As String = Common.ArrayToString(al, ";")
        ' The pairs are joined with ";" and encrypted with MiaSDK_Salt, which is the format the
        ' constructor's LicenseUpdate branch decrypts. The salt is only filled in for
        ' LicenseUpdate requests whose profile defines it.
        pRequest.UriReplaced = String.Format("{0}?requ={1}&schemeguid={2}&enabletraces={3}&data={4}",
                                   New String() {pRequest.UriPartialPathReferer, CStr(pRequest.cloudRequestType), pRequest.SchemeGUID, CStr(IIf(pRequest.EnableTraces, 0, 1)),
                                   AESCrypto.Encryption.String2String(s2, pRequest.MiaSDK_Salt)})

    End Sub


    ''' <summary>
    ''' Holds everything the license pages need from one HTTP request, filled entirely by the
    ''' constructor from one of two input formats.
    ''' </summary>
    Public Class RequestUrlParams

        Public UriPartialPath As String
        Public UriPartialPathReferer As String
        Public MiaSDK_Salt As String

        Public UriReplaced As String
        ''' <summary>
        ''' Stays at 0 unless the "requ" parameter parses to a defined RequestType; 0 selects the
        ''' plain query-string branch below.
        ''' </summary>
        Public cloudRequestType As AutoprovLibs.v2017.Cloud.Enums.RequestType = 0
        Public scheme As New AutoprovLibs.v2.Structures.DB.Scheme

        Public schemeParams As New List(Of AprParam)
        Public libParams As New AutoprovLibs.v2.libParams
        Public isDemo As Boolean
        Public PhoneState As Integer
        Public SchemeGUID As String
        Public LicID As String
        Public LicID_Left As String
        Public OldLicID As String
        Public OldLicID_Left As String
        Public PreviousLicID As String

        Public LCID As Integer
        Public LangCode As Integer
        Public PartnerID As Integer
        Public BrandID As Integer
        Public CuNr As String
        Public Window As HelpersLicenseForm.ParentWindow
        Public SessionID As String


        Public LicenseKey As String
        Public SDKIsInDemoMode As Boolean
        Public LocalPCUsername As String
        Public LocalIP As String
        <Obsolete>
        Public LocalUserIPAddress As String

        Public SoftwareVersion As String
        Public BuildNumber As String

        Public cloudRequestData As New IncomingParams.Licensing
        Public AESDecryptionException As String
        Public EnableTraces As Boolean = False
        Public IsInternalRealod As Boolean = False

        ''' <summary>
        ''' For a LicenseUpdate request, fields come from the decrypted "data" parameter; for any
        ''' other request, they come from individual query keys. Both paths then share language
        ''' defaulting, customer-number cleanup and profile loading. The defaultLCID is used only
        ''' when no language code was supplied.
        ''' </summary>
        Public Sub New(requ As HttpRequest, defaultLCID As Integer)
            UriPartialPath = requ.Url.GetLeftPart(UriPartial.Path)
            If requ.UrlReferrer IsNot Nothing Then UriPartialPathReferer = requ.UrlReferrer.GetLeftPart(UriPartial.Path)

            ' Only EnableTraces, IsInternalRealod, requ, SchemeGUID and Data are read from this
            ' parsed query object.
            Dim req As Request = HelpersObnorelPublic.Data.QueryStringToObject(Of Request)(requ.Url.Query, "&")

            EnableTraces = req.EnableTraces = "1"
            IsInternalRealod = req.IsInternalRealod = "1"
            ' Enum.TryParse also accepts numeric strings that match no member, so such values are
            ' reset to NotSet. Unparseable text leaves the type at its earlier value.
            If [Enum].TryParse(req.requ, False, cloudRequestType) Then
                If Not [Enum].IsDefined(GetType(AutoprovLibs.v2017.Cloud.Enums.RequestType), cloudRequestType) Then
                    cloudRequestType = AutoprovLibs.v2017.Cloud.Enums.RequestType.NotSet
                End If
            End If

            If cloudRequestType = AutoprovLibs.v2017.Cloud.Enums.RequestType.LicenseUpdate Then
                Dim profile As AutoprovLibs.v2.Structures.AutoprovProfile = Profiles.GetProfile(req.SchemeGUID)
                If profile IsNot Nothing Then
                    ' The decryption salt is the value of the profile parameter
                    ' "\WebApp\ParamSalt". Without a profile or that parameter, MiaSDK_Salt stays
                    ' Nothing.
                    Dim aprParam As AprParam = profile.AprParams.Find(Function(x) x.Name = "\WebApp\ParamSalt")

                    If aprParam IsNot Nothing Then
                        MiaSDK_Salt = aprParam.Value
                    End If
                End If

                Dim s As String = req.Data
                ' Restores "+" characters of the encrypted text that arrive as spaces after URL
                ' decoding.
                s = Replace(s, " ", "+")
                s = AESCrypto.Decryption.String2String(s, MiaSDK_Salt)
                ' The decrypter's "[error]" result is kept as text, and cloudRequestData then
                ' remains the empty default object.
                If Not String.IsNullOrEmpty(s) AndAlso s.StartsWith("[error]", StringComparison.InvariantCultureIgnoreCase) Then
                    AESDecryptionException = s
                Else
                    ' The decrypted payload uses ";" between pairs, so it is converted to "&"
                    ' before the same query-string parser is reused.
                    s = Replace(s, ";", "&")
                    cloudRequestData = HelpersObnorelPublic.Data.QueryStringToObject(Of IncomingParams.Licensing)(s, "&")
                    Tools.ParseRequestData(cloudRequestData)
                End If

                ' These copies also run after a failed decryption, so the fields then take the
                ' default values of an empty IncomingParams.Licensing.
                SessionID = cloudRequestData.SessionID
                BrandID = cloudRequestData.BrandID
                PartnerID = cloudRequestData.PartnerID
                LangCode = cloudRequestData.LangCode

                ' In this branch, LCID mirrors the language code sent by the client.
                LCID = LangCode
                SchemeGUID = cloudRequestData.SchemeGUID
                LicenseKey = cloudRequestData.LicenseKey
                CuNr = cloudRequestData.CustomerNumber
                PhoneState = cloudRequestData.PhoneState
                BuildNumber = cloudRequestData.BuildNumber
                LicID = cloudRequestData.MachineID
                PreviousLicID = cloudRequestData.PrevMachineID
                SDKIsInDemoMode = cloudRequestData.SDKIsInDemoMode
                SoftwareVersion = cloudRequestData.SoftwareVersion
                LocalPCUsername = cloudRequestData.LocalPCUsername
                LocalIP = cloudRequestData.LocalIP
                LocalUserIPAddress = cloudRequestData.LocalUserIPAddress
                ' An empty LocalUserIPAddress falls back to LocalIP.
                If String.IsNullOrEmpty(LocalUserIPAddress) Then LocalUserIPAddress = LocalIP
                [Enum].TryParse(cloudRequestData.ParentWindow, Window)

            Else
                ' This branch takes each value from its own query key: id, sessionId, licid, oid,
                ' prevlicid, cunr, aid, pid, bid, lcid and parentWindow.
                SchemeGUID = requ.QueryString("id")
                SessionID = requ.QueryString("sessionId")
                ' isDemo is true when either "isDemo" or "state" is exactly "1".
                isDemo = (IsNumeric(requ.QueryString("isDemo")) AndAlso requ.QueryString("isDemo") = "1") Or
                         (IsNumeric(requ.QueryString("state")) AndAlso requ.QueryString("state") = "1")
                LicID = requ.QueryString("licid")
                OldLicID = requ.QueryString("oid")
                PreviousLicID = requ.QueryString("prevlicid")
                CuNr = requ.QueryString("cunr")
                LicenseKey = requ.QueryString("aid")

                ' A missing or non-numeric value leaves each of these integers at 0. BrandID 0 is
                ' then rejected by CheckQueryString, and LangCode 0 is replaced by the default.
                Integer.TryParse(requ.QueryString("pid"), PartnerID)
                Integer.TryParse(requ.QueryString("bid"), BrandID)
                Integer.TryParse(requ.QueryString("lcid"), LangCode)
                [Enum].TryParse(requ.QueryString("parentWindow"), Window)

                ' The literal "No license required" counts as no previous license ID.
                If Common.StringsEqual(PreviousLicID, "No license required") Then
                    PreviousLicID = String.Empty
                End If

                ' The key arrives encrypted with the session ID as the key material. It is
                ' repaired for "+" lost as spaces, decrypted, then passed through GetClearCode.
                LicenseKey = Replace(LicenseKey, " ", "+")
                LicenseKey = HelpersNinjaTools.DecryptString(LicenseKey, SessionID)
                LicenseKey = AutoprovLibs.v1.JugglerLicenser.GetClearCode(LicenseKey)

                SoftwareVersion = ""

                OldLicID = Replace(OldLicID, " ", "+")
                OldLicID = HelpersNinjaTools.DecryptString(OldLicID, SessionID)

                HelpersAutoprov.LICID.ParseLICID(LicID, LicID_Left)
                HelpersAutoprov.LICID.ParseLICID(OldLicID, OldLicID_Left)

                ' An old license ID equal to the current one is cleared, so OldLicID is only set
                ' when it actually differs.
                If OldLicID = LicID Then OldLicID = ""

            End If

            ' Applies to both branches when no language code came in.
            If LangCode = 0 Then LangCode = defaultLCID


            ' A customer number containing "template" in any case is discarded. Otherwise, empty
            ' segments and segments starting with "[" are removed and the rest is rejoined with
            ' "-". For example, "AB--12-[tmp]" becomes "AB-12".
            If CuNr > "" Then
                If CuNr.ToLower.IndexOf("template") > -1 Then
                    CuNr = ""

                Else
                    Dim a As String() = Split(CuNr, "-")
                    Dim al As New ArrayList
                    For i As Integer = 0 To a.Length - 1
                        If a(i) > "" AndAlso Not a(i).StartsWith("[") Then al.Add(a(i))
                    Next

                    CuNr = Common.ArrayToString(al, "-")

                End If
            End If

            ' When the profile for the scheme GUID exists, it replaces the default scheme,
            ' parameters and lib parameters. An unknown GUID leaves the empty defaults, so
            ' scheme.GUID stays empty for CheckQueryString.
            If Not String.IsNullOrEmpty(SchemeGUID) Then
                Dim profile As AutoprovLibs.v2.Structures.AutoprovProfile = Profiles.GetProfile(SchemeGUID)
                If profile IsNot Nothing Then
                    scheme = profile.Scheme
                    schemeParams = profile.AprParams
                    libParams = profile.LibParams

                    ' Base parameters are only read when the profile enables the XML license
                    ' response method.
                    If libParams.ParamValueIsTrue("\CompilerValue\License\ResponseMethod\XMLLicense") Then
                        libParams.BaseParams = AutoprovLibs.v2.libParams.ReadBaseParams(1)
                    End If
                End If
            End If


        End Sub
    End Class


    Public Enum LicenseImportResult
        NotSet = 0
        BadBrand = 1
        LicenseTooOld = 2
        ImportError = 3
    End Enum


    Public Enum AlertTypes
        Info
        [Error]
    End Enum


    ''' <summary>
    ''' Parsed from the client's parent window text. NotSet fails CheckQueryString, and
    ''' TfrmSettingsEditor hides the page footer.
    ''' </summary>
    Public Enum ParentWindow
        NotSet
        TfrmSettingsEditor
        TfrmLicenseSplash
        IFRAME
        SOFTPHONE
        main
        editor
        LicenseSplash
        SettingsEditor
        first_setup
        Autoprovisioning
        SplashScreen
    End Enum

    Public Enum SoftphoneApiResponses
        NotSet
        LockPhone
        RestartPhone
        CloseWindow
        TerminatePhone
        ImportLicense
        Ok
        Started
        Stopped
        Restarted
        StartPhone
        SoftphoneSession
        ValidateKey
        KeepAlive
        starting
        logoff
        demo_start
        licensed
        start
        restart
        terminate
        error_wrongcredentials
        error_frontidentity
    End Enum

    ''' <summary>
    ''' Relative paths to the page's script, style and icon resources. Alert and Info are the same
    ''' icons that ShowMessage names literally.
    ''' </summary>
    Public Class URLs
        Public Class Javascripts
            Public Const jQuery As String = "js/jquery.min.js"
            Public Const jQueryCenter As String = "js/jquery.center.js"
            Public Const jQueryAK As String = "js/jquery.ak.js"

        End Class
        Public Class Css
            Public Const License As String = "css/license.css"
            Public Const LicenseDalmetro As String = "css/license_dalmetro.css"
            Public Const LicensePrototype As String = "css/license_prototype.css"
            Public Const LicenseVintage As String = "css/license_vintage.css"
            ''' <summary>
            ''' Takes the style name as the {0} placeholder through String.Format.
            ''' </summary>
            Public Const LicenseFormat As String = "css/license_{0}.css"
        End Class
        Public Class Images
            Public Const Alert As String = "images/ico32_alert.png"
            Public Const Info As String = "images/ico32_info.png"
            Public Const Ok As String = "images/ico24_ok.png"
            Public Const Warning As String = "images/ico24_warning.png"
        End Class

    End Class


    ''' <summary>
    ''' Runs the checks in the order shown and reports only the first one that fails. On failure, it
    ''' wipes the current page form, shows the error centered, logs it, and returns False. The
    ''' current HTTP handler must be a Page with a server form.
    ''' </summary>
    Public Shared Function CheckQueryString(lic As Lic, request As RequestUrlParams, div_footer As HtmlControls.HtmlGenericControl) As Boolean
        ' rs stays OK when no check fails, and the function then returns true.
        Dim rs As ResponseStatus = ResponseStatus.OK

        If Not lic.Licensing.Enabled Then
            rs = ResponseStatus.pa_Licensing_is_disabled

        ElseIf request.SessionID = "" Then
            rs = ResponseStatus.pa_Empty_sessionid

        ElseIf request.LicID = "" Then
            rs = ResponseStatus.pa_Empty_licid

        ElseIf request.scheme.GUID = "" Then
            rs = ResponseStatus.pa_Empty_id

        ElseIf request.BrandID = 0 Then
            rs = ResponseStatus.pa_Empty_bid

        ElseIf request.scheme.validUntil.Year > 1899 And request.scheme.validUntil < Today Then
            rs = ResponseStatus.pa_Scheme_is_expired

        ElseIf request.Window = ParentWindow.NotSet Then
            rs = ResponseStatus.pa_CloudRequest_InvalidParentWindow

        End If

        ' The footer is hidden for this window whether or not the checks pass.
        If request.Window = ParentWindow.TfrmSettingsEditor Then div_footer.Visible = False

        If rs <> ResponseStatus.OK Then
            Dim strError As String = String.Format("ERROR [{0}] {1}", CInt(rs), Replace([Enum].GetName(GetType(ResponseStatus), rs), "_", " "))

            ' Clearing the form's controls drops all page content, so callers should stop
            ' rendering when the result is False.
            Dim pg As Page = HttpContext.Current.Handler
            pg.Form.Controls.Clear()
            pg.Form.InnerHtml = String.Format("<div style='position:absolute;top:40%;left:40%;text-align:center;'><img src='{0}' /><br>{1}</div>",
                                               URLs.Images.Alert, strError)

            Queries2.NinjaLicensing.AddLicenseErrorLog(rs, request.scheme.GUID, request.CuNr, request.LicenseKey, request.LicID, request.BrandID)
        End If

        Return rs = ResponseStatus.OK
    End Function

    ''' <summary>
    ''' Removes every space first and then every "7107-", so "7107 - 5555" becomes "7107-5555" and
    ''' then "5555". Occurrences in the middle of the number are removed as well.
    ''' </summary>
    Public Shared Function CustomerNumberWithoutPrefix(inCustomerNumber As String) As String
        inCustomerNumber = Replace(inCustomerNumber, " ", "")
        inCustomerNumber = Replace(inCustomerNumber, "7107-", "")

        Return inCustomerNumber
    End Function

End Class
