Imports System.Collections.Concurrent
Imports System.Xml.Serialization
Imports AutoprovLibs.v2.Structures
Imports Tables = AutoprovConsts.dbTables

Namespace AutoprovLibs.v2

    Public Class Config
        Private Shared ReadOnly pCache As New ConcurrentDictionary(Of Integer, Structures.Config)

        ''' <summary>
        ''' The configuration stored as XML in settingValue of the Settings row of the given type
        ''' (an empty one when there is none), read once unless reload is set.
        ''' </summary>
        Public Shared Function GetConfig(reload As Boolean, Optional settingType As Integer = 0) As Structures.Config
            Dim cfg As Structures.Config = Nothing
            If reload OrElse Not pCache.TryGetValue(settingType, cfg) Then
                Dim dt As DataTable = Sql.Table(String.Format("SELECT settingValue FROM {0} WHERE SettingType=@p0 LIMIT 1", HelpersAutoprov.DB.GetTableName(Tables.Settings)), settingType)
                Dim xml As String = If(dt.Rows.Count > 0, TryCast(dt.Rows(0)(0), String), Nothing)
                cfg = If(String.IsNullOrEmpty(xml), New Structures.Config,
                         CType(New XmlSerializer(GetType(Structures.Config)).Deserialize(New IO.StringReader(xml)), Structures.Config))
                pCache(settingType) = cfg
            End If
            Return cfg
        End Function
    End Class

    ''' <summary>A scheme's library parameters, with the base parameters behind them.</summary>
    Public Class libParams
        Public Property AprParams As New List(Of DB.AprValue)
        Public Property BaseParams As New List(Of DB.AprValue)

        Public Sub New()
        End Sub

        Public Sub New(aprValues As List(Of DB.AprValue))
            AprParams = aprValues
        End Sub

        Public Shared Function GetParamValue(params As List(Of DB.AprValue), name As String) As String
            Return If(params?.Find(Function(x) x.Name = name)?.Value, "")
        End Function

        ''' <summary>The scheme's value of the parameter, else the base value.</summary>
        Public Function Value(name As String) As String
            Dim v As String = GetParamValue(AprParams, name)
            Return If(v > "", v, GetParamValue(BaseParams, name))
        End Function

        Public Function ParamValueIsTrue(name As String) As Boolean
            Dim v As String = Value(name)
            Return v = "1" OrElse String.Equals(v, "true", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The default parameters (no scheme) of the given params type.</summary>
        Public Shared Function ReadBaseParams(paramsType As Integer) As List(Of DB.AprValue)
            Return HelpersAutoprov.Queries.Params.GetParams("", "", CType(paramsType, AutoprovConsts.ParamsTypes), CType(-1, AutoprovConsts.MessageTypes))
        End Function
    End Class
End Namespace

Namespace AutoprovLibs.v2.Queries

    Public Class Polling
        ''' <summary>Records a poll of the phone: one row per scheme and LICID, its PollDate renewed.</summary>
        Public Shared Sub AddPollRequest(licid As String, lcid As Integer, schemeGUID As String, accountGUID As String, forceLicenseCommit As Boolean)
            Dim table As String = HelpersAutoprov.DB.GetTableName(Tables.NinjaPolls)
            If Sql.Execute(String.Format("UPDATE {0} SET PollDate=NOW(), LCID=@p2, AccountGUID=@p3 WHERE SchemeGUID=@p0 AND LICID=@p1", table), schemeGUID, licid, CStr(lcid), If(accountGUID, "")) = 0 Then
                Sql.Execute(String.Format("INSERT INTO {0} (GUID, SchemeGUID, LICID, LCID, AccountGUID, PollDate) VALUES (@p4, @p0, @p1, @p2, @p3, NOW())", table),
                            schemeGUID, licid, CStr(lcid), If(accountGUID, ""), Guid.NewGuid().ToString("N"))
            End If
        End Sub
    End Class

    Public Class Accounts
        ''' <summary>The poll settings of the scheme, and of the account and its group when the account belongs to the scheme.</summary>
        Public Shared Function GetAccountExtended(schemeGUID As String, accountGUID As String) As DB.AccountExtended
            Return Sql.First(Of DB.AccountExtended)(String.Format(
                "SELECT IFNULL(a.GroupGUID, '') AS GroupGUID, IFNULL(a.pollIndex, 0) AS AccountPollIndex, IFNULL(g.pollIndex, 0) AS GroupPollIndex, " &
                "s.pollIndex AS SchemePollIndex, IFNULL(g.priorPoll, 0) AS BoolGroupPriorPoll, s.priorPoll AS BoolSchemePriorPoll " &
                "FROM {0} s LEFT JOIN {1} a ON a.GUID=@p1 AND a.SchemeGUID=s.GUID AND a.active=1 AND a.Deleted=0 " &
                "LEFT JOIN {2} g ON g.GUID=a.GroupGUID AND g.active=1 AND g.Deleted=0 WHERE s.GUID=@p0",
                HelpersAutoprov.DB.GetTableName(Tables.NinjaSchemes), HelpersAutoprov.DB.GetTableName(Tables.NinjaAccounts),
                HelpersAutoprov.DB.GetTableName(Tables.NinjaGroups)), schemeGUID, If(accountGUID, ""))
        End Function
    End Class

    Public Class PollMessage
        ''' <summary>
        ''' The oldest message still in date for the account, its group or its scheme, with its
        ''' layout; a message for the account itself is delivered once.
        ''' </summary>
        Public Shared Function GetPollMessage(schemeGUID As String, groupGUID As String, accountGUID As String) As DB.poll_message_extended
            Dim table As String = HelpersAutoprov.DB.GetTableName(Tables.NinjaAccountMessages)
            Dim dt As DataTable = Sql.Table(String.Format(
                "SELECT m.GUID AS MessageGUID, m.AccountGUID AS MessageAccountGUID, m.PollMessageID, e.* FROM {0} m JOIN {1} e ON e.GUID=m.MessageEditorGUID " &
                "WHERE m.PollMessageID>'' AND m.MessageDateLimit>NOW() AND m.SchemeGUID=@p0 AND ((m.AccountGUID=@p2 AND @p2>'') " &
                "OR (m.AccountGUID='' AND m.GroupGUID=@p1 AND @p1>'') OR (m.AccountGUID='' AND m.GroupGUID='')) ORDER BY m.CreatedDate LIMIT 1",
                table, HelpersAutoprov.DB.GetTableName(Tables.NinjaMessageEditor)), schemeGUID, If(groupGUID, ""), If(accountGUID, ""))
            If dt.Rows.Count = 0 Then Return New DB.poll_message_extended
            Dim row As DataRow = dt.Rows(0)
            If CStr(row("MessageAccountGUID")) > "" Then Sql.Execute(String.Format("DELETE FROM {0} WHERE GUID=@p0", table), row("MessageGUID"))
            Return Sql.Fill(New DB.poll_message_extended, row)
        End Function
    End Class

    Public Class PollReload
        ''' <summary>The reload still in date for the account or its scheme; one for the account itself is delivered once.</summary>
        Public Shared Function GetPollReload(schemeGUID As String, groupGUID As String, accountGUID As String) As DB.poll_reload
            Dim table As String = HelpersAutoprov.DB.GetTableName(Tables.NinjaAccountReloads)
            Dim dt As DataTable = Sql.Table(String.Format(
                "SELECT GUID, AccountGUID, PollActionID FROM {0} WHERE PollActionID>'' AND PollDateLimit>NOW() AND SchemeGUID=@p0 " &
                "AND (AccountGUID='' OR (AccountGUID=@p1 AND @p1>'')) ORDER BY AccountGUID DESC LIMIT 1", table), schemeGUID, If(accountGUID, ""))
            If dt.Rows.Count = 0 Then Return New DB.poll_reload
            If CStr(dt.Rows(0)("AccountGUID")) > "" Then Sql.Execute(String.Format("DELETE FROM {0} WHERE GUID=@p0", table), dt.Rows(0)("GUID"))
            Return Sql.Fill(New DB.poll_reload, dt.Rows(0))
        End Function
    End Class

    Public Class Licensing
        Private Shared ReadOnly TableCodes As String = HelpersAutoprov.DB.GetTableName(Tables.ninja_keys_license_codes)
        Private Shared ReadOnly TablePhoneIds As String = HelpersAutoprov.DB.GetTableName(Tables.ninja_keys_license_codes_phoneids)

        ''' <summary>
        ''' The key of the scheme (or of its parent tag) with this phone's status on it: 1 when the
        ''' phone is not on the key. An unknown key comes back empty.
        ''' </summary>
        Public Shared Function GetPhoneStatusOnPoll(schemeGUID As String, parentTagStr As String, licenseKey As String, licid As String,
                                                    forcedDemoEvenIfParamGoDemo As Boolean) As DB.LicenseKeyStatusFromPoll
            Return Sql.First(Of DB.LicenseKeyStatusFromPoll)(String.Format(
                "SELECT c.LicenseKey, c.Deleted, c.IsActive, c.IsTestKey, c.LicenseDate, c.ValidUntil, IFNULL(p.PhoneStatus, 1) AS PhoneStatus " &
                "FROM {0} c LEFT JOIN {1} p ON p.LicenseKey=c.LicenseKey AND p.PhoneId=@p3 WHERE c.LicenseKey=@p2 AND c.SchemeGUID IN (@p0, @p1) LIMIT 1",
                TableCodes, TablePhoneIds), schemeGUID, If(parentTagStr, ""), licenseKey, licid)
        End Function

        Public Shared Sub Save_logs_poll_force_demo(licenseKey As String, licid As String, schemeGUID As String, parentTagStr As String,
                                                    reason As Enums.ForceDemoReason, foreignServerLicenseInfoCollected As Boolean, url As String)
            Sql.Execute("INSERT INTO logs_poll_force_demo (GUID, LicenseKey, LICID, SchemeGUID, ParentTagStr, Reason, ReasonString, ForeignServerLicenseInfoCollected, URL, CreatedDate) " &
                        "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, NOW())",
                        Guid.NewGuid().ToString("N"), licenseKey, licid, schemeGUID, If(parentTagStr, ""), reason, reason.ToString(), foreignServerLicenseInfoCollected, url)
        End Sub

        ''' <summary>The IP addresses and host names allowed to use the API for the scheme (enabled ones only unless includeDisabled).</summary>
        Public Shared Function Get_API_IP_Restrictions(includeDisabled As Boolean, schemeGUID As String) As List(Of DB.ninja_keys_license_API_IP_restrictions)
            Return Sql.Table("SELECT GUID, SchemeGUID, IPs FROM ninja_keys_license_API_IP_restrictions WHERE SchemeGUID=@p0 AND (@p1 OR Enabled=1)", schemeGUID, includeDisabled).
                Rows.Cast(Of DataRow)().Select(Function(r) New DB.ninja_keys_license_API_IP_restrictions With {
                    .GUID = CStr(r("GUID")), .SchemeGUID = CStr(r("SchemeGUID")),
                    .IPs = Split(If(TryCast(r("IPs"), String), ""), ";").Select(Function(x) Trim(x)).Where(Function(x) x > "").ToList()}).ToList()
        End Function

        ''' <summary>The key's row with its phones, for the sync protocol.</summary>
        Public Shared Function GetLicnseCode(licenseKey As String) As AutoprovSharedLibs.Structures.LicenseCode
            Dim code As AutoprovSharedLibs.Structures.LicenseCode = Sql.First(Of AutoprovSharedLibs.Structures.LicenseCode)(String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0 LIMIT 1", TableCodes), licenseKey)
            code.LicenseCodesPhoneIDs = Sql.List(Of AutoprovSharedLibs.Structures.LicenseCodesPhoneID)(String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0", TablePhoneIds), licenseKey)
            Return code
        End Function
    End Class
End Namespace
