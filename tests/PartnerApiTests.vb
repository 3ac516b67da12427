Imports System.IO
Imports System.Text
Imports System.Web
Imports System.Xml
Imports AutoprovLibs
Imports Xunit

''' <summary>Part 011's partner API: the requests of services.aspx and licenseRequest.aspx.</summary>
<Collection("site")>
Public Class PartnerApiTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Run sets HttpContext.Current, so it is cleared after each test.
        HttpContext.Current = Nothing
    End Sub

    ''' <summary>A scheme whose API may be used from the addresses ips (";"-separated), of brand 5.</summary>
    Private Shared Function NewScheme(ips As String) As String
        Dim scheme As String = TestSite.NewGuid()
        TestSite.RunSql("INSERT INTO ninja_schemes (GUID) VALUES (@p0)", scheme)
        ' The parameters of type 4 are line-feed-separated Name=Value lines that give the scheme
        ' brand 5 and a partner id.
        TestSite.RunSql("INSERT INTO NinjaParams (GUID, SchemeGUID, paramsType, params) VALUES (@p0, @p1, 4, @p2)", TestSite.NewGuid(), scheme, "\Brand\BrandID=5" & vbLf & "\Brand\PartnerID=77")
        ' The API answers only requests from an address in this ";"-separated list. The tests put
        ' the loopback address in it, since their requests come from this machine.
        TestSite.RunSql("INSERT INTO ninja_keys_license_API_IP_restrictions (GUID, SchemeGUID, IPs) VALUES (@p0, @p1, @p2)", TestSite.NewGuid(), scheme, ips)
        Return scheme
    End Function

    ''' <summary>A key of three seats on the scheme with these phones registered.</summary>
    Private Shared Function NewKey(scheme As String, ParamArray phones As String()) As String
        Dim key As String = Guid.NewGuid().ToString("N").Substring(0, 20).ToUpper()
        TestSite.RunSql("INSERT INTO ninja_keys_license_codes (GUID, SchemeGUID, LicenseKey, LicenseCounter, CustomerNumber) VALUES (@p0, @p1, @p2, 3, 'C1')", TestSite.NewGuid(), scheme, key)
        For Each phone In phones
            ' PhoneStatus is not given, and the tests read 0 (registered) for these rows.
            TestSite.RunSql("INSERT INTO ninja_keys_license_codes_phoneids (GUID, LicenseKey, PhoneId, LocalIP) VALUES (@p0, @p1, @p2, '10.0.0.1')", TestSite.NewGuid(), key, phone)
        Next
        Return key
    End Function

    Private Shared Function Xml(body As String) As XmlDocument
        Dim doc As New XmlDocument
        ' LoadXml throws on an answer that is not well-formed XML, so such an answer fails the
        ' test here.
        doc.LoadXml(body)
        Return doc
    End Function

    Private Shared Function Service(query As String, Optional body As Byte() = Nothing) As XmlDocument
        ' The optional body is passed on to TestSite.Http with the query.
        Return Xml(TestSite.Http("services.aspx?" & query, body).Body)
    End Function

    Private Shared Function PhoneStatus(key As String, phone As String) As Integer
        Return CInt(TestSite.RunSql("SELECT PhoneStatus FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0 AND PhoneId=@p1", key, phone))
    End Function

    <Fact>
    Public Sub ActivatePreparing_RegistersThePhone()
        ' The loopback address is the second entry, so the list must be split at ";" for this
        ' request to pass.
        Dim key As String = NewKey(NewScheme("10.9.9.9;127.0.0.1"), "PC1-A")
        Dim answer = Service("activate_preparing_license&aid=" & key & "&licid=PC2-B&sessionid=s1&LocalIP=10.0.0.2&LocalPCUsername=carl")
        ' RegisteredItems is 2: the phone PC1-A that was already registered plus the newly
        ' activated PC2-B.
        Assert.Equal("Registered|2|True", answer.SelectSingleNode("//LicenseStatusStr").InnerText & "|" & answer.SelectSingleNode("//RegisteredItems").InnerText & "|" & answer.SelectSingleNode("//Registered").InnerText)
        Assert.NotEmpty(answer.SelectSingleNode("/NinjaAutoprov/Data").InnerText)
        Assert.Equal(0, PhoneStatus(key, "PC2-B"))
    End Sub

    <Fact>
    Public Sub DeactivateAndActivate_SetTheKeysState()
        Dim key As String = NewKey(NewScheme("127.0.0.1"))
        Assert.Equal("True", Service("deactivate_license&aid=" & key).SelectSingleNode("//DeactivateLicense").InnerText)
        Assert.False(CBool(TestSite.RunSql("SELECT IsActive FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key)))
        ' The flag of the activation answer sits in an ActivateLicense element nested inside
        ' another ActivateLicense element.
        Assert.Equal("True", Service("activate_license&aid=" & key).SelectSingleNode("//ActivateLicense/ActivateLicense").InnerText)
        Assert.True(CBool(TestSite.RunSql("SELECT IsActive FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key)))
    End Sub

    <Fact>
    Public Sub PhoneListAndKeyList_ListTheSchemesKeys()
        Dim scheme As String = NewScheme("127.0.0.1")
        Dim key As String = NewKey(scheme, "PC1-A", "PC2-B")
        Dim phones = Service("license_phone_id_list&aid=" & key).SelectNodes("//LicensePhone/@PhoneID")
        ' The ids are sorted before comparing, so the order of the answer's rows does not matter.
        Assert.Equal({"PC1-A", "PC2-B"}, phones.Cast(Of XmlNode).Select(Function(n) n.Value).OrderBy(Function(v) v))
        Dim keys = Service("license_key_list&sid=" & scheme).SelectNodes("//LicenseKeys/LicenseKey/@LicenseKey")
        ' The listed key is masked: the six characters from index 11 become X. For example,
        ' "0123456789ABCDEFGHIJ" is listed as "0123456789AXXXXXXHIJ".
        Assert.Equal(key.Remove(11, 6).Insert(11, "XXXXXX"), keys.Cast(Of XmlNode).Single().Value)
    End Sub

    <Fact>
    Public Sub Unregister_OnePhoneByKeyAndIdOrByEncryptedString_ThenAll()
        Dim key As String = NewKey(NewScheme("127.0.0.1"), "PC1-A", "PC2-B", "PC3-C")
        Assert.Equal("True", Service("unregister_phone_id&aid=" & key & "&licid=PC1-A").SelectSingleNode("//UnregisterPhone").InnerText)
        ' The same request as an encrypted ";"-separated string under session "s2", which is sent
        ' along as sessionid.
        Dim str As String = HelpersAutoprov.HelpersNinjaTools.EncryptString("aid=" & key & ";licid=PC2-B;lcid=1033", "s2")
        Assert.Equal("True", Service("unregister_phone_id&sessionid=s2&str=" & HttpUtility.UrlEncode(str)).SelectSingleNode("//UnregisterPhone").InnerText)
        ' Each request unregistered only its own phone (status 1); PC3-C is still registered (0).
        Assert.Equal({1, 1, 0}, {PhoneStatus(key, "PC1-A"), PhoneStatus(key, "PC2-B"), PhoneStatus(key, "PC3-C")})
        ' unregister_license unregisters the phones that are still registered, here PC3-C.
        Assert.Equal("True", Service("unregister_license&aid=" & key).SelectSingleNode("//UnregisterPhones").InnerText)
        Assert.Equal(1, PhoneStatus(key, "PC3-C"))
    End Sub

    <Fact>
    Public Sub Api_FromAnAddressNotAllowed_Answers505()
        ' Only another address is allowed, so this machine's request is refused.
        Dim key As String = NewKey(NewScheme("10.9.9.9"), "PC1-A")
        Dim answer = Service("unregister_license&aid=" & key)
        Assert.Equal("unregister_license|505", answer.SelectSingleNode("//RequestType").InnerText & "|" & answer.SelectSingleNode("//ErrorCode").InnerText)
        Assert.Equal(0, PhoneStatus(key, "PC1-A"))
    End Sub

    <Fact>
    Public Sub LicenseRequest_Unlicensed_AnswersServiceDisabled()
        ' The site as started has no server licence in Application, and the page answers with
        ' error code 100.
        Dim answer = Xml(TestSite.Http("licenseRequest.aspx?request_new_key&sid=" & NewScheme("127.0.0.1")).Body)
        Assert.Equal("100", answer.SelectSingleNode("//Errors/ErrorCode").InnerText)
    End Sub

    ''' <summary>
    ''' Behind the licence check, with a licence built in memory whose licence requests go to this site's
    ''' services.aspx?request_license: a key is created, updated, terminated, its termination cancelled, and deleted.
    ''' </summary>
    <Fact>
    Public Sub LicenseRequest_Licensed_CreatesUpdatesTerminatesCancelsAndDeletesAKey()
        Dim customer As String = TestSite.NewGuid()
        TestSite.RunSql("INSERT INTO NinjaLicenses_Requ_Customer (GUID) VALUES (@p0)", customer)
        Dim lic As New ServerLicense.Lic With {.Err = ServerLicense.Enums.LicError.Success, .customerGUID = customer}
        ' RequestURL points back at this site's services.aspx, so the requests the page passes on
        ' are handled by the same test site.
        lic.Licensing = New ServerLicense.LicLicensing With {.Enabled = True, .RequestURL = TestSite.BaseUrl & "services.aspx?request_license"}
        Dim scheme As String = NewScheme("127.0.0.1")
        ' Some fields travel as Base64 of their UTF-8 bytes, then URL-encoded. The non-ASCII last
        ' name must come back unchanged.
        Dim b64 = Function(s As String) HttpUtility.UrlEncode(Convert.ToBase64String(Encoding.UTF8.GetBytes(s)))
        Dim query = "&sid=" & scheme & "&aid="

        Dim created = RequestPage.Run(lic, "request_new_key&sid=" & scheme & "&cunr=" & b64("C-7") & "&invnr=" & b64("I-7") & "&qty=2&lastname=" & b64("Müller"))
        Dim key As String = created.SelectSingleNode("//LicenseKey").InnerText
        Assert.Equal("True|I-7|Müller", created.SelectSingleNode("//TaskDone").InnerText & "|" & created.SelectSingleNode("//InvoiceNumber").InnerText & "|" & created.SelectSingleNode("//Lastname").InnerText)
        Assert.Equal("2|" & scheme, TestSite.RunSql("SELECT CONCAT(LicenseCounter, '|', SchemeGUID) FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key))
        ' Sending the same customer and invoice numbers a second time is refused with error code
        ' 601.
        Assert.Equal("601", RequestPage.Run(lic, "request_new_key&sid=" & scheme & "&cunr=" & b64("C-7") & "&invnr=" & b64("I-7") & "&qty=2").SelectSingleNode("//ErrorCode").InnerText)

        Assert.Equal("True", RequestPage.Run(lic, "update_key" & query & key & "&qty=5").SelectSingleNode("//TaskDone").InnerText)
        Assert.Equal(5, CInt(TestSite.RunSql("SELECT LicenseCounter FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key)))

        ' A termination date in the past is refused with code 705.
        Assert.Equal("705", RequestPage.Run(lic, "termination_key" & query & key & "&dateoftermination=2001-01-31").SelectSingleNode("//ErrorCode").InnerText)
        Dim ending As Date = Today.AddMonths(2)
        ' Today has no time of day, so the echoed date ends in 00-00-00, with hyphens in the time
        ' part as well. The XPath union returns the nodes in document order, so TaskDone must come
        ' before DateOfTermination.
        Assert.Equal("True|" & ending.ToString("yyyy-MM-ddTHH-mm-ss"), String.Join("|", RequestPage.Run(lic, "termination_key" & query & key & "&dateoftermination=" & ending.ToString("yyyy-MM-dd")).SelectNodes("//TaskDone|//DateOfTermination").Cast(Of XmlNode).Select(Function(n) n.InnerText)))
        Assert.Equal(ending, CDate(TestSite.RunSql("SELECT DateOfTermination FROM ninja_keys_request_license_terminations WHERE LicenseKey=@p0", key)))
        Assert.Equal("True", RequestPage.Run(lic, "cancel_termination_key" & query & key).SelectSingleNode("//TaskDone").InnerText)
        ' Cancelling removes the termination row, and RunSql then returns Nothing.
        Assert.Null(TestSite.RunSql("SELECT GUID FROM ninja_keys_request_license_terminations WHERE LicenseKey=@p0", key))

        Assert.Equal("True", RequestPage.Run(lic, "delete_key" & query & key).SelectSingleNode("//TaskDone").InnerText)
        ' Deleting only sets the Deleted flag; the row stays, and a later update of the key is
        ' refused with code 251.
        Assert.True(CBool(TestSite.RunSql("SELECT Deleted FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key)))
        Assert.Equal("251", RequestPage.Run(lic, "update_key" & query & key & "&qty=1").SelectSingleNode("//ErrorCode").InnerText)
    End Sub

    ''' <summary>Page_Init of the page on a request of its own from 127.0.0.1, with the licence in Application("AppVarName_License").</summary>
    Private Class RequestPage
        Inherits licenseRequest

        Public Shared Function Run(lic As ServerLicense.Lic, query As String) As XmlDocument
            Dim output As New StringWriter
            ' A worker request with the application root "/" at the build directory. Its response
            ' is written to output.
            Dim context As New HttpContext(New Hosting.SimpleWorkerRequest("/", AppDomain.CurrentDomain.BaseDirectory, "licenseRequest.aspx", query, output))
            context.Application("AppVarName_License") = lic
            ' The page is constructed while no context is current, and only then is the request
            ' made current.
            HttpContext.Current = Nothing
            Dim page As New RequestPage
            HttpContext.Current = context
            ' What ProcessRequest does first under Mono (the rest of it needs a hosted site): the page takes the context's request.
            GetType(UI.Page).GetMethod("SetContext", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(page, {context})
            ' Only Page_Init runs, with the page itself as sender; its answer goes into the
            ' response.
            page.Page_Init(page, EventArgs.Empty)
            ' Flushing moves the buffered answer into output before it is parsed.
            context.Response.Flush()
            Return Xml(output.ToString())
        End Function
    End Class

    ''' <summary>
    ''' Sync is a feature of the server licence: the site as started (unlicensed, salt key "") answers a peer's
    ''' requests with no rows and removes nothing; behind a licence built in memory with sync on they are answered.
    ''' </summary>
    <Fact>
    Public Sub SyncAndLicenseRemoval_OfAPeer_OnlyWithSyncLicensed()
        Dim key As String = NewKey(NewScheme("127.0.0.1"), "PC1-A")
        ' Encrypts a query string under the given salt and sends its UTF-8 bytes as the request
        ' body.
        Dim pack = Function(query As String, salt As String) Encoding.UTF8.GetBytes(HelpersAutoprov.HelpersNinjaTools.EncryptString(query, salt))
        ' UploadData posts the bytes and returns the body of the answer.
        Dim answer As Byte() = New Net.WebClient().UploadData(TestSite.BaseUrl & "services.aspx?sync_phone_licenses", pack("RequestType=2&LicenseKey=" & key, ""))
        Assert.Empty(HelpersObnorelPublic.Data.DeserializeObject(Of v2.Structures.Sync.SyncResponse)(answer, True, "").LicenseCodes)
        Assert.Equal(200, TestSite.Http("services.aspx?license_removal", pack("LicenseKey=" & key, "")).Status)
        ' The removal answered 200, yet the key row is still there. COUNT(*) comes back as a Long,
        ' hence 1L.
        Assert.Equal(1L, TestSite.RunSql("SELECT COUNT(*) FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key))

        ' The licence has sync enabled and a salt key that the packed bodies below are encrypted
        ' with.
        Dim lic As New ServerLicense.Lic With {.Err = ServerLicense.Enums.LicError.Success, .saltKey = "peer-salt", .enableSync = True}
        Dim syncBody As Byte() = pack("RequestType=2&LicenseKey=" & key, "peer-salt"), removalBody As Byte() = pack("LicenseKey=" & key, "peer-salt")
        ' The receivers are called directly with the licence, a stream over the body and its
        ' length.
        Dim sync = HelpersAutoprov.dbSync.PhoneLicensing.ReceiveSyncRequest(lic, New MemoryStream(syncBody), syncBody.Length)
        Assert.Equal(key & "|PC1-A", sync.LicenseCodes.Single().LicenseKey & "|" & sync.LicenseCodesPhoneIDs.Single().PhoneId)
        Assert.True(HelpersAutoprov.dbSync.PhoneLicensing.ReceiveLicenseRemovalFromPrimary(lic, New MemoryStream(removalBody), removalBody.Length))
        Assert.Equal(0L, TestSite.RunSql("SELECT COUNT(*) FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0", key))
        ' The removal deleted the key's phone rows and the key row itself.
        Assert.Equal(0L, TestSite.RunSql("SELECT COUNT(*) FROM ninja_keys_license_codes WHERE LicenseKey=@p0", key))
    End Sub

    ''' <summary>A licence request packed with another key than the session's has no Data table: nothing is done.</summary>
    <Fact>
    Public Sub RequestLicense_PackedWithAnotherKey_DoesNothing()
        Dim ds As New System.Data.DataSet
        ds.Tables.Add("Data").Columns.Add("RequestType", GetType(Integer))
        ds.Tables("Data").Rows.Add(CInt(HelpersAutoprov.Enums.ServiceRequestType.request_new_key))
        ' The request dataset is encrypted under a key other than the one the session uses.
        Dim answer As Byte() = New Net.WebClient().UploadData(TestSite.BaseUrl & "services.aspx?request_license&sessionid=s1", HelpersObnorelPublic.Data.SerializeDataset(ds, True, "other-key"))
        ' The answer is read under the session id s1 followed by a fixed suffix.
        Dim response = HelpersObnorelPublic.Data.DeserializeObject(Of AutoprovSharedLibs.Licenser.RequestLicense)(answer, True, "s1LICENSING_SESSION_KEY_PLACEHOLDER")
        Assert.False(response.TaskDone)
        Assert.Null(response.LicenseKey)
    End Sub

    <Fact>
    Public Sub GetLog_MailsTheEntriesOfTheKind_NewestFirst()
        ' The directory three levels above the build output where the site writes its mails as
        ' .eml files.
        Dim mails As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.run/mail"))
        ' One second earlier, so that a mail written in the same second as this line still counts.
        ' Single then requires exactly one new mail.
        Dim before As Date = Now.AddSeconds(-1)
        Dim first As String = "FIRST-" & TestSite.NewGuid(), second As String = "SECOND-" & TestSite.NewGuid()
        ' Two polls with unique markers, sent one after the other.
        TestSite.Http("poll.aspx?lic=" & first)
        TestSite.Http("poll.aspx?lic=" & second)
        Assert.Equal(200, TestSite.Http("services.aspx?get_log&log_type=poll").Status)
        Dim mail As String = File.ReadAllText(New DirectoryInfo(mails).GetFiles("*.eml").Where(Function(f) f.LastWriteTime >= before).Single().FullName)
        ' The subject names log type 2, poll.
        Assert.Contains("Subject: weltavo.com logging, log_type 2 (poll)", mail)
        ' Singleline lets "." match across lines, and the lazy ".*?" keeps each match inside one
        ' pre block.
        Dim entries = Text.RegularExpressions.Regex.Matches(mail, "<pre[^>]*>(.*?)</pre>", Text.RegularExpressions.RegexOptions.Singleline).Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToList()
        Assert.Equal(0, entries.FindIndex(Function(e) e.Contains(second)))
        ' The later poll is the first entry and the earlier one the second, so the newest entry
        ' comes first.
        Assert.Equal(1, entries.FindIndex(Function(e) e.Contains(first)))
    End Sub

    <Fact>
    Public Sub ImportCrmAccounts_StoresThePostedAgents()
        Dim scheme As String = TestSite.NewGuid(), agent1 As String = TestSite.NewGuid(), agent2 As String = TestSite.NewGuid()
        ' The first agent gives its fields as attributes and the second as child elements. The
        ' second's password is in a CDATA section containing "<", so the importer must read both
        ' forms.
        Dim posted As String = "<?xml version=""1.0""?><Provisioning><Tasks><Task Type=""3011""><Agents>" &
            "<Agent SchemeGUID=""" & scheme & """ Active=""1"" CRMAgentGUID=""" & agent1 & """ FirstName=""Ann"" LastName=""Lee"" PCProvisioningCriteria=""2"" PCProvisioningAuth=""PC-0001"" IntUsername=""usr_1"" IntPassword=""pw1"" CostUnit=""cent"">" &
            "<SipAccounts><SipAccount Index=""0"" DisplayName=""d1"" Username=""u1"" AuthUsername=""a1"" Password=""p1"" /></SipAccounts></Agent>" &
            "<Agent><SchemeGUID>" & scheme & "</SchemeGUID><Active>1</Active><CRMAgentGUID>" & agent2 & "</CRMAgentGUID><IntUsername>usr_2</IntUsername><IntPassword><![CDATA[p<w]]></IntPassword>" &
            "<SipAccounts><SipAccount><Index>1</Index><Username>u2</Username></SipAccount></SipAccounts></Agent>" &
            "</Agents></Task></Tasks></Provisioning>"
        Dim answer = Service("import_crm_accounts", Encoding.UTF8.GetBytes(posted))
        Assert.Equal("XmlAccountsImporter_Response", answer.DocumentElement.Name)
        Assert.Empty(answer.SelectNodes("//ExceptionMessage").Cast(Of XmlNode))
        ' Description joins the first and last names with a space. The five columns give six parts
        ' because PcInfo holds the provisioning criteria and auth joined by "|".
        Assert.Equal("usr_1|pw1|Ann Lee|2|PC-0001|1", TestSite.RunSql("SELECT CONCAT_WS('|', IntUsername, IntPassword, Description, PcInfo, active) FROM NinjaAccounts WHERE GUID=@p0 AND SchemeGUID=@p1", agent1, scheme))
        ' The CDATA password is stored as its plain text.
        Assert.Equal("usr_2|p<w", TestSite.RunSql("SELECT CONCAT_WS('|', IntUsername, IntPassword) FROM NinjaAccounts WHERE GUID=@p0", agent2))
        Assert.Equal("0|u1|a1|p1", TestSite.RunSql("SELECT CONCAT_WS('|', CredentialsIndex, Username, AuthUsername, Password) FROM NinjaAccountCredentials WHERE AccountGUID=@p0", agent1))
        ' Each credential row keeps the Index given for it in the posted XML.
        Assert.Equal("1|u2", TestSite.RunSql("SELECT CONCAT_WS('|', CredentialsIndex, Username) FROM NinjaAccountCredentials WHERE AccountGUID=@p0", agent2))
    End Sub

End Class
