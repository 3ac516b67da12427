Imports System.Web
Imports System.Xml
Imports System.Text
Imports HelpersObnorelPublic
Imports HelpersObnorelPublic.Common
Imports HelpersObnorelPublic.Crypt
Imports HelpersObnorelPublic.Crypt.MD5
Imports HelpersObnorelPublic.HTTP
Imports HelpersObnorelPublic.Data
Imports HelpersObnorelPublic.SQL2
Imports HelpersObnorelPublic.InOut
Imports HelpersObnorelPublic.XML
Imports HelpersObnorelPublic.XML.XmlBuilder
Imports HelpersObnorelPublic.XML.Converts
Imports HelpersAutoprov
Imports HelpersAutoprov.Enums.Sync
Imports AutoprovConsts
Imports AutoprovLibs.v1
Imports AutoprovLibs.v2.Structures

''' <summary>
''' Answers a quick license-validation web request. ResponsePage turns off caching, stores the
''' current request and response in shared fields, then builds a QueryString object whose
''' constructor reads the sch, sessionid and str parameters, finds the active profile and decrypts
''' the str payload. If that constructor recorded any exceptions, DoResponseError returns them as an
''' XML exception list; otherwise DoResponseXML looks up the license record, syncs it at most once,
''' decides the demo state and fills a license XML template. Both paths end in ResponseXML, which
''' sends the document either as plain XML or AES-encrypted with a key and IV derived from the
''' session ID.
''' </summary>
Public Class global_quickvalidation

    ''' <summary>
    ''' ResponsePage assigns both fields on every call, and QueryString's constructor reads requ, so
    ''' the request must be stored before that object is built.
    ''' </summary>
    Private Shared resp As HttpResponse
    Private Shared requ As HttpRequest

    ''' <summary>
    ''' Parses and checks the incoming request in its constructor; failures are recorded in
    ''' Exceptions instead of being thrown, and fields not yet reached keep their default values.
    ''' </summary>
    Private Class QueryString
        ''' <summary>
        ''' Set only once the profile and its import key are found; ResponseXML reuses both to
        ''' encrypt the reply.
        ''' </summary>
        Friend Salt_AES_IV As String
        Friend Salt_AES_KEY As String

        Friend Profile As AutoprovProfile
        Friend Exceptions As New List(Of qsException)
        ''' <summary>
        ''' Each value is sent as the code attribute of an Exception node: 1xxx for request and
        ''' profile lookup, 3xxx for decrypted-payload checks, 5xxx for license template problems.
        ''' </summary>
        Friend Enum ExceptionCode As Integer
            try_catch_exception = 1001
            query_string_should_not_be_empty_dude = 1013
            scheme_guid_not_defined_in_query_string = 1063
            session_id_not_defined_in_query_string = 1075
            db_is_not_accessible = 1081
            profile_not_found_or_no_active_profile_found = 1091
            salt_xmlimportkey_not_defined = 1095

            empty_scheme_guid = 2013
            profile_not_found = 2021
            profile_has_no_brand_id_defined = 2211
            profile_defined_brand_id_is_0 = 2213
            profile_has_no_param_salt_defined = 2231

            scheme_guid_not_defined_in_encrypted_data = 3465
            scheme_guid_and_tagstr_do_not_match = 3467
            brand_id_not_defined_in_encrypted_data = 3471
            license_key_not_defined_in_encrypted_data = 3481
            phone_id_not_defined_in_encrypted_data = 3483

            scheme_guid_in_qs_does_not_match_with_encrypted_data = 3581
            brand_id_in_qs_does_not_match_with_encrypted_data = 3581

            CompilerValue_License_Wizard_LicenseXML_not_defined = 5121
            CompilerValue_License_Wizard_LicenseXML_file_not_accessible = 5125
            CompilerValue_License_Wizard_LicenseXML_xml_loading_error = 5129

            CompilerValue_License_Wizard__Strore_License_node_does_not_exist = 5351
            CompilerValue_License_Wizard__Store_System_IsDemoVersion_node_does_not_exist = 5355
        End Enum
        ''' <summary>
        ''' One recorded failure: a numeric code, the enum member name as its message, and an
        ''' optional exception whose chain DoResponseError renders.
        ''' </summary>
        Friend Class qsException

            Friend exCode As Integer
            Friend exMessage As String
            Friend innerException As Exception

            Public Sub New(ByVal code As ExceptionCode,
                           ByVal ex As Exception)
                exCode = code
                ' The message is the member's name text, e.g. code 1075 gives
                ' session_id_not_defined_in_query_string.
                exMessage = [Enum].GetName(GetType(ExceptionCode), code)
                innerException = ex
            End Sub

        End Class

        Friend SchemeGUID As String
        Friend LicenseKey As String
        Friend LICID As String
        Friend PreviousLicID As String
        Friend CustomerNumber As String
        Friend BrandID As Integer
        Friend BuildNumber As Integer
        Friend IsDemo As Boolean
        Friend ResponseClearXML As Boolean

        Sub New()
            Try

                ' Plus signs sent unencoded in a URL arrive as spaces after URL decoding, so they
                ' are restored before decryption.
                Dim qsStr = Replace(requ.Params("str"), " ", "+")
                Dim qsSchemeGUID = requ.Params("sch")
                Dim qsSessionID = requ.Params("sessionid")

                ' The session ID is checked before the scheme GUID, so a request missing both
                ' reports only 1075.
                If String.IsNullOrEmpty(qsSessionID) Then
                    Exceptions.Add(New qsException(ExceptionCode.session_id_not_defined_in_query_string, Nothing)) : Exit Sub
                End If

                If String.IsNullOrEmpty(qsSchemeGUID) Then
                    Exceptions.Add(New qsException(ExceptionCode.scheme_guid_not_defined_in_query_string, Nothing)) : Exit Sub
                End If

                Dim allowDBReload = String.IsNullOrEmpty(requ.Url.Query)
                Dim dbReloaded = False
                Dim profLoaded As Boolean
                ' Tries the profile lookup first; if nothing usable comes back and the database is
                ' reachable, the AppVarName_Profiles flag is set and the lookup runs once more,
                ' with dbReloaded preventing a third pass.
                Do
                    Profile = Profiles.GetProfile(qsSchemeGUID)

                    profLoaded = False
                    If Not Profile Is Nothing Then
                        ' A profile counts only if its scheme has a GUID, is active, and has
                        ' either a validUntil in year 1899, treated as no limit, or a validUntil
                        ' later than yesterday, so a date equal to today still passes.
                        If Not String.IsNullOrEmpty(Profile.Scheme.GUID) And CBool(Profile.Scheme.active) And
                            ((Profile.Scheme.validUntil.Year = 1899) Or (Profile.Scheme.validUntil > Today.AddDays(-1))) Then

                            profLoaded = True
                        End If
                    End If
                    If profLoaded Or dbReloaded Then Exit Do

                    If Not DbIsAccessible() Then
                        Exceptions.Add(New qsException(ExceptionCode.db_is_not_accessible, Nothing))
                        Exit Sub
                    End If

                    Application.SetApplicationGlobalVariable("AppVarName_Profiles", True)
                    dbReloaded = True

                Loop

                If Not profLoaded Then
                    Exceptions.Add(New qsException(ExceptionCode.profile_not_found_or_no_active_profile_found, Nothing))
                    Exit Sub
                End If

                Dim prm = Profile.AprParams.Find(Function(x) x.Name = "\WebApp\XMLImportKey")
                If prm Is Nothing OrElse String.IsNullOrEmpty(prm.Value) Then
                    Exceptions.Add(New qsException(ExceptionCode.salt_xmlimportkey_not_defined, Nothing)) : Exit Sub
                End If
                ' The IV is the first 16 hex characters of the session ID's MD5, and the key is
                ' the 32-character MD5 hex of that IV joined with the profile's XMLImportKey, so
                ' the sender needs both values to produce str.
                Salt_AES_IV = MD5Hash(qsSessionID, MD5Format.Hex).Substring(0, 16)
                Salt_AES_KEY = MD5Hash(Salt_AES_IV & prm.Value, MD5Format.Hex)

                ' 256-bit AES in CBC mode over UTF-8 text; ResponseXML uses the same settings for
                ' the reply.
                Dim aesCrypt As New AES(Salt_AES_KEY, Salt_AES_IV, 256, System.Security.Cryptography.CipherMode.CBC, Encoding.UTF8)

                Dim decryptedStr = aesCrypt.DecryptData(qsStr)
                ' The decrypted text is read as a semicolon-separated query string and mapped onto
                ' qsParamsStr.
                Dim qs = QueryStringToObject(Of qsParamsStr)(decryptedStr, ";")

                ' If no licid came out, the text is treated as one more Base64 layer and parsed
                ' again, so both plain and Base64-wrapped payloads are accepted.
                If String.IsNullOrEmpty(qs.licid) Then
                    decryptedStr = Base64Decode(decryptedStr, Common.Base64Coding.UTF8)
                    qs = QueryStringToObject(Of qsParamsStr)(decryptedStr, ";")
                End If

                SchemeGUID = qs.tagstr
                LicenseKey = qs.aid
                LICID = qs.licid
                PreviousLicID = qs.prevlicid
                CustomerNumber = qs.customernumber
                ' TryParse leaves 0 for a missing or non-numeric value instead of failing.
                Integer.TryParse(qs.brandid, BrandID)
                Integer.TryParse(qs.buildnumber, BuildNumber)
                ' The flag is true for the text of True or for 1; anything else, including an
                ' absent value, gives False.
                IsDemo = StringsEqual(qs.isdemo, True) Or StringsEqual(qs.isdemo, "1")
                ResponseClearXML = StringsEqual(qs.responseclearxml, True) Or StringsEqual(qs.responseclearxml, "1")

                ' These checks add exceptions without exiting, so all mismatches are reported
                ' together; String.Equals compares ordinally, so GUID case must match exactly.
                If Not String.Equals(SchemeGUID, qsSchemeGUID) Then Exceptions.Add(New qsException(ExceptionCode.scheme_guid_in_qs_does_not_match_with_encrypted_data, Nothing))
                If String.IsNullOrEmpty(LicenseKey) Then Exceptions.Add(New qsException(ExceptionCode.phone_id_not_defined_in_encrypted_data, Nothing))
                If String.IsNullOrEmpty(LICID) Then Exceptions.Add(New qsException(ExceptionCode.license_key_not_defined_in_encrypted_data, Nothing))

            Catch ex As Exception
                ' Any unexpected error, such as a str that cannot be decrypted, becomes code 1001,
                ' and the exception is kept for the InnerException chain in the reply.
                Exceptions.Add(New qsException(ExceptionCode.try_catch_exception, ex))
            End Try
        End Sub

        ''' <summary>
        ''' Property names are the keys QueryStringToObject fills from the decrypted text; keys that
        ''' are absent leave their properties Nothing.
        ''' </summary>
        Friend Class qsParamsStr
            Public Property aid As String
            Public Property licid As String
            Public Property prevlicid As String
            Public Property customernumber As String

            Public Property tagstr As String
            Public Property brandid As String
            Public Property buildnumber As String
            Public Property isdemo As String
            Public Property responseclearxml As String
        End Class

    End Class

    ''' <summary>
    ''' Page entry point: caching is blocked at every layer because each reply depends on the
    ''' session, then a marker header is added before validating and responding.
    ''' </summary>
    Public Shared Sub ResponsePage()
        resp = HttpContext.Current.Response
        With resp
            .Cache.SetCacheability(HttpCacheability.NoCache)
            .Cache.SetExpires(Now.AddMinutes(-1))
            .Cache.SetNoStore()
            .Cache.SetNoServerCaching()
            .Cache.SetAllowResponseInBrowserHistory(False)
            .Cache.SetValidUntilExpires(False)
            .Cache.SetRevalidation(HttpCacheRevalidation.AllCaches)
            .Headers.Add("melvarex_provisioning", "valid")
        End With

        requ = HttpContext.Current.Request

        ' Constructing QueryString performs all parsing, profile lookup and decryption.
        Dim QS As New QueryString

        If QS.Exceptions.Count > 0 Then
            DoResponseError(QS) : Exit Sub
        End If

        DoResponseXML(QS)
    End Sub

    ''' <summary>
    ''' Adds one more exception to those already recorded, then renders the whole list.
    ''' </summary>
    Private Shared Sub DoResponseError(ByVal QS As QueryString,
                                       ByVal exCode As QueryString.ExceptionCode,
                                       ByVal innerException As Exception)
        QS.Exceptions.Add(New QueryString.qsException(exCode, innerException))
        DoResponseError(QS)
    End Sub
    Private Shared Sub DoResponseError(ByVal QS As QueryString)
        Dim xmlDoc = XmlInitXmlDoc("Cloud_Provisioning")
        Dim nodeExceptions = XmlAppendNode(xmlDoc, xmlDoc.ChildNodes(1), "Exceptions", "")
        For Each ex As QueryString.qsException In QS.Exceptions
            Dim nA As New List(Of XmlBuilder.XmlNodeAttribute)
            With nA
                .Add(New XmlBuilder.XmlNodeAttribute("code", ex.exCode))
                .Add(New XmlBuilder.XmlNodeAttribute("message", ex.exMessage))
            End With
            Dim nE = XmlAppendNode(xmlDoc, nodeExceptions, "Exception", nA, "")

            Dim nodeEx As XmlNode = Nothing
            ' Walks the exception chain, nesting each level inside the previous node; a stored
            ' exception that wraps one other exception yields two nested InnerException nodes.
            Do Until ex.innerException Is Nothing
                nA = New List(Of XmlBuilder.XmlNodeAttribute)
                With nA
                    .Add(New XmlBuilder.XmlNodeAttribute("Message", ex.innerException.Message))
                    .Add(New XmlBuilder.XmlNodeAttribute("StackTrace", ex.innerException.StackTrace))
                End With
                Dim apparentParent = nE
                If Not nodeEx Is Nothing Then apparentParent = nodeEx
                nodeEx = XmlAppendNode(xmlDoc, apparentParent, "InnerException", nA, "")
                ' Advancing overwrites the stored field, so after rendering, each qsException
                ' holds Nothing here.
                ex.innerException = ex.innerException.InnerException
            Loop

        Next
        ' Error replies use the same plain-or-encrypted choice as success; if the constructor
        ' stopped early, the flag, key and IV keep their default values.
        ResponseXML(xmlDoc, QS.ResponseClearXML, QS.Salt_AES_IV, QS.Salt_AES_KEY)
    End Sub

    ''' <summary>
    ''' Fills the license template named by the profile's LicenseXML parameter from the database
    ''' record for the decrypted license key and LICID.
    ''' </summary>
    Private Shared Sub DoResponseXML(ByVal QS As QueryString)

        Dim LicenseXML = PhoneParams.GetAprParamValue(QS.Profile.AprParams, "\CompilerValue\License\Wizard\LicenseXML")
        ' Each failed precondition reports through DoResponseError and leaves the method; since
        ' Exceptions was empty on entry, such a reply carries exactly one 5xxx code.
        If String.IsNullOrEmpty(LicenseXML) Then DoResponseError(QS, QueryString.ExceptionCode.CompilerValue_License_Wizard_LicenseXML_not_defined, Nothing) : Exit Sub
        If Not FileIsAccessible(LicenseXML) Then DoResponseError(QS, QueryString.ExceptionCode.CompilerValue_License_Wizard_LicenseXML_file_not_accessible, Nothing) : Exit Sub

        Dim licXML = New XmlDocument
        Try
            licXML.Load(LicenseXML)

        Catch ex As Exception
            DoResponseError(QS, QueryString.ExceptionCode.CompilerValue_License_Wizard_LicenseXML_xml_loading_error, ex) : Exit Sub
        End Try
        ' Both nodes are required: the License element holds the fields rewritten below, and
        ' IsDemoVersion receives the computed demo flag.
        Dim licNode = licXML.SelectSingleNode("/Store/License")
        Dim licDemo = licXML.SelectSingleNode("/Store/System/IsDemoVersion")
        If licNode Is Nothing Then DoResponseError(QS, QueryString.ExceptionCode.CompilerValue_License_Wizard__Strore_License_node_does_not_exist, Nothing) : Exit Sub
        If licDemo Is Nothing Then DoResponseError(QS, QueryString.ExceptionCode.CompilerValue_License_Wizard__Store_System_IsDemoVersion_node_does_not_exist, Nothing) : Exit Sub

        Dim app = HttpContext.Current.Application
        ' The server license from application state feeds both the sync call and the
        ' skipLicenseDateCheck list.
        Dim serverLic = CType(app("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)

        Dim tblLicenseCodes = HelpersAutoprov.DB.GetTableName(dbTables.ninja_keys_license_codes)
        Dim tblLicensePhoneIDs = HelpersAutoprov.DB.GetTableName(dbTables.ninja_keys_license_codes_phoneids)
        Dim tblLicenseHistory = HelpersAutoprov.DB.GetTableName(dbTables.ninja_keys_license_codes_history)
        ' Trial length is the scheme's trialDays but never below 7, e.g. 3 becomes 7 and 30 stays
        ' 30.
        Dim trialDays = Math.Max(QS.Profile.Scheme.trialDays, 7)
        Dim keysLic = New KeysLicense(trialDays, "YOUR_LICENSE_KEY_SEED", tblLicenseCodes, tblLicensePhoneIDs, tblLicenseHistory)
        Dim autoprov = New KeysLicense.Autoprovisioning

        Dim syncDone = False
        Dim jugglerKey As KeysLicense.Autoprovisioning.JugglerKey
        ' If the key is missing, has no phones, or lacks a phone whose ID equals LICID, one
        ' license sync runs for this key and the lookup repeats; syncDone limits this to two
        ' lookups.
        Do
            jugglerKey = autoprov.GetJugglerKey(QS.LicenseKey, QS.LICID, String.Empty, QS.PreviousLicID)
            If Not (String.IsNullOrEmpty(jugglerKey.LicenseKey) OrElse jugglerKey.PhoneIDs.Count = 0) Then
                If jugglerKey.PhoneIDs.Find(Function(x) x.PhoneId = QS.LICID) IsNot Nothing Then Exit Do
            End If
            If syncDone Then Exit Do

            syncDone = True
            Dim cfg = AutoprovLibs.v2.Config.GetConfig(False, 0)
            Dim syncResults = dbSync.PhoneLicensing.SyncLicenses(serverLic, cfg, 5, RequestType.QuickValidation, QS.LicenseKey)
        Loop

        ' Demo mode is forced for a deleted or inactive key, or for one whose ValidUntil lies
        ' before today; a ValidUntil in year 1899 never expires, and a date of today still passes.
        Dim isDemo = False
        If jugglerKey.Deleted Then isDemo = True
        If Not jugglerKey.IsActive Then isDemo = True
        If jugglerKey.ValidUntil.Year > 1899 And jugglerKey.ValidUntil < Today Then isDemo = True

        ' For a usable key, an unknown phone is registered. A known phone turns demo if the other
        ' phones with status 0 already reach LicenseCounter, e.g. a counter of 2 with two others
        ' active; otherwise a known phone whose status is not 0 is re-registered.
        If Not isDemo Then
            Dim phone = jugglerKey.PhoneIDs.Find(Function(x) x.PhoneId = QS.LICID)
            If phone Is Nothing Then
                autoprov.RegPhone(jugglerKey, QS.LICID, "", "")
            Else
                Dim otherActivePhones = jugglerKey.PhoneIDs.FindAll(Function(x) x.PhoneId <> QS.LICID And x.PhoneStatus = 0).Count
                If otherActivePhones >= jugglerKey.LicenseCounter Then
                    isDemo = True
                ElseIf phone.PhoneStatus <> 0 Then
                    autoprov.RegPhone(phone.GUID, jugglerKey.LicenseKey, QS.LICID, True)
                End If
            End If
        End If

        ' Schemes listed in skipLicenseDateCheck get a far-future creation date, except for test
        ' keys.
        Dim licenseDate = jugglerKey.LicenseDate
        If Not jugglerKey.IsTestKey AndAlso serverLic.skipLicenseDateCheck IsNot Nothing AndAlso
            serverLic.skipLicenseDateCheck.Find(Function(x) x.SchemeGUID = jugglerKey.SchemeGUID) IsNot Nothing Then
            licenseDate = New Date(2099, 12, 31)
        End If

        ' Written as the text True or False from Boolean.ToString.
        licDemo.InnerText = isDemo.ToString()

        Dim node As XmlNode = Nothing
        ' A path starting with // searches the whole document, not only below licNode, so the
        ' first matching element anywhere is rewritten; missing elements are skipped.
        node = licNode.SelectSingleNode("//ActivationID")
        If node IsNot Nothing Then node.InnerText = jugglerKey.LicenseKey
        node = licNode.SelectSingleNode("//CreatedAt")
        If node IsNot Nothing Then node.InnerText = Format(licenseDate, "yyyy-MM-ddTHH:mm:ss")
        node = licNode.SelectSingleNode("//TimeBomb")
        If node IsNot Nothing Then node.InnerText = Format(jugglerKey.ValidUntil, "yyyy-MM-ddTHH:mm:ss")
        node = licNode.SelectSingleNode("//CustomerNumber")
        If node IsNot Nothing Then node.InnerText = jugglerKey.CustomerNumber
        node = licNode.SelectSingleNode("//FirstName")
        ' An empty name part is written as a dash instead of as an empty element.
        If node IsNot Nothing Then node.InnerText = IIf(String.IsNullOrEmpty(jugglerKey.Firstname), "-", jugglerKey.Firstname)
        node = licNode.SelectSingleNode("//LastName")
        If node IsNot Nothing Then node.InnerText = IIf(String.IsNullOrEmpty(jugglerKey.Lastname), "-", jugglerKey.Lastname)
        node = licNode.SelectSingleNode("//CompanyName")
        If node IsNot Nothing Then node.InnerText = IIf(String.IsNullOrEmpty(jugglerKey.Company), "-", jugglerKey.Company)

        ' Encrypted, unless clear XML was requested, with the same session-derived key and IV used
        ' to decrypt the request.
        ResponseXML(licXML, QS.ResponseClearXML, QS.Salt_AES_IV, QS.Salt_AES_KEY)

    End Sub

    ''' <summary>
    ''' When clear XML was requested, sends the document as is; otherwise indents it, encrypts the
    ''' text with AES-256 CBC using the given key and IV, and writes the result as a string.
    ''' </summary>
    Private Shared Sub ResponseXML(ByVal xmlDoc As XmlDocument,
                                   ByVal responseClearXml As Boolean,
                                   ByVal AES_IV As String, ByVal AES_KEY As String)
        If responseClearXml Then
            XmlResponseToPage(xmlDoc, False)
        Else
            Dim xmlStr = IndentXML(xmlDoc)
            Dim aesCrypt = New AES(AES_KEY, AES_IV, 256, System.Security.Cryptography.CipherMode.CBC, Encoding.UTF8)
            Dim encryptedStr = aesCrypt.EncryptData(xmlStr)
            ResponseString(encryptedStr)
        End If

    End Sub

    ''' <summary>
    ''' Builds the name and value attribute pair for one parameter node.
    ''' </summary>
    Private Shared Function GetParamsAttributes(ByVal paramName As String,
                                               ByVal paramValue As String) As List(Of XmlBuilder.XmlNodeAttribute)
        Dim nA As New List(Of XmlBuilder.XmlNodeAttribute)
        With nA
            .Add(New XmlBuilder.XmlNodeAttribute("name", paramName))
            .Add(New XmlBuilder.XmlNodeAttribute("value", paramValue))
        End With
        Return nA
    End Function

End Class
