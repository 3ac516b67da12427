Imports System.IO
Imports System.Text
Imports System.Xml
Imports HelpersObnorelPublic.Crypt
Imports Newtonsoft.Json.Linq
Imports Xunit

''' <summary>The URLs that the application class serves: poll, message, phone-call echo, quick validation, web phone API.</summary>
<Collection("site")>
Public Class EntryPointsTests

    ''' <summary>
    ''' A scheme with pollIndex 1. A params row of type 1 is added only when params is not empty,
    ''' because "&gt;" against "" is true for any non-empty string.
    ''' </summary>
    Private Shared Function NewScheme(Optional params As String = "") As String
        Dim scheme As String = NewGuid()
        RunSql("INSERT INTO ninja_schemes (GUID, pollIndex) VALUES (@p0, 1)", scheme)
        If params > "" Then RunSql("INSERT INTO NinjaParams (GUID, SchemeGUID, paramsType, params) VALUES (@p0, @p1, 1, @p2)", NewGuid(), scheme, params)
        Return scheme
    End Function

    Private Shared Function Xml(text As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.LoadXml(text)
        Return doc
    End Function

    <Fact>
    Public Sub Poll_AnswersCommandOfAccountAndRecordsPoll()
        Dim scheme As String = NewScheme(), account As String = NewGuid(), editor As String = NewGuid()
        ' The account's pollIndex of 3 differs from the scheme's 1.
        RunSql("INSERT INTO NinjaAccounts (GUID, SchemeGUID, pollIndex) VALUES (@p0, @p1, 3)", account, scheme)
        RunSql("INSERT INTO NinjaMessageEditor (GUID, Message, Width) VALUES (@p0, 'Hi', 300)", editor)
        ' The message stays valid for one more day. Its PollMessageID M1 must come back as the
        ' command's MessageID.
        RunSql("INSERT INTO NinjaAccountMessages (GUID, MessageEditorGUID, SchemeGUID, AccountGUID, PollMessageID, MessageDateLimit) VALUES (@p0, @p1, @p2, @p3, 'M1', NOW() + INTERVAL 1 DAY)",
               NewGuid(), editor, scheme, account)

        ' lic, lcid, sch and acc are all set, and aid is sent empty.
        Dim r = Http($"poll.aspx?lic=PC-P1&lcid=1031&sch={scheme}&acc={account}&aid=")
        Dim command = Xml(r.Body).SelectSingleNode("/Response/Command")
        Assert.Equal("StartAuto", command.Attributes("Value").Value)
        Assert.Equal("M1", command.Attributes("MessageID").Value)
        ' The message text comes back as base64 of its UTF-8 bytes.
        Assert.Equal(Convert.ToBase64String(Encoding.UTF8.GetBytes("Hi")), command.SelectSingleNode("Message").InnerText)
        ' The answer points the phone at message.aspx with type 8 and the same lcid, so the phone
        ' can fetch the message text there.
        Assert.EndsWith("message.aspx?type=8&lcid=1031", Xml(r.Body).SelectSingleNode("/Response/Message/@Value").Value)
        Assert.Null(Xml(r.Body).SelectSingleNode("/Response/Errors"))
        ' A successful poll records exactly one NinjaPolls row holding the lic and the lcid.
        Assert.Equal(1L, RunSql("SELECT COUNT(*) FROM NinjaPolls WHERE SchemeGUID=@p0 AND AccountGUID=@p1 AND LICID='PC-P1' AND LCID='1031'", scheme, account))
    End Sub

    <Fact>
    Public Sub Poll_UnknownOrMissingSchemeAnswersError()
        Dim unknown As String = NewGuid()
        ' The two failures give different codes. poll2 with a scheme that does not exist answers
        ' 9; poll with no sch at all answers 4.
        Assert.Equal("9", Xml(Http($"poll2.aspx?lic=PC-P2&sch={unknown}").Body).SelectSingleNode("//Error/@Code").Value)
        Assert.Equal("4", Xml(Http("poll.aspx?lic=PC-P2").Body).SelectSingleNode("//Error/@Code").Value)
        ' With sc=1 a lic that is not encrypted counts as none; the answer is encrypted with the salt key ("" unlicensed).
        Assert.Equal("3", Xml(HelpersAutoprov.HelpersNinjaTools.DecryptString(Http($"poll.aspx?sc=1&lic=PC-P2&sch={unknown}").Body, "")).SelectSingleNode("//Error/@Code").Value)
        ' None of the failed polls above records a NinjaPolls row.
        Assert.Equal(0L, RunSql("SELECT COUNT(*) FROM NinjaPolls WHERE SchemeGUID=@p0", unknown))
    End Sub

    ''' <summary>
    ''' Behind a licence built in memory with the ACS reload module: an ACS user whose scheme's ACS server (the
    ''' stand-in) answers parameters gets Reload with an action id, not the account's command.
    ''' </summary>
    <Fact>
    Public Sub Poll_Licensed_ACSUserWithParametersGetsReload()
        Const Salt As String = "poll-salt"
        ' The ACS server address comes from the ACS_PORT environment variable and is stored on the
        ' scheme along with ACSActive.
        Dim scheme As String = NewScheme(), account As String = NewGuid(), acsServer As String = $"http://127.0.0.1:{Environment.GetEnvironmentVariable("ACS_PORT")}/"
        RunSql("UPDATE ninja_schemes SET ACSActive=1, ACSServer=@p1 WHERE GUID=@p0", scheme, acsServer)
        RunSql("INSERT INTO NinjaAccounts (GUID, SchemeGUID, pollIndex) VALUES (@p0, @p1, 3)", account, scheme)
        ' This PUTs the user acs-<account> with its password and token, so that the scheme's ACS
        ' server has parameters to answer.
        Using acs As New Net.WebClient
            acs.UploadValues(acsServer & "users/acs-" & account, "PUT", New Specialized.NameValueCollection From {{"password", "acs-pw"}, {"\ProjectSpecial\Token", "t"}})
        End Using
        ' This licence reports Success, uses its own salt, and has ACS_Reload as its only module.
        Dim lic As New AutoprovLibs.ServerLicense.Lic With {.Err = AutoprovLibs.ServerLicense.Enums.LicError.Success, .saltKey = Salt}
        lic.Modules.Add(New AutoprovLibs.ServerLicense.LicModule With {.Module = AutoprovLibs.ServerLicense.Enums.Modules.ACS_Reload, .Enabled = True})
        ' ACS credentials travel encrypted with the licence's salt and then URL-encoded.
        Dim enc = Function(value As String) Web.HttpUtility.UrlEncode(HelpersAutoprov.HelpersNinjaTools.EncryptString(value, Salt))

        Dim output As New StringWriter
        ' The request runs in process through SimpleWorkerRequest, because the licence has to be
        ' placed in Application state and an HTTP call cannot do that. The response text goes to
        ' output.
        Dim context As New Web.HttpContext(New Web.Hosting.SimpleWorkerRequest("/", AppDomain.CurrentDomain.BaseDirectory, "poll.aspx",
            $"lic=PC-P3&lcid=1033&sch={scheme}&acc={account}&aid=&acs_username={enc("acs-" & account)}&acs_password={enc("acs-pw")}", output))
        ' The page reads the licence from Application state under this key.
        context.Application("AppVarName_License") = lic
        Web.HttpContext.Current = context
        Try
            Global_pages.Poll.ResponsePage()
            ' Flush writes the buffered response into output before it is parsed.
            context.Response.Flush()
        Finally
            ' Both the licence and HttpContext.Current are reset, even on failure, so that later
            ' code in the process sees neither of them.
            context.Application.Remove("AppVarName_License")
            Web.HttpContext.Current = Nothing
        End Try
        Dim command = Xml(output.ToString()).SelectSingleNode("/Response/Command")
        Assert.Equal("Reload", command.Attributes("Value").Value)
        ' The Reload command carries a six-character ActionID.
        Assert.Equal(6, command.Attributes("ActionID").Value.Length)
    End Sub

    <Fact>
    Public Sub Message_OfTypeAndLanguage()
        ' A random six-digit lcid makes this row the only message matching type 7 and this
        ' language.
        Dim lcid As String = New Random().Next(100000, 999999).ToString(), message As String = NewGuid()
        ' The stored text has raw "<" and "&" in attribute values, so it is not well-formed XML.
        ' The answer must still parse as XML and return those characters intact, so the page has
        ' to escape them.
        RunSql("INSERT INTO NinjaMessages (GUID, messageType, LCID, messageXML) VALUES (@p0, 7, @p1, @p2)", message, lcid,
               "<Message><MsgTitle Value=""Soon <over>""/><MsgBody Value=""Ends %LICENCE_EXPIRE% & more""/></Message>")

        Dim doc = Xml(Http($"message.aspx?type=7&lcid={lcid}&expires=31.12.2030").Body)
        Assert.Equal("Soon <over>", doc.SelectSingleNode("/Message/MsgTitle/@Value").Value)
        ' %LICENCE_EXPIRE% is replaced by the expires query value.
        Assert.Equal("Ends 31.12.2030 & more", doc.SelectSingleNode("/Message/MsgBody/@Value").Value)
        ' When the whole query is just the message GUID, the row is fetched directly and the
        ' placeholder is left as stored.
        Assert.Equal("Ends %LICENCE_EXPIRE% & more", Xml(Http("message.aspx?" & message).Body).SelectSingleNode("/Message/MsgBody/@Value").Value)
        ' An unknown message type answers 200 with an empty body, not an error.
        Assert.Equal((200, ""), Http($"message.aspx?type=99&lcid={lcid}"))
    End Sub

    <Fact>
    Public Sub PhoneCall_ListsQueryWithDecodedValues()
        ' x is "<b>" URL-encoded, and it is not valid base64.
        Dim body As String = Http("phonecall.aspx?caller=SGVsbG8gV8O2cmxk&x=%3Cb%3E").Body
        ' The cells are: the name, the value HTML-encoded, and the value decoded from base64. x
        ' has no base64 decoding, so its third cell is empty.
        Assert.Contains("<td>caller</td><td>SGVsbG8gV8O2cmxk</td><td>Hello W&#246;rld</td>", body)
        Assert.Contains("<td>x</td><td>&lt;b&gt;</td><td></td>", body)
    End Sub

    ''' <summary>The phone's quick validation request: str is AES of "name=value;..." under a key of the session and the scheme's import key.</summary>
    Private Shared Function QuickValidation(scheme As String, session As String, plain As String, Optional str As String = Nothing) As XmlDocument
        ' The IV is the first 16 characters of the session id's MD5 hash. The key is the MD5 hash
        ' of the IV followed by the import key, which is "imp0rt" in these tests.
        Dim iv As String = MD5.MD5Hash(session).Substring(0, 16)
        Dim aes As New AES(MD5.MD5Hash(iv & "imp0rt"), iv, 256, Security.Cryptography.CipherMode.CBC, Encoding.UTF8)
        ' A given str is sent as it is, so bad input can be tested. Otherwise plain is encrypted.
        ' EscapeDataString protects "+", "/" and "=" in the ciphertext.
        Dim r = Http($"quickvalidation.aspx?sessionid={session}&sch={scheme}&str=" & Uri.EscapeDataString(If(str, aes.EncryptData(plain))))
        Assert.Equal(200, r.Status)
        ' The answer is decrypted with the same key and IV that were used for the request.
        Return Xml(aes.DecryptData(r.Body))
    End Function

    <Fact>
    Public Sub QuickValidation_ReturnsLicenceXmlAndRegistersPhone()
        Dim template As String = Path.Combine(Path.GetTempPath(), NewGuid() & ".xml")
        File.WriteAllText(template, "<Store><System><IsDemoVersion/></System><License><ActivationID/><CustomerNumber/><FirstName/><LastName/></License></Store>")
        ' The first line sets the scheme's import key to the one QuickValidation uses. The second
        ' points the licence XML at the template written above.
        Dim scheme As String = NewScheme("\WebApp\XMLImportKey=imp0rt" & vbLf & "\CompilerValue\License\Wizard\LicenseXML=" & template)
        Dim key As String = NewGuid().Substring(0, 20).ToUpper(), fullKey As String = NewGuid().Substring(0, 20).ToUpper()
        ' key has one seat and a customer. fullKey has one seat and an empty customer and first
        ' name.
        RunSql("INSERT INTO ninja_keys_license_codes (GUID, SchemeGUID, LicenseKey, LicenseCounter, CustomerNumber, Firstname) VALUES (@p0, @p1, @p2, 1, 'C-7', 'Ann'), (@p3, @p1, @p4, 1, '', '')",
               NewGuid(), scheme, key, NewGuid(), fullKey)
        ' PC-A, with status 0, holds fullKey's only seat. PC-B is known to the key but has status
        ' 1.
        RunSql("INSERT INTO ninja_keys_license_codes_phoneids (GUID, LicenseKey, PhoneId, PhoneStatus) VALUES (@p0, @p2, 'PC-A', 0), (@p1, @p2, 'PC-B', 1)", NewGuid(), NewGuid(), fullKey)

        ' plain is a list of "name=value;" pairs, and its tagstr names the scheme.
        Dim doc = QuickValidation(scheme, "sess-1", $"aid={key};licid=PC-Q1;tagstr={scheme}")
        Assert.Equal("False", doc.SelectSingleNode("/Store/System/IsDemoVersion").InnerText)
        Assert.Equal(key, doc.SelectSingleNode("/Store/License/ActivationID").InnerText)
        Assert.Equal("C-7", doc.SelectSingleNode("/Store/License/CustomerNumber").InnerText)
        Assert.Equal("Ann", doc.SelectSingleNode("/Store/License/FirstName").InnerText)
        ' An empty last name is written as "-".
        Assert.Equal("-", doc.SelectSingleNode("/Store/License/LastName").InnerText)
        ' A new phone on a key with a free seat is registered with status 0.
        Assert.Equal(0, RunSql("SELECT PhoneStatus FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0 AND PhoneId='PC-Q1'", key))

        ' A known phone beyond the key's seats runs as demo and stays unregistered.
        Assert.Equal("True", QuickValidation(scheme, "sess-2", $"aid={fullKey};licid=PC-B;tagstr={scheme}").SelectSingleNode("//IsDemoVersion").InnerText)
        ' PC-B keeps status 1, because no seat was free.
        Assert.Equal(1, RunSql("SELECT PhoneStatus FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0 AND PhoneId='PC-B'", fullKey))
        File.Delete(template)
    End Sub

    <Fact>
    Public Sub QuickValidation_BadStrAnswersExceptionXml()
        Dim scheme As String = NewScheme("\WebApp\XMLImportKey=imp0rt")
        ' A str that is not base64 answers code 1001, with the inner exception's message attached.
        Dim exception = QuickValidation(scheme, "sess-3", "", "not base64").SelectSingleNode("/Cloud_Provisioning/Exceptions/Exception")
        Assert.Equal("1001", exception.Attributes("code").Value)
        Assert.NotNull(exception.SelectSingleNode("InnerException/@Message"))
        ' A tagstr that names no scheme answers code 3581.
        Assert.Equal("3581", QuickValidation(scheme, "sess-3", $"aid=K;licid=PC;tagstr={NewGuid()}").SelectSingleNode("//Exception/@code").Value)
        ' Before the session's key is known (unknown scheme) the answer is encrypted with an empty key.
        Dim noKey As New AES("", "", 256, Security.Cryptography.CipherMode.CBC, Encoding.UTF8)
        Assert.Equal("1091", Xml(noKey.DecryptData(Http($"quickvalidation.aspx?sessionid=s&sch={NewGuid()}&str=x").Body)).SelectSingleNode("//Exception/@code").Value)
    End Sub

    <Fact>
    Public Sub WebPhoneApi_SavesAudioSettingsAndReturnsUser()
        Dim user As String = NewGuid(), name As String = NewGuid()
        ' Only the audio device fields should change; Other starts as x.
        RunSql("INSERT INTO web_phone_api_users (GUID, username, password, settings) VALUES (@p0, @p1, 'pw', '<root><sip><System><InputAudioDeviceName>old</InputAudioDeviceName><Other>x</Other></System></sip></root>')", user, name)
        ' bob is enabled, with a BLF timer of 60 and a presence timer of 2. eve is disabled.
        RunSql("INSERT INTO web_phone_api_users_buddies (GUID, UserGUID, BuddyIdentifier, BLFRegisterTimer, PresenceRegisterTimer, Enabled) VALUES (@p0, @p2, 'bob', 60, 2, 1), (@p1, @p2, 'eve', 1, 1, 0)",
               NewGuid(), NewGuid(), user)
        Dim settings As String = Uri.EscapeDataString("<root><sip><System><InputAudioDeviceName>Mic 2</InputAudioDeviceName><RingtoneAudioDeviceName>Spk</RingtoneAudioDeviceName><Other>y</Other></System></sip></root>")

        ' retObj names the JavaScript variable that the answer assigns.
        Assert.Equal((200, "var saved1 = {""saved"":true};"), Http($"webphoneapi.aspx?type=save_settings_audio&guid={user}&retObj=saved1&settings={settings}"))
        Dim stored = Xml(CStr(RunSql("SELECT settings FROM web_phone_api_users WHERE GUID=@p0", user)))
        Assert.Equal("Mic 2", stored.SelectSingleNode("root/sip/System/InputAudioDeviceName").InnerText)
        Assert.Equal("Spk", stored.SelectSingleNode("root/sip/System/RingtoneAudioDeviceName").InnerText)
        ' Other keeps x although y was posted, so only the audio device fields are taken from the
        ' posted settings.
        Assert.Equal("x", stored.SelectSingleNode("root/sip/System/Other").InnerText)

        ' get_settings finds the user by username and password.
        Dim answer = JObject.Parse(Http($"webphoneapi.aspx?type=get_settings&u={name}&p=pw").Body)
        Assert.Equal(user, CStr(answer("GUID")))
        Assert.Contains("Mic 2", CStr(answer("settings")))
        ' Only enabled buddies are returned, so eve is left out.
        Assert.Equal("bob", CStr(answer("buddies").Single()("BuddyIdentifier")))
        ' RegisterTimer packs the BLF timer in the low bits and the presence timer shifted left by
        ' 15: 60 + 2 × 32768 = 65596.
        Assert.Equal(60 + (2 << 15), CInt(answer("buddies")(0)("RegisterTimer")))
        ' A wrong password still answers JSON, with a null GUID.
        Assert.Equal(JTokenType.Null, JObject.Parse(Http($"webphoneapi.aspx?type=get_settings&u={name}&p=wrong").Body)("GUID").Type)

        ' A retObj that is not a plain name is refused with 400.
        Assert.Equal(400, Http($"webphoneapi.aspx?type=save_settings_audio&guid={user}&retObj=1;alert(1)").Status)
    End Sub
End Class
