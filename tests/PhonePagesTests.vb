Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Web
Imports AutoprovLibs
Imports HelpersAutoprov.HelpersNinjaTools
Imports Xunit

''' <summary>Part 011's phone-facing pages: xwcg.aspx, login, contacts, bandWidth, form, GlobalExceptionHandler.</summary>
<Collection("site")>
Public Class PhonePagesTests

    ''' <summary>
    ''' Key that Enc encrypts every query value with. It equals the saltKey of the licence that Xwcg
    ''' installs, so the page can decrypt those values; the "other-salt" case depends on the two
    ''' keys differing.
    ''' </summary>
    Private Const Salt As String = "phone-salt"

    ''' <summary>A scheme whose ACS server is the stand-in, with params, a group and an account with its first SIP credentials.</summary>
    Private Shared Sub NewSchemeAndAccount(scheme As String, account As String, params As String)
        ' Kept in a variable because both the group row and the account's GroupGUID column need
        ' the same value.
        Dim group As String = NewGuid()
        ' ACSServer is built from ACS_PORT, the same port that the licensed test PUTs ACS user
        ' data to. The scheme's ACS lookups therefore reach the server holding that data.
        RunSql("INSERT INTO ninja_schemes (GUID, Description, ACSActive, ACSServer) VALUES (@p0, 'phone', 1, @p1)",
               scheme, $"http://127.0.0.1:{Environment.GetEnvironmentVariable("ACS_PORT")}/")
        ' The params text is stored exactly as given, as one paramsType 0 row per scheme. Callers
        ' separate its lines with vbLf.
        RunSql("INSERT INTO NinjaParams (GUID, SchemeGUID, paramsType, params) VALUES (@p0, @p1, 0, @p2)", NewGuid(), scheme, params)
        RunSql("INSERT INTO NinjaGroups (GUID, SchemeGUID) VALUES (@p0, @p1)", group, scheme)
        ' @p3 fills both IntUsername and Username, so login and xwcg both address the account as
        ' "u" plus its GUID. 'pw-int' is the login password the tests use.
        RunSql("INSERT INTO NinjaAccounts (GUID, SchemeGUID, GroupGUID, IntUsername, IntPassword, Username, DisplayName, AuthUsername, Password) " &
               "VALUES (@p0, @p1, @p2, @p3, 'pw-int', @p3, 'Anna', 'auth-anna', 'pw-sip')", account, scheme, group, "u" & account)
        ' This is the row at CredentialsIndex 0. The licensed xwcg test expects its "sip-"
        ' Username in Account_0, not the Username of the NinjaAccounts row.
        RunSql("INSERT INTO NinjaAccountCredentials (GUID, AccountGUID, CredentialsIndex, DisplayName, Username, AuthUsername, Password) " &
               "VALUES (@p0, @p1, 0, 'Anna', @p2, 'auth-anna', 'pw-sip')", NewGuid(), account, "sip-" & account)
    End Sub

    ''' <summary>A GET and then a post of the page's form with these fields, as a browser sends it.</summary>
    Private Shared Function PostForm(page As String, fields As NameValueCollection) As String
        ' The GET renders the form so that its hidden WebForms state fields can be echoed back in
        ' the postback.
        Dim form As String = Http(page).Body
        For Each hidden In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' The capture is the value attribute that follows the id, HtmlDecoded so the raw value
            ' is posted. If a field is absent, an empty value is sent. The caller's collection is
            ' changed in place.
            fields(hidden) = HttpUtility.HtmlDecode(Regex.Match(form, $"id=""{hidden}"" value=""([^""]*)""").Groups(1).Value)
        Next
        Using client As New WebClient
            ' UploadValues sends a url-encoded POST, and the answer bytes are read as UTF-8.
            Return Encoding.UTF8.GetString(client.UploadValues(BaseUrl & page, fields))
        End Using
    End Function

    Private Shared Function Enc(value As String) As String
        ' The result is URL-encoded so the cipher text survives in a query string, whatever
        ' characters it holds.
        Return HttpUtility.UrlEncode(EncryptString(value, Salt))
    End Function

    ''' <summary>xwcg.aspx run here on the query, behind a server licence built in memory, in the site's folder as the site runs it.</summary>
    Private Shared Function Xwcg(query As String) As String
        ' Resolves the site's web folder from the test output folder as an absolute path, which
        ' the worker request and ".appPath" need.
        Dim web As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../web/"))
        ' Both values are saved here so the Finally block can restore them for the tests that run
        ' afterwards in this process.
        Dim cwd As String = Environment.CurrentDirectory, appPath As Object = AppDomain.CurrentDomain.GetData(".appPath")
        Dim output As New StringWriter
        AppDomain.CurrentDomain.SetData(".appPath", web)
        Environment.CurrentDirectory = web
        ' The request has virtual root "/", page xwcg.aspx and the given query, and its output
        ' goes to the StringWriter. It is held in Given so that XwcgPage.Context returns it.
        XwcgPage.Given = New HttpContext(New Hosting.SimpleWorkerRequest("/", web, "xwcg.aspx", query, output))
        ' Err Success takes the licensed path. saltKey lets the page decrypt the Enc values, while
        ' autoprovURL and serverGUID show up in the poll and bandwidth URLs the tests assert.
        XwcgPage.Given.Application("AppVarName_License") = New ServerLicense.Lic With {.Err = ServerLicense.Enums.LicError.Success, .saltKey = Salt,
            .autoprovURL = "http://autoprov.test/", .enableFallback = True, .serverGUID = "srv-1", .enableACS = True, .activatePollTimer = True, .pollTimer = 60}
        ' Cleared so the page is constructed with no current request; OnInit sets it.
        HttpContext.Current = Nothing
        Try
            ' Runs the whole page lifecycle synchronously. Flush moves any buffered response into
            ' the StringWriter before it is read.
            Call New XwcgPage().ProcessRequest(XwcgPage.Given)
            XwcgPage.Given.Response.Flush()
        Finally
            ' Every global change is undone even if the page throws, because all tests share one
            ' AppDomain; parallel runs are disabled.
            XwcgPage.Given.Application.Remove("AppVarName_License")
            HttpContext.Current = Nothing
            Environment.CurrentDirectory = cwd
            AppDomain.CurrentDomain.SetData(".appPath", appPath)
        End Try
        Return output.ToString()
    End Function

    ''' <summary>
    ''' The page on the request given, which becomes the current request at Init, once Page has read its
    ''' settings (they are read from web.config when there is a current request).
    ''' </summary>
    Private Class XwcgPage
        Inherits ASP.xwcg_aspx
        ''' <summary>
        ''' Shared state, so only one Xwcg call may run at a time.
        ''' </summary>
        Public Shared Given As HttpContext

        ''' <summary>
        ''' The page uses Given even while HttpContext.Current is Nothing.
        ''' </summary>
        Protected Overrides ReadOnly Property Context As HttpContext
            Get
                Return Given
            End Get
        End Property

        Protected Overrides Sub OnInit(e As EventArgs)
            ' Set before MyBase.OnInit so that Init handlers and all later stages see this request
            ' as current.
            HttpContext.Current = Context
            MyBase.OnInit(e)
        End Sub
    End Class

    <Fact>
    Public Sub Xwcg_Unlicensed_AnswersTheLicenceError()
        Dim scheme As String = NewGuid()
        NewSchemeAndAccount(scheme, NewGuid(), "\System\Language=de")
        ' Goes through the running site with id and lic unencrypted.
        Dim answer = Http($"xwcg.aspx?id={scheme}&lic=PC1-A")
        ' A licence failure still answers 200; the error appears only in the body.
        Assert.Equal(200, answer.Status)
        Assert.Contains("Licence is not available or not valid or expired!", answer.Body)
    End Sub

    <Fact>
    Public Sub Xwcg_Licensed_BuildsTheAprOfTheSchemeAndAccount()
        Dim scheme As String = NewGuid(), account As String = NewGuid()
        ' Account_0\Username is empty in params; the asserts show it filled from the credentials
        ' row.
        NewSchemeAndAccount(scheme, account, "\System\Language=de" & vbLf & "\Accounts\Account_0\Username=" & vbLf & "\SkipList=")
        Using acs As New WebClient
            ' Stores a password and a token for user "acs-"+account. The xwcg call sends the same
            ' credentials and expects the token in the apr.
            acs.UploadValues($"http://127.0.0.1:{Environment.GetEnvironmentVariable("ACS_PORT")}/users/acs-{account}", "PUT",
                             New NameValueCollection From {{"password", "acs-pw"}, {"\ProjectSpecial\Token", "tok-" & account}})
        End Using

        ' Every value is encrypted with Salt. The decrypted lic and lcid reappear in the poll URL.
        Dim apr As String = Xwcg($"id={Enc(scheme)}&lic={Enc("PC1-A")}&lcid={Enc("1031")}&intusername={Enc("u" & account)}&intpassword={Enc("pw-int")}" &
                                 $"&acsusername={Enc("acs-" & account)}&acspassword={Enc("acs-pw")}")

        Assert.Contains("\System\Language=de", apr)
        Assert.Contains($"\Accounts\Account_0\Username=sip-{account}", apr)
        Assert.Contains("\Accounts\Account_0\Password=pw-sip", apr)
        Assert.Contains($"\ProjectSpecial\Token=tok-{account}", apr)
        ' "---ActivationID---" is asserted as literal text.
        Assert.Contains($"http://autoprov.test/poll.aspx?lic=PC1-A&lcid=1031&sch={scheme}&acc={account}&aid=---ActivationID---&acs_username=", apr)
        Assert.Contains("\System\IsDemoVersion=0", apr)
        Assert.Contains("\Media\Wizard\BandWidthURL=http://autoprov.test/bandWidth.aspx?server_guid=srv-1", apr)
        ' The scheme is new per test, so exactly one poll row for it and PC1-A proves one poll was
        ' recorded.
        Assert.Equal(1L, CLng(RunSql("SELECT COUNT(*) FROM NinjaPolls WHERE SchemeGUID=@p0 AND LICID='PC1-A'", scheme)))
    End Sub

    <Fact>
    Public Sub Xwcg_Licensed_UnknownSchemeOrUndecryptableLicGetsADemoApr()
        ' A unique lic, so the NinjaLogs and NinjaPolls queries match only this test's rows.
        Dim phone As String = "PC9-" & NewGuid()
        ' Deleting first lets the fixed-GUID insert below run again on reruns; the Language=en
        ' asserted later comes from that row.
        RunSql("DELETE FROM NinjaParams WHERE GUID='0000000000000000000000000phone02'")
        RunSql("INSERT INTO NinjaParams (GUID, SchemeGUID, paramsType, params) VALUES ('0000000000000000000000000phone02', '', 2, @p0)", "\System\Language=en")

        ' A random id matches no scheme.
        Dim apr As String = Xwcg($"id={Enc(NewGuid())}&lic={Enc(phone)}")
        Assert.Contains("\System\Language=en", apr)
        Assert.Contains($"message.aspx?type={CInt(AutoprovConsts.MessageTypes.invalidParamId_Demo)}&lcid=1033", apr)
        Assert.Contains("\System\IsDemoVersion=1", apr)
        ' RunSql answers the first column of the first row, compared here as an integer error
        ' index.
        Assert.Equal(CInt(AutoprovConsts.ErrorTypes.invalidParamId), CInt(RunSql("SELECT errorIndex FROM NinjaLogs WHERE reqLIC=@p0", phone)))
        Assert.Equal(0L, CLng(RunSql("SELECT COUNT(*) FROM NinjaPolls WHERE LICID=@p0", phone)))

        ' No id is the id's error, not the lic's.
        apr = Xwcg($"lic={Enc(phone & "-noid")}")
        Assert.Contains($"message.aspx?type={CInt(AutoprovConsts.MessageTypes.invalidParamId_Demo)}&lcid=1033", apr)
        Assert.Equal(CInt(AutoprovConsts.ErrorTypes.invalidParamId), CInt(RunSql("SELECT errorIndex FROM NinjaLogs WHERE reqLIC=@p0", phone & "-noid")))

        ' A lic encrypted with another key counts as none.
        apr = Xwcg($"id={Enc(NewGuid())}&lic={HttpUtility.UrlEncode(EncryptString(phone, "other-salt"))}")
        ' A lic encrypted with another key gets the lic's demo message, not the id's.
        Assert.Contains($"message.aspx?type={CInt(AutoprovConsts.MessageTypes.invalidParamLic_Demo)}&lcid=1033", apr)
        Assert.Contains("\System\IsDemoVersion=1", apr)
    End Sub

    <Fact>
    Public Sub Login_OfAnAgentImportedFromTheCrm_GivesItsFirstSipCredentials()
        Dim agent As String = NewGuid()
        ' Sent as a raw octet-stream POST. Index 1 is listed before Index 0, so the expected
        ' "first" shows the credentials are chosen by index, not by order.
        Http("services.aspx?import_crm_accounts", Encoding.UTF8.GetBytes(
             $"<Provisioning><Tasks><Task><Agents><Agent SchemeGUID=""{NewGuid()}"" Active=""1"" CRMAgentGUID=""{agent}"" IntUsername=""i{agent}"" IntPassword=""pw-crm""><SipAccounts>" &
             "<SipAccount Index=""1"" Username=""second"" /><SipAccount Index=""0"" DisplayName=""Ben"" Username=""first"" AuthUsername=""auth-first"" Password=""pw-first"" />" &
             "</SipAccounts></Agent></Agents></Task></Tasks></Provisioning>"))
        Dim page As String = PostForm("login.aspx", New NameValueCollection From {{"tBox_LoginName", "i" & agent}, {"tBox_LoginPsw", "pw-crm"}, {"btn_Login", "Login"}})
        ' Reads the value attribute of <tag value="..."> and decrypts it; a missing tag gives an
        ' empty match.
        Dim value = Function(tag As String) DecryptString(Regex.Match(page, $"<{tag} value=""([^""]*)""").Groups(1).Value, "")
        Assert.Equal("first|pw-first|Ben|auth-first", String.Join("|", value("UserName"), value("Password"), value("DisplayName"), value("AuthUserName")))
    End Sub

    <Fact>
    Public Sub Login_RightAndWrongPassword()
        Dim account As String = NewGuid()
        NewSchemeAndAccount(NewGuid(), account, "")
        Dim login = Function(password As String) PostForm("login.aspx", New NameValueCollection From {
            {"tBox_LoginName", "u" & account}, {"tBox_LoginPsw", password}, {"btn_Login", "Login"}})

        Dim page As String = login("pw-int")
        Assert.Contains("Your login was successfull.", page)
        Assert.Equal("u" & account, DecryptString(Regex.Match(page, "<UserName value=""([^""]*)""").Groups(1).Value, ""))
        page = login("wrong")
        Assert.Contains("Login error!", page)
        ' The wrong password is not echoed back into the page.
        Assert.DoesNotContain("value=""wrong""", page)

        ' With encryption off, a stored value with quotes and markup still gives a well-formed block.
        RunSql("UPDATE NinjaAccounts SET DisplayName=@p1 WHERE GUID=@p0", account, "Anna ""A&B"" <i>")
        ' UseCryptedParams is a global setting, so it is restored in Finally; otherwise later
        ' tests would get plain values.
        RunSql("UPDATE NinjaConfig SET UseCryptedParams=0")
        Try
            page = login("pw-int")
        Finally
            RunSql("UPDATE NinjaConfig SET UseCryptedParams=1")
        End Try
        ' Singleline lets "." span newlines. XDocument.Parse throws unless the quotes, ampersand
        ' and markup of DisplayName were escaped.
        Dim block As String = Regex.Match(page, "<!-- REGISTER-WIZARD\s*(.*)REGISTER-WIZARD -->", RegexOptions.Singleline).Groups(1).Value
        Assert.Equal("Anna ""A&B"" <i>", XDocument.Parse(block).Root.Element("DisplayName").@value)
    End Sub

    <Fact>
    Public Sub Contacts_OfASchemeWithTwoGroups()
        Dim scheme As String = NewGuid(), sales As String = NewGuid(), support As String = NewGuid()
        ' Both groups share the scheme @p2.
        RunSql("INSERT INTO NinjaContactGroups (GUID, SchemeGUID, Name) VALUES (@p0, @p2, 'Sales'), (@p1, @p2, 'Support')", sales, support, scheme)
        ' Bound as @p0 guid, @p1 sales, @p2 guid, @p3 scheme, @p4 support: Ann goes in Sales and
        ' Bob in Support.
        RunSql("INSERT INTO NinjaContacts (GUID, SchemeGUID, GroupGUID, Name, Number) VALUES (@p0, @p3, @p1, 'Ann', '100'), (@p2, @p3, @p4, 'Bob', '200')",
               NewGuid(), sales, NewGuid(), scheme, support)

        ' The leading U+FEFF byte-order mark is trimmed so parsing starts at the XML itself.
        Dim groups = XDocument.Parse(Http("contacts.aspx?id=" & scheme).Body.TrimStart(ChrW(&HFEFF))).Root.Elements("Group").ToList()
        ' Sorted, because the page's group order is not asserted.
        Assert.Equal({"Sales", "Support"}, groups.Select(Function(g) g.@Name).OrderBy(Function(n) n))
        Assert.Equal("Ann", groups.Single(Function(g) g.@GUID = sales).Element("Contact").@Name)
        Assert.Equal("200", groups.Single(Function(g) g.@GUID = support).Element("Contact").@Number)
    End Sub

    <Fact>
    Public Sub BandWidth_PayloadSizeForTheNamedAgentAndForOthers()
        ' Counts the bytes downloaded for a given User-Agent and query.
        Dim size = Function(agent As String, query As String)
                       Using client As New WebClient
                           client.Headers(HttpRequestHeader.UserAgent) = agent
                           Return client.DownloadData(BaseUrl & "bandWidth.aspx" & query).Length
                       End Using
                   End Function
        ' A matching agent with no query gets 1048576 bytes (1024×1024). A length of 4096 is
        ' honoured when the agent query matches the User-Agent, and any other agent gets 1024.
        Assert.Equal(1048576, size("bandwidth-agent/2.0", ""))
        Assert.Equal(4096, size("myphone 1.0", "?agent=myphone&length=4096"))
        Assert.Equal(1024, size("Mozilla/5.0", ""))
    End Sub

    <Fact>
    Public Sub Form_ShowsTheStoredFormAndReturnsThePostedFields()
        Dim fields As String = "<input type=""text"" name=""first_name"" /><input type=""text"" name=""city"" />"
        ' The fixed GUID row is replaced so the GET shows exactly this content, verbatim.
        RunSql("DELETE FROM NinjaForms WHERE GUID='28682c80efd44308953fcfe80ce0e07d'")
        RunSql("INSERT INTO NinjaForms (GUID, content) VALUES ('28682c80efd44308953fcfe80ce0e07d', @p0)", fields)
        Assert.Contains(fields, Http("form.aspx").Body)

        ' btn_save triggers the save. The answer is XML of type "0" with one Item per posted
        ' field, in posted order, and "Köln" checks that UTF-8 round-trips.
        Dim form = XDocument.Parse(PostForm("form.aspx", New NameValueCollection From {{"first_name", "Ann"}, {"city", "Köln"}, {"btn_save", "Speichern"}}).TrimStart(ChrW(&HFEFF))).Root
        Assert.Equal("0", form.@type)
        Assert.Equal({"first_name=Ann", "city=Köln"}, form.Elements("Item").Select(Function(i) i.@name & "=" & i.@value))
    End Sub

    <Fact>
    Public Sub GlobalExceptionHandler_Renders()
        Dim answer = Http("GlobalExceptionHandler.aspx")
        Assert.Equal(200, answer.Status)
        ' The form posts back to the page itself.
        Assert.Contains("<form method=""post"" action=""GlobalExceptionHandler.aspx"" id=""form1"">", answer.Body)
    End Sub

End Class
