Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Web
Imports System.Web.UI
Imports Xunit

''' <summary>The licence pages: default (012), devMIA (003), dalmetro (006), calranex (010) and ~/license.aspx (011).</summary>
<Collection("site")>
Public Class LicencePagesTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test gets its own scheme row from the
    ''' constructor.
    ''' </summary>
    Private ReadOnly scheme As String = TestSite.NewGuid()
    ''' <summary>
    ''' The phone id has the "PC…-…" shape of the ids used elsewhere, with fresh parts so no other
    ''' test's rows match it.
    ''' </summary>
    Private ReadOnly phone As String = "PC" & TestSite.NewGuid().Substring(0, 8) & "-" & TestSite.NewGuid()

    Public Sub New()
        ' trialDays 14 is the number the trial-start page shows in "Try the app for 14 days."
        TestSite.RunSql("INSERT INTO ninja_schemes (GUID, Description, trialDays) VALUES (@p0, 'licence pages', 14)", scheme)
    End Sub

    ''' <summary>
    ''' Only the context is reset here. The inserted rows stay in the database, and the unique
    ''' scheme and phone values keep the tests from seeing each other's rows.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        HttpContext.Current = Nothing
    End Sub

    ''' <summary>A key of the scheme (a test key when validUntil is given) with this phone in the status (0 registered, 1 not).</summary>
    Private Function AddKey(customerNumber As String, phoneStatus As Integer, Optional validUntil As Date? = Nothing, Optional counter As Integer = 1) As String
        ' The key is the first 20 hex digits of a new GUID, in upper case.
        Dim key As String = TestSite.NewGuid().Substring(0, 20).ToUpper()
        ' IsTestKey is True exactly when validUntil is given. Without validUntil, a fixed past
        ' date is written to ValidUntil instead.
        TestSite.RunSql("INSERT INTO ninja_keys_license_codes (GUID, SchemeGUID, CustomerNumber, LicenseKey, LicenseCounter, IsTestKey, ValidUntil) " &
                        "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6)", TestSite.NewGuid(), scheme, customerNumber, key, counter,
                        validUntil.HasValue, If(validUntil, New Date(1899, 12, 31)))
        ' The phone row starts with fixed version, local address and user values. The devMIA test
        ' expects the request to overwrite them for one key only.
        TestSite.RunSql("INSERT INTO ninja_keys_license_codes_phoneids (GUID, LicenseKey, PhoneId, PhoneStatus, SoftwareVersion, LocalIP, WinUser) " &
                        "VALUES (@p0, @p1, @p2, @p3, '100', '10.0.0.1', 'old')", TestSite.NewGuid(), key, phone, phoneStatus)
        Return key
    End Function

    ''' <summary>
    ''' The extra text is appended unchanged, so it must begin with "&amp;".
    ''' </summary>
    Private Function Query(window As String, Optional extra As String = "") As String
        Return "id=" & scheme & "&sessionId=S1&licid=" & phone & "&bid=5&lcid=1033&parentWindow=" & window & extra
    End Function

    ''' <summary>A devMIA cloud request whose data (unsalted) carries these fields.</summary>
    Private Function MiaQuery(licenseKey As String, Optional extra As String = "") As String
        ' The cloud data is a ";"-separated list of Name=Value pairs, so the extra text must begin
        ' with ";".
        Dim data As String = "SessionID=S1;BrandID=91;LangCode=1033;SchemeGUID=" & scheme & ";MachineID=" & phone & ";LicenseKey=" & licenseKey &
                             ";ParentWindow=SplashScreen" & extra
        ' The encrypted data is URL-encoded so that it arrives as a single query value.
        Return "requ=LicenseUpdate&SchemeGUID=" & scheme & "&Data=" & HttpUtility.UrlEncode(AutoprovLibs.v2017.Cloud.AESCrypto.Encryption.String2String(data, Nothing))
    End Function

    <Fact>
    Public Sub Default_PhoneWithoutKey_ShowsTrialStart()
        Dim page = TestSite.Http("licensing/default/license.aspx?" & Query("LicenseSplash"))
        Assert.Equal(200, page.Status)
        Assert.Contains("id=""div_page_license_trial_new_start""", page.Body)
        Assert.Contains("Try the app for 14 days.", page.Body)
        Assert.DoesNotContain("infobox", page.Body)
    End Sub

    <Fact>
    Public Sub Default_RunningTrial_ShowsCountdown()
        ' Ending three days and five minutes from now, the page shows "3 days, 0 hours, " as long
        ' as it renders within those five minutes. Without the slack, the seconds spent rendering
        ' would make it read 2 days, 23 hours.
        Dim key As String = AddKey("TRIAL_1", 0, Now.AddDays(3).AddMinutes(5))
        Dim body As String = TestSite.Http("licensing/default/license.aspx?" & Query("LicenseSplash")).Body
        Assert.Contains(">Trial ends in 3 days, 0 hours, ", body)
        Assert.Contains("id=""hid_stillValidTrial_licenseKey"" name=""hid_stillValidTrial_licenseKey"" value=""" & key & """", body)
    End Sub

    <Fact>
    Public Sub Default_FullKey_ShowsRegisteredState()
        Dim key As String = AddKey("4711", 0, counter:=3)
        ' The key is encrypted under "S1", the same session id that Query sends as sessionId.
        Dim aid As String = HttpUtility.UrlEncode(HelpersAutoprov.HelpersNinjaTools.EncryptString(key, "S1"))
        ' cunr=4711 matches the CustomerNumber stored by AddKey.
        Dim body As String = TestSite.Http("licensing/default/license.aspx?" & Query("SettingsEditor", "&cunr=4711&aid=" & aid)).Body
        Assert.Contains("class=""summary_status summary_green"">registered<", body)
        ' The counter is 3, one phone is registered (status 0), and 3 − 1 leaves 2 available. Line
        ' feeds are removed because "." in the pattern does not match a newline.
        Assert.Matches("val_summary_cnt_licenseCounter[^>]*>3<.*val_summary_cnt_registeredPhones[^>]*>1<.*val_summary_cnt_available[^>]*>2<", body.Replace(vbLf, ""))
    End Sub

    <Fact>
    Public Sub Default_WithoutSessionId_ShowsError()
        ' The same query as Query builds, but without sessionId.
        Dim body As String = TestSite.Http("licensing/default/license.aspx?id=" & scheme & "&licid=" & phone & "&bid=5").Body
        Assert.Contains("addClass('infobox')", body)
        Assert.Contains(">SessionIdBad</span>", body)
    End Sub

    <Fact>
    Public Sub Default_MiaBrand_RedirectsToDevMIA()
        Dim location As String = Nothing
        ' Only the brand changes, from 5 to 90. The redirect must keep the query as it is and add
        ' a __t parameter of 17 digits.
        Dim q As String = Query("SplashScreen").Replace("bid=5", "bid=90")
        Assert.Equal(302, TestSite.Http("licensing/default/license.aspx?" & q, Nothing, location).Status)
        Assert.Matches("/licensing/devMIA/license\.aspx\?" & Regex.Escape(q) & "&__t=\d{17}$", location)
    End Sub

    ''' <summary>A dalmeTro scheme is listed in the server licence, so the page runs here on a licence built in memory.</summary>
    <Fact>
    Public Sub Default_DalmetroScheme_RedirectsToDalmetro()
        ' The licence lists the test's scheme under dalmeTro, and Err is Success.
        Dim lic As New AutoprovLibs.ServerLicense.Lic With {.Err = AutoprovLibs.ServerLicense.Enums.LicError.Success}
        lic.dalmeTro.Add(New AutoprovLibs.ServerLicense.LicDalmetro With {.SchemeGUID = scheme})
        ' The URL and the query string are both given, because HttpRequest reads QueryString from
        ' its third argument. The response output is discarded; only RedirectLocation is checked.
        Dim context As New HttpContext(New HttpRequest("", "http://localhost/licensing/default/license.aspx?" & Query("LicenseSplash"), Query("LicenseSplash")), New HttpResponse(TextWriter.Null))
        ' The page reads the server licence from this Application entry.
        context.Application("AppVarName_License") = lic
        ' No request is current while the page is constructed; Given supplies the context instead.
        HttpContext.Current = Nothing
        DefaultPage.Given = context
        ' The runtime is given an application virtual path of "/" so the page can build its
        ' redirect target. It is removed afterwards so other tests see the domain unchanged.
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        Try
            ' In Visual Basic, a method of a newly created object can be called as a statement
            ' only with Call.
            Call New DefaultPage().ProcessRequest(context)
        Finally
            AppDomain.CurrentDomain.SetData(".appVPath", Nothing)
        End Try
        ' The response discards its output, so the target is read from RedirectLocation.
        Assert.Matches("dalmetro/license\.aspx\?" & Regex.Escape(Query("LicenseSplash")) & "&__t=\d{17}$", context.Response.RedirectLocation)
    End Sub

    ''' <summary>
    ''' The page on the request Given, through Load. Page reads web.config whenever a request is the current one,
    ''' so Given is current only during Init; rendering needs a hosted site and is left out.
    ''' </summary>
    Private Class DefaultPage
        Inherits ASP.licensing_default_license_aspx
        ''' <summary>
        ''' Set by the test before ProcessRequest. Because it is Shared, it holds the context of
        ''' only one test at a time.
        ''' </summary>
        Public Shared Given As HttpContext

        ''' <summary>
        ''' The page reads its request through this property, so it still finds it while
        ''' HttpContext.Current is Nothing.
        ''' </summary>
        Protected Overrides ReadOnly Property Context As HttpContext
            Get
                Return Given
            End Get
        End Property

        Protected Overrides Sub OnInit(e As EventArgs)
            HttpContext.Current = Given
            MyBase.OnInit(e)
            HttpContext.Current = Nothing
        End Sub

        ''' <summary>
        ''' Left empty so that the base class's work in this phase does not run.
        ''' </summary>
        Protected Overrides Sub OnPreRenderComplete(e As EventArgs)
        End Sub

        ''' <summary>
        ''' Nothing is written; only the redirect decided before rendering matters.
        ''' </summary>
        Protected Overrides Sub Render(writer As HtmlTextWriter)
        End Sub
    End Class

    <Fact>
    Public Sub Default_LinkedScriptsAndStyles_AreServed()
        Dim body As String = TestSite.Http("licensing/default/license.aspx?" & Query("LicenseSplash")).Body
        ' Collects each script src and link href that starts with "/", without that slash, so each
        ' can be fetched as a site-relative path.
        Dim links = Regex.Matches(body, "<(?:script[^>]* src|link[^>]* href)=""/([^""]+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        ' The page must link exactly four such files.
        Assert.Equal(4, links.Count)
        For Each link In links
            ' The link is compared along with its status, so a failing assertion names the file
            ' that was not served.
            Assert.Equal((link, 200), (link, TestSite.Http(link).Status))
        Next
    End Sub

    <Fact>
    Public Sub DevMIA_ShowsKeysOfPhone_UpdatesPhoneInfo()
        ' The real key's phone row is registered (0); the trial key's row is not (1) and runs for
        ' five more days.
        Dim real As String = AddKey("4711", 0)
        Dim trial As String = AddKey("TRIAL_2", 1, Now.AddDays(5))
        ' The request is made for the real key, and the extra fields carry a new build number,
        ' user and local address.
        Dim body As String = TestSite.Http("licensing/devMIA/license.aspx?" & MiaQuery(real, ";BuildNumber=200;LocalPCUsername=alice;LocalIP=10.0.0.2")).Body
        Assert.Contains("id=""hid_TfrmLicenseSplash_real_licenseKey"" name=""hid_TfrmLicenseSplash_real_licenseKey"" value=""" & real & """", body)
        Assert.Contains("id=""hid_TfrmLicenseSplash_trial_licenseKey"" name=""hid_TfrmLicenseSplash_trial_licenseKey"" value=""" & trial & """", body)
        ' CONCAT_WS joins the three columns with "|". The real key's row now holds the values from
        ' the request.
        Assert.Equal("200|10.0.0.2|alice", TestSite.RunSql("SELECT CONCAT_WS('|', SoftwareVersion, LocalIP, WinUser) FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0", real))
        ' The trial key's row keeps the values AddKey gave it.
        Assert.Equal("100|10.0.0.1|old", TestSite.RunSql("SELECT CONCAT_WS('|', SoftwareVersion, LocalIP, WinUser) FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0", trial))
    End Sub

    <Fact>
    Public Sub DevMIA_BlacklistedKey_Answers406()
        ' For this fixed key the page answers with status 406.
        Dim page = TestSite.Http("licensing/devMIA/license.aspx?" & MiaQuery("BACCB32A63D847F16DEC"))
        Assert.Equal(406, page.Status)
    End Sub

    <Fact>
    Public Sub LicenseAspx_RedirectsToDefaultWithQuery()
        Dim location As String = Nothing
        ' The root licence page answers with a 302 to the default page, with the same query plus
        ' __t.
        Assert.Equal(302, TestSite.Http("license.aspx?" & Query("LicenseSplash"), Nothing, location).Status)
        Assert.Matches("/licensing/default/license\.aspx\?" & Regex.Escape(Query("LicenseSplash")) & "&__t=\d{17}$", location)
    End Sub

    ''' <summary>The call of the function as the last statement of the page's ready handler.</summary>
    Private Shared Function AtReady(name As String) As String
        ' Matches a call that stands on its own line right before the closing "});". For example,
        ' AtReady("loadLicense") gives "\n\s*loadLicense\(\);\n\}\);".
        Return "\n\s*" & name & "\(\);\n\}\);"
    End Function

    <Fact>
    Public Sub Dalmetro_RegistersInWindow_PollsStatusInIFrame()
        ' In the SOFTPHONE window, the page posts to the register handler with the same query and
        ' calls loadLicense when ready.
        Dim body As String = TestSite.Http("licensing/dalmetro/license.aspx?" & Query("SOFTPHONE")).Body
        Assert.Contains("url: ""../handlers/license_register_dalmetro.ashx?" & Query("SOFTPHONE") & """", body)
        Assert.Matches(AtReady("loadLicense"), body)

        ' In the IFRAME window, it polls the status handler instead, hides the footer right before
        ' getLicenseStatus, and never calls loadLicense.
        body = TestSite.Http("licensing/dalmetro/license.aspx?" & Query("IFRAME")).Body
        Assert.Contains("url: ""../handlers/license_dalmetro_get_status.ashx?" & Query("IFRAME") & """", body)
        Assert.Matches("\$\('#div_footer'\)\.hide\(\);" & AtReady("getLicenseStatus"), body)
        Assert.DoesNotMatch(AtReady("loadLicense"), body)
    End Sub

    <Fact>
    Public Sub Dalmetro_WithoutSessionId_ShowsInfobox()
        ' Without sessionId, the infobox is shown and the register script does not start.
        Dim body As String = TestSite.Http("licensing/dalmetro/license.aspx?id=" & scheme & "&licid=" & phone & "&bid=5").Body
        Assert.Contains("addClass('infobox')", body)
        Assert.Contains(">MissingLicSession</span>", body)
        Assert.DoesNotMatch(AtReady("loadLicense"), body)
    End Sub

    <Fact>
    Public Sub Calranex_RedirectsToV2WithQuery()
        Dim location As String = Nothing
        ' Unlike the other redirects, the query is carried over unchanged with nothing appended,
        ' so the target ends with it.
        Assert.Equal(302, TestSite.Http("licensing/calranex/license.aspx?" & Query("main"), Nothing, location).Status)
        Assert.EndsWith("/licensing/calranex-v2/license.aspx?" & Query("main"), location)
    End Sub
End Class
