Imports System.Net
Imports System.Web
Imports HelpersAutoprov
Imports Newtonsoft.Json
Imports Xunit
Imports Answer = HelpersLicensing_2015.structures.HandlerResponse.ResponseSoftphoneAPI

''' <summary>The licensing handlers of part 007 at ~/licensing/handlers/, called as the licence pages' scripts call them.</summary>
<Collection("site")>
Public Class HandlersTests
    ''' <summary>
    ''' The session id goes into every handler query. SoftphoneAPI is decrypted with it, and aid
    ''' values are encrypted with it.
    ''' </summary>
    Private Const Session As String = "S1"
    ''' <summary>
    ''' The template file is written once, when the class is first used, and every scheme in these
    ''' tests points at it.
    ''' </summary>
    Private Shared ReadOnly Template As String = WriteTemplate()

    Private Shared Function WriteTemplate() As String
        Dim path As String = IO.Path.GetTempFileName()
        ' "[Phone]" followed by a %%PARAMS%% line. The Apr checks look for parameter lines such as
        ' "\License\ActivationID=" in the answer.
        IO.File.WriteAllText(path, "[Phone]" & vbCrLf & "%%PARAMS%%" & vbCrLf)
        Return path
    End Function

    ''' <summary>A scheme whose licence template is the test's own, with more parameter lines if given.</summary>
    Private Shared Function NewScheme(Optional trialDays As Integer = 0, Optional params As String = "") As String
        Dim scheme As String = NewGuid()
        RunSql("INSERT INTO ninja_schemes (GUID, trialDays) VALUES (@p0, @p1)", scheme, trialDays)
        ' The type-0 params row names the template as XKYFile. Extra lines such as XMLLicense=1
        ' follow after a line feed.
        RunSql("INSERT INTO NinjaParams (GUID, SchemeGUID, paramsType, params) VALUES (@p0, @p1, 0, @p2)",
               NewGuid(), scheme, "\CompilerValue\License\Wizard\XKYFile=" & Template & vbLf & params)
        Return scheme
    End Function

    Private Shared Function AddKey(scheme As String, customer As String, Optional phone As String = Nothing) As String
        Dim key As String = NewGuid().Substring(0, 20).ToUpper()
        ' Every key has one seat. The shop customer, invoice and article GUIDs are all set to the
        ' row's own GUID @p0, which the P2P test reads back.
        RunSql("INSERT INTO ninja_keys_license_codes (GUID, CustomerNumber, SchemeGUID, LicenseKey, LicenseCounter, ShopCustomerGUID, ShopInvoiceGUID, ShopArticleGUID) " &
               "VALUES (@p0, @p1, @p2, @p3, 1, @p0, @p0, @p0)", NewGuid(), customer, scheme, key)
        ' A phone given here is stored with status 0, so it takes the key's only seat.
        If phone IsNot Nothing Then RunSql("INSERT INTO ninja_keys_license_codes_phoneids (GUID, LicenseKey, PhoneId, PhoneStatus) VALUES (@p0, @p1, @p2, 0)", NewGuid(), key, phone)
        Return key
    End Function

    ''' <summary>GET of the handler with the licence page's query and, as jQueryAjax adds it, form_data.</summary>
    Private Shared Function CallHandler(name As String, scheme As String, licid As String, Optional formData As Object = Nothing, Optional query As String = "") As Answer
        ' Every call sends the same session, bid 0 and lcid 1033, and extra query text is appended
        ' as given.
        Dim url As String = String.Format("licensing/handlers/{0}.ashx?id={1}&sessionId={2}&licid={3}&bid=0&lcid=1033{4}", name, scheme, Session, licid, query)
        If formData IsNot Nothing Then url &= "&form_data=" & HttpUtility.UrlEncode(JsonConvert.SerializeObject(formData))
        ' The "_" tick value mimics the cache-busting parameter that jQuery adds.
        Dim r = Http(url & "&_=" & Now.Ticks)
        ' Every answer is expected to be 200, because a refusal is reported in ResponseStatus, not
        ' in the HTTP status.
        Assert.Equal(200, r.Status)
        Return JsonConvert.DeserializeObject(Of Answer)(r.Body)
    End Function

    Private Shared Function Apr(a As Answer) As String
        ' LicenseKey carries the licence text as base64 of its UTF-8 bytes.
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(a.LicenseKey))
    End Function

    Private Shared Function Command(a As Answer) As String
        Return HelpersNinjaTools.DecryptString(a.SoftphoneAPI, Session)
    End Function

    Private Shared Function PhoneStatus(key As String, phone As String) As Object
        ' This returns Nothing when the phone has no row on the key, which the
        ' refused-registration test relies on.
        Return RunSql("SELECT PhoneStatus FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0 AND PhoneId=@p1", key, phone)
    End Function

    <Fact>
    Public Sub ActivateNewTrial_SavesATestKeyForAtLeastSevenDays()
        ' Although the scheme sets 3 trial days, the stored key must last about seven.
        Dim scheme As String = NewScheme(trialDays:=3)
        Dim a As Answer = CallHandler("license_activate_new_trial", scheme, "PC1-A", query:="&parentWindow=first_setup")

        ' Success statuses are those above 9000, and the status string becomes the failure
        ' message.
        Assert.True(a.ResponseStatus > 9000, a.ResponseStatusString)
        ' The trial key is a test key whose customer number starts with TRIAL_. The backslash
        ' keeps "_" from acting as a LIKE wildcard.
        Dim key As String = RunSql("SELECT LicenseKey FROM ninja_keys_license_codes WHERE SchemeGUID=@p0 AND IsTestKey=1 AND CustomerNumber LIKE 'TRIAL\_%'", scheme)
        Dim days As Double = (CDate(RunSql("SELECT ValidUntil FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key)) - Now).TotalDays
        ' The range from 6.9 to 7.0 allows for the time that passes between saving the key and
        ' reading it back.
        Assert.InRange(days, 6.9, 7.0)
        Assert.Equal(0, PhoneStatus(key, "PC1-A"))
        Assert.Contains("\License\ActivationID=" & key, Apr(a))
        Assert.Contains("\System\IsDemoVersion=0", Apr(a))
        Assert.Contains("<Command Value=""ImportLicense"" SkipResetSettings=""1"" />", Command(a))

        ' A second trial for the same phone on the same scheme is refused.
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.Error_SecReq_LicAlreadyExistForDevice,
                     CallHandler("license_activate_new_trial", scheme, "PC1-A").ResponseStatus)
    End Sub

    <Fact>
    Public Sub RegisterPhone_RegistersThePhoneOnTheKey_WithP2PWhenBought()
        Dim scheme As String = NewScheme()
        Dim key As String = AddKey(scheme, "C100")
        Dim shop As String = RunSql("SELECT ShopCustomerGUID FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key)
        Dim config As String = NewGuid()
        ' The URI template sends requests to the port from OBNOREL_PORT, or 8192 if it is unset.
        ' {0} and {1} become the session and the request type, and "&amp;" keeps the XML valid.
        RunSql("INSERT INTO Settings (GUID, SettingType, settingValue) VALUES (@p0, 0, @p1)", config,
               "<Config><Services><Service><Enabled>true</Enabled><Type>ObnorelAdmin</Type><URI>http://127.0.0.1:" &
               If(Environment.GetEnvironmentVariable("OBNOREL_PORT"), "8192") & "/?sessionid={0}&amp;requ_type={1}</URI></Service></Services></Config>")
        Try
            Http("dev/dev_sync_lic.aspx")   ' the site reads its configuration once; this page reads it again
            ' This PUT to /p2p gives the service the key row's GUID as customer, invoice and
            ' article, so the registration below finds P2P bought.
            Dim put = CType(WebRequest.Create(String.Format("http://127.0.0.1:{0}/p2p?customer={1}&invoice={1}&article={1}", If(Environment.GetEnvironmentVariable("OBNOREL_PORT"), "8192"), shop)), HttpWebRequest)
            put.Method = "PUT"
            put.ContentLength = 0
            put.GetResponse().Close()

            ' The customer number "7107-C100" still matches the key's C100, and C100 is what
            ' appears in the answer. The key is sent in its formatted form.
            Dim a As Answer = CallHandler("license_register_phone", scheme, "PC2-A", New With {.CustomerNumber = "7107-C100", .LicenseKey = AutoprovLibs.v1.JugglerLicenser.Formating.FormatCode(key)})

            Assert.True(a.ResponseStatus > 9000, a.ResponseStatusString)
            Assert.Equal(0, PhoneStatus(key, "PC2-A"))
            Assert.Contains("\License\ActivationID=" & key, Apr(a))
            Assert.Contains("\License\CustomerNumber=C100", Apr(a))
            Assert.Contains("\P2PEncryption\Enabled=1", Apr(a))
        Finally
            ' The Settings row is removed even when an assertion fails.
            RunSql("DELETE FROM Settings WHERE GUID=@p0", config)
        End Try
    End Sub

    <Fact>
    Public Sub RegisterPhone_RefusesAWrongKeyACustomerMismatchAndAFullKey()
        Dim scheme As String = NewScheme()
        Dim key As String = AddKey(scheme, "C200", "PC3-A")
        ' Every call registers PC3-B on a key whose only seat is already held by PC3-A.
        Dim register = Function(customer As String, licenseKey As String) CallHandler("license_register_phone", scheme, "PC3-B", New With {.CustomerNumber = customer, .LicenseKey = licenseKey})

        ' Changing the first four characters makes the key unknown.
        Dim a As Answer = register("C200", "0000" & key.Substring(4))
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.LicenseKey__Invalid, a.ResponseStatus)
        Assert.Equal("License invalid", a.Error)
        ' An empty customer number does not match the key's C200.
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.CustomerNumber__KeyMissmatch, register("", key).ResponseStatus)
        a = register("C200", key)
        ' With matching data, the full key is refused: no licence text is returned and no phone
        ' row is written.
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.pa_Max_number_of_licenses_reached, a.ResponseStatus)
        Assert.Null(a.LicenseKey)
        Assert.Null(PhoneStatus(key, "PC3-B"))
    End Sub

    <Fact>
    Public Sub UnregisterPhone_FreesTheSeatAndReturnsADemoApr()
        Dim scheme As String = NewScheme()
        Dim key As String = AddKey(scheme, "C300", "PC4-A")
        Dim a As Answer = CallHandler("license_unregister_phone", scheme, "PC4-A", New With {.CustomerNumber = "C300", .LicenseKey = key})

        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.deregistered_OK, a.ResponseStatus)
        ' Unregistering leaves the phone row in place with status 1.
        Assert.Equal(1, PhoneStatus(key, "PC4-A"))
        Assert.Contains("\System\IsDemoVersion=1", Apr(a))
        Assert.Contains("<Command Value=""ImportLicense"" SkipResetSettings=""1"" />", Command(a))
    End Sub

    <Fact>
    Public Sub GenerateDemoAndResetLite_ReturnDemoAprs()
        Dim scheme As String = NewScheme()
        ' Only a placeholder field is posted, and the answer is a demo licence.
        Dim a As Answer = CallHandler("license_generate_demo", scheme, "PC5-A", New With {.temp = ""})
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.UnregisterPhone__Success_LicensePhone_Demo, a.ResponseStatus)
        Assert.Contains("\System\IsDemoVersion=1", Apr(a))

        a = CallHandler("license_reset_lite", scheme, "PC5-A")
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.StatusOK_SecRes, a.ResponseStatus)
        Assert.Contains("\System\IsDemoVersion=1", Apr(a))
        ' Resetting lite sends ValidateKey, where trial and registration send ImportLicense.
        Assert.Contains("<Command Value=""ValidateKey"" SkipResetSettings=""1"" />", Command(a))
    End Sub

    <Fact>
    Public Sub RegisterDalmetro_CreatesTheKeyOnceAndReusesIt()
        Dim scheme As String = NewScheme()
        Dim a As Answer = CallHandler("license_register_dalmetro", scheme, "MOB1-A")
        Assert.True(a.ResponseStatus > 9000, a.ResponseStatusString)
        ' The created key is not a test key, and its customer number starts with the prefix in the
        ' pattern.
        Dim key As String = RunSql("SELECT LicenseKey FROM ninja_keys_license_codes WHERE SchemeGUID=@p0 AND IsTestKey=0 AND CustomerNumber LIKE '4160261\_%'", scheme)
        Assert.Equal(0, PhoneStatus(key, "MOB1-A"))
        Assert.Contains("\License\ActivationID=" & key, Apr(a))
        Assert.Contains("\License\CreatedAt=2099-12-31T23-59-59", Apr(a))
        Assert.Contains("<Command Value=""ValidateKey"" SkipResetSettings=""1"" />", Command(a))

        a = CallHandler("license_register_dalmetro", scheme, "MOB1-A")
        Assert.True(a.ResponseStatus > 9000, a.ResponseStatusString)
        Assert.Contains("\License\ActivationID=" & key, Apr(a))
        ' The repeated call returns the same key, and the scheme still has only one key.
        Assert.Equal(1L, RunSql("SELECT COUNT(*) FROM ninja_keys_license_codes WHERE SchemeGUID=@p0", scheme))
    End Sub

    <Fact>
    Public Sub DalmetroGetStatus_AnswersTheKeysStateForThePhone()
        Dim scheme As String = NewScheme()
        Dim key As String = AddKey(scheme, "C400", "MOB2-A")
        ' aid is the key encrypted with the session id, as the licence pages send it.
        Dim status = Function(licenseKey As String, licid As String) CallHandler("license_dalmetro_get_status", scheme, licid,
                                                                                  query:="&aid=" & HttpUtility.UrlEncode(HelpersNinjaTools.EncryptString(licenseKey, Session))).ResponseStatus

        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.GetDALMETROLicense__Success_LicensePhone_Key, status(key, "MOB2-A"))
        ' A phone that has no row on the key is reported as unknown.
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.LICID__UnknowPhoneLICID, status(key, "MOB2-B"))
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.LicenseKey__Invalid, status("0000" & key.Substring(4), "MOB2-A"))
        ' An aid not encrypted with the session id counts as no key.
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.LicenseKey__Invalid, CallHandler("license_dalmetro_get_status", scheme, "MOB2-A", query:="&aid=PLAIN").ResponseStatus)
        ' Once the key is deactivated, the phone's status is reported as inactive.
        RunSql("UPDATE ninja_keys_license_codes SET IsActive=0 WHERE LicenseKey=@p0", key)
        Assert.Equal(HelpersAutoprov.Enums.ResponseStatus.LicenseKey__Inactive, status(key, "MOB2-A"))
    End Sub

    ''' <summary>In the XML licence mode the handlers' actions are reported as the registration or unregistration they are.</summary>
    <Fact>
    Public Sub XmlLicense_ReportsTheActionDone()
        ' With XMLLicense=1, LicenseKey carries XML encrypted with the internal AES key instead of
        ' base64 licence lines.
        Dim scheme As String = NewScheme(params:="\CompilerValue\License\ResponseMethod\XMLLicense=1")
        Dim xml = Function(a As Answer) AutoprovLibs.v2017.Cloud.AESCrypto.Decryption.String2String(a.LicenseKey, AutoprovLibs.v2017.Cloud.AES_Encryption_SDK_INTERN_KEY)

        Dim trial As String = xml(CallHandler("license_activate_new_trial", scheme, "QT1-A"))
        Assert.Contains("<IsTrial>true</IsTrial>", trial)
        Assert.Contains("<ActionRegistrationSuccess>true</ActionRegistrationSuccess>", trial)

        ' The trial created above is the only key on this scheme.
        Dim key As String = RunSql("SELECT LicenseKey FROM ninja_keys_license_codes WHERE SchemeGUID=@p0", scheme)
        Dim unregistered As String = xml(CallHandler("license_unregister_phone", scheme, "QT1-A", New With {.CustomerNumber = "", .LicenseKey = key}))
        Assert.Contains("<ActionUnregistrationSuccess>true</ActionUnregistrationSuccess>", unregistered)
        ' Unregistering with an empty customer number still frees the trial's seat, leaving status
        ' 1.
        Assert.Equal(1, PhoneStatus(key, "QT1-A"))
    End Sub
End Class
