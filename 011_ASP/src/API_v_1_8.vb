Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Web
Imports AutoprovLibs
Imports AutoprovLibs.v2.Enums
Imports AutoprovLibs.v2.Structures
Imports HelpersAutoprov
Imports HelpersObnorelPublic

''' <summary>
''' Holds the shared handlers for this API version. Each handler reads its inputs from the current
''' request, runs the IP and license check in IsAllowedToUseThisService, calls the licensing
''' queries, and writes one XML document to the response. Every failure path writes an error
''' document through XmlResponseError and then returns, so each request gets exactly one XML reply.
''' </summary>
Friend Class API_v_1_8

#Region "Api Service"

    ''' <summary>
    ''' The member names are the keys GetQsParamValue looks for. Because the incoming key is
    ''' lower-cased before the comparison, every name here must stay all lower-case or it can never
    ''' match.
    ''' </summary>
    Private Enum qsParamName
        aid
        licid
        computerid
        lcid
        tagstr
        vid
        winusr
        localip
        user
    End Enum

    ''' <summary>
    ''' Scans "name=value" strings and returns the value whose name, ignoring case, equals the enum
    ''' member's name. If a name appears twice, the later entry wins. Only the text between the
    ''' first and second "=" is kept, so for {"aid=K1", "licid=12=3"} asking for licid gives "12".
    ''' If nothing matches, the result is an empty string.
    ''' </summary>
    Private Overloads Shared Function GetQsParamValue(strParams As String(), qsParam As qsParamName) As String
        Dim LicenseKey As String = ""

        For Each p As String In strParams
            ' The string comparison with "" skips empty and Nothing entries, and the IndexOf test
            ' skips entries without "=", before Split is called.
            If p > "" AndAlso p.IndexOf("=") > -1 Then
                Dim arrP As String() = Split(p, "=")
                If arrP.Length > 1 AndAlso arrP(0).ToLower = [Enum].GetName(GetType(qsParamName), qsParam) Then
                    LicenseKey = arrP(1)
                End If
            End If
        Next p

        Return LicenseKey
    End Function

    ''' <summary>
    ''' Refuses the request unless the caller's remote address appears in the scheme's API IP
    ''' restriction list. The scheme comes from the license key when mustSetLicenseKey is set, and
    ''' from schemeGUID otherwise. Every False return has already written an error document, so
    ''' callers only need to Exit Sub.
    ''' </summary>
    Private Overloads Shared Function IsAllowedToUseThisService(licenseKey As String, mustSetLicenseKey As Boolean, schemeGUID As String, mustSetSchemeGUID As Boolean) As Boolean
        Dim RequestSuccess As Boolean = False
        Dim Request As HttpRequest = HttpContext.Current.Request
        Dim remoteIP As String = Request.ServerVariables("REMOTE_ADDR")

        ' The empty license key test comes before the empty scheme test. A handler that requires
        ' both therefore reports 701 before 697.
        If mustSetLicenseKey And String.IsNullOrEmpty(licenseKey) = True Then
            XmlResponseError(701, "Empty license key")
            Return False
        ElseIf mustSetSchemeGUID And String.IsNullOrEmpty(schemeGUID) = True Then
            XmlResponseError(697, "Empty Scheme GUID")
            Return False
        Else
            ' When a license key is required, the key's own scheme replaces whatever schemeGUID
            ' was passed in. A key that is unknown is refused with 705 before any IP check runs.
            If mustSetLicenseKey = True Then
                Dim master = New KeysLicense.Autoprovisioning
                Dim key = master.GetJugglerKey(licenseKey, "", "", "")
                If key.LicenseKey = "" Then
                    XmlResponseError(705, "License key not found")
                    Return False
                Else
                    schemeGUID = key.SchemeGUID
                End If
            End If
            ' If the scheme has no restriction rows, or rows with no IPs, RequestSuccess stays
            ' False and the request is refused with 505.
            Dim lst As List(Of DB.ninja_keys_license_API_IP_restrictions) = Queries.Licensing.Get_API_IP_Restrictions(False, schemeGUID)
            For Each apiIPRestriction As DB.ninja_keys_license_API_IP_restrictions In lst
                For Each ip As String In apiIPRestriction.IPs
                    If Not IsNumeric(Replace(ip, ".", "")) Then
                        Dim dnsIPs = Dns.GetHostAddresses(ip)
                        For Each dIP As IPAddress In dnsIPs
                            ' Exit For leaves only the innermost loop. The remaining entries are
                            ' still visited, but RequestSuccess can only stay True from here on.
                            If dIP.ToString = remoteIP Then
                                RequestSuccess = True
                                Exit For
                            End If
                        Next dIP

                    Else
                        If ip = remoteIP Then
                            RequestSuccess = True
                            Exit For
                        End If
                    End If
                Next ip
            Next
            If RequestSuccess = False Then
                XmlResponseError(505, String.Format("Not allowed to use this service. IP ""{0}"" not authorized!", remoteIP))
            End If

            Return RequestSuccess
        End If
    End Function

    ''' <summary>
    ''' Writes the error reply: a root built by XmlInitXmlDoc with an Errors node under
    ''' ChildNodes(1). That node carries a local TimeStamp in yyyyMMddHHmmss form, the request type,
    ''' the numeric code and the message.
    ''' </summary>
    Private Overloads Shared Sub XmlResponseError(errorCode As Integer, errorString As String)
        Dim requestString As String = ""
        Dim request As HttpRequest = HttpContext.Current.Request
        ' QueryString(0) is the value of the first query parameter, not its name. For
        ' "?aid=K&licid=P", RequestType becomes "K".
        If request.QueryString.Count > 0 Then
            requestString = request.QueryString(0)
        End If

        Dim xmlDoc As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        Dim xmlNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlDoc.ChildNodes(1), "Errors", "")
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlNode, "TimeStamp", Format(Now, "yyyyMMddHHmmss"))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlNode, "RequestType", requestString)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlNode, "ErrorCode", CStr(errorCode))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlNode, "ErrorString", errorString)
        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xmlDoc, True)
    End Sub

