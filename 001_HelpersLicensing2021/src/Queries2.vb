Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Text

Partial Public Class Queries2

    ''' <summary>
    ''' Prepares a value for embedding between single quotes in SQL text. Nothing and DBNull become
    ''' an empty string. On MySql every backslash is doubled first; then, on all database types,
    ''' every single quote is doubled. For example, it's\x becomes it''s\\x on MySql and it''s\x
    ''' elsewhere. Every nested class of Queries2 uses this, including NinjaLicensing and
    ''' ShopLicenses.
    ''' </summary>
    Private Shared Function SqlText(value As Object) As String
        Dim text As String = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())

        ' MySQL treats a backslash as an escape character inside string literals. Without the
        ' doubling, a trailing backslash would escape the closing quote.
        If (HelpersObnorelPublic.SQL2.GetDbType() = HelpersObnorelPublic.SQL2.dbTypes.MySql) Then _
            text = text.Replace("\", "\\")

        Return text.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Generic row lookup and uniqueness checks, used across Queries2, for instance by ImportData
    ''' when it imports schemes.
    ''' </summary>
    Public Class Common

        ''' <summary>
        ''' Resolves the table name for dbTable, passes guidValue to the two-argument
        ''' SELECT_ROW_FROM_TABLE, and returns its row.
        ''' </summary>
        Public Shared Function GetDataRow(dbTable As AutoprovConsts.dbTables, guidValue As String) As DataRow
            Dim tableName As String = _
                HelpersAutoprov.DB.GetTableName(dbTable)

            Dim dataRow As DataRow = _
                HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(tableName,
                                                                guidValue)

            Return dataRow
        End Function

        ''' <summary>
        ''' Uniqueness check. It counts rows where fieldName equals fieldValue, excluding the row
        ''' whose GUID is dataRowGUID, so a record being edited does not collide with itself. A type
        ''' whose name contains "string" is compared as quoted text. Any other type is compared
        ''' unquoted through CInt when the value is numeric, and quoted otherwise. With Integer,
        ''' "42" adds AND f=42 and "abc" adds AND f='abc'. fieldName is inserted as written. An
        ''' empty dataRowGUID lets every row with a non-empty GUID count.
        ''' </summary>
        Public Shared Function ExistingValue(ByVal dataRowGUID As String,
                                             ByVal dbTable As AutoprovConsts.dbTables,
                                             ByVal fieldName As String,
                                             ByVal fieldValue As String,
                                             ByVal fieldType As Type) As Boolean
            Dim sb As New StringBuilder()
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(dbTable)
            Dim cntRows As Integer

            sb.AppendFormat("SELECT COUNT(*) FROM {0}", tableName)
            sb.AppendFormat(" WHERE GUID<>'{0}'", SqlText(dataRowGUID))

            If fieldType.Name.ToLower().IndexOf("string") > -1 Then
                sb.AppendFormat(" AND {0}='{1}'", fieldName, SqlText(fieldValue))
            ElseIf (IsNumeric(fieldValue)) Then
                ' CInt rounds text that is not a whole number, so "4.6" is compared as 5.
                sb.AppendFormat(" AND {0}={1}", fieldName, CInt(fieldValue))
            Else
                sb.AppendFormat(" AND {0}='{1}'", fieldName, SqlText(fieldValue))
            End If

            cntRows = HelpersObnorelPublic.SQL2.GetScalar(sb.ToString())

            Return (cntRows > 0)
        End Function

        ''' <summary>
        ''' Two-field variant. Only a type that is exactly Integer is compared unquoted, and CInt
        ''' then throws InvalidCastException for non-numeric text. Every other type, Long and
        ''' Decimal included, is compared as quoted text.
        ''' </summary>
        Public Shared Function ExistingValue(ByVal dataRowGUID As String,
                                             ByVal dbTable As AutoprovConsts.dbTables,
                                             ByVal fieldName1 As String,
                                             ByVal fieldValue1 As String,
                                             ByVal fieldType1 As Type,
                                             ByVal fieldName2 As String,
                                             ByVal fieldValue2 As String,
                                             ByVal fieldType2 As Type) As Boolean
            Dim sb As New StringBuilder()
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(dbTable)
            Dim cntRows As Integer

            sb.AppendFormat("SELECT COUNT(*) FROM {0}", tableName)
            sb.AppendFormat(" WHERE GUID<>'{0}'", SqlText(dataRowGUID))

            If fieldType1 Is GetType(Integer) Then
                sb.AppendFormat(" AND {0}={1}", fieldName1, CInt(fieldValue1))
            Else
                sb.AppendFormat(" AND {0}='{1}'", fieldName1, SqlText(fieldValue1))
            End If

            If fieldType2 Is GetType(Integer) Then
                sb.AppendFormat(" AND {0}={1}", fieldName2, CInt(fieldValue2))
            Else
                sb.AppendFormat(" AND {0}='{1}'", fieldName2, SqlText(fieldValue2))
            End If

            cntRows = HelpersObnorelPublic.SQL2.GetScalar(sb.ToString())

            Return (cntRows > 0)
        End Function

        ''' <summary>
        ''' Builds the profile list from all non-deleted schemes and params through
        ''' HelpersAutoprov.Profiles.GetAllProfiles.
        ''' </summary>
        Public Shared Function OBSOLETE_MOVED_TO_LIBRARIES_____GetAllProfiles() As List(Of AutoprovLibs.v2.Structures.AutoprovProfile)
            Dim dtSchemes As DataTable = Schemes.GetAllSchemes()
            Dim dtParams As DataTable = Schemes.GetAllParams()
            Dim allProfiles As List(Of AutoprovLibs.v2.Structures.AutoprovProfile)

            allProfiles = HelpersAutoprov.Profiles.GetAllProfiles(dtSchemes, dtParams)
            Return allProfiles
        End Function

    End Class

    Public Class TEMP
        Private Shared dbTable_schemes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
        Private Shared dbTable_files As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaFiles)

        ''' <summary>
        ''' Returns the FileBytes of the file named fileName that belongs to the scheme whose
        ''' phoneId column matches. The two tables are joined on the scheme GUID, and the scalar is
        ''' converted to Byte() on return.
        ''' </summary>
        Public Shared Function GetFile(ByVal phoneId As String,
                                       ByVal fileName As String) As Byte()
            Dim sb As New StringBuilder

            sb.AppendFormat("SELECT NF.FileBytes FROM {0} AS NS, {1} AS NF", dbTable_schemes, dbTable_files)
            sb.Append("      WHERE NS.GUID=NF.SchemeGUID")
            sb.AppendFormat("  AND NS.phoneId='{0}'", SqlText(phoneId))
            sb.AppendFormat("  AND NF.FileName='{0}'", SqlText(fileName))

            Return HelpersObnorelPublic.SQL2.GetScalar(sb)
        End Function

    End Class

    ''' <summary>
    ''' Queries that serve the provisioning client: configuration, schemes, accounts and their
    ''' credentials, parameters, messages, logs and poll housekeeping.
    ''' </summary>
    Public Class XWCG
        Private Shared dbTable_messages As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaMessages)

        ''' <summary>
        ''' Reads the first active, non-deleted config row. Each ByRef argument is overwritten only
        ''' when its column exists, so the caller's values survive for columns the table lacks.
        ''' Returns True when a row was found; otherwise it returns False and leaves all three
        ''' arguments untouched.
        ''' </summary>
        Public Shared Function getConfiguration(ByRef aprTemplatePath As String,
                                                ByRef downloadFileName As String,
                                                ByRef useCryptedParams As Boolean) As Boolean
            Dim result As Boolean = False
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaConfig)
            Dim condition As String = "active=1 AND Deleted=0"
            Dim rowConfig As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, condition, True)

            If (Not rowConfig Is Nothing) Then
                Dim cols As DataColumnCollection = rowConfig.Table.Columns

                result = True

                If (cols.Contains("AprTemplatePath")) Then _
                    aprTemplatePath = CStr(rowConfig("AprTemplatePath"))

                If (cols.Contains("DownloadFileName")) Then _
                    downloadFileName = CStr(rowConfig("DownloadFileName"))

                If (cols.Contains("UseCryptedParams")) Then _
                    useCryptedParams = CBool(rowConfig("UseCryptedParams"))
            End If

            Return result
        End Function

        ''' <summary>
        ''' Lists GUID and Description of active, non-deleted schemes that are not brands, sorted by
        ''' Description.
        ''' </summary>
        Public Shared Function _getSchemeList() As DataTable
            Dim condition As String = "Deleted=0 AND Active=1 AND IsBrand=0"
            Dim dtSchemes As DataTable = _
                HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes),
                                                            "GUID, Description",
                                                            "Description", HelpersObnorelPublic.SQL2.OrderBY.ASC,
                                                            condition)
            Return dtSchemes
        End Function

        ''' <summary>
        ''' The single value is matched against both the GUID and the phoneId column, so a caller
        ''' may pass either one. Only active, non-deleted schemes qualify.
        ''' </summary>
        Public Shared Function getScheme(ByVal phoneId As String) As DataRow
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim condition As String = _
                String.Format("active=1 AND Deleted=0 AND (GUID='{0}' OR phoneId='{0}')", SqlText(phoneId))
            Dim dtSchemes As DataRow = _
                HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, condition, True)

            Return dtSchemes
        End Function

        ''' <summary>
        ''' Counts active, non-deleted accounts of the scheme whose group is also active, not
        ''' deleted and in the same scheme. A null scalar comes back as 0 through NotNullValue.
        ''' </summary>
        Public Shared Function getSchemeAccountsCounter(ByVal schemeGUID As String) As Integer
            Dim tblAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim tblGroups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim sb As New StringBuilder()

            sb.AppendFormat("SELECT COUNT(*) FROM {0} AS acc, {1} AS grou",
                            tblAccounts, tblGroups)
            sb.Append(" WHERE grou.GUID=acc.groupGUID")
            sb.AppendFormat(" AND grou.schemeGUID='{0}'", SqlText(schemeGUID))
            sb.AppendFormat(" AND acc.schemeGUID='{0}'", SqlText(schemeGUID))
            sb.Append(" AND grou.Deleted=0")
            sb.Append(" AND grou.active=1")
            sb.Append(" AND acc.Deleted=0")
            sb.Append(" AND acc.active=1")

            Return CInt(HelpersObnorelPublic.Common.NotNullValue(HelpersObnorelPublic.SQL2.GetScalar(sb), GetType(Integer)))
        End Function

        ''' <summary>
        ''' Finds the account for an internal username and password, both of which must be
        ''' non-empty. Among matching rows, the first with a GroupGUID whose group is active wins.
        ''' Failing that, the first row with an empty GroupGUID is taken; otherwise the result is
        ''' Nothing. An account whose group is inactive is therefore rejected unless a group-less
        ''' match also exists.
        ''' </summary>
        Public Shared Function getAccount(intUsername As String, intPassword As String) As DataRow
            Dim tblAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim sb As New System.Text.StringBuilder()

            sb.Append(" active=1")
            sb.Append(" AND Deleted=0")
            sb.AppendFormat(" AND IntUsername='{0}'", SqlText(intUsername))
            sb.AppendFormat(" AND Intpassword='{0}'", SqlText(intPassword))
            sb.Append(" AND intUsername>''")
            sb.Append(" AND intPassword>''")

            Dim dt = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tblAccounts, sb.ToString(), "")
            Dim rowFound As DataRow = Nothing

            For Each row As DataRow In dt.Select("GroupGUID>''")
                If (groupIsActive(CStr(row("GroupGUID")))) Then
                    rowFound = row
                    Exit For
                End If
            Next

            ' And evaluates both sides, so the GroupGUID='' selection runs even when a row was
            ' already found, and runs again for the assignment.
            If (rowFound Is Nothing And Not dt.Select("GroupGUID=''").Length = 0) Then _
                rowFound = dt.Select("GroupGUID=''")(0)

            Return rowFound
        End Function

        ''' <summary>
        ''' Normalises the PcInfo values of one scheme. For every account whose PcInfo contains '|',
        ''' only the second segment is kept: "a|b" becomes "b", and "a|b|c" also becomes "b",
        ''' dropping later segments. All changed rows are written in one UpdateMultiRows call keyed
        ''' on GUID.
        ''' </summary>
        Public Shared Sub ParseAndReplacePcInfoValues(schemeGUID As String)
            Dim tableName As String = _
                HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim conditions As New ArrayList()
            Dim accounts As Generic.List(Of AutoprovLibs.v2.Structures.DB.Accounts)
            Dim dt As DataTable

            conditions.Add(String.Format("SchemeGUID='{0}'", SqlText(schemeGUID)))
            conditions.Add("PcInfo LIKE '%|%'")
            dt = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tableName, conditions)
            accounts = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.Accounts)(dt)

            Dim pcInfoValues As New Generic.List(Of Generic.List(Of HelpersObnorelPublic.SQL2.FieldValue))
            accounts.ForEach(
                Sub(account)
                    Dim pcInfoArr() As String = Split(account.PcInfo, "|")

                    If (pcInfoArr.Length > 1) Then
                        Dim fieldValues As New Generic.List(Of HelpersObnorelPublic.SQL2.FieldValue)()
                        account.PcInfo = pcInfoArr(1)

                        fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", account.GUID))
                        fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("pcInfo", account.PcInfo))

                        pcInfoValues.Add(fieldValues)
                    End If
                End Sub)

            HelpersObnorelPublic.SQL2.UpdateMultiRows(tableName, pcInfoValues, "GUID", GetType(String))
        End Sub

        ''' <summary>
        ''' Lists account credentials of a scheme, limited to accounts with a non-empty pcInfo. The
        ''' LEFT JOIN keeps active accounts of active groups that have no credential rows; such an
        ''' account appears once, with null credential columns. Rows are ordered by
        ''' CredentialsIndex.
        ''' </summary>
        Public Shared Function GetAccountCredentialsExtended(schemeGUID As String,
                                                             winUser As String,
                                                             winWorkgroup As String,
                                                             winDomain As String,
                                                             winComputername As String,
                                                             winPCIP As String) As List(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)

            Dim tblAccountCredentials As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountCredentials)
            Dim tblGroups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim tblAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim sqlSelect As String
            Dim sb As System.Text.StringBuilder
            Dim dt As DataTable
            Dim accountCredentials As List(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)

            sqlSelect = "ACC.GroupGUID, ACC.GUID AS AccountGUID, CRE.CredentialsIndex, CRE.DisplayName, CRE.Username, CRE.AuthUsername, CRE.PASSWORD"
            sb = New System.Text.StringBuilder()

            sb.AppendFormat("SELECT {0}", sqlSelect)
            sb.AppendFormat(" FROM {0} AS GRO, {1} AS ACC", tblGroups, tblAccounts)
            sb.AppendFormat(" LEFT JOIN {0} AS CRE ON ACC.GUID=CRE.AccountGUID", tblAccountCredentials)
            sb.Append("      WHERE GRO.GUID=ACC.GroupGUID")
            sb.Append("        AND GRO.active=1")
            sb.Append("        AND GRO.Deleted=0")
            sb.Append("        AND ACC.active=1")
            sb.Append("        AND ACC.Deleted=0")
            sb.AppendFormat("  AND ACC.schemeGUID='{0}'", SqlText(schemeGUID))

            sb.Append("        AND LENGTH(ACC.pcInfo)>0")

            sb.Append(" ORDER BY CRE.CredentialsIndex ASC;")
            dt = HelpersObnorelPublic.SQL2.GetDataTable(sb)
            accountCredentials = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)(dt)

            Return accountCredentials
        End Function

        ''' <summary>
        ''' Same query, narrowed to the account whose internal username and password match.
        ''' </summary>
        Public Shared Function GetAccountCredentialsExtended(schemeGUID As String,
                                                             intUsername As String,
                                                             intPassword As String) As List(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)

            Dim tblAccountCredentials As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountCredentials)
            Dim tblGroups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim tblAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim sqlSelect As String
            Dim sb As System.Text.StringBuilder
            Dim dt As DataTable
            Dim accountCredentials As List(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)

            sqlSelect = "ACC.GroupGUID, ACC.GUID AS AccountGUID, CRE.CredentialsIndex, CRE.DisplayName, CRE.Username, CRE.AuthUsername, CRE.PASSWORD"
            sb = New System.Text.StringBuilder()

            sb.AppendFormat("SELECT {0}", sqlSelect)
            sb.AppendFormat(" FROM {0} AS GRO, {1} AS ACC", tblGroups, tblAccounts)
            sb.AppendFormat(" LEFT JOIN {0} AS CRE ON ACC.GUID=CRE.AccountGUID", tblAccountCredentials)
            sb.Append("      WHERE GRO.GUID=ACC.GroupGUID")
            sb.Append("        AND GRO.active=1")
            sb.Append("        AND GRO.Deleted=0")
            sb.Append("        AND ACC.active=1")
            sb.Append("        AND ACC.Deleted=0")
            sb.AppendFormat("  AND ACC.schemeGUID='{0}'", SqlText(schemeGUID))
            sb.AppendFormat("  AND ACC.intUsername='{0}'", SqlText(intUsername))
            sb.AppendFormat("  AND ACC.intpassword='{0}'", SqlText(intPassword))

            sb.Append(" ORDER BY CRE.CredentialsIndex ASC;")
            dt = HelpersObnorelPublic.SQL2.GetDataTable(sb)
            accountCredentials = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)(dt)

            Return accountCredentials
        End Function

        ''' <summary>
        ''' Same base query, with optional filters. Each force flag is an Integer used as a
        ''' condition, so any non-zero value turns its filter on. Each active filter requires the
        ''' credential field to be non-empty and equal to the given value. The filters test CRE
        ''' columns in WHERE, so accounts without credentials drop out as soon as one filter is on.
        ''' </summary>
        Public Shared Function GetAccountCredentialsExtended(schemeGUID As String,
                                                             forceDisplayName As Integer,
                                                             forceUsername As Integer,
                                                             forceAuthUsername As Integer,
                                                             forcePassword As Integer,
                                                             displayName As String,
                                                             username As String,
                                                             authUsername As String,
                                                             password As String) As List(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)

            Dim tblAccountCredentials As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountCredentials)
            Dim tblGroups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim tblAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim sqlSelect As String
            Dim sb As System.Text.StringBuilder
            Dim dt As DataTable
            Dim accountCredentials As List(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)

            sqlSelect = "ACC.GroupGUID, ACC.GUID AS AccountGUID, CRE.CredentialsIndex, CRE.DisplayName, CRE.Username, CRE.AuthUsername, CRE.PASSWORD"
            sb = New System.Text.StringBuilder()

            sb.AppendFormat("SELECT {0}", sqlSelect)
            sb.AppendFormat(" FROM {0} AS GRO, {1} AS ACC", tblGroups, tblAccounts)
            sb.AppendFormat(" LEFT JOIN {0} AS CRE ON ACC.GUID=CRE.AccountGUID", tblAccountCredentials)
            sb.Append("      WHERE GRO.GUID=ACC.GroupGUID")
            sb.Append("        AND GRO.active=1")
            sb.Append("        AND GRO.Deleted=0")
            sb.Append("        AND ACC.active=1")
            sb.Append("        AND ACC.Deleted=0")
            sb.AppendFormat("  AND ACC.schemeGUID='{0}'", SqlText(schemeGUID))

            If (forceDisplayName) Then _
                sb.AppendFormat(" AND LENGTH(CRE.DisplayName)>0 AND CRE.DisplayName='{0}'", SqlText(displayName))

            If (forceUsername) Then _
                sb.AppendFormat(" AND LENGTH(CRE.Username)>0 AND CRE.Username='{0}'", SqlText(username))

            If (forceAuthUsername) Then _
                sb.AppendFormat(" AND LENGTH(CRE.AuthUsername)>0 AND CRE.AuthUsername='{0}'", SqlText(authUsername))

            If (forcePassword) Then _
                sb.AppendFormat(" AND LENGTH(CRE.Password)>0 AND CRE.Password='{0}'", SqlText(password))

            sb.Append(" ORDER BY CRE.CredentialsIndex ASC;")
            dt = HelpersObnorelPublic.SQL2.GetDataTable(sb)
            accountCredentials = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.AccountCrredentialsExtended)(dt)

            Return accountCredentials
        End Function

        ''' <summary>
        ''' Returns the credential rows of one account with CredentialsIndex above 0, in ascending
        ''' order; rows at index 0 are left out.
        ''' </summary>
        <Obsolete()>
        Public Shared Function getAccountCredentials(accountGUID As String) As DataTable
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountCredentials)
            Dim condition As String = String.Format("accountGUID='{0}' AND CredentialsIndex>0", SqlText(accountGUID))
            Dim dtCredentials As DataTable = _
                HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, "*", "CredentialsIndex", HelpersObnorelPublic.SQL2.OrderBY.ASC, condition)

            Return dtCredentials
        End Function

        ''' <summary>
        ''' Returns True when the group exists, is active and is not deleted.
        ''' </summary>
        Public Shared Function groupIsActive(groupGUID As String) As Boolean
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim condition As String = String.Format("active=1 AND Deleted=0 AND GUID='{0}'", SqlText(groupGUID))
            Dim result As Boolean = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTable, condition) > 0

            Return result
        End Function

        ''' <summary>
        ''' Returns, as a whole row, the same group row that groupIsActive checks.
        ''' </summary>
        Public Shared Function groupParams(groupGUID As String) As DataRow
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim condition As String = String.Format("active=1 AND Deleted=0 AND GUID='{0}'", SqlText(groupGUID))
            Dim dataRow As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, condition, True)

            Return dataRow
        End Function

        ''' <summary>
        ''' Reads one active parameter row. For OnlyErrorException the row is chosen by messageType,
        ''' across all schemes; for other types it is chosen by scheme. When no error row exists for
        ''' a specific message type, the lookup falls back once to the ErrorException message type.
        ''' That recursive call cannot recurse again, because its own messageType is ErrorException.
        ''' </summary>
        Public Shared Function getParams(schemeGUID As String,
                                         lcid As String,
            paramsType As AutoprovConsts.ParamsTypes,
            messageType As AutoprovConsts.MessageTypes) As DataRow

            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaParams)
            Dim conditions As New System.Text.StringBuilder()

            conditions.Append(" Deleted=0")
            conditions.Append(" AND active=1")
            conditions.AppendFormat(" AND paramsType={0}", CInt(paramsType))

            If (paramsType = AutoprovConsts.ParamsTypes.OnlyErrorException) Then
                conditions.AppendFormat(" AND messageType={0}", CInt(messageType))
            Else
                conditions.AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))
            End If

            Dim dataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, conditions.ToString(), True)

            If (paramsType = AutoprovConsts.ParamsTypes.OnlyErrorException AndAlso
                dataRow Is Nothing AndAlso
                Not messageType = AutoprovConsts.MessageTypes.ErrorException) Then

                dataRow = getParams("", "0",
                                    AutoprovConsts.ParamsTypes.OnlyErrorException,
                                    AutoprovConsts.MessageTypes.ErrorException)
            End If

            Return dataRow
        End Function

        ''' <summary>
        ''' Saves one request log row under a new GUID. Password arguments are never stored as
        ''' given: a non-empty value is replaced by eight asterisks and an empty one stays empty.
        ''' Any exception from the table lookup or the save is caught, and the function returns
        ''' False.
        ''' </summary>
        Public Shared Function addLog(schemeGUID As String,
                                      accountGUID As String,
                                      reqLIC As String,
                                      reqLCID As String,
                                      LicenseKey As String,
                                      VersionID As String,
                                      WindowsUser As String,
                                      LocalIP As String,
                                      reqDisplayName As String,
                                      reqUsername As String,
                                      reqAuthUsername As String,
                                      reqPassword As String,
                                      reqIntUsername As String,
                                      reqIntPassword As String,
                                      errorIndex As AutoprovConsts.ErrorTypes,
                                      responseParams As String) As Boolean
            Dim logGUID As String = _
                HelpersObnorelPublic.Common.NewGUID(32)
            Dim fieldValues As New ArrayList()
            Dim result As Boolean = False

            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", logGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("schemeGUID", schemeGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("accountGUID", accountGUID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqLCID", reqLCID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqLIC", reqLIC))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LicenseKey", LicenseKey))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("VersionID", VersionID))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("WindowsUser", WindowsUser))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LocalIP", LocalIP))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqDisplayName", reqDisplayName))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqUsername", reqUsername))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqAuthUsername", reqAuthUsername))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqPassword", If(String.IsNullOrEmpty(reqPassword), "", "********")))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqIntUsername", reqIntUsername))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("reqIntPassword", If(String.IsNullOrEmpty(reqIntPassword), "", "********")))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("errorIndex", CInt(errorIndex)))
            fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("responseParams", ""))

            Try
                Dim dbTable As String = _
                    HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaLogs)

                result = HelpersObnorelPublic.SQL2.SaveRow(dbTable, fieldValues, "GUID", logGUID)
            Catch ex As Exception
                Dim msg As String = ex.Message
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Deletes poll rows of a scheme older than pollTimer plus 9 seconds. With pollTimer 60,
        ''' rows with a PollDate earlier than now minus 69 seconds are removed.
        ''' </summary>
        Public Shared Function removeOldPolls(schemeGUID As String, pollTimer As Integer) As Boolean
            pollTimer += 9

            Dim sb As New System.Text.StringBuilder()
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaPolls)
            Dim result As Boolean

            sb.AppendFormat("DELETE FROM {0}", dbTable)

            Select Case HelpersObnorelPublic.SQL2.GetDbType()
                Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                    ' Each branch writes the cut-off in its own database's date literal syntax.
                    ' For any other database type no date clause is added, and only the scheme
                    ' filter remains.
                    sb.AppendFormat(" WHERE PollDate<'{0}'", HelpersObnorelPublic.Common.MySqlDate(Now.AddSeconds(0 - pollTimer), True))
                Case HelpersObnorelPublic.SQL2.dbTypes.OleDb
                    sb.AppendFormat(" WHERE PollDate<#{0}#", HelpersObnorelPublic.Common.OleDbDate(Now.AddSeconds(0 - pollTimer), True))
                Case HelpersObnorelPublic.SQL2.dbTypes.SQLite
                    sb.AppendFormat(" WHERE PollDate<{0}", HelpersObnorelPublic.Common.SQLiteDate(Now.AddSeconds(0 - pollTimer)))
            End Select

            sb.AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))

            result = HelpersObnorelPublic.SQL2.ExecuteCommand(sb)

            Return result
        End Function

        ''' <summary>
        ''' Returns True when the scheme exists, is active, is not deleted and is still valid. The
        ''' MySql branch accepts a ValidUntil whose year is after 1899, or one that lies after
        ''' yesterday. The OleDb and SQLite branches accept a ValidUntil equal to the fixed default
        ''' date, or one after yesterday. Any other database type adds no validity clause.
        ''' </summary>
        Public Shared Function schemeIsActive(schemGUID As String) As Boolean
            Dim condition As New Text.StringBuilder()
            Dim dbTable As String
            Dim result As Boolean

            condition.AppendFormat(" GUID='{0}'", SqlText(schemGUID))
            condition.Append(" AND active=1")
            condition.Append(" AND Deleted=0")

            Select Case HelpersObnorelPublic.SQL2.GetDbType()
                Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                    condition.AppendFormat(" AND (YEAR(ValidUntil)>1899 OR ValidUntil>'{0}')", HelpersObnorelPublic.Common.MySqlDate(Today.AddDays(-1), False))
                Case HelpersObnorelPublic.SQL2.dbTypes.OleDb
                    condition.AppendFormat(" AND (ValidUntil=#{0}# OR ValidUntil>#{1}#)", HelpersObnorelPublic.Common.OleDbDate(New Date(1899, 12, 31), False), HelpersObnorelPublic.Common.OleDbDate(Today.AddDays(-1), False))
                Case HelpersObnorelPublic.SQL2.dbTypes.SQLite
                    condition.AppendFormat(" AND (ValidUntil={0} OR ValidUntil>{1})",
                                            HelpersObnorelPublic.Common.SQLiteDate(New Date(1899, 12, 31)),
                                            HelpersObnorelPublic.Common.SQLiteDate(Today.AddDays(-1)))
            End Select

            dbTable = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            result = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTable, condition.ToString()) > 0

            Return result
        End Function

        ''' <summary>
        ''' Returns maxLicences of an active, non-deleted scheme, converted to Integer by
        ''' SELECT_SCALAR_FROM_TABLE.
        ''' </summary>
        Public Shared Function schemeMaxLicences(schemGUID As String) As Integer
            Dim tableName As String = _
                HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim condition As String = String.Format("active=1 AND Deleted=0 AND GUID='{0}'", SqlText(schemGUID))
            Dim maxLicenses As Integer = _
                HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(tableName, "maxLicences", condition, GetType(Integer))

            Return maxLicenses
        End Function

        ''' <summary>
        ''' Adds at most one incoming-poll row per scheme and LICID per calendar month. The window
        ''' runs from the first day at midnight to one second before the next month; for a day in
        ''' March that is 1 March 00:00:00 to 31 March 23:59:59. Returns False when a row already
        ''' exists in the window.
        ''' </summary>
        <Obsolete()>
        Private Shared Function AddPollIncoming(schemeGUID As String, licid As String) As Boolean
            Dim tblIncomingPolls As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaIncomingPolls)
            Dim condition As New Text.StringBuilder()
            Dim thisMonthBeginn As Date = New Date(Today.Year, Today.Month, 1)
            Dim thisMonthEnd As Date = thisMonthBeginn.AddMonths(1).AddSeconds(-1)
            Dim fieldValues As ArrayList
            Dim result As Boolean

            condition.AppendFormat("SchemeGUID='{0}'", SqlText(schemeGUID))
            condition.AppendFormat(" AND LICID='{0}'", SqlText(licid))
            condition.AppendFormat(" AND CreatedDate BETWEEN '{0}' AND '{1}'",
                                   HelpersObnorelPublic.Common.MySqlDate(thisMonthBeginn, True),
                                   HelpersObnorelPublic.Common.MySqlDate(thisMonthEnd, True))

            If (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(tblIncomingPolls, condition.ToString()) = 0) Then
                fieldValues = New ArrayList
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", schemeGUID))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("LICID", licid))
                fieldValues.Add(New HelpersObnorelPublic.SQL2.FieldValue("CreatedDate", Now()))

                result = HelpersObnorelPublic.SQL2.SaveRow(tblIncomingPolls, fieldValues, "GUID", "")
            Else
                result = False
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns messageXML of an active, non-deleted message by GUID.
        ''' </summary>
        Public Shared Function getMessage(messageGUID As String) As String
            Dim condition As String = _
                String.Format("active=1 AND Deleted=0 AND GUID='{0}'", SqlText(messageGUID))
            Dim message As String = _
                HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable_messages, "messageXML", condition, GetType(String))

            Return message
        End Function

        ''' <summary>
        ''' Returns messageXML for a message type and locale. When no row exists for lcid, the
        ''' lookup is repeated with the fixed LCID "1033". If lcid already is "1033" and no row
        ''' exists, reading from the missing row throws; the exception is caught and the result is
        ''' "". The messageType&gt;-1 term means a negative type never matches.
        ''' </summary>
        Public Shared Function getMessage(messageType As AutoprovConsts.MessageTypes, lcid As String) As String
            Dim tmpl As String = "active=1 AND Deleted=0 AND messageType>{0} AND messageType={1} AND LCID='{2}'"
            Dim condition As String = String.Format(tmpl, -1, CInt(messageType), SqlText(lcid))
            Dim dataRow As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable_messages, condition, True)
            Dim message As String

            If (dataRow Is Nothing And Not lcid = "1033") Then
                condition = String.Format(tmpl, -1, CInt(messageType), "1033")
                message = CStr(HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable_messages, "messageXML", condition, GetType(String)))
            Else
                Try
                    message = CStr(dataRow("messageXML"))
                Catch ex As Exception
                    message = ""
                End Try
            End If

            Return message
        End Function

        ''' <summary>
        ''' Returns all file rows of a scheme with all columns.
        ''' </summary>
        Public Shared Function GetFiles(schemeGUID As String) As DataTable
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaFiles)
            Dim condition As String = String.Format("SchemeGUID='{0}'", SqlText(schemeGUID))
            Dim dtFiles As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, condition, "")

            Return dtFiles
        End Function

        ''' <summary>
        ''' Returns False without touching the database.
        ''' </summary>
        Public Shared Function AddRequestedModules____OBSOLETE(licid As String,
                                                   listParams As List(Of AutoprovConsts.XWCG.xwcgModule)) As Boolean

            Return False
        End Function

        ''' <summary>
        ''' Reads SIP user, password and display name for a ticket from the ak_credentials table,
        ''' passing strTicket as the value and "strTicket" as the column name. Returns True when a
        ''' row was found. Any exception, including a failed conversion of a column value, gives
        ''' False, and ByRef values assigned before the failure stay set.
        ''' </summary>
        Public Shared Function GetSipCredentialsFrom_ak_credentials(strTicket As String,
                                                                    ByRef strSIPUser As String,
                                                                    ByRef strSIPPassword As String,
                                                                    ByRef strSIPDisplayName As String) As Boolean

            Dim success As Boolean = False
            Dim strTable As String = "ak_credentials"

            Try
                Dim dataRow As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(strTable, strTicket, "strTicket")

                If (Not dataRow Is Nothing) Then
                    success = True

                    strSIPUser = dataRow("strSIPUser")
                    strSIPPassword = dataRow("strSIPPassword")
                    strSIPDisplayName = dataRow("strSIPDisplayName")
                End If
            Catch ex As Exception
                success = False
            End Try


            Return success
        End Function

    End Class

    Public Class Schemes
        Private Shared _dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
        Private Shared _dbTableParams As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaParams)

        ''' <summary>
        ''' Returns all non-deleted schemes, active or not. GetAllParams below does the same for
        ''' parameters.
        ''' </summary>
        Public Shared Function GetAllSchemes() As DataTable
            Dim dtSchemes As DataTable
            dtSchemes = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(_dbTable, "Deleted=0", "")

            Return dtSchemes
        End Function

        Public Shared Function GetAllParams() As DataTable
            Dim dtParams As DataTable
            dtParams = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(_dbTableParams, "Deleted=0", "")

            Return dtParams
        End Function

        Public Class SchemePollTimer
            Public Property SchemeGUID As String
            Public Property PollTimer As Integer
        End Class

        ''' <summary>
        ''' Returns the GUIDs of schemes that are active, not deleted, allow polling, are valid
        ''' today, and have a pollTimer longer than globalPollTimer. A scheme counts as valid when
        ''' its ValidUntil year is 1899 or ValidUntil is today or later. The list holds GUID values
        ''' only, and the condition uses the MySQL functions YEAR and CURDATE.
        ''' </summary>
        Public Shared Function GetSchemePollTimers(globalPollTimer As Integer) As ArrayList
            Dim condition As String = String.Format("deleted=0 AND active=1 AND disablePoll=0 AND (YEAR(ValidUntil)=1899 OR ValidUntil>=CURDATE()) AND pollTimer>{0}", globalPollTimer)
            Dim querySchemes As String = String.Format("SELECT GUID FROM {0} WHERE {1}", _dbTable, condition)
            Dim schemeList As ArrayList = HelpersObnorelPublic.SQL2.GetArrayList(querySchemes)

            Return schemeList
        End Function

        ''' <summary>
        ''' Returns the PollTimer of one scheme, whether it is active or not.
        ''' </summary>
        Public Shared Function GetPollTimer(ByVal schemeGUID As String) As Integer
            Return HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(_dbTable, "PollTimer", String.Format("GUID='{0}'", SqlText(schemeGUID)), GetType(Integer))
        End Function

        ''' <summary>
        ''' Collects brand schemes whose params of the NinjaParams type contain the salt parameter
        ''' name. DataTable.Select narrows the rows with LIKE first. The value is then parsed from
        ''' the cleaned params with a semicolon as delimiter, and only non-empty salts are kept.
        ''' </summary>
        Public Shared Function OBSOLETE_MOVED_TO_LIBRARIES_____GetBrandsParamSalts() As Generic.List(Of AutoprovLibs.v2.Structures.BrandParamSalt)
            Dim sb As New System.Text.StringBuilder()
            Dim listOfBrandParamSalts As New List(Of AutoprovLibs.v2.Structures.BrandParamSalt)
            Dim dt As DataTable

            sb.AppendFormat("SELECT SCH.GUID, PAR.params FROM {0} AS SCH, {1} AS PAR", _dbTable, _dbTableParams)
            sb.Append(" WHERE SCH.GUID=PAR.SchemeGUID")
            sb.Append(" AND SCH.IsBrand=1")
            sb.AppendFormat(" AND PAR.paramsType={0}", CInt(AutoprovConsts.ParamsTypes.NinjaParams))

            dt = HelpersObnorelPublic.SQL2.GetDataTable(sb)

            For Each dataRow In dt.Select(String.Format("params LIKE '%{0}%'", AutoprovConsts.Ninja.Params.WebApp_ParamSalt))
                Dim strParams, strParamSalt As String

                strParams = HelpersAutoprov.Params.GetCleanParams(dataRow("params"))

                strParamSalt = HelpersAutoprov.Params.GetParamValue(strParams, AutoprovConsts.Ninja.Params.WebApp_ParamSalt, HelpersAutoprov.Params.paramsListDelimiter.Semicolon)

                If (strParamSalt > "") Then _
                    listOfBrandParamSalts.Add(New AutoprovLibs.v2.Structures.BrandParamSalt(dataRow("GUID"), strParamSalt))
            Next

            Return listOfBrandParamSalts
        End Function

    End Class

    ''' <summary>
    ''' Poll-related queries: bulk data for the poller, per-scheme and per-account polls, and counts
    ''' of recent polls.
    ''' </summary>
    Public Class Poll

        ''' <summary>
        ''' Loads everything the poller needs into one DataSet of six tables. They hold active
        ''' schemes, their active groups, the active accounts of those groups, unexpired reload
        ''' actions, unexpired messages, and the message-editor rows those messages point to. Each
        ''' step feeds the GUIDs it found into the next query's IN list.
        ''' </summary>
        Public Shared Function GetPollData() As System.Data.DataSet
            Dim dsResult As New System.Data.DataSet("PollData")
            Dim dbTableSchemes As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim dbTableGroups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim dbTableAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim dbTableAccountReloads As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountReloads)
            Dim dbTableMessages As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountMessages)
            Dim dbTableMessageEditor As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaMessageEditor)

            Dim sqlSchemes As String = "GUID, pollIndex, priorPoll, pollTimer, maxLicences, ValidUntil"
            Dim conditions As String = "active=1 AND Deleted=0"
            Dim dtSchemes As DataTable = _
                HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableSchemes, sqlSchemes,
                                                            "", HelpersObnorelPublic.SQL2.OrderBY.NONE,
                                                            conditions, 0)
            Dim arrListSchemes_GUIDs As New ArrayList()
            Dim dtPollGroups As DataTable
            Dim dtPollAccounts As DataTable
            Dim dtPollReloads As DataTable
            Dim dtPollMessages As DataTable
            Dim dtPollMessageEditor As DataTable

            For Each dataRow As DataRow In dtSchemes.Rows()
                arrListSchemes_GUIDs.Add(dataRow("GUID"))
            Next

            ' An empty GUID list gets one "" entry, so the IN list reads ('') rather than () and
            ' the query still parses; it then matches only rows with an empty GUID. The same
            ' applies to groups and message editors below.
            If (arrListSchemes_GUIDs.Count = 0) Then arrListSchemes_GUIDs.Add("")

            Dim schemeGUIDs As String = HelpersObnorelPublic.Common.ArrayToString(arrListSchemes_GUIDs, ",", "'", "'")

            Dim sqlPollGroups As String = "GUID, SchemeGUID, pollIndex, priorPoll"
            Dim conditionGroups As String = String.Format("active=1 AND Deleted=0 AND SchemeGUID IN ({0})", schemeGUIDs)

            dtPollGroups = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableGroups, sqlPollGroups,
                                                                       "", HelpersObnorelPublic.SQL2.OrderBY.NONE,
                                                                       conditionGroups, 0)

            Dim arrListGroups_GUIDs As New ArrayList()
            For Each dataRow As DataRow In dtPollGroups.Rows()
                arrListGroups_GUIDs.Add(dataRow("GUID"))
            Next

            If (arrListGroups_GUIDs.Count = 0) Then arrListGroups_GUIDs.Add("")
            Dim groupGUIDs As String = HelpersObnorelPublic.Common.ArrayToString(arrListGroups_GUIDs, ",", "'", "'")

            Dim sqlPollAccounts As String = "GUID, SchemeGUID, GroupGUID, pollIndex"
            Dim conditionAccounts As String = String.Format("active=1 AND Deleted=0 AND GroupGUID IN ({0})", groupGUIDs)
            dtPollAccounts = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableAccounts, sqlPollAccounts,
                                                                       "", HelpersObnorelPublic.SQL2.OrderBY.NONE,
                                                                       conditionAccounts, 0)

            Dim sqlPollReloads As String = "GUID, SchemeGUID, AccountGUID, PollActionID, PollDateLimit"
            ' Reload and message rows are filtered by scheme only, not by the selected groups or
            ' accounts, and only while their date limit lies ahead of now.
            Dim conditionReloads As String = String.Format("SchemeGUID IN ({0}) AND PollActionID>'' AND {1}", schemeGUIDs, FieldDateLimit("PollDateLimit"))
            dtPollReloads = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableAccountReloads, sqlPollReloads,
                                                                       "", HelpersObnorelPublic.SQL2.OrderBY.NONE,
                                                                       conditionReloads, 0)

            Dim sqlPollMessages As String = "GUID, MessageEditorGUID, SchemeGUID, GroupGUID, AccountGUID, PollMessageID, MessageDateLimit, CreatedDate"
            Dim conditionMessages As String = String.Format("SchemeGUID IN ({0}) AND PollMessageID>'' AND {1}", schemeGUIDs, FieldDateLimit("MessageDateLimit"))
            dtPollMessages = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableMessages, sqlPollMessages,
                                                                       "", HelpersObnorelPublic.SQL2.OrderBY.NONE,
                                                                       conditionMessages, 0)

            Dim arrListMessageEditor_GUIDs As New ArrayList()
            For Each dataRow As DataRow In dtPollMessages.Rows()
                arrListMessageEditor_GUIDs.Add(dataRow("MessageEditorGUID"))
            Next

            If (arrListMessageEditor_GUIDs.Count = 0) Then arrListMessageEditor_GUIDs.Add("")

            Dim messageEditorGUIDs As String = HelpersObnorelPublic.Common.ArrayToString(arrListMessageEditor_GUIDs, ",", "'", "'")

            Dim sqlPollMessageEditor As String = "*"
            Dim conditionMessageEditor As String = String.Format("GUID IN ({0})", messageEditorGUIDs)
            dtPollMessageEditor = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableMessageEditor, sqlPollMessageEditor,
                                                                       "", HelpersObnorelPublic.SQL2.OrderBY.NONE,
                                                                       conditionMessageEditor, 0)

            ' Each table is renamed right after it is added, through the last index, so the names
            ' follow the order of the Add calls.
            dsResult.Tables.Add(dtSchemes)
            dsResult.Tables(dsResult.Tables.Count() - 1).TableName = "PollSchemes"
            dsResult.Tables.Add(dtPollGroups)
            dsResult.Tables(dsResult.Tables.Count() - 1).TableName = "PollGroups"
            dsResult.Tables.Add(dtPollAccounts)
            dsResult.Tables(dsResult.Tables.Count() - 1).TableName = "PollAccounts"
            dsResult.Tables.Add(dtPollReloads)
            dsResult.Tables(dsResult.Tables.Count() - 1).TableName = "PollReloads"
            dsResult.Tables.Add(dtPollMessages)
            dsResult.Tables(dsResult.Tables.Count() - 1).TableName = "PollMessages"
            dsResult.Tables.Add(dtPollMessageEditor)
            dsResult.Tables(dsResult.Tables.Count() - 1).TableName = "PollMessageEditor"

            Return dsResult
        End Function

        ''' <summary>
        ''' Entry point for a client poll. pollIndex starts at -1. With an account GUID the account
        ''' path runs; with only a scheme GUID the scheme path runs. With neither, the caller gets
        ''' -1 and its other ByRef values unchanged.
        ''' </summary>
        Public Shared Sub GetPoll(ByVal schemeGUID As String,
                                  ByVal accountGUID As String,
                                  ByRef pollIndex As AutoprovConsts.Polls,
                                  ByRef pollActionId As String,
                                  ByRef pollMessage As String,
                                  ByRef pollMessageId As String)
            pollIndex = -1
            If (accountGUID = "") Then
                If (schemeGUID > "") Then _
                    GetSchemePoll(schemeGUID, accountGUID, pollIndex, pollActionId, pollMessage, pollMessageId)
            Else
                GetAccountPoll(schemeGUID, accountGUID, pollIndex, pollActionId, pollMessage, pollMessageId)
            End If
        End Sub

        ''' <summary>
        ''' Scheme-wide poll. It reads the pollIndex of an active scheme and checks reload actions
        ''' and messages only when that value is above 0. A pending reload switches pollIndex to
        ''' StartAuto and returns its stored action ID. The oldest unexpired message is consumed:
        ''' its row is deleted as soon as it is read, so each message reaches one poll only.
        ''' </summary>
        Private Shared Sub GetSchemePoll(ByVal schemeGUID As String,
                                         ByVal accountGUID As String,
                                         ByRef pollIndex As AutoprovConsts.Polls,
                                         ByRef pollActionId As String,
                                         ByRef pollMessage As String,
                                         ByRef pollMessageId As String)

            Dim radioButtonsSelected As Boolean = False
            Dim dbTableSchemes As String = _
                HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim sb As New Text.StringBuilder

            sb.AppendFormat(" GUID='{0}'", SqlText(schemeGUID))
            sb.AppendFormat(" AND pollIndex>{0}", -1)
            sb.Append(" AND active=1")
            sb.Append(" AND Deleted=0")

            pollIndex = _
                HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTableSchemes, "pollIndex", sb.ToString(), GetType(Integer))

            If (pollIndex > 0) Then
                sb = New Text.StringBuilder()
                sb.AppendFormat(" SchemeGUID='{0}'", SqlText(schemeGUID))
                sb.Append(" AND PollActionID>''")
                sb.AppendFormat(" AND {0}", FieldDateLimit("PollDateLimit"))

                Dim dbTablePolls As String = _
                    HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountReloads)
                Dim foundPollActionId As String = _
                    HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTablePolls, "PollActionID", sb.ToString(), GetType(String))

                ' A non-empty action ID switches the client to StartAuto. The reload row itself is
                ' not deleted here, unlike in the account path.
                If (foundPollActionId > "") Then
                    pollIndex = AutoprovConsts.Polls.StartAuto
                    pollActionId = foundPollActionId
                End If

                Dim dbTableMessages = _
                    HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountMessages)
                Dim sbMessages As New Text.StringBuilder()

                sbMessages.AppendFormat("SELECT * FROM {0}", dbTableMessages)
                sbMessages.Append(" WHERE PollMessageID>''")
                sbMessages.AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))
                sbMessages.AppendFormat(" AND {0}", FieldDateLimit("MessageDateLimit"))
                sbMessages.Append(" ORDER BY CreatedDate ASC")
                sbMessages.Append(" LIMIT 1")
                Dim dataRowMessage As DataRow = HelpersObnorelPublic.SQL2.GetDataRow(sbMessages.ToString())

                If (Not dataRowMessage Is Nothing) Then
                    ' The message row is deleted before its editor row is read. If the editor row
                    ' is missing, pollMessageId is still returned but pollMessage stays unset.
                    HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(dbTableMessages, dataRowMessage("GUID"))

                    pollMessageId = CStr(dataRowMessage("PollMessageID"))

                    Dim dbTableMessageEditor = _
                        HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaMessageEditor)
                    Dim dataRowMessageEditor As DataRow = _
                        HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTableMessageEditor, CStr(dataRowMessage("MessageEditorGUID")))

                    If (Not dataRowMessageEditor Is Nothing) Then
                        Dim messageText As String = CStr(dataRowMessageEditor("Message"))
                        ' The text is Base64-encoded before it becomes the element content, and
                        ' Position is written as the member name of MessagePosition.
                        messageText = HelpersObnorelPublic.Common.Base64Encode(messageText)

                        Dim messagePosition As String = System.Enum.GetName(GetType(AutoprovConsts.Intern.MessagePosition), dataRowMessageEditor("Position"))
                        Dim messageXML As Text.StringBuilder = New Text.StringBuilder()

                        messageXML.Append("<Message")
                        messageXML.AppendFormat(" Width=""{0}""", dataRowMessageEditor("Width"))
                        messageXML.AppendFormat(" Height=""{0}""", dataRowMessageEditor("Height"))
                        messageXML.AppendFormat(" Modal=""{0}""", dataRowMessageEditor("Modal"))
                        messageXML.AppendFormat(" FadeInMS=""{0}""", dataRowMessageEditor("FadeInMs"))
                        messageXML.AppendFormat(" FormBorder=""{0}""", dataRowMessageEditor("FormBorder"))

                        messageXML.AppendFormat(" Position=""{0}""", messagePosition)
                        messageXML.AppendFormat(" TopMost=""{0}""", dataRowMessageEditor("TopMost"))
                        messageXML.AppendFormat(">{0}</Message>", messageText)

                        pollMessage = messageXML.ToString()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Counts polls newer than pollTimer plus one second, optionally excluding one LICID and
        ''' limited to one scheme. An empty licID or schemeGUID drops that filter, and the leading
        ''' 1=1 lets every filter start with AND.
        ''' </summary>
        Public Shared Function __OLD__getActivePolls(pollTimer As Integer, schemeGUID As String, licID As String) As Integer
            Dim sb As New System.Text.StringBuilder()

            sb.Append(" 1=1")
            If (licID > "") Then _
                sb.AppendFormat(" AND LICID<>'{0}'", SqlText(licID))
            If (schemeGUID > "") Then _
                sb.AppendFormat(" AND SchemeGUID='{0}'", SqlText(schemeGUID))

            Select Case HelpersObnorelPublic.SQL2.GetDbType()
                Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                    sb.AppendFormat(" AND PollDate>'{0}'", HelpersObnorelPublic.Common.MySqlDate(Now.AddSeconds(0 - pollTimer - 1), True))
                Case HelpersObnorelPublic.SQL2.dbTypes.OleDb
                    sb.AppendFormat(" AND PollDate>#{0}#", HelpersObnorelPublic.Common.OleDbDate(Now.AddSeconds(0 - pollTimer - 1), True))
                Case HelpersObnorelPublic.SQL2.dbTypes.SQLite
                    sb.AppendFormat(" AND PollDate>{0}", HelpersObnorelPublic.Common.SQLiteDate(Now.AddSeconds(0 - pollTimer - 1)))
            End Select

            Dim dbTable = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaPolls)
            Dim activePolls As Integer = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTable, sb.ToString())

            Return activePolls
        End Function

        ''' <summary>
        ''' Counts polls of the last pollTimer seconds across all active, non-deleted schemes, using
        ''' MySQL DATE_ADD.
        ''' </summary>
        Public Shared Function GetActivePollsAllSchemes(pollTimer As Integer) As Integer
            Dim dbTablePolls As String = _
                HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaPolls)
            Dim conditions As New ArrayList()
            Dim strConditions As String
            Dim activePolls As Integer

            conditions.Add("SchemeGUID IN (SELECT GUID FROM ninja_schemes WHERE Deleted=0 AND active=1)")
            conditions.Add(String.Format("PollDate>DATE_ADD(NOW(), INTERVAL -{0} SECOND)", pollTimer))

            strConditions = HelpersObnorelPublic.Common.ArrayToString(conditions, " AND ")
            activePolls = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTablePolls, strConditions)

            Return activePolls
        End Function

        ''' <summary>
        ''' Same count for one scheme.
        ''' </summary>
        Public Shared Function GetActivePollsScheme(pollTimer As Integer, schemeGUID As String) As Integer
            Dim dbTablePolls As String = _
                HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaPolls)
            Dim conditions As New ArrayList()
            Dim strConditions As String
            Dim activePolls As Integer

            conditions.Add(String.Format("SchemeGUID='{0}'", SqlText(schemeGUID)))
            conditions.Add(String.Format("PollDate>DATE_ADD(NOW(), INTERVAL -{0} SECOND)", pollTimer))

            strConditions = HelpersObnorelPublic.Common.ArrayToString(conditions, " AND ")
            activePolls = HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTablePolls, strConditions)

            Return activePolls
        End Function

        ''' <summary>
        ''' Returns per-scheme poll counts over the last pollTimer plus one second, one row per
        ''' scheme that has polls; schemes without polls do not appear. The date is formatted with
        ''' MySqlDate whatever GetDbType returns.
        ''' </summary>
        Private Shared Function GetActivePolls(pollTimer As Integer, schemeGUIDs As ArrayList) As Generic.List(Of AutoprovLibs.v2.Structures.DB.poll_requests_counter)

            Dim dbTablePolls As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaPolls)
            Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
            Dim pollDate As DateTime = Now.AddSeconds(0 - pollTimer - 1)
            Dim dbType As HelpersObnorelPublic.SQL2.dbTypes = HelpersObnorelPublic.SQL2.GetDbType()

            Dim dt As DataTable
            Dim listOfPollCounter As Generic.List(Of AutoprovLibs.v2.Structures.DB.poll_requests_counter)

            sb.Append("SELECT SchemeGUID, COUNT(*) AS PollCount")
            sb.AppendFormat(" FROM {0}", dbTablePolls)
            sb.AppendFormat(" WHERE PollDate>'{0}'", HelpersObnorelPublic.Common.MySqlDate(pollDate, True))
            sb.AppendFormat(" AND SchemeGUID IN ({0})", HelpersObnorelPublic.Common.ArrayToString(schemeGUIDs, ",", "'", "'"))
            sb.Append(" GROUP BY SchemeGUID")
            dt = HelpersObnorelPublic.SQL2.GetDataTable(sb)
            listOfPollCounter = HelpersObnorelPublic.Data.DataTableToList(Of AutoprovLibs.v2.Structures.DB.poll_requests_counter)(dt)

            Return listOfPollCounter
        End Function

        ''' <summary>
        ''' Builds a condition of the form fieldName &gt; now in the date syntax of the current
        ''' database. For any other database type it returns an empty string.
        ''' </summary>
        Private Shared Function FieldDateLimit(ByVal fieldName As String) As String
            Dim condition As String = ""

            Select Case HelpersObnorelPublic.SQL2.GetDbType()
                Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                    condition = String.Format("{0}>'{1}'", fieldName, HelpersObnorelPublic.Common.MySqlDate(Now, True))
                Case HelpersObnorelPublic.SQL2.dbTypes.OleDb
                    condition = String.Format("{0}>#{1}#", fieldName, HelpersObnorelPublic.Common.OleDbDate(Now, True))
                Case HelpersObnorelPublic.SQL2.dbTypes.SQLite
                    condition = String.Format("{0}>{1}", fieldName, HelpersObnorelPublic.Common.SQLiteDate(Now))
            End Select

            Return condition
        End Function

        ''' <summary>
        ''' Account poll. The poll index comes from the account, then the group, then the scheme.
        ''' The group value replaces the current one when that is Unset or the group has priorPoll,
        ''' and the scheme value is applied the same way. With account 2, group 3 without priorPoll
        ''' and scheme 5 with priorPoll, assuming 2 is not Unset, the result goes 2, then 2, then 5.
        ''' Pending reload rows switch the result to StartAuto with a new GetRandomString(6) action
        ''' ID, and only then is a message consumed. Returns whether a reload was found.
        ''' </summary>
        Private Shared Function GetAccountPoll(ByVal schemeGUID As String,
                                               ByVal accountGUID As String,
                                               ByRef pollIndex As AutoprovConsts.Polls,
                                               ByRef pollActionId As String,
                                               ByRef pollMessage As String,
                                               ByRef pollMessageId As String) As Boolean

            Dim dbTableSchemes = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim dbTableGroups = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
            Dim dbTableAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
            Dim dbTablePolls = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountReloads)
            Dim dbTableMessages = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountMessages)
            Dim dbTableMessageEditor = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaMessageEditor)

            Dim radioButtonsSelected As Boolean = False

            Dim sbSelect As New Text.StringBuilder()
            Dim dataRowSelect As DataRow

            sbSelect.Append("SELECT")
            sbSelect.Append(" sch.priorPoll AS priorPollScheme, sch.pollIndex AS pollIndexScheme,")
            sbSelect.Append(" gro.priorPoll AS priorPollGroup, gro.pollIndex AS pollIndexGroup,")
            sbSelect.Append(" acc.pollIndex AS pollIndexAccount")
            sbSelect.AppendFormat(" FROM {0} AS sch, {1} AS gro, {2} AS acc", dbTableSchemes, dbTableGroups, dbTableAccounts)
            sbSelect.AppendFormat(" WHERE acc.GUID='{0}'", SqlText(accountGUID))
            sbSelect.Append(" AND acc.GroupGUID=gro.GUID")
            sbSelect.Append(" AND gro.SchemeGUID=sch.GUID")
            sbSelect.Append(" AND sch.Deleted=0")
            sbSelect.Append(" AND sch.active=1")
            sbSelect.Append(" AND gro.Deleted=0")
            sbSelect.Append(" AND gro.active=1")
            sbSelect.Append(" AND acc.Deleted=0")
            sbSelect.Append(" AND acc.active=1")

            dataRowSelect = HelpersObnorelPublic.SQL2.GetDataRow(sbSelect.ToString())

            ' When the account, group and scheme chain is not found active, pollIndex keeps the -1
            ' set by GetPoll, but reloads are still checked below.
            If (Not dataRowSelect Is Nothing) Then
                Dim priorPollScheme As Boolean = CBool(dataRowSelect("priorPollScheme"))
                Dim pollIndexScheme As Integer = CInt(dataRowSelect("pollIndexScheme"))
                Dim priorPollGroup As Boolean = CBool(dataRowSelect("priorPollGroup"))
                Dim pollIndexGroup As Integer = CInt(dataRowSelect("pollIndexGroup"))
                Dim pollIndexAccount As Integer = CInt(dataRowSelect("pollIndexAccount"))

                pollIndex = pollIndexAccount
                If (pollIndex = AutoprovConsts.Polls.Unset Or priorPollGroup) Then
                    pollIndex = pollIndexGroup
                End If
                If (pollIndex = AutoprovConsts.Polls.Unset Or priorPollScheme) Then
                    pollIndex = pollIndexScheme
                End If
            End If

            Dim sbRadio As New Text.StringBuilder()
            sbRadio.AppendFormat("AccountGUID='{0}'", SqlText(accountGUID))

            Select Case HelpersObnorelPublic.SQL2.GetDbType()
                Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                    sbRadio.AppendFormat(" AND PollDateLimit>'{0}'", HelpersObnorelPublic.Common.MySqlDate(Now, True))
                Case HelpersObnorelPublic.SQL2.dbTypes.OleDb
                    sbRadio.AppendFormat(" AND PollDateLimit>#{0}#", HelpersObnorelPublic.Common.OleDbDate(Now, True))
                Case HelpersObnorelPublic.SQL2.dbTypes.SQLite
                    sbRadio.AppendFormat(" AND PollDateLimit>{0}", HelpersObnorelPublic.Common.SQLiteDate(Now))
            End Select

            If (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(dbTablePolls, sbRadio.ToString()) > 0) Then
                radioButtonsSelected = True
                pollIndex = AutoprovConsts.Polls.StartAuto
                pollActionId = HelpersObnorelPublic.Common.GetRandomString(6)

                ' All reload rows of the account are deleted, not only the unexpired ones, so one
                ' detection clears the account's queue.
                HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(dbTablePolls, accountGUID, "AccountGUID")
            End If

            If (radioButtonsSelected) Then
                Dim sbMessages As New Text.StringBuilder()
                sbMessages.AppendFormat("SELECT * FROM {0}", dbTableMessages)
                sbMessages.AppendFormat(" WHERE AccountGUID='{0}'", SqlText(accountGUID))

                Select Case HelpersObnorelPublic.SQL2.GetDbType()
                    Case HelpersObnorelPublic.SQL2.dbTypes.MySql
                        sbMessages.AppendFormat(" AND MessageDateLimit>'{0}'", HelpersObnorelPublic.Common.MySqlDate(Now, True))
                    Case HelpersObnorelPublic.SQL2.dbTypes.OleDb
                        sbMessages.AppendFormat(" AND MessageDateLimit>#{0}#", HelpersObnorelPublic.Common.OleDbDate(Now, True))
                    Case HelpersObnorelPublic.SQL2.dbTypes.SQLite
                        sbMessages.AppendFormat(" AND MessageDateLimit>{0}", HelpersObnorelPublic.Common.SQLiteDate(Now))
                End Select

                sbMessages.Append(" ORDER BY CreatedDate ASC")
                sbMessages.Append(" LIMIT 1")
                Dim dataRowMessage As DataRow = HelpersObnorelPublic.SQL2.GetDataRow(sbMessages.ToString())

                If (Not dataRowMessage Is Nothing) Then
                    HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(dbTableMessages, dataRowMessage("GUID"))

                    ' The message ID returned to the client is freshly generated rather than the
                    ' stored PollMessageID, unlike in the scheme path.
                    pollMessageId = HelpersObnorelPublic.Common.GetRandomString(6)
                    Dim dataRowMessageEditor As DataRow = _
                        HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTableMessageEditor, CStr(dataRowMessage("MessageEditorGUID")))

                    If (Not dataRowMessageEditor Is Nothing) Then
                        Dim messageText As String = CStr(dataRowMessageEditor("Message"))
                        messageText = HelpersObnorelPublic.Common.Base64Encode(messageText)

                        Dim messagePosition As String = System.Enum.GetName(GetType(AutoprovConsts.Intern.MessagePosition), dataRowMessageEditor("Position"))
                        Dim messageXML As Text.StringBuilder = New Text.StringBuilder()

                        messageXML.Append("<Message")
                        messageXML.AppendFormat(" Width=""{0}""", dataRowMessageEditor("Width"))
                        messageXML.AppendFormat(" Height=""{0}""", dataRowMessageEditor("Height"))
                        messageXML.AppendFormat(" Modal=""{0}""", dataRowMessageEditor("Modal"))
                        messageXML.AppendFormat(" FadeInMS=""{0}""", dataRowMessageEditor("FadeInMs"))
                        messageXML.AppendFormat(" FormBorder=""{0}""", dataRowMessageEditor("FormBorder"))

                        messageXML.AppendFormat(" Position=""{0}""", messagePosition)
                        messageXML.AppendFormat(" TopMost=""{0}""", dataRowMessageEditor("TopMost"))
                        messageXML.AppendFormat(">{0}</Message>", messageText)

                        pollMessage = messageXML.ToString()
                    End If
                End If
            End If

            Return radioButtonsSelected
        End Function

        ''' <summary>
        ''' Returns the ACS server of a scheme, only when ACSActive is 1.
        ''' </summary>
        Public Shared Function GetACSServer(schemeGUID As String) As String
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim condition As String = String.Format("GUID='{0}' AND ACSActive=1", SqlText(schemeGUID))
            Dim acsServer As String = HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "ACSServer", condition, GetType(String))

            Return acsServer
        End Function

    End Class

    ''' <summary>
    ''' Whole-database export and import as a serialised DataSet with a fixed transfer key, plus
    ''' scheme-wise export and import of accounts.
    ''' </summary>
    Public Class ImportExport

        ''' <summary>
        ''' Exports tables by enum name. A non-empty exportableTables list is used as it is;
        ''' otherwise every dbTables member not in notExportableTables is exported. With both lists
        ''' empty the DataSet stays empty. Tables are read under the enum member name, not through
        ''' GetTableName, and any table that fails to load is passed over silently.
        ''' </summary>
        Public Shared Function ExportDatabase(exportableTables() As AutoprovConsts.dbTables,
                                              notExportableTables() As AutoprovConsts.dbTables) As Byte()
            Dim dataSet As New DataSet()
            Dim listOfTables As New ArrayList()
            Dim result As Byte()

            If (exportableTables IsNot Nothing AndAlso exportableTables.Length > 0) Then
                Dim dbTable As AutoprovConsts.dbTables

                For Each dbTable In exportableTables
                    listOfTables.Add([Enum].GetName(GetType(AutoprovConsts.dbTables), dbTable))
                Next

            ElseIf (notExportableTables IsNot Nothing AndAlso notExportableTables.Length > 0) Then
                Dim dbTable As AutoprovConsts.dbTables
                Dim p As Integer

                For Each dbTable In [Enum].GetValues(GetType(AutoprovConsts.dbTables))
                    p = Array.IndexOf(notExportableTables, dbTable)
                    If (p < 0) Then _
                        listOfTables.Add([Enum].GetName(GetType(AutoprovConsts.dbTables), dbTable))
                Next
            End If

            For Each tableName As String In listOfTables
                Dim dataTable As DataTable = Nothing

                Try
                    dataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tableName, "", "")
                    dataSet.Tables.Add(dataTable)
                    dataSet.Tables(dataSet.Tables.Count - 1).TableName = tableName
                Catch

                End Try
            Next

            result =
                HelpersObnorelPublic.Data.SerializeDataset(dataSet, True,
                                                           "YOUR_DB_TRANSFER_KEY")

            Return result
        End Function

        ''' <summary>
        ''' Imports a DataSet produced by the export methods. For each table with columns, it
        ''' optionally clears the target, keeps only columns the target has, and drops
        ''' robotimestamp. A scheme whose phoneId is already in use gets a new one. All rows are
        ''' then saved in one SaveMultiRows call keyed on the first column. cntTables and cntRows
        ''' count successful saves, and errors counts tables whose save threw. The function itself
        ''' returns True in every path.
        ''' </summary>
        Public Shared Function ImportData(data() As Byte,
                                           clearBeforeImport As Boolean,
                                           ByRef cntTables As Integer,
                                           ByRef cntRows As Integer,
                                           ByRef errors As Integer) As Boolean
            Dim ds As DataSet = _
                HelpersObnorelPublic.Data.DeserializeDataset(data, True,
                                                             "YOUR_DB_TRANSFER_KEY")

            cntTables = 0
            cntRows = 0
            errors = 0

            If (Not ds Is Nothing) Then
                For Each dataTable As DataTable In ds.Tables()
                    Dim tableName As String = dataTable.TableName
                    Dim dataColumns As DataColumnCollection = dataTable.Columns

                    If (dataColumns.Count > 0) Then
                        Dim firstFieldName As String = dataColumns(0).ColumnName
                        Dim firstFieldsType As Type = dataColumns(0).DataType

                        ' The table is cleared before any rows are saved. If the save then throws,
                        ' the table stays empty and only errors is incremented.
                        If (clearBeforeImport) Then _
                            HelpersObnorelPublic.SQL2.CLEAR_TABLE(tableName)

                        ' A LIMIT 0 select yields the target's columns without rows; they are used
                        ' to drop exported columns the target lacks.
                        Dim sqlColumns As DataColumnCollection = _
                            HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE_LIMIT_0(tableName).Columns
                        Dim fieldsToImport As New List(Of List(Of HelpersObnorelPublic.SQL2.FieldValue))

                        For Each dataRow As DataRow In dataTable.Rows()
                            Dim row As New List(Of HelpersObnorelPublic.SQL2.FieldValue)

                            For Each dataColumn As DataColumn In dataColumns
                                Dim fieldName As String = dataColumn.ColumnName

                                If (sqlColumns.Contains(fieldName)) Then
                                    Dim fieldValue As Object = dataRow(fieldName)

                                    If (tableName = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes) And
                                        fieldName.ToLower() = "phoneid") Then

                                        ' ExistingValue receives an empty GUID, so any scheme row
                                        ' already holding that phoneId triggers a replacement with
                                        ' a new GUID.
                                        If (Queries2.Common.ExistingValue("", AutoprovConsts.dbTables.NinjaSchemes, fieldName, fieldValue, GetType(String))) Then _
                                            fieldValue = HelpersObnorelPublic.Common.NewGUID(32)
                                    End If

                                    ' robotimestamp is dropped whatever the case of its column
                                    ' name.
                                    If (fieldName.ToLower() <> "robotimestamp") Then
                                        row.Add(New HelpersObnorelPublic.SQL2.FieldValue(fieldName, fieldValue))
                                    End If
                                End If
                            Next

                            fieldsToImport.Add(row)
                        Next

                        Try
                            If (fieldsToImport.Count > 0) Then
                                Dim rowsInserted As Integer = 0

                                ' rowsInserted is filled by SaveMultiRows. A False return adds
                                ' nothing to the counters and is not counted as an error.
                                If (HelpersObnorelPublic.SQL2.SaveMultiRows(tableName, fieldsToImport, firstFieldName, firstFieldsType, True, rowsInserted)) Then
                                    cntTables += 1
                                    cntRows += rowsInserted
                                End If
                            End If
                        Catch ex As Exception
                            errors += 1
                            HelpersAutoprov.Log.WriteLog("ImportDatabase",
                                                         String.Format("Table: {0}, Exception: {1}", tableName, ex.Message))
                        End Try
                    End If
                Next

                ds.Dispose()
                ds = Nothing
            End If

            Return True
        End Function

        ''' <summary>
        ''' Saves one auto-backup summary row with the data length and the table, row and error
        ''' counts.
        ''' </summary>
        Public Shared Function SaveAutoBackup(dataLength As Integer,
                                              cntTables As Integer,
                                              cntRows As Integer,
                                              cntErrors As Integer) As Boolean

            Dim fvList As New ArrayList()
            Dim result As Boolean

            fvList.Add(New HelpersObnorelPublic.SQL2.FieldValue("DataLength", dataLength))
            fvList.Add(New HelpersObnorelPublic.SQL2.FieldValue("CntTables", cntTables))
            fvList.Add(New HelpersObnorelPublic.SQL2.FieldValue("CntRows", cntRows))
            fvList.Add(New HelpersObnorelPublic.SQL2.FieldValue("CntErrors", cntErrors))

            result =
                HelpersObnorelPublic.SQL2.SaveRow(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.ImportExportAutoBackups),
                                                  fvList, "GUID", "")

            Return result
        End Function

        ''' <summary>
        ''' Appends one table filtered by condition and names it after the resolved table name.
        ''' ExportSchemes relies on that name to find tables in the DataSet.
        ''' </summary>
        Private Shared Sub ExportDT(ByRef DS As DataSet,
                                    dbTable As AutoprovConsts.dbTables,
                                    condition As String)
            Dim tableName As String = HelpersAutoprov.DB.GetTableName(dbTable)
            Dim dataTable As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(tableName, condition, "")

            DS.Tables.Add(dataTable)
            DS.Tables(DS.Tables.Count() - 1).TableName = tableName
        End Sub

        ''' <summary>
        ''' Exports schemes and their dependent rows into DS, creating DS when it is Nothing. An
        ''' empty schemeGUID exports every non-deleted scheme. Params, groups and accounts are
        ''' limited to the exported schemes and must not be deleted. Files are selected by scheme
        ''' only, and credentials by the GUIDs of the exported accounts. When no scheme matches,
        ''' nothing dependent is exported.
        ''' </summary>
        Public Shared Sub ExportSchemes(ByRef DS As DataSet,
                                        schemeGUID As String)
            Dim condition As String
            Dim arrayList As ArrayList
            Dim dataTable As DataTable

            If (DS Is Nothing) Then DS = New DataSet()

            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            condition = "Deleted=0" & IIf(schemeGUID = "",
                                          "",
                                          String.Format(" AND GUID='{0}'", SqlText(schemeGUID)))
            dataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, condition, "")
            DS.Tables.Add(dataTable)
            DS.Tables(DS.Tables.Count() - 1).TableName = dbTable

            arrayList = New ArrayList()
            For Each dataRow As DataRow In dataTable.Rows
                arrayList.Add(dataRow("GUID"))
            Next

            If (arrayList.Count > 0) Then
                Dim dataTableParams As DataTable

                condition = String.Format("Deleted=0 AND schemeGUID IN ({0})",
                                          HelpersObnorelPublic.Common.ArrayToString(arrayList, ",", "'", "'"))
                dbTable = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaParams)
                dataTableParams = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, condition, "")

                ' ExportData may already have added the params table holding error params. Merging
                ' avoids adding a second table under the same name.
                If (DS.Tables.Contains(dbTable)) Then
                    DS.Tables(dbTable).Merge(dataTableParams)
                Else
                    DS.Tables.Add(dataTableParams)
                    DS.Tables(DS.Tables.Count() - 1).TableName = dbTable
                End If

                ' Replace strips the Deleted filter, so files are exported for the schemes without
                ' any Deleted condition.
                ExportDT(DS, AutoprovConsts.dbTables.NinjaFiles, Replace(condition, "Deleted=0 AND ", ""))
                ExportDT(DS, AutoprovConsts.dbTables.NinjaGroups, condition)
                ExportDT(DS, AutoprovConsts.dbTables.NinjaAccounts, condition)

                arrayList = New ArrayList()
                ' Account GUIDs are read back from the DataSet table just added, so only exported
                ' accounts contribute credentials.
                For Each dataRow As DataRow In DS.Tables(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)).Rows
                    arrayList.Add(dataRow("GUID"))
                Next

                If (arrayList.Count > 0) Then
                    condition = String.Format("AccountGUID IN ({0})",
                                              HelpersObnorelPublic.Common.ArrayToString(arrayList, ",", "'", "'"))
                    ExportDT(DS, AutoprovConsts.dbTables.NinjaAccountCredentials, condition)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Builds the full export. Config and settings are always included; agents, messages, error
        ''' params and schemes are added as requested. The result is serialised with the fixed
        ''' transfer key, and DataSetName is set only when schemes were included. Error params are
        ''' added before ExportSchemes so that its merge finds them.
        ''' </summary>
        Public Shared Function ExportData(ByVal doExportAgents As Boolean,
                                         ByVal doExportSchemes As Boolean,
                                         ByVal doExportParamsError As Boolean,
                                         ByVal doExportMessages As Boolean) As Byte()
            Dim result As Byte()
            Dim DS As DataSet = New DataSet()

            ExportDT(DS, AutoprovConsts.dbTables.NinjaConfig, "Deleted=0")
            ExportDT(DS, AutoprovConsts.dbTables.Settings, "")

            If (doExportAgents) Then _
                ExportDT(DS, AutoprovConsts.dbTables.NinjaAgents, "Deleted=0")

            If (doExportMessages) Then _
                ExportDT(DS, AutoprovConsts.dbTables.NinjaMessages, "Deleted=0")

            If (doExportParamsError) Then _
                ExportDT(DS, AutoprovConsts.dbTables.NinjaParams, String.Format("Deleted=0 AND paramsType={0}", CInt(AutoprovConsts.ParamsTypes.OnlyErrorException)))

            If (doExportSchemes) Then
                ExportSchemes(DS, "")

                DS.DataSetName = "WholeDatabase"
            End If

            result = HelpersObnorelPublic.Data.SerializeDataset(DS, True, "YOUR_DB_TRANSFER_KEY")

            Return result
        End Function

    End Class

    ''' <summary>
    ''' Imports accounts, with their PC info and credentials, into one group.
    ''' </summary>
    Public Class ImportAccounts
        Private Shared table_groups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaGroups)
        Private Shared table_accounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccounts)
        Private Shared table_accountCredentials As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaAccountCredentials)

        ''' <summary>
        ''' Returns True when the group exists and belongs to the scheme.
        ''' </summary>
        Public Shared Function GroupExists(SchemeGUID As String,
                                           GroupGUID As String) As Boolean
            Dim condition As String = String.Format("GUID='{0}' AND SchemeGUID='{1}'", SqlText(GroupGUID), SqlText(SchemeGUID))
            Dim result As Boolean = (HelpersObnorelPublic.SQL2.SELECT_COUNT_FROM_TABLE(table_groups, condition) > 0)

            Return result
        End Function

        ''' <summary>
        ''' Deletes all accounts of the group and their credentials. Credentials go first because
        ''' they are found through the accounts' GUIDs, which could no longer be read once the
        ''' accounts are gone. Returns the result of the account delete.
        ''' </summary>
        Public Shared Function RemoveExstingAccounts(GroupGUID As String) As Boolean
            Dim sqlSelect As String = _
                String.Format("SELECT GUID FROM {0} WHERE GroupGUID='{1}'", table_accounts, SqlText(GroupGUID))
            Dim listOfGUIDs As ArrayList = HelpersObnorelPublic.SQL2.GetArrayList(sqlSelect)

            If (listOfGUIDs.Count > 0) Then
                sqlSelect = _
                    String.Format("DELETE FROM {0} WHERE AccountGUID IN ({1})", table_accountCredentials, HelpersObnorelPublic.Common.ArrayToString(listOfGUIDs, ",", "'", "'"))
                HelpersObnorelPublic.SQL2.ExecuteCommand(sqlSelect)
            End If

            Dim result As Boolean = HelpersObnorelPublic.SQL2.DELETE_FROM_TABLE(table_accounts, GroupGUID, "GroupGUID")

            Return result
        End Function

        ''' <summary>
        ''' Saves the accounts from dtAccounts into one group. Each account gets a new GUID. Its
        ''' PcInfo is "Type:Value" from its first Account_PcInfo child row. Each Account_Credentials
        ''' child row becomes a credential row carrying that GUID. Missing relations are passed
        ''' over. Text is cut to 255 characters, and a non-numeric CredentialsIndex becomes 0.
        ''' cntInserts reports account saves only, and the function returns True whatever the saves
        ''' return.
        ''' </summary>
        Public Shared Function SaveAccounts(ByRef cntInserts As Integer,
                                            SchemeGUID As String,
                                            GroupGUID As String,
                                            dtAccounts As DataTable,
                                            dtPcInfo As DataTable,
                                            dtCredentials As DataTable) As Boolean

            Dim lstAccountsMultiRows As New List(Of List(Of HelpersObnorelPublic.SQL2.FieldValue))
            Dim lstAccountCredentialsMultiRows As New List(Of List(Of HelpersObnorelPublic.SQL2.FieldValue))
            Dim relationAccountPcInfo As DataRelation
            Dim relationAccountCredentials As DataRelation

            ' ChildRelations returns Nothing for a relation name it does not hold, which the
            ' Nothing checks below rely on.
            relationAccountPcInfo = dtAccounts.ChildRelations("Account_PcInfo")
            relationAccountCredentials = dtAccounts.ChildRelations("Account_Credentials")

            For Each dataAccountRow As DataRow In dtAccounts.Rows
                Dim dataAccountRow_Values As List(Of HelpersObnorelPublic.SQL2.FieldValue) = New List(Of HelpersObnorelPublic.SQL2.FieldValue)
                Dim AccountGUID As String = HelpersObnorelPublic.Common.NewGUID(32)

                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("GUID", AccountGUID))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("SchemeGUID", SchemeGUID))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("GroupGUID", GroupGUID))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("Active", dataAccountRow("Active")))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("Description", TrimStrings(dataAccountRow("Description"), 255)))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("IntUsername", TrimStrings(dataAccountRow("IntUsername"), 255)))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("IntPassword", TrimStrings(dataAccountRow("IntPassword"), 255)))
                dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("CostUnit", dataAccountRow("CostUnit")))

                If (Not relationAccountPcInfo Is Nothing) Then
                    Dim dataPcInfoRow As DataRow()

                    dataPcInfoRow = dataAccountRow.GetChildRows(relationAccountPcInfo)
                    If (dataPcInfoRow.Length > 0) Then
                        Dim pcInfo As String = String.Format("{0}:{1}",
                                                             dataPcInfoRow(0)("Type"),
                                                             dataPcInfoRow(0)("Value"))
                        dataAccountRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("PcInfo", pcInfo))
                    End If
                End If
                lstAccountsMultiRows.Add(dataAccountRow_Values)

                If (Not relationAccountCredentials Is Nothing) Then
                    Dim dataCredentialsRow As DataRow()

                    dataCredentialsRow = dataAccountRow.GetChildRows(relationAccountCredentials)
                    For Each dataCredentialRow As DataRow In dataCredentialsRow
                        Dim dataCrredentialRow_Values As List(Of HelpersObnorelPublic.SQL2.FieldValue) = New List(Of HelpersObnorelPublic.SQL2.FieldValue)
                        ' IIf evaluates both branches, so CredentialsIndex is read twice; the read
                        ' has no side effect.
                        Dim credentialIndex As Integer = IIf(IsNumeric(dataCredentialRow("CredentialsIndex")), dataCredentialRow("CredentialsIndex"), 0)

                        dataCrredentialRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("AccountGUID", AccountGUID))
                        dataCrredentialRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("CredentialsIndex", credentialIndex))
                        dataCrredentialRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("DisplayName", TrimStrings(dataCredentialRow("DisplayName"), 255)))
                        dataCrredentialRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("Username", TrimStrings(dataCredentialRow("Username"), 255)))
                        dataCrredentialRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("AuthUsername", TrimStrings(dataCredentialRow("AuthUsername"), 255)))
                        dataCrredentialRow_Values.Add(New HelpersObnorelPublic.SQL2.FieldValue("Password", TrimStrings(dataCredentialRow("Password"), 255)))

                        lstAccountCredentialsMultiRows.Add(dataCrredentialRow_Values)
                    Next
                End If

            Next

            ' Account rows are saved in one batch keyed on GUID, and cntInserts receives the count
            ' reported by SaveMultiRows.
            If (lstAccountsMultiRows.Count > 0) Then _
                HelpersObnorelPublic.SQL2.SaveMultiRows(table_accounts, lstAccountsMultiRows, "GUID", GetType(String), True, cntInserts)

            If (table_accountCredentials > "") Then
                HelpersObnorelPublic.SQL2.SaveMultiRows(table_accountCredentials, lstAccountCredentialsMultiRows, "GUID", GetType(String), True)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Cuts a string to maxLength characters: 300 characters with maxLength 255 keep the first
        ''' 255. Nothing and "" are returned unchanged.
        ''' </summary>
        Private Shared Function TrimStrings(inStr As String, maxLength As Integer) As String
            If (Not inStr = "" AndAlso inStr.Length > maxLength) Then inStr = inStr.Substring(0, maxLength)

            Return inStr
        End Function

    End Class

    ''' <summary>
    ''' Settings lookups by SettingType, with the integer compared as a quoted string.
    ''' GetSettingValue returns the settingValue text and GetSettingData the settingData bytes.
    ''' </summary>
    Public Class Settings
        Public Shared Function GetSettingValue(settingType As AutoprovConsts.Intern.SettingType) As String
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Settings)
            Dim condition As String = String.Format("SettingType='{0}'", CInt(settingType))
            Dim settingValue As String = _
                HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "settingValue", condition, GetType(String))

            Return settingValue
        End Function

        Public Shared Function GetSettingData(settingType As AutoprovConsts.Intern.SettingType) As Byte()
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.Settings)
            Dim condition As String = String.Format("SettingType='{0}'", CInt(settingType))
            Dim settingData() As Byte = _
                HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "settingData", condition, GetType(Byte()))

            Return settingData
        End Function
    End Class

    Public Class Contacts

        ''' <summary>
        ''' Returns the scheme's contacts and contact groups in one DataSet, contacts at index 0 and
        ''' groups at index 1, named by dmContacts and dmGroups. An empty schemeGUID returns Nothing
        ''' without a query.
        ''' </summary>
        Public Shared Function GetContacts(schemeGUID As String,
                                           dmGroups As String,
                                           dmContacts As String) As DataSet
            Dim dbTableAccounts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaSchemes)
            Dim dbTableGroups As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaContactGroups)
            Dim dbTableContacts As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaContacts)
            Dim conditionGroups As String
            Dim conditionContacts As String
            Dim dataTableGroups As DataTable
            Dim dataTableContacts As DataTable
            Dim dataSet As DataSet

            If (schemeGUID = "") Then
                dataSet = Nothing
            Else
                conditionGroups = String.Format("SchemeGUID='{0}'", SqlText(schemeGUID))
                conditionContacts = String.Format("SchemeGUID='{0}'", SqlText(schemeGUID))
                dataTableGroups = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableGroups, conditionGroups, "")
                dataTableContacts = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTableContacts, conditionContacts, "")
                dataSet = New DataSet()
                dataSet.Tables.Add(dataTableContacts)
                dataSet.Tables.Add(dataTableGroups)
                dataSet.Tables(0).TableName = dmContacts
                dataSet.Tables(1).TableName = dmGroups
            End If

            Return dataSet
        End Function

    End Class

    Public Class Forms
        Private Shared tableName As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaForms)

        ''' <summary>
        ''' Returns a form row by GUID through the two-argument SELECT_ROW_FROM_TABLE.
        ''' </summary>
        Public Shared Function GetForm(formGUID As String) As DataRow
            Dim dataRow As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(tableName, formGUID)

            Return dataRow
        End Function

    End Class

    Public Class Files

        ''' <summary>
        ''' Returns the file list of a scheme sorted by FileName. FileBytes is included only when
        ''' getFileBytes is True, so the list stays small otherwise.
        ''' </summary>
        Public Shared Function GetFiles(schemeGUID As String,
                                        getFileBytes As Boolean) As DataTable
            Dim columns As String = "GUID, FileName, FileSize"
            Dim dataTable As DataTable
            Dim dbTable As String
            Dim condition As String

            If (getFileBytes) Then columns &= ", FileBytes"

            dbTable = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.NinjaFiles)
            condition = String.Format("SchemeGUID='{0}'", SqlText(schemeGUID))
            dataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, columns, "FileName", HelpersObnorelPublic.SQL2.OrderBY.ASC, condition)

            Return dataTable
        End Function

    End Class

End Class
