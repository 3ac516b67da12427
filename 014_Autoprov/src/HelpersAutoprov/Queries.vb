Imports System.Reflection
Imports AutoprovConsts
Imports AutoprovLibs
Imports Rows = AutoprovLibs.v2.Structures.DB

Namespace HelpersAutoprov.Queries.Licensing
    ''' <summary>Licence keys of a scheme that list a phone, by its ID, its machine part or (when asked) its previous ID.</summary>
    Public Module PhoneLicenseKeys
        Private Function KeysOfPhone(schemeGUID As String, licid As String, licidLeft As String, previousLicid As String, registeredOnly As Boolean) As List(Of String)
            Return Sql.Table(String.Format("SELECT c.LicenseKey FROM {0} c JOIN {1} p ON p.LicenseKey=c.LicenseKey " &
                                           "WHERE c.SchemeGUID=@p0 AND c.Deleted=0 AND p.PhoneId<>'' AND p.PhoneId IN (@p1, @p2, @p3) AND (@p4=0 OR p.PhoneStatus=0) " &
                                           "ORDER BY p.PhoneStatus, c.IsTestKey, c.CreatedDate DESC",
                                           DB.GetTableName(dbTables.ninja_keys_license_codes), DB.GetTableName(dbTables.ninja_keys_license_codes_phoneids)),
                             If(schemeGUID, ""), If(licid, ""), If(licidLeft, ""), If(previousLicid, ""), If(registeredOnly, 1, 0)).
                Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        End Function

        ''' <summary>Whether the phone has (had) a key of the scheme, registered or not.</summary>
        Public Function HasBrandLicense(schemeGUID As String, licid As String, licidLeft As String, previousLicid As String) As Boolean
            Return KeysOfPhone(schemeGUID, licid, licidLeft, previousLicid, False).Count > 0
        End Function

        ''' <summary>The scheme's key that lists the phone, a registered and full one first, or "".</summary>
        Public Function GetExistingLicenseKey(schemeGUID As String, licid As String, licidLeft As String, previousLicid As String) As String
            Return If(KeysOfPhone(schemeGUID, licid, licidLeft, previousLicid, False).FirstOrDefault(), "")
        End Function

        ''' <summary>The scheme's key that the phone is registered on, or ""; the previous ID counts with usePrevious.</summary>
        Public Function GetLicenseKeyString(schemeGUID As String, licid As String, licidLeft As String, previousLicid As String, usePrevious As Boolean) As String
            Return If(KeysOfPhone(schemeGUID, licid, licidLeft, If(usePrevious, previousLicid, ""), True).FirstOrDefault(), "")
        End Function

        ''' <summary>When the key has no row for the phone (phoneGUID ""), its row under the machine part moves to licid.</summary>
        Public Sub UpdatePhoneID(phoneGUID As String, licenseKey As String, licidLeft As String, licid As String)
            If phoneGUID > "" OrElse String.IsNullOrEmpty(licidLeft) Then Return
            Sql.Execute(String.Format("UPDATE {0} SET PhoneId=@p0 WHERE LicenseKey=@p1 AND PhoneId=@p2 LIMIT 1", DB.GetTableName(dbTables.ninja_keys_license_codes_phoneids)),
                        licid, licenseKey, licidLeft)
        End Sub

        ''' <summary>The IP addresses and host names allowed to use the licensing API for the scheme.</summary>
        Public Function Get_API_IP_Restrictions(includeDisabled As Boolean, schemeGUID As String) As List(Of Rows.ninja_keys_license_API_IP_restrictions)
            Return v2.Queries.Licensing.Get_API_IP_Restrictions(includeDisabled, schemeGUID)
        End Function
    End Module
End Namespace