#End Region

#Region "Licensing"

    ''' <summary>
    ''' Activates a phone on a license and answers with the public license figures plus an
    ''' AES-encrypted Data block. Order matters: access check, required parameters,
    ''' ActivatePreparingLicense, profile lookup and expiry check, then building the reply.
    ''' Activation is attempted before the profile checks, so a 707 or 709 reply can follow a
    ''' completed activation.
    ''' </summary>
    Friend Shared Sub ResponseActivatePreparingLicense(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request

        Dim sessionID As String = request.QueryString("sessionid")
        ' The aid value goes through GetClearCode when it is read. The access check, the
        ' activation query and the reply all use that cleared form.
        Dim licenseCode As String = JugglerLicenser.GetClearCode(request.QueryString("aid"))
        Dim phoneID As String = request.QueryString("licid")
        Dim oldORCode As String = request.QueryString("oid")
        Dim lan_ip As String = request.QueryString("LocalIP")
        Dim lan_user As String = request.QueryString("LocalPCUsername")

        ' With an empty aid, the access check itself answers 701 and returns False. That happens
        ' before the later empty-key test runs.
        If IsAllowedToUseThisService(licenseCode, True, "", False) = False Then Exit Sub
        If licenseCode = "" Then
            XmlResponseError(701, "License key ""aid"" is empty")
            Exit Sub
        End If
        ' licid is required here, and an empty one gets 703.
        If phoneID = "" Then
            XmlResponseError(703, "Phone ID ""licid"" is empty")
            Exit Sub
        End If

        'activate license
        Dim result As API_Licensing.ResponseObjects.ActivatePreparingLicense = Queries2.NinjaLicensing.ActivatePreparingLicense(licenseCode, phoneID, oldORCode, lan_ip, lan_user)

        Dim profile As AutoprovLibs.v2.Structures.AutoprovProfile = Nothing
        'get profile
        profile = Profiles.GetProfile(result.SchemeGUID)

        ' A profile is usable only if it exists, has a scheme, and that scheme has a non-empty
        ' GUID.
        If profile Is Nothing OrElse profile.Scheme Is Nothing OrElse profile.Scheme.GUID = "" Then
            XmlResponseError(707, "Profile not found")
            Exit Sub
        End If

        ' Expiry is enforced only when validUntil's year is above 1899; earlier years mean no
        ' limit. Today() carries no time of day, so a validUntil of today still passes, and only
        ' dates before today get 709.
        If profile.Scheme.validUntil.Year > 1899 And profile.Scheme.validUntil < Today() Then
            XmlResponseError(709, "Profile expired")
            Exit Sub
        End If

        ' The flag is on only when the compiler parameter is exactly "1". Any other value,
        ' including an empty one, keeps the stored license date for CreatedAt.
        Dim setLicCreatedAtNow As Boolean = "1" = PhoneParams.GetAprParamValue(profile.AprParams, "\CompilerValue\License\SetLicCreatedAtAlwaysToNOW")

        'XML response
        Dim xml As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        ' These unencrypted nodes let the client read the activation outcome without the session
        ' key.
        Dim xmlNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xml.ChildNodes(1), "PreparingActivateLicense", "")
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "TimeStamp", Format(Now, "yyyyMMddHHmmss"))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseKey", licenseCode)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LICID", phoneID)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseCount", CStr(result.LicenseCount))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "RegisteredItems", CStr(result.RegisteredItems))
        ' LicenseStatus is sent twice: as its integer value and as the enum member name.
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseStatus", CStr(CInt(result.LicenseStatus)))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseStatusStr", [Enum].GetName(GetType(LicenseStatus), result.LicenseStatus))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "Registered", result.Registered.ToString)

        'encrypted data nodes
        Dim sbJugglerData As New StringBuilder
        ' The encrypted payload is a run of self-closing elements with no root, each holding its
        ' value in a value attribute. Only SessionID is escaped with SecurityElement.Escape; the
        ' other values are inserted as they are.
        sbJugglerData.Append("<TimeBomb value=""1899-12-31-T-00-00-00""/>")
        sbJugglerData.Append(String.Format("<SessionID value=""{0}""/>", System.Security.SecurityElement.Escape(sessionID)))
        ' The two flags are always opposite. A registered result gives ActivateLicense 1 and
        ' IsDemoVersion 0, and an unregistered one gives 0 and 1.
        sbJugglerData.Append(String.Format("<ActivateLicense value=""{0}""/>", IIf(result.Registered = True, 1, 0)))
        sbJugglerData.Append(String.Format("<IsDemoVersion value=""{0}""/>", IIf(result.Registered = True, 0, 1)))
        sbJugglerData.Append(String.Format("<ActivationID value=""{0}""/>", licenseCode))
        sbJugglerData.Append(String.Format("<CustomerNumber value=""{0}""/>", result.CustomerNumber))
        'SetLicCreatedAtAlwaysToNOW depending on param on compiler
        sbJugglerData.Append(String.Format("<CreatedAt value=""{0:yyyy-MM-dd-T-HH-mm-ss}""/>", IIf(setLicCreatedAtNow, Now, result.LicenseDate)))

        'PartnerID
        Dim sh As DB.Scheme = Queries.Scheme.GetScheme(result.SchemeGUID, False, False)

        ' The compiler-type parameters of the result's scheme feed libParams, which supplies the
        ' partner ID and salt used for the key below.
        Dim aprValues As List(Of DB.AprValue) = Queries.Params.GetParams(sh.GUID, "", AutoprovConsts.ParamsTypes.CompilerParam, CType(-1, AutoprovConsts.MessageTypes))
        Dim l As libParams = New AutoprovLibs.v2.libParams(aprValues)

        Dim PartnerID As String = libParams.GetParamValue(l.AprParams, "\Brand\PartnerID")
        Dim paramSalt As String = libParams.GetParamValue(l.AprParams, "\WebApp\ParamSalt")

        ' The AES key is the lower-case MD5 hex of PartnerID & sessionID & ParamSalt. The IV is
        ' the first 16 characters of the lower-case MD5 hex of sessionID. MD5 hex is always 32
        ' characters, so Substring(0, 16) cannot run short, and a client holding the same three
        ' values can derive both.
        Dim MD5App As String = Crypt.MD5.MD5Hash(PartnerID & sessionID & paramSalt, Crypt.MD5.MD5Format.LowerCase)
        Dim MD5Session As String = Crypt.MD5.MD5Hash(sessionID, Crypt.MD5.MD5Format.LowerCase).Substring(0, 16)

        ' The cipher uses a 256 key size, CBC mode and UTF-8 text encoding. The client must use
        ' the same settings to decrypt Data.
        Dim aes As New Crypt.AES(MD5App, MD5Session, 256, CipherMode.CBC, Encoding.UTF8)
        Dim encryptedData As String = aes.EncryptData(sbJugglerData.ToString)
        ' Data is appended directly under the root node, as a sibling of PreparingActivateLicense
        ' rather than inside it.
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xml.ChildNodes(1), "Data", encryptedData)

        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xml, True)
    End Sub

    ''' <summary>
    ''' Activates the whole license key after the access check and replies with the query's True or
    ''' False result.
    ''' </summary>
    Friend Shared Sub ResponseActivateLicense(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim licenseCode As String = JugglerLicenser.GetClearCode(request.QueryString("aid"))
        If IsAllowedToUseThisService(licenseCode, True, "", False) = False Then Exit Sub

        If licenseCode = "" Then
            XmlResponseError(701, "License key ""aid"" is empty")
            Exit Sub
        End If

        'activate license
        Dim isDone As Boolean = Queries2.NinjaLicensing.ActivateLicense(licenseCode)

        'XML response
        Dim xml As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        ' The outer node and its result child are both named ActivateLicense. The child holds the
        ' Boolean as "True" or "False".
        Dim xmlNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xml.ChildNodes(1), "ActivateLicense", "")
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "TimeStamp", Format(Now, "yyyyMMddHHmmss"))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseKey", licenseCode)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "ActivateLicense", isDone.ToString)
        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xml, True)
    End Sub

    ''' <summary>
    ''' Deactivates the license key. The reply's outer node is spelled DesactivateLicense while its
    ''' result child is DeactivateLicense, and clients match these exact names.
    ''' </summary>
    Friend Shared Sub ResponseDeactivateLicense(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim licenseCode As String = JugglerLicenser.GetClearCode(request.QueryString("aid"))
        If IsAllowedToUseThisService(licenseCode, True, "", False) = False Then Exit Sub

        If licenseCode = "" Then
            XmlResponseError(701, "License key ""aid"" is empty")
            Exit Sub
        End If

        'deactivate license
        Dim isDone As Boolean = Queries2.NinjaLicensing.DeactivateLicense(licenseCode)

        'XML response
        Dim xml As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        Dim xmlNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xml.ChildNodes(1), "DesactivateLicense", "")
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "TimeStamp", Format(Now, "yyyyMMddHHmmss"))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseKey", licenseCode)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "DeactivateLicense", isDone.ToString)
        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xml, True)
    End Sub

    ''' <summary>
    ''' Unregisters all phones of the license key through UnregisterPhones and reports the Boolean
    ''' outcome.
    ''' </summary>
    Friend Shared Sub ResponseUnregisterLicense(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim licenseCode As String = JugglerLicenser.GetClearCode(request.QueryString("aid"))
        If IsAllowedToUseThisService(licenseCode, True, "", False) = False Then Exit Sub

        If licenseCode = "" Then
            XmlResponseError(701, "License key ""aid"" is empty")
            Exit Sub
        End If

        Dim isDone As Boolean = Queries2.NinjaLicensing.UnregisterPhones(licenseCode)

        'XML response
        Dim xml As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        Dim xmlNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xml.ChildNodes(1), "UnregisterLicense", "")
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "TimeStamp", Format(Now, "yyyyMMddHHmmss"))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseKey", licenseCode)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "UnregisterPhones", isDone.ToString)
        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xml, True)
    End Sub

    ''' <summary>
    ''' Unregisters a single phone from a license. Input comes either as an encrypted str decrypted
    ''' with the sessionid, or as plain aid and licid parameters. A successful unregister is also
    ''' written to the license log.
    ''' </summary>
    Friend Shared Sub ResponseUnregisterPhoneID(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request

        Dim lic As String = request.QueryString("str")
        Dim sessionID As String = request.QueryString("sessionid")

        Dim licenseCode As String = request.QueryString("aid")
        Dim phoneID As String = request.QueryString("licid")
        Dim lanIP As String = ""

        ' The encrypted path is used only when both str and sessionid are non-empty. In that path
        ' the empty checks below are skipped, so an empty aid is refused later by the access check
        ' with 701, while an empty licid is passed on.
        If Not String.IsNullOrEmpty(lic) And Not String.IsNullOrEmpty(sessionID) Then
            ' URL decoding of the query string turns "+" into spaces, so they are restored before
            ' decryption.
            lic = Replace(lic, " ", "+")
            Dim decryptedLic As String = HelpersNinjaTools.DecryptString(lic, sessionID)
            ' The decrypted text is a ";"-separated list such as "aid=K;licid=P", read back
            ' through GetQsParamValue.
            Dim arrLicData As String() = Split(decryptedLic, ";")

            licenseCode = GetQsParamValue(arrLicData, qsParamName.aid)
            phoneID = GetQsParamValue(arrLicData, qsParamName.licid)

            ' Only the encrypted path passes the phone ID through ParseLICID together with lanIP.
            ' In the plain path, lanIP stays empty when UnregisterPhone is called.
            HelpersAutoprov.LICID.ParseLICID(phoneID, lanIP)
        Else
            If licenseCode = "" Then
                XmlResponseError(701, "License key ""aid"" is empty")
                Exit Sub
            End If
            If phoneID = "" Then
                XmlResponseError(703, "Phone ID ""licid"" is empty")
                Exit Sub
            End If
        End If

        ' Unlike the other handlers, GetClearCode runs here after either input path, so both paths
        ' reach the access check in the same form.
        licenseCode = JugglerLicenser.GetClearCode(licenseCode)
        If IsAllowedToUseThisService(licenseCode, True, "", False) = False Then Exit Sub
        Dim isDone As Boolean = Queries2.NinjaLicensing.UnregisterPhone(licenseCode, phoneID, lanIP)

        ' A log entry is written only on success. It marks the phone Free with reason
        ' Unregisteredbyserver and stores the request URL and client address as text.
        If isDone Then
            Dim rawURL As New StringBuilder
            rawURL.AppendLine("Request-URL:")
            rawURL.AppendLine(request.Url.ToString)
            rawURL.AppendLine("UserHostAddress:")
            rawURL.AppendLine(request.UserHostAddress)

            Queries2.NinjaLicensing.AddLicenseLog(licenseCode, phoneID, "", HelpersAutoprov.Enums.PhoneStatus.Free, HelpersAutoprov.Enums.RegUnregReason.Unregisteredbyserver, rawURL.ToString)
        End If

        'XML response
        Dim xml As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        ' The outer node reuses the name UnregisterLicense from ResponseUnregisterLicense. This
        ' reply is told apart by its PhoneID and UnregisterPhone children.
        Dim xmlNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xml.ChildNodes(1), "UnregisterLicense", "")
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "TimeStamp", Format(Now, "yyyyMMddHHmmss"))
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "LicenseKey", licenseCode)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "PhoneID", phoneID)
        HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xml, xmlNode, "UnregisterPhone", isDone.ToString)
        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xml, True)
    End Sub

    ''' <summary>
    ''' Lists the license key's state as attributes on a LicensePhones node, with one LicensePhone
    ''' child per phone ID holding its status name, local IP and HTML-encoded Windows user.
    ''' </summary>
    Friend Shared Sub ResponseLicensePhoneIdList(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim licenseCode As String = JugglerLicenser.GetClearCode(request.QueryString("aid"))
        If IsAllowedToUseThisService(licenseCode, True, "", False) = False Then Exit Sub

        If licenseCode = "" Then
            XmlResponseError(701, "License key ""aid"" is empty")
            Exit Sub
        End If

        Dim master = New KeysLicense.Autoprovisioning
        ' The key is looked up again here because the access check does not hand back the key it
        ' already loaded.
        Dim key = master.GetJugglerKey(licenseCode, "", "", "")

        Dim xmlDoc As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        Dim xmlNodeAttributelst As New List(Of HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute)
        With xmlNodeAttributelst
            .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("LicenseKey", licenseCode))
            .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("IsActive", CStr(key.IsActive)))
            .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("LicenseCounter", CStr(key.LicenseCounter)))
            .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("LicenseDate", CStr(key.LicenseDate)))
            .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Deleted", CStr(key.Deleted)))
            ' A DeletedDate in year 1899 is sent as an empty attribute, and any other date is
            ' formatted with MySqlDate. IIf evaluates both branches, so MySqlDate is called either
            ' way.
            .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("DeletedDate", CStr(IIf(key.DeletedDate.Year = 1899, "", MySqlDate(key.DeletedDate, True)))))
        End With
        Dim licensePhoneNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlDoc.ChildNodes(1), "LicensePhones", xmlNodeAttributelst, "")

        For Each p As AutoprovLibs.v1.KeysLicense.Autoprovisioning.JugglerKey.JugglerKeyPhoneID In key.PhoneIDs
            Dim xmlNodeAttributeLst2 As New List(Of HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute)
            xmlNodeAttributeLst2.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("PhoneID", p.PhoneId))
            xmlNodeAttributeLst2.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("PhoneStatus", [Enum].GetName(GetType(HelpersAutoprov.Enums.PhoneStatus), p.PhoneStatus)))
            xmlNodeAttributeLst2.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("PhoneIP", p.LocalIP))
            xmlNodeAttributeLst2.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("PhoneADName", HttpUtility.HtmlEncode(p.WinUser)))
            HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, licensePhoneNode, "LicensePhone", xmlNodeAttributeLst2, "")
        Next p
        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xmlDoc, True)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Lists the license keys of the scheme given in sid. Optional filters come from
    ''' request.Params, and each key is emitted as an attribute-only LicenseKey node, with
    ''' termination details when there are any.
    ''' </summary>
    Friend Shared Sub ResponseLicenseKeyList(licLicensing As ServerLicense.LicLicensing)
        Dim request As HttpRequest = HttpContext.Current.Request
        Dim schemeGUID As String = request.QueryString("sid")
        ' No license key is involved here, so sid alone selects the IP restriction list. An empty
        ' sid is answered with 697 by the access check.
        If IsAllowedToUseThisService("", False, schemeGUID, True) = False Then Exit Sub

        If schemeGUID = "" Then
            XmlResponseError(701, "SchemeGUID ""sid"" is empty")
            Exit Sub
        End If

        ' Full keys are shown only when display_license_keys is exactly "1". Otherwise the
        ' 20-character keys are masked further down.
        Dim displayLicenseKeys As Boolean = request.Params("display_license_keys") = "1"

        Dim displayDeletedKeys As KeysLicense.Autoprovisioning.LicenseKeyListFilter.DeletedKeys = -1
        ' Parsing is case-insensitive. A missing or unparsable value sets the filter to -1.
        ' Enum.TryParse also accepts numeric strings, including numbers that are not defined
        ' members.
        If [Enum].TryParse(request.Params("deleted_keys"), True, displayDeletedKeys) = False Then
            displayDeletedKeys = -1
        End If

        Dim displayActiveKeys As KeysLicense.Autoprovisioning.LicenseKeyListFilter.ActiveKeys = -1
        If [Enum].TryParse(request.Params("active_keys"), True, displayActiveKeys) = False Then
            displayActiveKeys = -1
        End If

        Dim displayTrialKeys As KeysLicense.Autoprovisioning.LicenseKeyListFilter.TrialKeys = -1
        If [Enum].TryParse(request.Params("trial_keys"), True, displayTrialKeys) = False Then
            displayTrialKeys = -1
        End If

        ' Dashes are removed from license_key, so a key typed in grouped form is passed to the
        ' filter without its dashes.
        Dim filter = New KeysLicense.Autoprovisioning.LicenseKeyListFilter With {
                        .SchemeGUID = schemeGUID,
                        .DisplayLicenseKeys = displayLicenseKeys,
                        .DisplayDeletedKeys = displayDeletedKeys,
                        .DisplayActiveKeys = displayActiveKeys,
                        .DisplayTrialKeys = displayTrialKeys,
                        .LicenseKey = Replace(request.Params("license_key"), "-", "")
                    }


        Dim master = New KeysLicense.Autoprovisioning
        Dim lstLicenseKeys As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_license_codes) = master.GetLicenseKeyList(filter)
        ' Termination rows for all returned keys are fetched in one call and then matched to each
        ' row in the loop with Find.
        Dim lstLicenseKeysStr As List(Of String) = (From x In lstLicenseKeys Select x.LicenseKey).ToList
        Dim lstLicenseTerminationsList As List(Of DB.ninja_keys_request_license_terminations) = master.GetLicenseTerminationsList(schemeGUID, lstLicenseKeysStr)

        Dim xmlDoc As System.Xml.XmlDocument = HelpersObnorelPublic.XML.XmlBuilder.XmlInitXmlDoc("NinjaAutoprov")
        Dim xmlNodeAttributelst As New List(Of HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute)
        ' Count is the number of keys returned by the filter, which equals the number of
        ' LicenseKey nodes appended below.
        xmlNodeAttributelst.Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Count", CStr(lstLicenseKeys.Count)))
        Dim licensePhoneNode As System.Xml.XmlNode = HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, xmlDoc.ChildNodes(1), "LicenseKeys", xmlNodeAttributelst, "")

        For Each licenseKeyRow As DB.ninja_keys_license_codes In lstLicenseKeys
            Dim xmlNodeAttributeLst2 As New List(Of HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute)
            Dim licenseKey As String = licenseKeyRow.LicenseKey
            ' Only keys exactly 20 characters long are masked, by replacing the six characters at
            ' indices 11 to 16. For example, "ABCDEFGHIJKLMNOPQRST" becomes
            ' "ABCDEFGHIJKXXXXXXRST". Keys of any other length are sent in full.
            If displayLicenseKeys = False AndAlso (Not String.IsNullOrEmpty(licenseKey) And licenseKey.Length = 20) Then
                licenseKey = licenseKey.Remove(11, 6)
                licenseKey = licenseKey.Insert(11, "XXXXXX")
            End If
            With xmlNodeAttributeLst2
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("CustomerNumber", licenseKeyRow.CustomerNumber))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("LicenseKey", licenseKey))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("IsActive", CStr(licenseKeyRow.IsActive)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("LicenseCounter", CStr(licenseKeyRow.LicenseCounter)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("LicenseDate", MySqlDate(licenseKeyRow.LicenseDate, True)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("RequestedOn", MySqlDate(licenseKeyRow.RequestedOn, True)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("CreatedDate", MySqlDate(licenseKeyRow.CreatedDate, True)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("IsTrial", CStr(licenseKeyRow.IsTestKey)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("ValidUntil", MySqlDate(licenseKeyRow.ValidUntil, True)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("InvoiceNumber", licenseKeyRow.InvoiceNumber))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Firstname", HttpUtility.HtmlEncode(licenseKeyRow.Firstname)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Lastname", HttpUtility.HtmlEncode(licenseKeyRow.Lastname)))
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Company", HttpUtility.HtmlEncode(licenseKeyRow.Company)))
                ' Find matches on the unmasked key and takes the first termination row. The three
                ' termination attributes appear only when such a row exists, so the attribute set
                ' differs from row to row.
                Dim license As DB.ninja_keys_request_license_terminations = lstLicenseTerminationsList.Find(Function(x) x.LicenseKey = licenseKeyRow.LicenseKey)
                If license IsNot Nothing Then
                    .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("DateOfTermination", MySqlDate(license.DateOfTermination, True)))
                    .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("IsTerminated", HttpUtility.HtmlEncode(license.IsTerminated)))
                    .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("TerminatedAt", MySqlDate(license.TerminatedAt, True)))
                End If
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("Deleted", CStr(licenseKeyRow.Deleted)))
                ' As in the phone list, a DeletedDate in year 1899 becomes an empty attribute.
                .Add(New HelpersObnorelPublic.XML.XmlBuilder.XmlNodeAttribute("DeletedDate", CStr(IIf(licenseKeyRow.DeletedDate.Year = 1899, "", MySqlDate(licenseKeyRow.DeletedDate, True)))))
            End With
            ' Each key's node goes under the LicenseKeys node. Despite its variable name,
            ' licensePhoneNode is the LicenseKeys node, not a phone node.
            HelpersObnorelPublic.XML.XmlBuilder.XmlAppendNode(xmlDoc, licensePhoneNode, "LicenseKey", xmlNodeAttributeLst2, "")
        Next licenseKeyRow

        HelpersObnorelPublic.XML.XmlBuilder.XmlResponseToPage(xmlDoc, True)
        Exit Sub
    End Sub

#End Region

End Class
