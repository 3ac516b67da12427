Imports System.Collections.Specialized

Namespace HelpersAutoprov.IncomingParams
    ''' <summary>
    ''' A poll as xwcg.aspx writes its URL: [sc=1&amp;]lic=&amp;lcid=&amp;sch=&amp;acc=&amp;aid=[&amp;isdemo=][&amp;acs_username=&amp;acs_password=].
    ''' With sc=1 lic is encrypted with the salt key (an undecryptable lic counts as none) and the
    ''' answer is encrypted too. A request carrying requ comes from the MIA engine.
    ''' </summary>
    Public Class Poll
        ''' <summary>
        ''' Read from "sch"; when it is empty no profile is looked up.
        ''' </summary>
        Public Property SchemeGUID As String
        Public Property LICID As String
        Public Property LicenseKey As String
        Public Property AccountGUID As String
        Public Property LCID As Integer
        Public Property IsDemo As Boolean
        Public Property IsMIAEngine As Boolean
        Public Property SecureCrypt As Boolean
        Public Property ACSUsername As String
        Public Property ACSPassword As String
        Public Property SaltKey As String
        ''' <summary>
        ''' Nothing when sch is empty or names no scheme in the profile cache, even after that cache
        ''' has been reloaded.
        ''' </summary>
        Public Property Profile As AutoprovLibs.v2.Structures.AutoprovProfile

        ''' <summary>
        ''' A missing query key reads as Nothing, which VB compares like "", so an absent sc, requ
        ''' or isdemo leaves its flag False.
        ''' </summary>
        Public Sub New(qs As NameValueCollection, saltKey As String)
            Me.SaltKey = saltKey
            SecureCrypt = qs("sc") = "1"
            ' Any non-empty requ sets this, while AutoConfiguration also needs data.
            IsMIAEngine = qs("requ") > ""
            IsDemo = qs("isdemo") = "1"
            SchemeGUID = qs("sch")
            AccountGUID = qs("acc")
            LicenseKey = qs("aid")
            ACSUsername = qs("acs_username")
            ACSPassword = qs("acs_password")
            Dim lcidValue As Integer
            ' A missing or non-numeric lcid falls back to 1033, the en_US value of
            ' DefaultLanguage: lcid=1031 gives 1031, and lcid=de gives 1033.
            LCID = If(Integer.TryParse(qs("lcid"), lcidValue), lcidValue, 1033)
            LICID = qs("lic")
            ' Only with sc=1 is lic decrypted; otherwise the query value is kept as sent.
            If SecureCrypt Then LICID = HelpersNinjaTools.DecryptString(LICID, saltKey)
            ' GetProfile reads HttpContext.Current, so this constructor needs a live request
            ' whenever sch is given.
            If SchemeGUID > "" Then Profile = Profiles.GetProfile(SchemeGUID)
        End Sub
    End Class

    ''' <summary>
    ''' The MIA engine's xwcg request: ?requ=&amp;schemeguid=&amp;data=, data being "Name=Value;..." encrypted
    ''' with the SDK key. Other requests leave the fields empty.
    ''' </summary>
    Public Class AutoConfiguration
        Public IsMiaEngine As Boolean
        Public _reqID, _reqLIC, _reqPreviousLIC, _reqLCID, _reqUSER, _reqAUTH, _reqDISPLAY, _reqPASSWORD, _reqINTUSERNAME, _reqINTPASSWORD,
               _reqWINUSER, _reqWORKGROUP, _reqDOMAIN, _reqCOMNAME, _reqPCIP, _reqACSUsername, _reqACSPassword, _reqAKTicketID As String

        Public Sub New(qs As NameValueCollection)
            ' Both requ and data must be non-empty; otherwise every _req field stays Nothing.
            IsMiaEngine = qs("requ") > "" AndAlso qs("data") > ""
            If Not IsMiaEngine Then Return
            ' Query-string decoding turns a "+" in data into a space, so spaces are turned back
            ' into "+" before decrypting with the SDK key.
            Dim data As String = AutoprovLibs.v2017.Cloud.AESCrypto.Decryption.String2String(qs("data").Replace(" ", "+"), CStr(AutoprovLibs.v2017.Cloud.AES_Encryption_SDK_INTERN_KEY))
            ' Names match without case and are trimmed along with their values, so " SipUsername =
            ' x" still fills _reqUSER. A repeated name keeps its last value, and an item without
            ' "=" gets an empty value.
            Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each p As Params.STRUCT_PARAM In Params.GetParamsArray(data, ";")
                values(p.paramName.Trim()) = p.paramValue.Trim()
            Next
            ' A name that is absent from data gives Nothing rather than "", so a field that was
            ' not sent stays Nothing.
            Dim value = Function(name As String) If(values.ContainsKey(name), values(name), Nothing)
            _reqID = value("SchemeGUID")
            _reqLIC = value("MachineID")
            _reqPreviousLIC = value("PrevMachineID")
            _reqLCID = value("LangCode")
            _reqUSER = value("SipUsername")
            _reqAUTH = value("SipAuthUser")
            _reqDISPLAY = value("SipDisplayName")
            _reqPASSWORD = value("SipPassword")
            _reqINTUSERNAME = value("InternalUsername")
            _reqINTPASSWORD = value("InternalPassword")
            _reqWINUSER = value("LocalPCUsername")
            _reqWORKGROUP = value("WorkGroup")
            _reqDOMAIN = value("DomainName")
            _reqCOMNAME = value("ComputerName")
            _reqPCIP = value("IPAddress")
            _reqACSUsername = value("ACSUsername")
            _reqACSPassword = value("ACSPassword")
            _reqAKTicketID = value("AKTicketID")
        End Sub
    End Class
End Namespace
