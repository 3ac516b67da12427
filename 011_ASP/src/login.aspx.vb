' Checks a username and password against the account store and, on success, replaces the normal
' page output with an HTML document built by hand. Page_Load sets the captions and a client-side
' input check on the first display. The button's click handler looks up the account and then
' either shows an error or calls responsePage. responsePage reads the configuration, may encrypt
' the account fields with a salt taken from the server license, and writes a confirmation page.
' That page hides an XML Response block inside an HTML comment, and the response is closed
' afterwards.
Imports System.Web
Imports HelpersAutoprov
Imports AutoprovLibs

Public Class login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lbl_Title As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_LoginName As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_LoginName As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_LoginPsw As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tBox_LoginPsw As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents btn_Login As Global.System.Web.UI.WebControls.Button
    Protected WithEvents lbl_Alert As Global.System.Web.UI.WebControls.Label
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Private Sub EncURLXWCG()
        Dim sbDataString As New System.Text.StringBuilder()

        With sbDataString
            .Append("SchemeGUID=c872d28b480e4cc5884c6983ffda3bc9;")

            .Append("MachineID=1213413511-63415Sd53v14v5-544Dsv24154153415300;")
            .Append("PrevMachineID =;")

            .Append("LangCode=1031;")

            .Append("SipUsername=testuser;")
            .Append("SipAuthUser=testuser;")
            .Append("SipDisplayName=testuser;")
            .Append("SipPassword=<sip-password>;")

            .Append("InternalUsername =;")
            .Append("InternalPassword =;")
            .Append("LocalPCUsername=testuser;")

            .Append("WorkGroup =;")
            .Append("DomainName =;")

            .Append("IPAddress=192.168.55.22;")

            .Append("ACSUsername =;")
            .Append("ACSPassword =;")

            .Append("AKTicketID =")
        End With

        Dim sbXWCG As New System.Text.StringBuilder()

        With sbXWCG
            .Append("http://localhost/interface/xwcg.aspx?requ=21666")

            .Append("&schemeguid=b5878f71aa694ca8b21e55f85d4ff4ed")

            .Append("&data=")
            .Append(AutoprovLibs.v2017.Cloud.AESCrypto.Encryption.String2String(sbDataString.ToString(), CStr(AutoprovLibs.v2017.Cloud.AES_Encryption_SDK_INTERN_KEY)))
        End With

        Response.Write(sbXWCG)
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' No-cache applies to the first display and to every post-back, so neither the form
            ' nor a result page is stored by browsers or proxies.
            Response.Cache.SetCacheability(HttpCacheability.NoCache)

            ' Captions and the client script are assigned only on the first request; post-backs do
            ' not assign them again.
            If Not IsPostBack Then
                LoadObjects()
            End If
        Catch ex As Exception
            HelpersAutoprov.Log.WriteLog("login.aspx", ex.Message)
        End Try
    End Sub

    Private Sub LoadObjects()
        lbl_Title.Text = "<b>Login</b>"
        lbl_LoginName.Text = "Username:"
        lbl_LoginPsw.Text = "Password:"
        btn_Login.Text = "Login"
        ' The onClick script returns false, which cancels the submit, unless both text boxes hold
        ' at least one character. The ClientIDs are inserted so that the script finds the rendered
        ' input elements.
        btn_Login.Attributes.Add("onClick", "return document.getElementById('" & tBox_LoginName.ClientID & "').value.length>0 && document.getElementById('" & tBox_LoginPsw.ClientID & "').value.length>0;")
    End Sub

    Private Sub btn_Login_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Login.Click

        ' Values are read from the posted form by each box's UniqueID, which is the name the
        ' browser submits them under.
        Dim username As String = Me.Request.Form(tBox_LoginName.UniqueID)
        Dim password As String = Me.Request.Form(tBox_LoginPsw.UniqueID)

        ' Clearing the label first keeps an earlier error from lingering after a later attempt.
        lbl_Alert.Text = ""

        ' A result of Nothing means no account matched the pair. Otherwise the row supplies the
        ' four columns that responsePage reads.
        Dim dataRowAccount As DataRow = Queries2.XWCG.getAccount(username, password)

        If dataRowAccount Is Nothing Then
            lbl_Alert.Text = "Login error!"
        Else
            responsePage(dataRowAccount)
        End If
    End Sub

    ''' <summary>
    ''' Sends the account's username, displayName, authUsername and password to the client,
    ''' encrypted or as stored, depending on the configuration flag. It then ends the response.
    ''' </summary>
    Private Sub responsePage(ByVal accountRow As DataRow)

        Dim bXWCGEnabled As Boolean = False
        Dim strUsername As String = ""
        Dim strDisplayname As String = ""

        Dim strAuthUsername As String = ""

        Dim strPassword As String = ""

        Dim strxwcgPath As String = ""
        Dim strxwcgDefaultSchemeguid As String = ""

        ' When getConfiguration returns False, encryption is turned on whatever it wrote into
        ' bXWCGEnabled.
        If Not Queries2.XWCG.getConfiguration(strxwcgPath, strxwcgDefaultSchemeguid, bXWCGEnabled) Then
            bXWCGEnabled = True
        End If

        ' Each column is converted to String implicitly, so the row must contain all four columns.
        strUsername = accountRow("username")
        strDisplayname = accountRow("displayName")
        strAuthUsername = accountRow("authUsername")
        strPassword = accountRow("password")

        If bXWCGEnabled Then

            Dim strSaltKey As String = ""
            Dim strLicDataPath As String = Consts.g_WC_LICENCE_DATA_PATH
            Dim bLicOption As Boolean = False
            Dim bLicFlag1 As Boolean = False
            Dim bLicFlag2 As Boolean = False
            Dim bLicFlag3 As Boolean = False
            Dim bLicFlag4 As Boolean = False
            Dim dtLicDate As DateTime = DateTime.MinValue
            ' The path and scheme GUID from the configuration are cleared and passed to
            ' ReadLicense with every other license slot. After that call, only strSaltKey is used
            ' here.
            strxwcgDefaultSchemeguid = ""
            strxwcgPath = ""
            Dim strLicValue1 As String = ""
            Dim eServerType As AutoprovLibs.ServerLicense.Enums.ServerType = Nothing
            Dim strLicValue2 As String = ""
            Dim bLicFlag5 As Boolean = False
            Dim iLicValue1 As Integer = 0
            Dim bLicFlag6 As Boolean = False
            Dim bLicFlag7 As Boolean = False
            Dim iLicValue2 As Integer = 0
            Dim strLicValue3 As String = ""
            Dim strLicValue4 As String = ""
            Dim strLicValue5 As String = ""
            Dim strLicValue6 As String = ""
            Dim bLicFlag8 As Boolean = False
            Dim licOnlineCheck As AutoprovLibs.ServerLicense.LicMasterLicenseOnlineCheck = Nothing
            Dim licBrands As List(Of AutoprovLibs.ServerLicense.LicBrand) = Nothing
            Dim licPrimaryServers As List(Of AutoprovLibs.ServerLicense.LicPrimaryServer) = Nothing
            Dim licParams As List(Of AutoprovLibs.ServerLicense.LicParam) = Nothing
            Dim licModules As List(Of AutoprovLibs.ServerLicense.LicModule) = Nothing
            Dim licLicensing As AutoprovLibs.ServerLicense.LicLicensing = Nothing
            Dim licDalmetro As List(Of AutoprovLibs.ServerLicense.LicDalmetro) = Nothing
            Dim licSkipLicenseDateCheck As List(Of AutoprovLibs.ServerLicense.LicSkipLicenseDateCheck) = Nothing
            Dim eLicError As AutoprovLibs.ServerLicense.Enums.LicError = Nothing

            AutoprovLibs.ServerLicense.ReadLicense(strLicDataPath, bLicOption, bLicFlag1, bLicFlag2, bLicFlag3, bLicFlag4, dtLicDate, strxwcgDefaultSchemeguid, strxwcgPath, strLicValue1, strSaltKey, eServerType, strLicValue2, bLicFlag5, iLicValue1, bLicFlag6, bLicFlag7, iLicValue2, strLicValue3, strLicValue4, strLicValue5, strLicValue6, bLicFlag8, licOnlineCheck, licBrands, licPrimaryServers, licParams, licModules, licLicensing, licDalmetro, licSkipLicenseDateCheck, eLicError)

            ' All four values are encrypted with the same salt key, so whoever reads the XML needs
            ' that key for every field.
            strUsername = HelpersNinjaTools.EncryptString(strUsername, strSaltKey)
            strDisplayname = HelpersNinjaTools.EncryptString(strDisplayname, strSaltKey)
            strAuthUsername = HelpersNinjaTools.EncryptString(strAuthUsername, strSaltKey)

            strPassword = HelpersNinjaTools.EncryptString(strPassword, strSaltKey)
        End If

        ' The page is assembled as a string and written directly, instead of rendering the form's
        ' own controls.
        Dim sb As New System.Text.StringBuilder()
        Dim newLine As String = System.Environment.NewLine

        sb.Append("<html>")
        sb.Append(newLine)
        sb.Append("<head></head>")
        sb.Append(newLine)
        sb.Append("<body>")
        sb.Append(newLine)
        sb.Append(
            "<table cellSpacing=""0"" cellpadding=""0"">")
        sb.Append(newLine)
        sb.Append("  <tr>")
        sb.Append(newLine)
        sb.Append("    <td height=""20"">Your login was successfull.</td>")
        sb.Append(newLine)
        sb.Append("  </tr>")
        sb.Append(newLine)
        sb.Append("  <tr>")
        sb.Append(newLine)
        sb.Append("    <td height=""20"">")
        sb.Append(newLine)
        ' The continue button points at the literal text ##terminate-wizard## rather than a real
        ' URL.
        sb.Append("      <input type=""button"" value=""continue"" onClick=""window.location.href='##terminate-wizard##'"">")
        sb.Append(newLine)
        sb.Append("    </td>")
        sb.Append(newLine)
        sb.Append("  </tr>")
        sb.Append(newLine)
        sb.Append("</table>")
        sb.Append(newLine)
        ' The XML sits inside an HTML comment bounded by REGISTER-WIZARD markers, so a browser
        ' shows nothing of it, while a client can cut out the text between the two markers.
        sb.Append("<!-- REGISTER-WIZARD")
        sb.Append(newLine)
        sb.Append("<?xml version=""1.0"" encoding=""UTF-8""?>")
        sb.Append(newLine)
        sb.Append("<Response>")
        sb.Append(newLine)
        ' A Success value of 1 marks the login as accepted; the credential elements follow it.
        sb.Append("<Success value=""1"" />")

        ' Values are only escaped for the XML attribute; with encryption off they appear in
        ' clear in the page source.
        sb.AppendFormat("<UserName value=""{0}"" c=""1"" />", System.Security.SecurityElement.Escape(strUsername))
        ' Escape replaces <, >, &, quotes and apostrophes with entities, so a value cannot close
        ' the attribute early; for example, a"b is written as a&quot;b.
        sb.AppendFormat("<Password value=""{0}"" c=""1"" />", System.Security.SecurityElement.Escape(strPassword))

        sb.AppendFormat("<DisplayName value=""{0}"" c=""1"" />", System.Security.SecurityElement.Escape(strDisplayname))

        sb.AppendFormat("<AuthUserName value=""{0}"" c=""1"" />", System.Security.SecurityElement.Escape(strAuthUsername))

        sb.Append(newLine)
        sb.Append("</Response>")
        sb.Append(newLine)
        sb.Append("REGISTER-WIZARD -->")
        sb.Append(newLine)

        sb.Append("</body>")
        sb.Append(newLine)
        sb.Append("</html>")

        ' Flush sends the built page and Close ends the connection, so nothing the page would
        ' render afterwards, including the form markup, reaches the client.
        Response.Write(sb)
        Response.Flush()
        Response.Close()
    End Sub
End Class
