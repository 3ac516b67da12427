Imports System.IO
Imports System.Web
Imports HelpersAutoprov.PhoneParams
Imports HelpersLicenseForm
Imports HelpersObnorelPublic
Imports Xunit

''' <summary>Part 001: the request rules of the licence pages, key formatting, and the key and log rows of Queries2.</summary>
<Collection("site")>
Public Class Part001Tests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' NewRequest makes its context current, so it is cleared after each test.
        HttpContext.Current = Nothing
    End Sub

    ''' <summary>A GET of the licence page with this query as the current request.</summary>
    Private Shared Function NewRequest(query As String) As HttpRequest
        ' HttpRequest reads QueryString from its third argument, not from the URL.
        Dim request As New HttpRequest("", "http://localhost/license.aspx?" & query, query)
        ' RequestUrlParams is built after this context becomes current.
        HttpContext.Current = New HttpContext(request, New HttpResponse(TextWriter.Null))
        Return request
    End Function

    Private Shared Function Table(t As AutoprovConsts.dbTables) As String
        Return HelpersAutoprov.DB.GetTableName(t)
    End Function

    Private Shared Function NewKey() As String
        ' The "N" format gives 32 hex digits without hyphens; the first 20 make the key.
        Return Guid.NewGuid().ToString("N").Substring(0, 20).ToUpper()
    End Function

    <Fact>
    Public Sub RequestUrlParams_PlainQuery()
        ' The encrypted values use the same session id, "sess1", that the query sends.
        Dim enc = Function(s As String) HttpUtility.UrlEncode(HelpersAutoprov.HelpersNinjaTools.EncryptString(s, "sess1"))
        ' Traced through the checks: aid "abcd-efgh-ijkl-mnop-qrst" becomes
        ' "ABCDEFGHIJKLMNOPQRST". licid "PC1-X" gives the left part "PC1". cunr decodes to
        ' "7107-[X]--123" and comes back as "7107-123". prevlicid "No license required" becomes
        ' "".
        Dim p As New RequestUrlParams(NewRequest("sessionId=sess1&state=1&licid=PC1-X&oid=" & enc("PC1-X") & "&prevlicid=No+license+required" &
                                                 "&cunr=7107-%5BX%5D--123&pid=3&bid=12&parentWindow=LicenseSplash&aid=" & enc("abcd-efgh-ijkl-mnop-qrst")), 1033)

        Assert.Equal("sess1", p.SessionID)
        Assert.Equal("ABCDEFGHIJKLMNOPQRST", p.LicenseKey)
        Assert.True(p.isDemo)
        Assert.Equal("PC1", p.LicID_Left)
        Assert.Equal("", p.OldLicID)
        Assert.Equal("", p.PreviousLicID)
        Assert.Equal("7107-123", p.CuNr)
        Assert.Equal(3, p.PartnerID)
        Assert.Equal(12, p.BrandID)
        Assert.Equal(1033, p.LangCode)
        Assert.Equal(ParentWindow.LicenseSplash, p.Window)

        ' Here lcid 1031 overrides the default 1033 passed to the constructor, and an unknown
        ' parentWindow maps to NotSet.
        p = New RequestUrlParams(NewRequest("sessionId=s&cunr=My-Template-1&lcid=1031&parentWindow=nonsense"), 1033)
        Assert.False(p.isDemo)
        Assert.Equal("", p.CuNr)
        Assert.Equal(1031, p.LangCode)
        Assert.Equal(ParentWindow.NotSet, p.Window)
    End Sub

    <Fact>
    Public Sub RequestUrlParams_CloudQuery()
        Dim scheme As String = Common.NewGUID(32)
        Dim data As String = "SessionID=sess2;BrandID=7;LangCode=1031;SchemeGUID=" & scheme & ";LicenseKey=abcd-efgh;CustomerNumber=C1;" &
                             "MachineID=PC2;PrevMachineID=PC0;SDKIsInDemoMode=1;ParentWindow=SettingsEditor"
        ' The names schemeguid and data are lowercase here, so query names are read regardless of
        ' case.
        Dim query = Function(salt As String) "requ=LicenseUpdate&schemeguid=" & scheme & "&data=" &
                                             HttpUtility.UrlEncode(AutoprovLibs.v2017.Cloud.AESCrypto.Encryption.String2String(data, salt))
        ' This request only provides a current context through which Application can be reached.
        ' Application state is shared by all contexts, so the profiles stored here are still there
        ' for the requests built next.
        NewRequest("")
        ' The scheme's profile carries the ParamSalt value "salt2", which is the salt the cloud
        ' data is encrypted with.
        HttpContext.Current.Application("AppVarName_Profiles") = New List(Of AutoprovLibs.v2.Structures.AutoprovProfile) From {
            New AutoprovLibs.v2.Structures.AutoprovProfile With {.Scheme = New AutoprovLibs.v2.Structures.DB.Scheme With {.GUID = scheme},
                                                                 .AprParams = New List(Of AprParam) From {New AprParam("\WebApp\ParamSalt", "salt2")}}}

        Dim p As New RequestUrlParams(NewRequest(query("salt2")), 1033)
        Assert.Equal(AutoprovLibs.v2017.Cloud.Enums.RequestType.LicenseUpdate, p.cloudRequestType)
        Assert.Null(p.AESDecryptionException)
        Assert.Equal("sess2", p.SessionID)
        Assert.Equal(7, p.BrandID)
        Assert.Equal(1031, p.LCID)
        Assert.Equal(scheme, p.scheme.GUID)
        ' The "abcd-efgh" sent in the data comes back without the hyphen and in upper case.
        Assert.Equal("ABCDEFGH", p.LicenseKey)
        Assert.Equal("C1", p.CuNr)
        Assert.Equal("PC2", p.LicID)
        Assert.Equal("PC0", p.PreviousLicID)
        Assert.True(p.SDKIsInDemoMode)
        Assert.Equal(ParentWindow.SettingsEditor, p.Window)

        ' After the key and customer number are replaced, the query of UriReplaced is read again.
        ' It carries the new values and keeps the session and the window.
        SET_UriReplaced(p, "NEWKEY", "C2")
        Dim p2 As New RequestUrlParams(NewRequest(p.UriReplaced.Substring(p.UriReplaced.IndexOf("?"c) + 1)), 1033)
        Assert.Equal("NEWKEY", p2.LicenseKey)
        Assert.Equal("C2", p2.CuNr)
        Assert.Equal("sess2", p2.SessionID)
        Assert.Equal(ParentWindow.SettingsEditor, p2.Window)

        ' Under a wrong salt the data cannot be read. The exception text starts with "[error]",
        ' the fields stay unset, and LangCode falls back to 1033.
        p = New RequestUrlParams(NewRequest(query("other salt")), 1033)
        Assert.StartsWith("[error]", p.AESDecryptionException)
        Assert.Null(p.SessionID)
        Assert.Equal(1033, p.LangCode)
    End Sub

    ''' <summary>
    ''' Only whole groups of four are kept, at most five of them. Twenty-four characters lose the
    ''' last four, ten lose "IJ", and three or Nothing give "".
    ''' </summary>
    <Theory>
    <InlineData("ABCDEFGHIJKLMNOPQRST", "ABCD-EFGH-IJKL-MNOP-QRST")>
    <InlineData("ABCDEFGHIJKLMNOPQRSTUVWX", "ABCD-EFGH-IJKL-MNOP-QRST")>
    <InlineData("ABCDEFGHIJ", "ABCD-EFGH")>
    <InlineData("ABC", "")>
    <InlineData(Nothing, "")>
    Public Sub Formatting_FormatCode(key As String, expected As String)
        Assert.Equal(expected, HelpersLicenseForm.Formatting.FormatCode(key))
    End Sub

    <Fact>
    Public Sub Queries2_LicenseKeys()
        Dim key As String = NewKey(), scheme As String = Common.NewGUID(32)
        ' A function rather than a value, so each check reads the row as it is at that moment.
        Dim row = Function() SQL2.SELECT_ROW_FROM_TABLE(Table(AutoprovConsts.dbTables.NinjaLicenses_Codes), key, "LicenseKey")

        ' The second identifying value holds an apostrophe and a backslash. HasAlreadyRequested
        ' matches on the invoice number together with this value and the scheme, so a different
        ' invoice number gives False.
        Assert.True(Queries2.NinjaLicensing.SaveLicense(False, "", "", "", "", "INV-1", "O'Neil\1", scheme, 12, Now, key, 2, 1, True,
                                                        Today, Today.AddDays(7), "Ann", "Lee", "ACME"))
        Assert.True(Queries2.NinjaLicensing.FoundLicenseKey(key))
        Assert.True(Queries2.NinjaLicensing.HasAlreadyRequested("INV-1", "O'Neil\1", scheme))
        Assert.False(Queries2.NinjaLicensing.HasAlreadyRequested("INV-2", "O'Neil\1", scheme))
        Assert.Equal(2, CInt(row()("LicenseCounter")))
        Assert.True(CBool(row()("IsTestKey")))

        Assert.True(Queries2.NinjaLicensing.UpdateLicense(key, 5))
        Assert.True(Queries2.NinjaLicensing.DeactivateLicense(key))
        Assert.Equal(5, CInt(row()("LicenseCounter")))
        Assert.False(CBool(row()("IsActive")))
        Assert.True(Queries2.NinjaLicensing.ActivateLicense(key))
        Assert.True(CBool(row()("IsActive")))

        ' Removing the key also cleans up this test's row.
        Assert.True(Queries2.NinjaLicensing.RemoveNewGeneratedLicenseKey(key))
        Assert.False(Queries2.NinjaLicensing.FoundLicenseKey(key))
    End Sub

    <Fact>
    Public Sub Queries2_LicenseLogs()
        Dim key As String = NewKey(), scheme As String = Common.NewGUID(32)

        Assert.True(Queries2.NinjaLicensing.AddLicenseLog(key, "PC1-X", "1.2.3", HelpersAutoprov.Enums.PhoneStatus.Registered,
                                                          HelpersAutoprov.Enums.RegUnregReason.NewActivation, "first"))
        Dim log As DataRow = SQL2.SELECT_ROW_FROM_TABLE(Table(AutoprovConsts.dbTables.NinjaLicenses_Logs), key, "LicenseKey")
        Assert.Equal(32, log("GUID").ToString().Length)
        Assert.Equal("PC1-X", log("PhoneId"))
        ' PhoneStatus.Registered is stored as its numeric value, 0.
        Assert.Equal(0, CInt(log("PhoneStatus")))
        Assert.Equal(CInt(HelpersAutoprov.Enums.RegUnregReason.NewActivation), CInt(log("Reason")))
        ' As in SaveRow, the reason is stored both as a number and, in ReasonString, as its name.
        Assert.Equal("NewActivation", log("ReasonString"))
        Assert.Equal("first", log("CommentString"))

        Assert.True(Queries2.NinjaLicensing.AddLicenseErrorLog(HelpersAutoprov.Enums.ResponseStatus.pa_Empty_licid, scheme, "C1", key, "PC1-X", 12))
        Dim err As DataRow = SQL2.SELECT_ROW_FROM_TABLE(Table(AutoprovConsts.dbTables.NinjaLicenses_ErrorLogs), key, "LicenseKey")
        Assert.Equal(scheme, err("SchemeGUID"))
        Assert.Equal(CInt(HelpersAutoprov.Enums.ResponseStatus.pa_Empty_licid), CInt(err("ErrorType")))
        ' ErrorString is the enum name with its underscores written as spaces.
        Assert.Equal("pa Empty licid", err("ErrorString"))
        ' The MD5 column holds the MD5Hash of the phone id.
        Assert.Equal(Crypt.MD5.MD5Hash("PC1-X"), err("MD5"))
    End Sub

End Class
