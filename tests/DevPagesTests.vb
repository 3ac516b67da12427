Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports AutoprovLibs.v2.Structures
Imports Xunit

''' <summary>The ~/dev/ pages (008) and the XML accounts importer page (009), as a developer calls them.</summary>
<Collection("site")>
Public Class DevPagesTests

    ''' <summary>The site's log folder (LOG_REQUESTS_FILE_PATH), where dev_sync reads and sendAccounts writes.</summary>
    Private Shared ReadOnly LogFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../web/App_Data/logs"))

    ''' <summary>A postback of the page's form as rendered, clicking the button, with a file in file_upload when one is given.</summary>
    Private Shared Function Click(url As String, button As String, Optional file As Byte() = Nothing) As (Status As Integer, Body As String)
        ' The page is fetched first so that the post carries the hidden "__" fields it rendered.
        ' Without them, ASP.NET WebForms would not handle the post as a click on the button.
        Dim page As String = TestSite.Http(url).Body
        Using client As New HttpClient(), form As New MultipartFormDataContent()
            ' The pattern matches only inputs whose attributes appear in this order: type, name,
            ' an optional id, then value. Of the submit inputs, only the one named button is
            ' matched. The name is put into the pattern unescaped, so it must contain no regex
            ' metacharacters.
            For Each field As Match In Regex.Matches(page, "<input type=""(?:hidden|submit)"" name=""(__\w+|" & button & ")""(?: id=""\w+"")? value=""([^""]*)""")
                form.Add(New StringContent(field.Groups(2).Value), field.Groups(1).Value)
            Next
            ' The upload is always sent as the part file_upload with the name accounts.xml, and
            ' only when bytes are given.
            If file IsNot Nothing Then form.Add(New ByteArrayContent(file), "file_upload", "accounts.xml")
            ' The post goes to the same URL that rendered the form, and .Result waits for the
            ' answer synchronously.
            Dim answer = client.PostAsync(TestSite.BaseUrl & url, form).Result
            Return (CInt(answer.StatusCode), answer.Content.ReadAsStringAsync().Result)
        End Using
    End Function

    <Fact>
    Public Sub DevSync_ImportsTheSavedSyncFile()
        Dim key As String = TestSite.NewGuid().Substring(0, 20)
        Dim codeGuid As String = TestSite.NewGuid(), phoneGuid As String = TestSite.NewGuid(), goneGuid As String = TestSite.NewGuid()
        ' This phone row already exists, and its GUID goes into PhoneIdsDeletes below. The import
        ' must delete it, so that GROUP_CONCAT later finds only NEW-1.
        TestSite.RunSql("INSERT INTO ninja_keys_license_codes_phoneids (GUID, LicenseKey, PhoneId) VALUES (@p0, @p1, 'OLD-1')", goneGuid, key)
        Dim sync As New Sync.SyncResponse
        sync.LicenseCodes.Add(New DB.ninja_keys_license_codes With {.GUID = codeGuid, .LicenseKey = key, .SchemeGUID = "dev-scheme", .LicenseCounter = 3, .IsActive = True,
                                                                     .LicenseDate = Today, .ValidUntil = Today.AddYears(1), .RequestedOn = Today, .CreatedDate = Today, .DeletedDate = Today})
        sync.LicenseCodesParams.Add(New DB.ninja_keys_license_codes_params With {.GUID = TestSite.NewGuid(), .LicenseKey = key, .Name = "p", .Value = "v"})
        sync.LicenseCodesPhoneIDs.Add(New DB.ninja_keys_license_codes_phoneids With {.GUID = phoneGuid, .LicenseKey = key, .PhoneId = "NEW-1"})
        sync.PhoneIdsDeletes.Add(goneGuid)
        ' The file goes into the sync_phone_licenses folder under the log folder, which is where
        ' dev_sync reads. It is deleted in Finally so that later runs do not import it again.
        Dim file As String = Path.Combine(LogFolder, "sync_phone_licenses", "29aa_20210129_112836.bin")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' The site runs unlicensed: its salt key is "".
        IO.File.WriteAllBytes(file, HelpersObnorelPublic.Data.SerializeObject(sync, True, ""))
        Try
            ' Requesting the page alone performs the import; the checks below then read back the
            ' row, the parameter and the phone.
            Assert.Equal(200, TestSite.Http("dev/dev_sync.aspx").Status)
            Assert.Equal(3, CInt(TestSite.RunSql("SELECT LicenseCounter FROM ninja_keys_license_codes WHERE GUID=@p0 AND LicenseKey=@p1", codeGuid, key)))
            Assert.Equal("v", TestSite.RunSql("SELECT Value FROM ninja_keys_license_codes_params WHERE LicenseKey=@p0 AND Name='p'", key))
            Assert.Equal("NEW-1", TestSite.RunSql("SELECT GROUP_CONCAT(PhoneId) FROM ninja_keys_license_codes_phoneids WHERE LicenseKey=@p0", key))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub DevSyncLic_ShowsTheSyncResultsAsXml()
        Dim page = TestSite.Http("dev/dev_sync_lic.aspx")
        Assert.Equal(200, page.Status)
        ' The sync results appear as HTML-encoded XML inside a pre element, so the pattern looks
        ' for "&lt;" rather than "<".
        Assert.Matches("<pre>\s*&lt;\?xml [^<]*&lt;SyncResults ", page.Body)
    End Sub

    ''' <summary>Pages that show only their form: the answers of the ObnorelAdmin stand-in and of the sync peer are not shown.</summary>
    <Fact>
    Public Sub DevPagesThatCallOutOrCheckNothing_RenderTheirForm()
        Dim master = TestSite.Http("dev/dev_masterXLicenseCheck.aspx")
        Assert.Equal(200, master.Status)
        Assert.Contains("id=""form1""", master.Body)
        Dim obnorel = TestSite.Http("dev/dev_RequestFromObnorel.aspx")
        Assert.Equal(200, obnorel.Status)
        Assert.Contains("value=""Send request""", obnorel.Body)
        ' Only the status is checked, because this page's form is posted with btn_sync and no
        ' file.
        Assert.Equal(200, Click("dev/dev_syncOneLicense.aspx", "btn_sync").Status)
    End Sub

    <Fact>
    Public Sub SendAccounts_BuildsAFileOfNAccountsAndSendsItToTheImporter()
        Dim first As String = "F" & TestSite.NewGuid().Substring(0, 8), last As String = "L" & TestSite.NewGuid().Substring(0, 8)
        ' Both name tables are emptied and refilled with one unique name each, so every generated
        ' agent must use that first and last name.
        TestSite.RunSql("DELETE FROM _temp_first") : TestSite.RunSql("DELETE FROM _temp_last")
        TestSite.RunSql("INSERT INTO _temp_first (Firstname) VALUES (@p0)", first)
        TestSite.RunSql("INSERT INTO _temp_last (Lastname) VALUES (@p0)", last)
        ' One second of slack lets Single pick out the file this request wrote, even with coarse
        ' file times. A second match would make Single throw.
        Dim before As Date = Now.AddSeconds(-1)
        Assert.Equal(200, TestSite.Http("dev/xmlAccountsImporter/sendAccounts.aspx?do=create_set_tree&count=3").Status)
        ' The file name ends with the requested count, so count=3 gives data_*_3.xml.
        Dim file As FileInfo = New DirectoryInfo(LogFolder).GetFiles("data_*_3.xml").Single(Function(f) f.LastWriteTime >= before)
        Dim xml As New Xml.XmlDocument
        xml.Load(file.FullName)
        file.Delete()
        Dim agents = xml.SelectNodes("/Provisioning/Tasks/Task[@Type='3011']/Agents/Agent")
        Assert.Equal(3, agents.Count)
        Assert.Equal(first & last, agents(2).SelectSingleNode("FirstName").InnerText & agents(2).SelectSingleNode("LastName").InnerText)
        ' Each generated agent is expected to carry four SIP accounts.
        Assert.Equal(4, agents(2).SelectNodes("SipAccounts/SipAccount").Count)

        For sends = 1 To 3   ' each Send closes the importer's answer, so later Sends still reach it
            ' The XML built above is posted back as the upload, and the page must show the
            ' importer's answer with an empty Exceptions element.
            Dim page = Click("dev/xmlAccountsImporter/sendAccounts.aspx", "btn_send", Text.Encoding.UTF8.GetBytes(xml.OuterXml))
            Assert.Equal(200, page.Status)
            Assert.Matches("&lt;XmlAccountsImporter_Response [^<]*&lt;Exceptions /&gt;", page.Body)
        Next
        ' The agents' CRM GUIDs are collected as objects so that the array fills @p0 to @p2 in
        ' order. The count proves that all three imported accounts exist.
        Dim agentGuids = agents.Cast(Of Xml.XmlNode).Select(Function(a) CObj(a.SelectSingleNode("CRMAgentGUID").InnerText)).ToArray()
        Assert.Equal(3, CInt(TestSite.RunSql("SELECT COUNT(*) FROM NinjaAccounts WHERE GUID IN (@p0, @p1, @p2)", agentGuids)))
    End Sub
End Class
