Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

''' <summary>The licence pages of calranex-v2 (004) and classic (005), as the softphone opens them.</summary>
<Collection("site")>
Public Class CalranexClassicPagesTests

    ''' <summary>
    ''' Relative prefix of every calranex-v2 request. The redirect checks compare against "/" plus
    ''' this prefix, so it needs its trailing slash and must not start with one.
    ''' </summary>
    Private Const V2 As String = "licensing/calranex-v2/"

    ''' <summary>A scheme of its own with 14 trial days: its GUID.</summary>
    Private Shared Function NewScheme() As String
        Dim scheme = TestSite.NewGuid()
        ' The 14 trial days are what the splash page turns into its "Try it free for 14 days"
        ' text, so changing one means changing that assertion too.
        TestSite.RunSql("INSERT INTO ninja_schemes (GUID, Description, trialDays) VALUES (@p0, 'pages test', 14)", scheme)
        Return scheme
    End Function

    ''' <summary>An active key of the scheme with the phones (id, status) on it: its GUID.</summary>
    Private Shared Function NewKey(scheme As String, key As String, customer As String, counter As Integer, isTrial As Boolean, ParamArray phones As (Id As String, Status As Integer)()) As String
        Dim guid = TestSite.NewGuid()
        ' @p5 is used twice: once as the IsTestKey value, and once in IF to choose ValidUntil. A
        ' trial key gets ten days from now; any other key gets the fixed literal in the statement.
        TestSite.RunSql("INSERT INTO ninja_keys_license_codes (GUID, CustomerNumber, SchemeGUID, LicenseKey, LicenseCounter, IsTestKey, ValidUntil) " &
                        "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, IF(@p5, NOW() + INTERVAL 10 DAY, '1899-12-31'))", guid, customer, scheme, key, counter, isTrial)
        For Each p In phones
            ' Phone rows point at the key by its LicenseKey text, not by the row GUID. That is why
            ' NewLicenseKey must give every key a distinct text.
            TestSite.RunSql("INSERT INTO ninja_keys_license_codes_phoneids (GUID, LicenseKey, PhoneId, PhoneStatus) VALUES (@p0, @p1, @p2, @p3)", TestSite.NewGuid(), key, p.Id, p.Status)
        Next
        Return guid
    End Function

    Private Shared Function NewLicenseKey() As String
        ' The first 20 characters of a fresh GUID, upper-cased, give each test a unique
        ' 20-character key.
        Return TestSite.NewGuid().Substring(0, 20).ToUpper()
    End Function

    <Fact>
    Public Sub Router_SendsSplashAndEditorToTheirPages()
        Dim location As String = Nothing
        ' The router answers 302 and picks the target page from parentWindow. The whole query
        ' string is passed on unchanged, which both EndsWith checks rely on.
        Assert.Equal(302, TestSite.Http(V2 & "license.aspx?id=x&parentWindow=LicenseSplash", Nothing, location).Status)
        Assert.EndsWith("/" & V2 & "license_TfrmLicenseSplash.aspx?id=x&parentWindow=LicenseSplash", location)
        Assert.Equal(302, TestSite.Http(V2 & "license.aspx?id=x&parentWindow=SettingsEditor", Nothing, location).Status)
        Assert.EndsWith("/" & V2 & "license_TfrmSettingsEditor.aspx?id=x&parentWindow=SettingsEditor", location)
    End Sub

    <Fact>
    Public Sub Splash_ShowsFormAndChoices_ItsActionsCallTheHandlers()
        Dim page = TestSite.Http(V2 & "license_TfrmLicenseSplash.aspx?id=" & NewScheme() & "&sessionId=s1&licid=PC-SPLASH&bid=12")

        Assert.Equal(200, page.Status)
        ' btn_wizard_goto_lite is expected here because bid=12. With bid=5 the other splash test
        ' expects no lite button, and a trial button with a different id.
        For Each id In {"tbox_customerNumber", "tbox_licenseKey", "btn_activateSoftware", "btn_wizard_goto_lite", "btn_wizard_goto_trial_2", "btn_startTRIAL"}
            Assert.Contains("id=""" & id & """", page.Body)
        Next
        Assert.Contains("Try it free for 14 days", page.Body)
        Assert.Contains("function getResponseStatusString(index)", page.Body)
        ' This collects the distinct handler URLs that the page's scripts call. Exactly four must
        ' appear, so adding or dropping a handler call in the page breaks this count.
        Dim urls = Regex.Matches(page.Body, "url: ""(/licensing/handlers/[^""]+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).Distinct().ToList()
        Assert.Equal(4, urls.Count)
        For Each url In urls
            ' Substring(1) drops the leading slash because Http takes site-relative paths. Each
            ' URL already has a query, so form_data is joined with "&". Even an empty customer
            ' number and key must come back as JSON carrying ResponseStatus.
            Dim answer = TestSite.Http(url.Substring(1) & "&form_data=" & HttpUtility.UrlEncode("{""CustomerNumber"":"""",""LicenseKey"":""""}"))
            Assert.Equal(200, answer.Status)
            Assert.Contains("""ResponseStatus"":", answer.Body)
        Next
        ' This takes every script src and stylesheet href that starts with "/". At least one must
        ' exist, and each must load.
        Dim links = Regex.Matches(page.Body, "<(?:script[^>]* src|link[^>]* href)=""/([^""]+)""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        Assert.NotEmpty(links)
        For Each link In links
            ' The link is paired with its status so that a failing assertion names the link that
            ' failed.
            Assert.Equal((link, 200), (link, TestSite.Http(link).Status))
        Next
    End Sub

    <Fact>
    Public Sub Splash_OffersLiteOnlyToNinjaBrands()
        Dim body = TestSite.Http(V2 & "license_TfrmLicenseSplash.aspx?id=" & NewScheme() & "&sessionId=s1&licid=PC-SPLASH&bid=5").Body
        Assert.DoesNotContain("id=""btn_wizard_goto_lite""", body)
        Assert.Contains("id=""btn_wizard_goto_trial""", body)
    End Sub

    <Fact>
    Public Sub SettingsEditor_ShowsKeyCountersAndOtherKeys()
        ' All three keys share one scheme. key has 5 seats and phones of status 0, 0 and 2. other
        ' and trial each carry PC-ED2 with status 1, and only trial is a test key.
        Dim scheme = NewScheme(), key = NewLicenseKey(), other = NewLicenseKey(), trial = NewLicenseKey()
        NewKey(scheme, key, "10001", 5, False, ("PC-ED1", 0), ("PC-ED9", 0), ("PC-ED8", 2))
        Dim otherGuid = NewKey(scheme, other, "10002", 3, False, ("PC-ED2", 1))
        Dim trialGuid = NewKey(scheme, trial, "10003", 1, True, ("PC-ED2", 1))
        Dim query = "?id=" & scheme & "&bid=12&sessionId=s2&licid="

        ' aid is the key encrypted with s2, the same value as the sessionId in the query, and the
        ' page must show that key in its hidden format.
        Dim inUse = TestSite.Http(V2 & "license_TfrmSettingsEditor.aspx" & query & "PC-ED1&aid=" & HttpUtility.UrlEncode(HelpersAutoprov.HelpersNinjaTools.EncryptString(key, "s2"))).Body
        Assert.Contains(HelpersLicenseForm.Formatting.FormatCodeHidden(key), inUse)
        ' Newlines are removed so that ".*" can span the markup. The expected registered count is
        ' 2, the status-0 phones. The expected available count is 2, which is 5 less all three
        ' phone rows.
        Assert.Matches("val_summary_cnt_licenseCounter"">5<.*val_summary_cnt_registeredPhones"">2<.*val_summary_cnt_available"">2<", inUse.Replace(vbLf, ""))

        ' Without aid, PC-ED2 is found only as a phone on other keys. The page lists both keys
        ' that carry it, by row GUID, and shows the trial key in its full format.
        Dim demo = TestSite.Http(V2 & "license_TfrmSettingsEditor.aspx" & query & "PC-ED2").Body
        Assert.Contains("data-license-key-guid=""" & otherGuid & """", demo)
        Assert.Contains("data-license-key-guid=""" & trialGuid & """", demo)
        Assert.Contains(HelpersLicenseForm.Formatting.FormatCode(trial), demo)
    End Sub

    <Fact>
    Public Sub Op_Renders()
        Dim page = TestSite.Http(V2 & "op.aspx?sessionid=s3")
        Assert.Equal(200, page.Status)
        ' The session id is written into a hidden field, which the assertion checks only up to its
        ' opening quote.
        Assert.Contains("id=""hid_SoftphoneSession"" type=""hidden"" value=""", page.Body)
        Assert.Contains("id=""btn_submit""", page.Body)
    End Sub

    <Fact>
    Public Sub Classic_SplashSendsOtherBrowsersToTemp_TempAndEditorRender()
        Dim location As String = Nothing
        ' The classic splash redirects this request to temp.aspx and keeps the query unchanged.
        Assert.Equal(302, TestSite.Http("licensing/classic/license_TfrmLicenseSplash.aspx?id=x&sessionId=s4", Nothing, location).Status)
        Assert.EndsWith("/licensing/classic/temp.aspx?id=x&sessionId=s4", location)

        Dim temp = TestSite.Http("licensing/classic/temp.aspx?id=x&sessionId=s4")
        Assert.Equal(200, temp.Status)
        Assert.Contains("src=""/js/jquery.js""", temp.Body)
        Assert.Contains("id=""div_footer_terminate""", temp.Body)

        ' The classic editor is reached with only sessionid, and its summary block must still
        ' render.
        Dim editor = TestSite.Http("licensing/classic/license_TfrmSettingsEditor.aspx?sessionid=s4")
        Assert.Equal(200, editor.Status)
        Assert.Contains("id=""div_summary""", editor.Body)
    End Sub
End Class