Namespace HelpersAutoprov.Queries.Scheme
    Public Module SchemeQueries
        ''' <summary>The scheme (not deleted; with onlyActive active, with onlyValid not expired), or an empty one.</summary>
        Public Function GetScheme(schemeGUID As String, onlyActive As Boolean, onlyValid As Boolean) As Rows.Scheme
            Return New Rows.Scheme(Sql.Table(String.Format("SELECT * FROM {0} WHERE GUID=@p0 AND Deleted=0 AND (@p1=0 OR active=1) " &
                                                           "AND (@p2=0 OR YEAR(ValidUntil)=1899 OR ValidUntil>=CURDATE()) LIMIT 1", DB.GetTableName(dbTables.NinjaSchemes)),
                                             If(schemeGUID, ""), If(onlyActive, 1, 0), If(onlyValid, 1, 0)).Rows.Cast(Of DataRow)().FirstOrDefault())
        End Function
    End Module
End Namespace

Namespace HelpersAutoprov.Queries.Params
    Public Module ParamsQueries
        ''' <summary>
        ''' The parameters of the scheme's active NinjaParams rows of the type ("" for the default rows);
        ''' for OnlyErrorException the rows of the message type.
        ''' </summary>
        Public Function GetParams(schemeGUID As String, lcid As String, paramsType As ParamsTypes, messageType As MessageTypes) As List(Of Rows.AprValue)
            Dim dt As DataTable = Sql.Table(String.Format("SELECT * FROM {0} WHERE Deleted=0 AND active=1 AND paramsType=@p0 AND " &
                                                          "IF(@p0=@p1, messageType=@p2, SchemeGUID=@p3)", DB.GetTableName(dbTables.NinjaParams)),
                                            paramsType, ParamsTypes.OnlyErrorException, messageType, If(schemeGUID, ""))
            Return PhoneParams.GetDbAprParams(dt.Rows.Cast(Of DataRow)().ToArray()).Select(Function(p) New Rows.AprValue With {.Name = p.Name, .Value = p.Value}).ToList()
        End Function
    End Module
End Namespace

Namespace HelpersAutoprov.Queries.Sync
    ''' <summary>
    ''' Rows that a sync peer sent, written into this database: a row replaces the one with its GUID.
    ''' updated adds the rows written; the last argument counts the inserted (codes), written or deleted rows.
    ''' </summary>
    Public Module SyncRows
        Public Sub SaveLicenseCodes(insertMissing As Boolean, codes As List(Of Rows.ninja_keys_license_codes), ByRef updated As Integer, dbIndex As Integer, ByRef inserted As Integer)
            updated += SaveRows(DB.GetTableName(dbTables.ninja_keys_license_codes), codes, insertMissing, inserted)
        End Sub

        Public Sub SaveLicenseCodesParams(params As List(Of Rows.ninja_keys_license_codes_params), ByRef updated As Integer, dbIndex As Integer, ByRef paramsUpdated As Integer)
            Dim written As Integer = SaveRows(DB.GetTableName(dbTables.ninja_keys_license_codes_params), params, True, 0)
            paramsUpdated += written
            updated += written
        End Sub

        Public Sub SaveLicenseCodesPhoneIDs(phoneIDs As List(Of Rows.ninja_keys_license_codes_phoneids), ByRef updated As Integer, dbIndex As Integer, ByRef phoneIDsUpdated As Integer)
            Dim written As Integer = SaveRows(DB.GetTableName(dbTables.ninja_keys_license_codes_phoneids), phoneIDs, True, 0)
            phoneIDsUpdated += written
            updated += written
        End Sub

        Public Sub DeletePhoneIDs(phoneIdGUIDs As List(Of String), ByRef updated As Integer, ByRef deleted As Integer)
            Dim count As Integer = phoneIdGUIDs.Sum(Function(g) Sql.Execute("DELETE FROM " & DB.GetTableName(dbTables.ninja_keys_license_codes_phoneids) & " WHERE GUID=@p0", g))
            deleted += count
            updated += count
        End Sub

        ''' <summary>Writes the rows that differ from the stored ones (or are new, with insertMissing); answers how many.</summary>
        Private Function SaveRows(Of T As New)(table As String, items As List(Of T), insertMissing As Boolean, ByRef inserted As Integer) As Integer
            Dim written As Integer = 0
            For Each item As T In items
                Dim fields As List(Of HelpersObnorelPublic.SQL2.FieldValue) = FieldsOf(item)
                Dim guid As Object = fields.Find(Function(f) f.Name = "GUID").Value
                Dim stored As T = Sql.List(Of T)("SELECT * FROM " & table & " WHERE GUID=@p0", guid).FirstOrDefault()
                If stored Is Nothing AndAlso Not insertMissing Then Continue For
                If stored IsNot Nothing AndAlso FieldsOf(stored).Select(Function(f) f.Value).SequenceEqual(fields.Select(Function(f) f.Value)) Then Continue For
                If HelpersObnorelPublic.SQL2.SaveRow(table, fields, "GUID", guid) Then
                    written += 1
                    If stored Is Nothing Then inserted += 1
                End If
            Next
            Return written
        End Function

        ''' <summary>The columns of a row object: its public properties of plain types.</summary>
        Private Function FieldsOf(Of T)(item As T) As List(Of HelpersObnorelPublic.SQL2.FieldValue)
            Return GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).
                Where(Function(p) p.PropertyType.IsPrimitive OrElse p.PropertyType Is GetType(String) OrElse p.PropertyType Is GetType(Date) OrElse p.PropertyType.IsEnum).
                Select(Function(p) New HelpersObnorelPublic.SQL2.FieldValue(p.Name, p.GetValue(item))).ToList()
        End Function
    End Module
End Namespace
