Imports Autoprov = AutoprovLibs.v2
Imports AutoprovConsts
Imports HelpersObnorelPublic
Imports System.Text
Imports System.Web.Configuration

Partial Public Class xwcg
  Inherits System.Web.UI.Page

  ''' <summary>
  ''' Taken from configuration, or True when configuration cannot be read, and forced to False for
  ''' engine-style requests in getUrlRequest. Because getApplicationConfiguration runs before
  ''' getUrlRequest, the engine override always wins. decryptParams decrypts the request fields only
  ''' while this is True.
  ''' </summary>
  Private _useCryptedParams As Boolean

  ''' <summary>
  ''' Template file handed to GenerateKeyBuffer for the regular download response. A non-empty
  ''' \CompilerValue\AlternativeAPR parameter replaces it for that request.
  ''' </summary>
  Private _aprTemplatePath As String
  ''' <summary>
  ''' File name given to the downloaded key in the regular, non-engine response.
  ''' </summary>
  Private _downloadFileName As String

  'incoming params
  Private _reqID As String
  ''' <summary>
  ''' Must be non-empty after decryption, or check_reqLIC answers with an error key and stops. A
  ''' missing query key gives Nothing, which VB compares equal to "".
  ''' </summary>
  Private _reqLIC As String
  Private _reqPreviousLIC As String
  ''' <summary>
  ''' After decryptParams this always holds a numeric string, defaulting to "1033". It is used for
  ''' the default parameter lookup, the poll URL, the message URL and the log row.
  ''' </summary>
  Private _reqLCID As String
  ''' <summary>
  ''' User, auth user, display name and password for account 0. generateKey may replace them with
  ''' stored credentials or ticket credentials before responseKey writes them into the parameters.
  ''' </summary>
  Private _reqUSER As String
  Private _reqAUTH As String
  Private _reqDISPLAY As String
  Private _reqPASSWORD As String
  ''' <summary>
  ''' Internal login pair, used as lookup keys for stored account credentials when the PC-based
  ''' lookup finds nothing.
  ''' </summary>
  Private _reqINTUSERNAME As String
  Private _reqINTPASSWORD As String

  'wincred extensions
  Private _reqWINUSER As String
  ''' <summary>
  ''' The PC-identity fields (user, workgroup, domain, computer name, IP). If any one is non-empty,
  ''' generateKey runs the PC-based credential lookup first. They are also printed in the echo
  ''' output.
  ''' </summary>
  Private _reqWORKGROUP As String
  Private _reqDOMAIN As String
  Private _reqCOMNAME As String
  Private _reqPCIP As String

  'acs data
  Private _reqACSUsername As String
  ''' <summary>
  ''' The ACS pair is re-encrypted into the poll URL when the scheme has ACS active. It is sent to
  ''' the ACS server only when both values are non-empty.
  ''' </summary>
  Private _reqACSPassword As String

  ''' <summary>
  ''' A non-empty ticket id makes generateKey fetch SIP credentials for it. Those credentials
  ''' override user, display name and password after any account match.
  ''' </summary>
  Private _reqAKTicketID As String

  ''' <summary>
  ''' Parsed query string. Its IsMiaEngine flag decides both how fields are read in getUrlRequest
  ''' and whether the response is XML instead of a key file.
  ''' </summary>
  Private pQS As HelpersAutoprov.IncomingParams.AutoConfiguration

  'global license params
  Private _license As AutoprovLibs.ServerLicense.Lic
  ''' <summary>
  ''' When False, the key is always marked \System\IsDemoVersion=1, whatever else matched.
  ''' </summary>
  Private _licIsValidLicence As Boolean
  ''' <summary>
  ''' One key serves both to decrypt incoming request fields and to encrypt the ACS values placed
  ''' into the poll URL.
  ''' </summary>
  Private _licSaltKey As String
  ''' <summary>
  ''' 0 means no global limit. -1 means never any free licence. A positive value caps the active
  ''' polls counted across all schemes.
  ''' </summary>
  Private _licSimultaneousPolls As Integer
  ''' <summary>
  ''' ANDed into scheme.disablePoll in Page_Init, so a scheme can disable polling only when the
  ''' licence allows it.
  ''' </summary>
  Private _licAllowDisablePoll As Boolean
  ''' <summary>
  ''' Gates pruning of old polls, both active-poll counts, and the KeepAlivePollActivated value
  ''' written into the key.
  ''' </summary>
  Private _licActivatePollTimer As Boolean
  ''' <summary>
  ''' The larger of this and the scheme's poll timer is used both as the counting window and as the
  ''' keepalive seconds. For example, 60 and 300 give 300.
  ''' </summary>
  Private _licPollTimer As Integer
  ''' <summary>
  ''' Page names such as "poll.aspx" are appended directly to this base, so it must already end with
  ''' its own path separator.
  ''' </summary>
  Private _licAutoprovURL As String
  ''' <summary>
  ''' A year of 1899 or earlier, the default Date included, counts as no expiry date. A past date
  ''' blocks the key, and a date within five days produces the licenceWillExpire message.
  ''' </summary>
  Private _licValidUntil As DateTime
  Private _licEnableBranding As Boolean
  ''' <summary>
  ''' Licence feature switches read with ServerLicense.GetParamValue. Only the value "1" counts as
  ''' enabled in responseKey.
  ''' </summary>
  Private _licParams As List(Of AutoprovLibs.ServerLicense.LicParam)

  'mandator validation
  Private _schemeValidUntil As DateTime

  ''' <summary>
  ''' Only together with a non-empty _licServerGUID does this add "&amp;server_guid=..." to the
  ''' poll, contacts, message and bandwidth URLs.
  ''' </summary>
  Private _licEnableFallback As Boolean
  Private _licFallbackURL As String
  Private _licServerGUID As String
  ''' <summary>
  ''' Converted with CBool in Page_Init. Text that CBool cannot convert throws, and the exception is
  ''' only logged by Page_Init's Catch.
  ''' </summary>
  Private _licEnableACS As String
  Private _arrLog As ArrayList

  ''' <summary>
  ''' A Const is implicitly Shared, so the Shared ReplaceSkipListValue can use it too. It is passed
  ''' as the delimiter to every GetParamValue and SetParamValue call.
  ''' </summary>
  Const paramSeparator As HelpersAutoprov.Params.paramsListDelimiter = 0

  Private SipAccountCredentials As List(Of Autoprov.Structures.DB.AccountCredentials)

  ''' <summary>
  ''' Selects the text written by responseErrorHTML.
  ''' </summary>
  Enum errorMessage
    invalidLicence = 0
    dbNotAccessible = 1
  End Enum

  ''' <summary>
  ''' The whole key request is handled during Init. Each check writes its own response and returns
  ''' False, so Exit Sub ends without further output. Config must precede getUrlRequest (the engine
  ''' override), and decryption must precede the checks, which test decrypted values. Any exception
  ''' is logged and swallowed, so no output follows it from here.
  ''' </summary>
  Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

    Try
      ' Every response is built from per-request data and counters, so it must not be served from
      ' a cache.
      Response.Cache.SetCacheability(System.Web.HttpCacheability.NoCache)

      ' When the application licence check fails, no request data is read and nothing else runs.
      If Not checkApplicationLicence() Then Exit Sub
      getApplicationConfiguration()
      getUrlRequest()

      decryptParams()

      ' The checks run in fixed order: licence id, scheme id, then global licence expiry. Only the
      ' first failure produces a response.
      If Not check_reqLIC() Then Exit Sub
      If Not check_reqID() Then Exit Sub
      If Not check_expiredLicense() Then Exit Sub

      ' The scheme is looked up by the decrypted id. check_scheme treats an empty GUID as an
      ' unknown id.
      Dim scheme As Autoprov.Structures.DB.Scheme = New Autoprov.Structures.DB.Scheme(Queries2.XWCG.getScheme(_reqID))

      If Not check_scheme(scheme) Then Exit Sub

      ' The licence can only switch off the scheme's poll disabling. A scheme True with a licence
      ' False gives False.
      scheme.disablePoll = scheme.disablePoll And _licAllowDisablePoll
      ' ACS stays active only when both the licence and the scheme enable it.
      scheme.ACSActive = CBool(_licEnableACS) And scheme.ACSActive

      generateKey(scheme)
    Catch ex As Exception
      HelpersAutoprov.Log.WriteLog(ex)
    End Try
  End Sub

  ''' <summary>
  ''' Fills the three settings through ByRef arguments. When the query returns False, built-in
  ''' defaults are used, with encrypted parameters switched on.
  ''' </summary>
  Private Sub getApplicationConfiguration()
    If Not Queries2.XWCG.getConfiguration(_aprTemplatePath, _downloadFileName, _useCryptedParams) Then
      _aprTemplatePath = "c:\xwcg\xwcg_template.apr"
      _downloadFileName = "key.apr"
      _useCryptedParams = True
    End If
  End Sub

  ''' <summary>
  ''' On an unreachable database it writes the dbNotAccessible page. That branch of
  ''' responseErrorHTML adds no text, so the page is an empty centred table.
  ''' </summary>
  Private Sub checkDbAccessiblity()
    If Not HelpersObnorelPublic.SQL2.DbIsAccessible() Then responseErrorHTML(errorMessage.dbNotAccessible)
  End Sub

  Private Sub getUrlRequest()
    ' Wraps the raw query string. The IsMiaEngine flag chooses between copying its parsed fields
    ' and reading the named keys below.
    pQS = New HelpersAutoprov.IncomingParams.AutoConfiguration(Request.QueryString)

    ' Engine requests deliver their values already readable, so decryption is switched off and the
    ' fields are copied as parsed.
    If pQS.IsMiaEngine Then
      _useCryptedParams = False

      _reqID = pQS._reqID
      _reqLIC = pQS._reqLIC
      _reqPreviousLIC = pQS._reqPreviousLIC
      _reqLCID = pQS._reqLCID
      _reqUSER = pQS._reqUSER
      _reqAUTH = pQS._reqAUTH
      _reqDISPLAY = pQS._reqDISPLAY
      _reqPASSWORD = pQS._reqPASSWORD
      _reqINTUSERNAME = pQS._reqINTUSERNAME
      _reqINTPASSWORD = pQS._reqINTPASSWORD
      _reqWINUSER = pQS._reqWINUSER
      _reqWORKGROUP = pQS._reqWORKGROUP
      _reqDOMAIN = pQS._reqDOMAIN
      _reqCOMNAME = pQS._reqCOMNAME
      _reqPCIP = pQS._reqPCIP
      _reqACSUsername = pQS._reqACSUsername
      _reqACSPassword = pQS._reqACSPassword

      _reqAKTicketID = CStr(pQS._reqAKTicketID)
    Else
      ' Query decoding turns '+' into a space. Putting the '+' back restores the values, encrypted
      ' ones included, as the client sent them. A missing key yields Nothing, which stays Nothing.
      _reqID = Replace(Request.QueryString("id"), " ", "+")
      _reqLIC = Replace(Request.QueryString("lic"), " ", "+")
      _reqPreviousLIC = Replace(Request.QueryString("prevlicid"), " ", "+")
      _reqLCID = Replace(Request.QueryString("lcid"), " ", "+")
      _reqUSER = Replace(Request.QueryString("user"), " ", "+")
      _reqAUTH = Replace(Request.QueryString("auth"), " ", "+")
      _reqDISPLAY = Replace(Request.QueryString("display"), " ", "+")
      _reqPASSWORD = Replace(Request.QueryString("password"), " ", "+")
      _reqINTUSERNAME = Replace(Request.QueryString("intusername"), " ", "+")
      _reqINTPASSWORD = Replace(Request.QueryString("intpassword"), " ", "+")

      'wincreds
      _reqWINUSER = Replace(Request.QueryString("winuser"), " ", "+")
      _reqWORKGROUP = Replace(Request.QueryString("workgroup"), " ", "+")
      _reqDOMAIN = Replace(Request.QueryString("domain"), " ", "+")
      _reqCOMNAME = Replace(Request.QueryString("ComName"), " ", "+")
      _reqPCIP = Replace(Request.QueryString("PCIP"), " ", "+")

      _reqACSUsername = Replace(Request.QueryString("acsusername"), " ", "+")
      _reqACSPassword = Replace(Request.QueryString("acspassword"), " ", "+")

      _reqAKTicketID = Replace(Request.QueryString("akticketid"), " ", "+")
    End If
  End Sub

  ''' <summary>
  ''' Decrypts every request field with the same salt key when _useCryptedParams is set. It then
  ''' normalises the LCID regardless of encryption, so the LCID rule below also covers engine
  ''' requests.
  ''' </summary>
  Private Sub decryptParams()
    If _useCryptedParams Then
      _reqID = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqID, _licSaltKey)
      _reqLIC = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqLIC, _licSaltKey)
      _reqPreviousLIC = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqPreviousLIC, _licSaltKey)
      _reqLCID = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqLCID, _licSaltKey)
      _reqUSER = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqUSER, _licSaltKey)
      _reqAUTH = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqAUTH, _licSaltKey)
      _reqDISPLAY = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqDISPLAY, _licSaltKey)
      _reqPASSWORD = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqPASSWORD, _licSaltKey)
      _reqINTUSERNAME = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqINTUSERNAME, _licSaltKey)
      _reqINTPASSWORD = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqINTPASSWORD, _licSaltKey)

      'wincreds
      _reqWINUSER = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqWINUSER, _licSaltKey)
      _reqWORKGROUP = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqWORKGROUP, _licSaltKey)
      _reqDOMAIN = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqDOMAIN, _licSaltKey)
      _reqCOMNAME = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqCOMNAME, _licSaltKey)
      _reqPCIP = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqPCIP, _licSaltKey)

      'ACS
      _reqACSUsername = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqACSUsername, _licSaltKey)
      _reqACSPassword = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqACSPassword, _licSaltKey)

      'ticket
      _reqAKTicketID = HelpersAutoprov.HelpersNinjaTools.DecryptString(_reqAKTicketID, _licSaltKey)
    End If

    ' IIf evaluates both branches and returns Object. A non-numeric or empty value becomes "1033";
    ' for example "abc" gives "1033", while "1031" stays as it is.
    _reqLCID = IIf(IsNumeric(_reqLCID), _reqLCID, 1033)
    Dim licNumber As String = ""

    HelpersAutoprov.LICID.ParseLICID(_reqLCID, licNumber)
  End Sub

  ''' <summary>
  ''' A missing licence id still gets a key back. The blank scheme has no GUID, so getParams falls
  ''' back to the default parameters for _reqLCID, carrying the invalid-licence-id message.
  ''' </summary>
  Private Function check_reqLIC() As Boolean
    If _reqLIC = "" Then
      Dim scheme As New Autoprov.Structures.DB.Scheme
      ' Passing a real message type makes responseKey skip the free-licence and expiry-warning
      ' checks. All-False overwrite flags mean no request values override the template.
      responseKey(False, False, False, False, scheme, Nothing, "", "", MessageTypes.invalidParamLic_Demo, ErrorTypes.invalidParamLic)

      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' Same pattern as check_reqLIC, for an empty scheme id, with its own message and error type.
  ''' </summary>
  Private Function check_reqID() As Boolean
    If _reqID = "" Then
      Dim scheme As New Autoprov.Structures.DB.Scheme
      responseKey(False, False, False, False, scheme, Nothing, "", "", MessageTypes.invalidParamId_Demo, ErrorTypes.invalidParamId)

      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' Blocks key generation once the application licence date lies before today. Dates in 1899 or
  ''' earlier are skipped as unset.
  ''' </summary>
  Private Function check_expiredLicense() As Boolean
    ' -1 is the "no message" sentinel used throughout this page. It is not an enum member, so
    ' every comparison is against -1.
    Dim messageType As MessageTypes = -1
    Dim scheme As New Autoprov.Structures.DB.Scheme

    ' A date in a year after 1899 that lies before today is expired.
    If Year(_licValidUntil) > 1899 And _licValidUntil < Today() Then
      messageType = MessageTypes.licenseExpired_Demo
    End If

    If messageType <> -1 Then
      responseKey(False, False, False, False, scheme, Nothing, "", "", messageType, ErrorTypes.licenceExpired)

      Return False
    End If

    Return True
  End Function

  ''' <summary>
  ''' Rejects an unknown scheme or an expired mandator. Error keys use a blank dummy scheme, so they
  ''' are built from default parameters rather than the mandator's.
  ''' </summary>
  Private Function check_scheme(ByVal scheme As Autoprov.Structures.DB.Scheme) As Boolean
    Dim dummy_scheme As New Autoprov.Structures.DB.Scheme

    If scheme.GUID = "" Then
      responseKey(False, False, False, False, dummy_scheme, Nothing, "", "", MessageTypes.invalidParamId_Demo, ErrorTypes.invalidParamId)

      Return False
    End If

    ' Kept in a field so check_mandatorLicenseWillExpire can test it later in responseKey.
    _schemeValidUntil = scheme.validUntil
    If _schemeValidUntil.Year > 1899 And _schemeValidUntil < Today() Then
      responseKey(False, False, False, False, dummy_scheme, Nothing, "", "", MessageTypes.licenseExpired_Mandator_Demo, ErrorTypes.licenseExpired_Mandator)

      Return False
    End If


    Return True
  End Function

  ''' <summary>
  ''' Called only while messageType is still -1. It applies the global simultaneous-poll limit
  ''' first, then the scheme's own maxLicences. Each hit sets both ByRef outputs to NoFreeLicences.
  ''' </summary>
  Private Sub check_availableLicenses(ByRef messageType As MessageTypes, ByRef errorType As ErrorTypes, ByVal scheme As Autoprov.Structures.DB.Scheme)
    Dim largerPollTimer As Integer = Math.Max(_licPollTimer, scheme.pollTimer)

    'delete old poll records
    If _licActivatePollTimer Then
      ' Stale poll records are removed before any counting, so expired polls do not use up
      ' licences.
      Queries2.XWCG.removeOldPolls(scheme.GUID, largerPollTimer)
    End If

    If _licSimultaneousPolls = 0 Then
      'do not limit. No check needed
    ElseIf _licSimultaneousPolls = -1 Then
      messageType = MessageTypes.NoFreeLicences
      errorType = ErrorTypes.NoFreeLicences
    ElseIf _licActivatePollTimer AndAlso (Not _licAllowDisablePoll Or scheme.disablePoll = False) Then
      Dim activePolls As Integer = Queries2.Poll.GetActivePollsAllSchemes(largerPollTimer)

      ' With a limit of 10 and 10 active polls, no licence is free. A new client needs active
      ' polls to be below the limit.
      If _licSimultaneousPolls <= activePolls Then
        messageType = MessageTypes.NoFreeLicences
        errorType = ErrorTypes.NoFreeLicences
      End If
    End If

    ' Once the global limit has fired, the per-scheme count is not queried.
    If messageType <> -1 Then
      Return
    End If

    ' A maxLicences of 0 or less means the scheme has no limit of its own.
    If (Not _licAllowDisablePoll Or scheme.disablePoll = False) AndAlso (scheme.maxLicences > 0 And _licActivatePollTimer) Then
      Dim activePolls As Integer = Queries2.Poll.GetActivePollsScheme(largerPollTimer, scheme.GUID)

      If scheme.maxLicences <= activePolls Then
        messageType = MessageTypes.NoFreeLicences
        errorType = ErrorTypes.NoFreeLicences
        Return
      End If
    End If
  End Sub

  ''' <summary>
  ''' Sets the warning when the licence date falls within willExpireDays of today. For example, with
  ''' 5 days and a date 3 days ahead, the warning is set. Dates already past were rejected earlier
  ''' by check_expiredLicense.
  ''' </summary>
  Private Sub check_licenseWillExpire(ByRef messageType As MessageTypes, ByVal willExpireDays As Integer)
    If _licValidUntil = Nothing Then Exit Sub

    If Year(_licValidUntil) > 1899 And _licValidUntil < Today.AddDays(willExpireDays) Then
      messageType = MessageTypes.licenceWillExpire
    End If
  End Sub

  ''' <summary>
  ''' Same warning test for the mandator date stored by check_scheme, with the mandator-specific
  ''' message type.
  ''' </summary>
  Private Sub check_mandatorLicenseWillExpire(ByRef messageType As MessageTypes, ByVal willExpireDays As Integer)
    If Me._schemeValidUntil.Year > 1899 And Me._schemeValidUntil < Today.AddDays(willExpireDays) Then
      messageType = MessageTypes.licenseWillExpire_Mandator
    End If
  End Sub

  ''' <summary>
  ''' Picks stored account credentials in priority order: PC identity, then the internal login, then
  ''' the scheme's forced fields. It applies the SMS-auth and ticket overrides, then builds the key
  ''' with no preset message.
  ''' </summary>
  Private Sub generateKey(ByVal scheme As Autoprov.Structures.DB.Scheme)
    'get license param enabled values
    Dim _autoprovOverwriteDisplayName As Boolean = True
    Dim _autoprovOverwriteUsername As Boolean = True
    Dim _autoprovOverwriteAuthUsername As Boolean = True
    Dim _autoprovOverwritePassword As Boolean = True

    Dim _groupGUID As String = ""
    Dim _accountGUID As String = ""
    ' Set only by the PC or internal-login lookups. When True, the index-0 credentials replace the
    ' request's account values.
    Dim _forceSMSAuth As Boolean = False

    Dim _accountCredentialsExtendedList As New List(Of Autoprov.Structures.DB.AccountCrredentialsExtended)

    ' VB Or evaluates every operand. A single non-empty PC field is enough to try the PC-based
    ' lookup.
    If Not String.IsNullOrEmpty(_reqWINUSER) Or
          Not String.IsNullOrEmpty(_reqWORKGROUP) Or
          Not String.IsNullOrEmpty(_reqDOMAIN) Or
          Not String.IsNullOrEmpty(_reqCOMNAME) Or
          Not String.IsNullOrEmpty(_reqPCIP) Then

      _accountCredentialsExtendedList = Queries2.XWCG.GetAccountCredentialsExtended(scheme.GUID, _reqWINUSER, _reqWORKGROUP, _reqDOMAIN, _reqCOMNAME, _reqPCIP)
      _forceSMSAuth = _accountCredentialsExtendedList.Count > 0
    End If

    ' The internal login and forced-field lookups are tried only when the PC lookup returned
    ' nothing or was not attempted.
    If _accountCredentialsExtendedList.Count = 0 Then
      If Not String.IsNullOrEmpty(_reqINTUSERNAME) Or Not String.IsNullOrEmpty(_reqINTPASSWORD) Then
        _accountCredentialsExtendedList = Queries2.XWCG.GetAccountCredentialsExtended(scheme.GUID, _reqINTUSERNAME, _reqINTPASSWORD)
        _forceSMSAuth = (_accountCredentialsExtendedList.Count > 0)
      ElseIf (scheme.forceDisplayName And Not String.IsNullOrEmpty(_reqDISPLAY)) Or
           (scheme.forceUsername And Not String.IsNullOrEmpty(_reqUSER)) Or
           (scheme.forceAuthUsername And Not String.IsNullOrEmpty(_reqAUTH)) Or
           (scheme.forcePassword And Not String.IsNullOrEmpty(_reqPASSWORD)) Then

        ' Matches stored credentials on only those fields the scheme forces and the request
        ' supplied. A match here does not set _forceSMSAuth.
        _accountCredentialsExtendedList = Queries2.XWCG.GetAccountCredentialsExtended(scheme.GUID, scheme.forceDisplayName, scheme.forceUsername, scheme.forceAuthUsername, scheme.forcePassword,
                                                                 _reqDISPLAY, _reqUSER, _reqAUTH, _reqPASSWORD)
      Else
        ' No lookup was possible, so request values overwrite template entries only where the
        ' scheme forces them. serializeParams still fills entries whose template value is empty.
        _autoprovOverwriteDisplayName = scheme.forceDisplayName
        _autoprovOverwriteUsername = scheme.forceUsername
        _autoprovOverwriteAuthUsername = scheme.forceAuthUsername
        _autoprovOverwritePassword = scheme.forcePassword
      End If
    End If

    ' The first match supplies the account GUID for the poll URL and log. It also supplies the
    ' group GUID, which makes getParams merge group parameters.
    If _accountCredentialsExtendedList.Count > 0 Then
      _accountGUID = _accountCredentialsExtendedList(0).AccountGUID
      _groupGUID = _accountCredentialsExtendedList(0).GroupGUID
    End If

    If _forceSMSAuth Then
      Dim myUser As Autoprov.Structures.DB.AccountCrredentialsExtended

      ' CredentialsIndex 0 is account 0. Higher indexes are written per account in responseKey's
      ' loop.
      myUser = _accountCredentialsExtendedList.Find(Function(x) x.CredentialsIndex = 0)

      If myUser IsNot Nothing Then
        _reqUSER = myUser.Username
        _reqDISPLAY = myUser.DisplayName
        _reqAUTH = myUser.AuthUsername
        _reqPASSWORD = myUser.Password
      End If
    End If

    ' A Nothing ticket id compares equal to "" in VB, so a missing ticket skips the lookup.
    If _reqAKTicketID > "" Then
      Dim akSipAccount, akSipPassword, akSipNumber As String
      akSipAccount = ""
      akSipPassword = ""
      akSipNumber = ""

      ' On success, the ticket's account, number and password replace user, display name and
      ' password. The auth username is left as it was.
      If Queries2.XWCG.GetSipCredentialsFrom_ak_credentials(_reqAKTicketID, akSipAccount, akSipPassword, akSipNumber) Then
        _reqUSER = akSipAccount
        _reqDISPLAY = akSipNumber
        _reqPASSWORD = akSipPassword
      End If
    End If

    ' Message -1 lets responseKey run the free-licence and expiry-warning checks. The error paths
    ' pass a fixed message instead.
    responseKey(_autoprovOverwriteDisplayName, _autoprovOverwriteUsername, _autoprovOverwriteAuthUsername, _autoprovOverwritePassword,
              scheme, _accountCredentialsExtendedList, _groupGUID, _accountGUID, -1, 0)
  End Sub

  ''' <summary>
  ''' Builds the final parameter string and sends it in one of three forms: an HTML echo listing,
  ''' engine XML, or a generated key file. It also logs the request and may register a poll.
  ''' </summary>
  Private Sub responseKey(
                          ByVal overwriteDisplayName As Boolean,
                          ByVal overwriteUsername As Boolean,
                          ByVal overwriteAuthUsername As Boolean,
                          ByVal overwritePassword As Boolean,
                          ByVal scheme As Autoprov.Structures.DB.Scheme,
                          ByVal accountCredentialsExtended As List(Of Autoprov.Structures.DB.AccountCrredentialsExtended),
                          ByVal groupGUID As String,
                          ByVal accountGUID As String,
                          ByVal messageType As MessageTypes,
                          ByVal errorType As ErrorTypes)

    ' Error paths pass Nothing. An empty list lets the Count checks below run without null tests.
    If accountCredentialsExtended Is Nothing Then accountCredentialsExtended = New List(Of Autoprov.Structures.DB.AccountCrredentialsExtended)

    ' getParams can change messageType and errorType ByRef when no scheme parameters exist. Any
    ' message it sets stops the licence checks that follow.
    Dim params As String = getParams(scheme.GUID, groupGUID, messageType, errorType)

    'free licences
    If messageType = -1 Then check_availableLicenses(messageType, errorType, scheme)
    If messageType = -1 Then check_licenseWillExpire(messageType, 5)
    If messageType = -1 Then check_mandatorLicenseWillExpire(messageType, 5)

    '------------------------------------------------
    If params = "" Then
      ' With no parameters, everything up to the ACS step is skipped. The licence, logging and
      ' response steps still run on the empty string.
      errorType = ErrorTypes.noParams
    Else
      Dim licenseWizardEnabled As Boolean
      Dim licenseWizardUseOnlyHttpRequests As Boolean
      Dim licenseWizardForceLicenseURLs As Boolean
      Dim licenseWizardForceLicenseURLsList As String
      Dim licenseWizardEnabledComplete As Boolean
      Dim licenseWizEncodedString As String

      Dim tmpStr As String

      'merge params (always overwrite authusername and displayname, because they could be empty while av will set them)
      'authusername and displayname will get overwritten by forced device settings, because we submit them as empty values
      'so we have to set them here to avoid overwritten of the final account init values
      params = params.Replace(Environment.NewLine, "::")

      ' Account 0 entries are always added if absent. Whether an existing value is replaced
      ' depends on the overwrite flags from generateKey.
      serializeParams(params, overwriteDisplayName, True, String.Format("\Accounts\Account_{0}\DisplayName", 0), _reqDISPLAY)
      serializeParams(params, overwriteUsername, True, String.Format("\Accounts\Account_{0}\Username", 0), _reqUSER)
      serializeParams(params, overwriteAuthUsername, True, String.Format("\Accounts\Account_{0}\AuthUsername", 0), _reqAUTH)
      serializeParams(params, overwritePassword, True, String.Format("\Accounts\Account_{0}\Password", 0), _reqPASSWORD)

      If accountCredentialsExtended.Count > 0 Then
        Dim s_tmp As New Text.StringBuilder
        ' OverwriteUser = "1" for account 0 means its four credential fields are marked NEVER in
        ' the skip list.
        Dim overwriteSingleUsers As String = HelpersAutoprov.Params.GetParamValue(params, String.Format("\Accounts\Account_{0}\OverwriteUser", 0), paramSeparator)

        If overwriteSingleUsers = "1" Then
          s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\DisplayName", 0), "NEVER", "::")
          s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\Username", 0), "NEVER", "::")
          s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\AuthUsername", 0), "NEVER", "::")
          s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\Password", 0), "NEVER", "::")
        End If

        ' Only additional accounts (index above 0) are handled here. Account 0 was written above
        ' from the request fields.
        For Each _credentialItem As Autoprov.Structures.DB.AccountCrredentialsExtended In _
          accountCredentialsExtended.FindAll(Function(x) x.CredentialsIndex > 0)
          Dim _credentialsIndex As Integer = _credentialItem.CredentialsIndex
          Dim _userDisplayName As String = String.Format("\Accounts\Account_{0}\DisplayName", _credentialsIndex)
          Dim _userUsername As String = String.Format("\Accounts\Account_{0}\Username", _credentialsIndex)
          Dim _userAuthUsername As String = String.Format("\Accounts\Account_{0}\AuthUsername", _credentialsIndex)
          Dim _userPassword As String = String.Format("\Accounts\Account_{0}\Password", _credentialsIndex)

          ' True if any of the four stored fields is non-empty. With all four empty, existing
          ' values are kept, and only entries that are already empty are set again.
          Dim _overwriteSingle As Boolean = (
            Not (
            _credentialItem.DisplayName = "" And
            _credentialItem.Username = "" And
            _credentialItem.AuthUsername = "" And
            _credentialItem.Password = ""
            )
          )

          ' forceAddParam is False, so an extra account's fields are written only when the
          ' template already contains that account's entries.
          serializeParams(params, _overwriteSingle, False, _userDisplayName, _credentialItem.DisplayName)
          serializeParams(params, _overwriteSingle, False, _userUsername, _credentialItem.Username)
          serializeParams(params, _overwriteSingle, False, _userAuthUsername, _credentialItem.AuthUsername)
          serializeParams(params, _overwriteSingle, False, _userPassword, _credentialItem.Password)

          If _credentialsIndex > 0 And _overwriteSingle Then
            Dim overwriteSingleUser As String = HelpersAutoprov.Params.GetParamValue(params, String.Format("\Accounts\Account_{0}\OverwriteUser", _credentialsIndex), paramSeparator)

            If overwriteSingleUser = "1" Then
              s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\DisplayName", _credentialsIndex), "NEVER", "::")
              s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\Username", _credentialsIndex), "NEVER", "::")
              s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\AuthUsername", _credentialsIndex), "NEVER", "::")
              s_tmp.AppendFormat("{0}={1}{2}", String.Format("\Accounts\Account_{0}\Password", _credentialsIndex), "NEVER", "::")
            End If
          End If
        Next

        ' Merges the NEVER marks into the existing skip list. Only names already present in it are
        ' changed.
        ReplaceSkipListValue(params, s_tmp.ToString)
      End If

      '----------------------------------------------------------------------------------
      'add fallback vars TO THE SIP CONFIG URLS >DUE TO PHONELIMITS<
      '----------------------------------------------------------------------------------
      Dim fallbackQuery As String = IIf(_licEnableFallback And _licServerGUID > "", "&server_guid=" & _licServerGUID, "")

      '----------------------------------------------------------------------------------
      Dim _acs_username As String = HelpersAutoprov.HelpersNinjaTools.EncryptString(_reqACSUsername, _licSaltKey)
      ' Both ACS values are encrypted with the licence salt key before they go into the poll URL.
      ' They are appended only when scheme.ACSActive.
      Dim _acs_password As String = HelpersAutoprov.HelpersNinjaTools.EncryptString(_reqACSPassword, _licSaltKey)

      ' "1" = ... is an equality test, so the flag is True only for an exact "1".
      Dim _b_Encrypt As Boolean = "1" = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\EncryptPollRequest", paramSeparator)
      Dim _b_AppendLCID As Boolean = "1" = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\AppendLCIDToPollURL", paramSeparator)

      ' When the template asks for an encrypted poll or an appended LCID, a placeholder is written
      ' in place of the real value.
      Dim _licId1 As String = IIf(_b_Encrypt, "%%license_id%%", _reqLIC)
      Dim _lcId1 As String = IIf(_b_AppendLCID, "%%lcid%%", _reqLCID)

      Dim sb As New StringBuilder
      ' For example, "lic=L&lcid=1033&sch=S&acc=&aid=---ActivationID---". acc stays empty when no
      ' account matched.
      sb.AppendFormat("lic={0}&lcid={1}&sch={2}&acc={3}&aid=---ActivationID---", _licId1, _lcId1, _reqID, accountGUID)
      If _b_Encrypt Then
        ' The sc=1 prefix marks the query as belonging to an encrypted poll request.
        sb.Insert(0, "sc=1&")
      End If

      If _license.AppendIsDemoToPollFetchURL Then
        sb.Append("&isdemo=%%IsDemoVersion%%")
      End If

      '----- ACS
      If scheme.ACSActive Then
        sb.AppendFormat("&acs_username={0}&acs_password={1}", _acs_username, _acs_password)
      End If

      '-----
      sb.Append(fallbackQuery)
      '
      Dim fetchOnlyPollFetchUrl As String = String.Format("{0}{1}?{2}", _licAutoprovURL, "poll.aspx", sb.ToString)
      ' Only the first "poll.aspx" is replaced, compared case-insensitively, to form the second
      ' poll URL.
      Dim fetchOnlyPollFetchUrl2nd As String = Replace(fetchOnlyPollFetchUrl, "poll.aspx", "poll2.aspx", 1, 1, CompareMethod.Text)

      '----------------------------------------------------------------------------------
      'set keepalive urls
      '----------------------------------------------------------------------------------
      Dim rp_tmp As New Text.StringBuilder

      'add poll missing poll 2. and next x times 1.poll
      rp_tmp.Append(fetchOnlyPollFetchUrl)
      ' Produces 6 copies of the first URL followed by 6 of the second, 12 entries joined by "::".
      For i As Integer = 0 To 4
        rp_tmp.Append("::")
        rp_tmp.Append(fetchOnlyPollFetchUrl)
      Next

      'add 2nd poll, missing 1st poll + next x times 2.poll
      For i As Integer = 0 To 5
        rp_tmp.Append("::")
        rp_tmp.Append(fetchOnlyPollFetchUrl2nd)
      Next

      ' The single-URL key is blanked, and the list key carries all twelve URLs.
      serializeParams(params, True, True, "\AutoProvisioning\KeepAlivePollFetchURL", "")
      serializeParams(params, True, True, "\AutoProvisioning\KeepAlivePollFetchURLs", rp_tmp.ToString)
      '----------------------------------------------------------------------------------

      '----------------------------------------------------------------------------------
      'license wizard
      '----------------------------------------------------------------------------------
      licenseWizardEnabledComplete = False

      licenseWizEncodedString = ""

      ' The wizard settings are read from the template's compiler values. Each flag is True only
      ' for "1".
      licenseWizardEnabled = "1" = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\License\Wizard\Enabled", paramSeparator)
      licenseWizardUseOnlyHttpRequests = "1" = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\License\Wizard\UseOnlyHttpRequests", paramSeparator)
      licenseWizardForceLicenseURLs = "1" = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\License\Wizard\ForceLicenseURLs", paramSeparator)
      licenseWizardForceLicenseURLsList = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\License\Wizard\ForceLicenseURLsList", paramSeparator)

      ' The first two arguments start as False and empty, and are the values written to the
      ' Wizard2 keys below.
      HelpersAutoprov.Software.SetLicenseWizardValues(licenseWizardEnabledComplete, licenseWizEncodedString, _license.Licensing.Enabled, _license.autoprovURL, scheme.GUID,
                                                      licenseWizardEnabled, licenseWizardUseOnlyHttpRequests, licenseWizardForceLicenseURLs, licenseWizardForceLicenseURLsList)

      ' IIf returns Object, and CStr turns it into "1" or "0".
      serializeParams(params, True, True, "\License\Wizard2\Enabled", CStr(IIf(licenseWizardEnabledComplete, 1, 0)))
      serializeParams(params, True, True, "\License\Wizard2\Config", licenseWizEncodedString)
      '----------------------------------------------------------------------------------

      '----------------------------------------------------------------------------------
      tmpStr = HelpersAutoprov.Params.GetParamValue(params, "\System\Contacts\ContactURLs", paramSeparator)

      ' When the template has no contacts URL, the default is "[URLS]::1=" plus the base URL,
      ' "contacts.aspx?id=<$tagstr>", and any fallback query.
      If tmpStr = "" Then
        tmpStr = String.Format("[URLS]{0}1={1}{2}{3}", New String() {"::", _licAutoprovURL, "contacts.aspx?id=<$tagstr>", fallbackQuery})
      End If

      serializeParams(params, True, True, "\System\Contacts\ContactURLs", tmpStr)
      '----------------------------------------------------------------------------------

      'add after import info
      '----------------------------------------------------------------------------------
      Dim msgString As String = ""

      ' Any message type set so far is passed to the message page. Only the will-expire message
      ' also carries the date, formatted as day.month.year.
      If messageType <> -1 Then
        If messageType = MessageTypes.licenceWillExpire Then
          msgString = String.Format("?type={0}&lcid={1}&expires={2}", CInt(messageType), _reqLCID, Format(_licValidUntil, "dd.MM.yyyy"))
        Else
          msgString = String.Format("?type={0}&lcid={1}", CInt(messageType), _reqLCID)
        End If
      End If

      ' With no message query, the fallback's leading "&" becomes "?". For example,
      ' "&server_guid=G" gives "message.aspx?server_guid=G".
      Dim messageUrl As String = String.Format("{0}{1}{2}{3}", _licAutoprovURL, "message.aspx", msgString, IIf(msgString = "", Replace(fallbackQuery, "&", "?", 1, 1), fallbackQuery))
      serializeParams(params, True, True, "\AutoProvisioning\AfterAutoProvImportedMessageInfoURL", messageUrl)

      '----------------------------------------------------------------------------------
      'add bandwidth config url
      '----------------------------------------------------------------------------------
      Dim biConfigValue As String = _licAutoprovURL & "bandWidth.aspx" & Replace(fallbackQuery, "&", "?", 1, 1)
      ' The bandwidth URL gets the fallback query with its first "&" turned into "?", since it has
      ' no other query.
      serializeParams(params, True, True, "\Media\Wizard\BandWidthURL", biConfigValue)


      '----------------------------------------------------------------------------------

      '----------------------------------------------------------------------------------
      'keepalivepoll
      '----------------------------------------------------------------------------------
      Dim _itemCount As Integer = 1
      ' Keepalive polling is written as 1 only when the poll timer is on and the scheme has not
      ' disabled polling under a licence that allows it.
      If _licActivatePollTimer Then
        If _licAllowDisablePoll And scheme.disablePoll Then _itemCount = 0
      Else
        _itemCount = 0
      End If
      serializeParams(params, True, True, "\AutoProvisioning\KeepAlivePollActivated", CStr(_itemCount))

      ' The client polls at the same interval that the active-poll counting uses.
      Dim largerPollTimer As Integer = Math.Max(_licPollTimer, scheme.pollTimer)
      serializeParams(params, True, True, "\AutoProvisioning\KeepAlivePollTimerSeconds", CStr(largerPollTimer))
      '----------------------------------------------------------------------------------

      '----------------------------------------------------------------------------------
      'brand milestone 1.3
      'append unique value as mutex name and for msg name to avoid running multiple instances of the same scheme in sub folders
      '----------------------------------------------------------------------------------
      Dim _branding As String = HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\BrandFileName", paramSeparator)
      ' For branded templates, the scheme GUID becomes the single-instance mutex and message name,
      ' so each scheme keeps its own instance.
      If (_branding > "") Then
        serializeParams(params, True, True, "\System\ActivateParentInstanceWindowMessage", scheme.GUID)
        serializeParams(params, True, True, "\System\OneInstanceMutexName", scheme.GUID)
      End If
      '----------------------------------------------------------------------------------
      '----------------------------------------------------------------------------------
      'disable custom logon if there is a sip account in cached data
      '----------------------------------------------------------------------------------
      If accountCredentialsExtended.Count > 0 Then
        ' A matched stored account makes custom logon unnecessary, so it is switched off when the
        ' template enables it.
        Dim _customLogin As String = HelpersAutoprov.Params.GetParamValue(params, "\Accounts\CustomLogin\Enabled", paramSeparator)
        If _customLogin = "1" Then
          serializeParams(params, True, True, "\Accounts\CustomLogin\Enabled", CStr(0))
        End If
      ElseIf Queries2.XWCG.getSchemeAccountsCounter(scheme.GUID) > 0 Then
        ' The scheme has stored accounts but none matched. Existing-password markers are removed,
        ' and the password fields blanked, so nothing remembered is reused.
        removeParamBlock(params, "\Accounts\Account_0\Password=EXISTS::")
        removeParamBlock(params, "\Accounts\Account_0\RememberIntUsername=EXISTS::")

        serializeParams(params, True, False, String.Format("\Accounts\Account_{0}\Password", 0), "")
        serializeParams(params, True, False, "\Accounts\Account_0\IntPassword", "")
        serializeParams(params, True, False, "\Accounts\CustomLogin\RememberIntPassword", "0")

        Dim ACSUseAutoProvFetchURL As String = HelpersAutoprov.Params.GetParamValue(params, "\Accounts\CustomLogin\UseAutoProvFetchURL", paramSeparator)
        ' Any value other than exactly "0", an empty one included, also turns off remembering the
        ' password.
        If ACSUseAutoProvFetchURL <> "0" Then
          serializeParams(params, True, False, "\Accounts\CustomLogin\RememberPassword", "0")
        End If
      End If
      '----------------------------------------------------------------------------------

    End If
    '----------------------------------------------------------------------------------

    If (_reqACSUsername > "" And _reqACSPassword > "") AndAlso (scheme.ACSActive And scheme.ACSServer > "") Then
      ' Runs even when params was empty. It requires both ACS values, an ACS-active scheme and a
      ' configured ACS server.
      RequestACSParams(params, scheme.GUID, scheme.ACSServer)
    End If

    '----------------------------------------------------------------------------------
    'overwrite license param enabled values
    '----------------------------------------------------------------------------------
    If Not _licEnableBranding Or Not scheme.isBrand Then removeParamsBranding(params)

    ' The updates switch always takes the licence's value, overriding the template.
    serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.UPDATES_ENABLED, True), AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.UPDATES_ENABLED))

    ' Each licence switch counts as enabled only for "1". When a switch is disabled, the matching
    ' template parameter is forced to "0" below; otherwise the template value stays.
    Dim _overwritePhoneUrl As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.OVERWRITE_PHONEURL) = "1")
    Dim _overwriteAutoProvUrl As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.OVERWRITE_AUTOPROVURL) = "1")
    Dim _overwriteProxy4Calls As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.PROXY4CALLS_ACTIVATE) = "1")
    Dim _overwriteTimeServer As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.TIMESERVER_ENABLED) = "1")
    Dim _turnServerEnabled As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.TURNSERVER_ENABLED) = "1")
    Dim _autoprovParamEnabled As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.AUTOPROVPARAM_ENABLED) = "1")
    Dim _timerParamEnabled As Boolean = (AutoprovLibs.ServerLicense.GetParamValue(_licParams, HelpersAutoprov.Params.Parameter.TIMERPARAM_ENABLED) = "1")

    'remove params if disabled by license
    If Not _overwritePhoneUrl Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.OVERWRITE_PHONEURL, True), "0")
    End If

    If Not _overwriteAutoProvUrl Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.OVERWRITE_AUTOPROVURL, True), "0")
    End If

    If Not _overwriteProxy4Calls Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.PROXY4CALLS_ACTIVATE, True), "0")
    End If

    If Not _overwriteTimeServer Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.TIMESERVER_ENABLED, True), "0")
    End If

    If Not _turnServerEnabled Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.TURNSERVER_ENABLED, True), "0")
    End If

    If Not _autoprovParamEnabled Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.AUTOPROVPARAM_ENABLED, True), "0")
    End If

    If Not _timerParamEnabled Then
      serializeParams(params, True, True, HelpersAutoprov.Params.GetParamString(HelpersAutoprov.Params.Parameter.TIMERPARAM_ENABLED, True), "0")
    End If
    '----------------------------------------------------------------------------------

    serializeParams(params, True, False, "\Updates2\Config", _licAutoprovURL & "update.aspx?sessionid=<$sessionid>&str=<encrypt(aid=<$activation_id>;licid=<$license_id>;lcid=<$lcid>;tagstr=<$tagstr>;winuser=<$winuser>;localip=<$winlocalip>;vid=<$appversion>;user=<$username>,<$sessionid>)>")

    '----------------------------------------------------------------------------------
    'pre set template var
    '----------------------------------------------------------------------------------
    Dim _recordingUserLocation As String = HelpersAutoprov.Params.GetParamValue(params, "\System\Recording\UserLocation", paramSeparator)
    ' Template placeholders are filled with the final user name, after any credential or ticket
    ' override.
    If _recordingUserLocation > "" Then
      serializeParams(params, True, True, "\System\Recording\UserLocation", Replace(_recordingUserLocation, "%%Username%%", _reqUSER))
    End If

    Dim _recordingAutoLocation As String = HelpersAutoprov.Params.GetParamValue(params, "\System\Recording\AutoLocation", paramSeparator)
    If _recordingAutoLocation > "" Then
      serializeParams(params, True, True, "\System\Recording\AutoLocation", Replace(_recordingAutoLocation, "%%Username%%", _reqUSER))
    End If

    ' Demo mode is decided in priority order: an invalid licence, then any error, then a required
    ' account that is missing. Only the remaining case yields a full key.
    Dim onlyValidUserAccounts As Boolean = (HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\FetchOnlyValidUserAccounts", paramSeparator) = "1")
    If Not _licIsValidLicence Then
      serializeParams(params, True, True, "\System\IsDemoVersion", "1")
    ElseIf errorType <> ErrorTypes.no Then
      serializeParams(params, True, True, "\System\IsDemoVersion", "1")
    ElseIf onlyValidUserAccounts And accountCredentialsExtended.Count = 0 Then
      serializeParams(params, True, True, "\System\IsDemoVersion", "1")
    Else
      ' Only a non-demo key records a poll request.
      serializeParams(params, True, True, "\System\IsDemoVersion", "0")

      '##### ADD POLL
      Autoprov.Queries.Polling.AddPollRequest(_reqLIC, _reqLCID, scheme.GUID, "", False)
    End If
    '----------------------------------------------------------------------------------

    '----------------------------------------------------------------------------------
    'write log row
    params = HelpersAutoprov.Params.ReorderAndConcatSkipList(params)
    ' The skip list is moved into its final form before logging. The log row stores the final
    ' parameters together with the request's account values.
    Queries2.XWCG.addLog(scheme.GUID, accountGUID, _reqLIC, _reqLCID, "", "", "", "", _reqDISPLAY, _reqUSER, _reqAUTH, _reqPASSWORD, _reqINTUSERNAME, _reqINTPASSWORD, errorType, params)
    '----------------------------------------------------------------------------------

    If Not Request.Url.Query = "" AndAlso Request.Url.Query.IndexOf("echo") > -1 Then
      'phone list
      '----------------------------------------------------------------------------------
      Dim _skipValues() As String = Split(params, "|")

      ' This expects the first '|' segment to be "\SkipList=..." with its entries separated by
      ' "::". The remaining segments are the ordinary parameters.
      Dim _tmpParams() As String = Split(_skipValues(0).Substring("\SkipList=".Length), "::")
      ' Sized to hold every segment except the skip-list segment.
      Dim _tmpSkipValues(_skipValues.Length - 2) As String
      Array.Copy(_skipValues, 1, _tmpSkipValues, 0, _tmpSkipValues.Length)
      _skipValues = _tmpSkipValues

      Array.Sort(_skipValues)
      Array.Sort(_tmpParams)

      Dim _arrSkip As New ArrayList

      For Each parm As String In _tmpParams
        ' Skip-list entries for generic \Accounts\Account\ paths are left out. Everything shown is
        ' HTML-encoded before output.
        If parm > "" AndAlso Not parm.StartsWith("\Accounts\Account\", StringComparison.InvariantCultureIgnoreCase) Then _arrSkip.Add(Server.HtmlEncode(parm))
      Next

      For i As Integer = 0 To _skipValues.Length - 1
        _skipValues(i) = Server.HtmlEncode(_skipValues(i))
      Next

      Dim _phoneParams As New Text.StringBuilder

      ' The PC info block is printed only when at least one PC-identity field was sent.
      Dim _ip As String = _reqWINUSER & _reqWORKGROUP & _reqDOMAIN & _reqCOMNAME & _reqPCIP
      If _ip <> "" Then
        Dim _arr As New ArrayList
        _arr.Add("----------------- PC Info -----------------")
        _arr.Add("\\Windows user=" & Server.HtmlEncode(_reqWINUSER))
        _arr.Add("\\Workgroup=" & Server.HtmlEncode(_reqWORKGROUP))
        _arr.Add("\\Domain=" & Server.HtmlEncode(_reqDOMAIN))
        _arr.Add("\\Computer name=" & Server.HtmlEncode(_reqCOMNAME))
        _arr.Add("\\PC-IP=" & Server.HtmlEncode(_reqPCIP))
        _arr.Add("")
        _arr.Add("")

        _phoneParams.Append(Common.ArrayToString(_arr, "<br>"))
      End If

      If errorType = ErrorTypes.no Then
        _phoneParams.Insert(0, "------------- Phone Parameter -------------" & "<br><br>")
      Else
        _phoneParams.Insert(0, "------------- Error Parameter -------------" & "<br><br>")
      End If

      _phoneParams.Append(Common.ArrayToString(_arrSkip, "<br>#"))
      ' Multi-part values stored with "::" are shown on separate lines, each prefixed with '#'.
      _phoneParams.Append(Replace(Join(_skipValues, "<br>"), "::", "<br>#"))

      HelpersObnorelPublic.HTTP.ResponseString(_phoneParams.ToString)

      '----------------------------------------------------------------------------------
    ElseIf pQS.IsMiaEngine Then
      '----------------------------------------------------------------------------------
      'response mia xml
      '----------------------------------------------------------------------------------

      Dim exceptions As List(Of AutoprovLibs.v2017.Cloud.Exception) = Nothing
      ' The engine response carries only the AutoConfigProv value, with "::" turned back into line
      ' breaks.
      Dim Autoconfig As New AutoprovLibs.v2017.Cloud.Response_Autoconfig.Autoconfig

      Dim compiledParamsAutoConfigProv As String =
          HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\MiaSDK\AutoConfigProv", paramSeparator)
      compiledParamsAutoConfigProv =
          Replace(compiledParamsAutoConfigProv, "::", Environment.NewLine)

      Autoconfig.Params.Add(
        New AutoprovLibs.v2017.Cloud.Response_Autoconfig.Autoconfig.Param With _
        {.Name = "\CompilerValue\MiaSDK\AutoConfigProv", .Value = compiledParamsAutoConfigProv})

      ' Serialised as UTF-8 XML and sent as "data.xml" rather than as a download.
      Dim d_xml As Byte() =
          AutoprovLibs.v2017.Cloud.Tools.BuildXML(
            exceptions,
            AutoprovLibs.v2017.Cloud.Enums.RequestType.Autoconfig,
            Nothing,
            Autoconfig,
            True,
            AutoprovLibs.v2017.Cloud.Enums.XmlOutputFormat.Default)

      HelpersObnorelPublic.HTTP.ResponseBYTE(d_xml, "data.xml", HelpersObnorelPublic.HTTP.ResponseType.Xml, System.Text.Encoding.UTF8, False)

    Else
      '----------------------------------------------------------------------------------
      'response regular apr
      '----------------------------------------------------------------------------------

      Dim _alternativeAPR As String =
          HelpersAutoprov.Params.GetParamValue(params, "\CompilerValue\AlternativeAPR", paramSeparator)
      ' A template-supplied alternative replaces the configured template for this request only.
      If (_alternativeAPR > "") Then
        _aprTemplatePath =
          _alternativeAPR
      End If

      Dim d As Byte()
      Dim text As String = ""
      Dim offset As Integer = 0
      ' Sends the bytes as a download when any are produced, otherwise the returned text if it is
      ' non-empty. When neither is produced, nothing is written.
      d = HelpersAutoprov.HelpersNinjaTools.GenerateKeyBuffer(text, offset, _aprTemplatePath, params, "")
      If (Not d Is Nothing AndAlso d.Length > 0) Then
        HelpersObnorelPublic.HTTP.ResponseBYTE(d, _downloadFileName, HelpersObnorelPublic.HTTP.ResponseType.DownloadFile, Nothing)
      ElseIf (Not text = "") Then
        HelpersObnorelPublic.HTTP.ResponseString(text)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Merges the server, scheme and group rows into one serialised parameter string. When nothing is
  ''' found, it uses the LCID's default parameters and reports demo mode.
  ''' </summary>
  Private Function getParams(ByVal schemeGUID As String, ByVal groupGUID As String, ByRef messageType As MessageTypes, ByRef errorType As ErrorTypes) As String
    Dim _arrAprParam As New List(Of HelpersAutoprov.PhoneParams.AprParam)
    If (schemeGUID > "") Then
      Dim schemeParams As DataRow = Queries2.XWCG.getParams(schemeGUID, "", ParamsTypes.OriginalType, MessageTypes.none)
      Dim serverParams As DataRow = Queries2.XWCG.getParams(schemeGUID, "", ParamsTypes.ServerType, MessageTypes.none)
      Dim groupParams As DataRow = Nothing
      If groupGUID > "" Then groupParams = Queries2.XWCG.groupParams(groupGUID)

      _arrAprParam = HelpersAutoprov.PhoneParams.GetDbAprParams(serverParams, schemeParams, groupParams)
    End If

    If (_arrAprParam.Count = 0) Then
      ' A caller's own error or message is kept. Only the neutral values are replaced by "not
      ' started" and demo mode.
      If errorType = ErrorTypes.no Then errorType = ErrorTypes.noAutoprovHasBeenStarted
      If messageType = -1 Then messageType = MessageTypes.demomodus
      ' Default parameters are chosen by LCID and by the message type in effect.
      Dim defaultParams As DataRow = Queries2.XWCG.getParams("", _reqLCID, ParamsTypes.DefaultType, messageType)
      _arrAprParam = HelpersAutoprov.PhoneParams.GetDbAprParams(defaultParams, Nothing, Nothing)
    End If
    Return HelpersAutoprov.PhoneParams.SerializeAprParams(_arrAprParam)
  End Function

  ''' <summary>
  ''' Writes a single centred table cell holding the message for the given error.
  ''' </summary>
  Private Sub responseErrorHTML(ByVal err As errorMessage)
    Dim str As New StringBuilder
    '---------------------------------
    str.Append("<table cellpadding=""0"" cellspacing=""0"" style=""width:100%;height:100%;"">")
    str.Append("<tr>")
    str.Append("<td align=""center"">")
    '---------------------------------
    Select Case err
      Case errorMessage.invalidLicence
        str.Append("Licence is not available or not valid or expired!<br>Please start up the Fabrikam Ninja Autoprovisioning Editor first in order to set licence data or load a valid licence!")
        '---------------------------------
      Case errorMessage.dbNotAccessible
      Case Else
        str.Append("&nbsp;")
    End Select
    '---------------------------------
    str.Append("</td>")
    str.Append("</tr>")
    str.Append("</table>")
    '---------------------------------
    HelpersObnorelPublic.HTTP.ResponseString(str.ToString)
    '---------------------------------
  End Sub

  ''' <summary>
  ''' Sets one parameter in a '|'-separated list. The name is matched case-insensitively as "name=".
  ''' A match is overwritten when overwriteParam is set or its value is empty. A missing name is
  ''' appended only with forceAddParam. For example, "A=1|B=" with name B, value x and no overwrite
  ''' gives "A=1|B=x".
  ''' </summary>
  Private Sub serializeParams(ByRef params As String, ByVal overwriteParam As Boolean, ByVal forceAddParam As Boolean, ByVal inParamName As String, ByVal inParamValue As String)
    params = Replace(params, Environment.NewLine, "|")

    ' Empty items, such as those from a trailing separator, are dropped in the loop.
    Dim splittedParams() As String = Split(params, "|")                                                       'maybe empty last item
    Dim s As New StringBuilder
    Dim foundParamName As Boolean = False

    ' A name passed as "name=value" is cut back to the part before "=".
    If inParamName.IndexOf("=") > -1 Then
      inParamName = Left(inParamName, inParamName.IndexOf("="))
    End If

    For Each param As String In splittedParams
      If param > "" Then
        If Not param.ToLower.StartsWith(inParamName.ToLower & "=") Then
          s.AppendFormat("{0}{1}", param, "|")
        Else
          foundParamName = True

          If overwriteParam Or param.Length = inParamName.Length + 1 Then
            ' The name keeps the casing it has in params. Only the value is replaced.
            s.AppendFormat("{0}={1}{2}", param.Substring(0, inParamName.Length), inParamValue, "|")
          Else
            s.AppendFormat("{0}{1}", param, "|")
          End If
        End If
      End If
    Next

    If forceAddParam And Not foundParamName Then s.AppendFormat("{0}={1}{2}", inParamName, inParamValue, "|")
    ' If nothing is left and nothing was added, params keeps its separator-converted input.
    ' Otherwise the trailing '|' is removed.
    If s.ToString > "" Then
      params = Left(s.ToString, s.ToString.Length - 1)
    End If
  End Sub

  ''' <summary>
  ''' Removes every literal occurrence of subParam, then collapses a doubled separator left behind.
  ''' </summary>
  Private Sub removeParamBlock(ByRef params As String, ByVal subParam As String)
    params = Replace(params, subParam, "")
    params = Replace(params, "||", "|")
  End Sub

  ''' <summary>
  ''' Rebuilds the list without any parameter whose name is in BrandParams. Array.IndexOf matches
  ''' names exactly, including case.
  ''' </summary>
  Private Sub removeParamsBranding(ByRef params As String)
    Dim _paramArray As ArrayList = HelpersAutoprov.Params.GetParamsArray(params, "|")

    Dim s As New Text.StringBuilder

    For Each Param As HelpersAutoprov.Params.STRUCT_PARAM In _paramArray
      If Array.IndexOf(AutoprovConsts.Params.BrandParams, Param.paramName) < 0 Then
        s.AppendFormat("{0}={1}{2}", Param.paramName, Param.paramValue, "|")
      End If
    Next

    If s.Length > 0 Then s.Remove(s.Length - 1, 1)

    params = s.ToString
  End Sub

  ''' <summary>
  ''' Sends the ACS credentials to the ACS server and writes each returned value into params. Every
  ''' written name is also marked NEVER in the skip list.
  ''' </summary>
  Private Sub RequestACSParams(ByRef params As String, ByVal schemeGUID As String, ByVal ACSServer As String)
    ' File logging depends on the bootstrap constant being "1". Database logging is always off
    ' here.
    Dim _bool_AddLogToFile As Boolean = Consts.g_WC_ACS_REQUESTS_LOG_BOOTSTRAP = "1"
    Dim _bool_AddLogToDb As Boolean
    _bool_AddLogToDb = False

    Dim _logfolder As String = IO.Path.Combine(Request.PhysicalApplicationPath, Consts.g_WC_ACS_REQUESTS_LOG_FOLDER)

    Dim listACSParams As ArrayList = HelpersAutoprov.ACS.RequestParams(ACSServer, schemeGUID, _reqLIC, _reqLCID, _reqACSUsername, _reqACSPassword, HelpersAutoprov.ACS.EventCodes.None, _bool_AddLogToFile, _bool_AddLogToDb, _logfolder)

    If (Not listACSParams Is Nothing) Then
      Dim s_tmp As New StringBuilder
      Dim paramName, paramValue As String

      For Each acsparam As HelpersAutoprov.ACS.ACSParam In listACSParams
        paramName = ""
        paramValue = acsparam.Value

        ' Fault fields are renamed to the ACSAuth error paths. "Error" items are dropped, and all
        ' other items keep their own names.
        If acsparam.Name = "FaultCode" Then
          paramName = "\ProjectSpecial\ACSAuth\ErrorCode\FaultCode"
        ElseIf acsparam.Name = "FaultString" Then
          paramName = "\ProjectSpecial\ACSAuth\ErrorCode\FaultString"
        ElseIf acsparam.Name <> "Error" Then
          paramName = acsparam.Name
        End If

        If paramName > "" Then
          serializeParams(params, True, True, paramName, paramValue)
          s_tmp.AppendFormat("{0}={1}{2}", paramName, "NEVER", "::")
        End If
      Next

      ReplaceSkipListValue(params, s_tmp.ToString)
    End If
  End Sub

  ''' <summary>
  ''' Updates values in the \SkipList parameter only for names it already holds, matched
  ''' case-insensitively. For example, "A=X::B=Y" with "b=NEVER" gives "A=X::B=NEVER". Names not
  ''' already listed are not added.
  ''' </summary>
  Public Shared Sub ReplaceSkipListValue(ByRef params As String, ByVal newSkipList As String)
    '-------------------------------------------------------------------------------------------------------------------
    Dim _SkipList As String = HelpersAutoprov.Params.GetParamValue(params, "\SkipList", paramSeparator)
    ' The value read back may still start with "=", which is stripped before its entries are
    ' parsed.
    If (_SkipList > "" AndAlso _SkipList.StartsWith("=")) Then
      _SkipList =
        _SkipList.Substring(1)
    End If
    '-------------------------------------------------------------------------------------------------------------------
    Dim _strBuild As StringBuilder = Nothing
    Dim _strBuild2 As StringBuilder = New StringBuilder()
    Dim paramValue As String
    '-------------------------------------------------------------------------------------------------------------------
    For Each p1 As HelpersAutoprov.Params.STRUCT_PARAM In HelpersAutoprov.Params.GetParamsArray(_SkipList, "::")
      paramValue = p1.paramValue
      For Each p2 As HelpersAutoprov.Params.STRUCT_PARAM In HelpersAutoprov.Params.GetParamsArray(newSkipList, "::")
        If (p1.paramName.ToLower() = p2.paramName.ToLower()) Then
          paramValue =
            p2.paramValue
        End If
      Next
      _strBuild2.AppendFormat("{0}={1}{2}", p1.paramName, paramValue, "::")
    Next
    '-------------------------------------------------------------------------------------------------------------------
    If (_strBuild2.Length > 0) Then
      ' Removes the trailing "::" appended after the last entry.
      _strBuild2.Remove(_strBuild2.Length - "::".Length, "::".Length)
    End If
    '-------------------------------------------------------------------------------------------------------------------
    _strBuild =
      New StringBuilder(params)

    ' The rebuilt list is written back into params under \SkipList.
    HelpersAutoprov.Params.SetParamValue(_strBuild, "\SkipList", _strBuild2.ToString(), True, paramSeparator)
    params =
      _strBuild.ToString()
    '-------------------------------------------------------------------------------------------------------------------
  End Sub

End Class
