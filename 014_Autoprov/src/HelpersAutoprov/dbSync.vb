Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web
Imports AutoprovConsts
Imports AutoprovLibs
Imports AutoprovLibs.v2.Structures
Imports Rows = AutoprovLibs.v2.Structures.DB

Namespace HelpersAutoprov.dbSync
    ''' <summary>
    ''' Licence sync with the peer that the setting SYNC_SERVER_URL names (this site's base URL, on a
    ''' server whose licence enables sync). The peer's services.aspx?sync_phone_licenses gets
    ''' "RequestType=&amp;LicenseKey=" encrypted with the salt key and answers the key's rows, packed
    ''' with the salt key; services.aspx?license_removal gets "LicenseKey=" the same way.
    ''' </summary>
    Public Module PhoneLicensing
        Private ReadOnly Property SyncServerURL As String
            Get
                Return ConfigurationManager.AppSettings("SYNC_SERVER_URL")
            End Get
        End Property

        ''' <summary>Sync is a feature of a valid server licence.</summary>
        Private Function SyncEnabled(lic As ServerLicense.Lic) As Boolean
            Return lic IsNot Nothing AndAlso lic.isValidLicence AndAlso lic.enableSync
        End Function

        Public Function HaveSyncServer(lic As ServerLicense.Lic) As Boolean
            Return SyncEnabled(lic) AndAlso SyncServerURL > ""
        End Function

        ''' <summary>
        ''' Fetches the key's rows from the peer and writes what differs here. The result counts the
        ''' phone rows changed; no sync server gives no result.
        ''' </summary>
        Public Function SyncLicenses(lic As ServerLicense.Lic, config As Config, timeoutSeconds As Integer, requestType As Enums.Sync.RequestType, licenseKey As String) As List(Of Sync.SyncResult)
            Dim results As New List(Of Sync.SyncResult)
            If Not HaveSyncServer(lic) Then Return results
            Dim result As New Sync.SyncResult
            results.Add(result)
            Dim answer As Byte() = Nothing, status As HttpStatusCode, failure As Exception = Nothing
            HelpersObnorelPublic.HTTP.RequestPostFromURL(SyncServerURL & "services.aspx?sync_phone_licenses",
                                                         Pack(String.Format("RequestType={0}&LicenseKey={1}", CInt(requestType), HttpUtility.UrlEncode(licenseKey)), lic.saltKey),
                                                         If(timeoutSeconds > 0, timeoutSeconds, 30), answer, status, failure)
            Dim response As Sync.SyncResponse = If(failure Is Nothing, HelpersObnorelPublic.Data.DeserializeObject(Of Sync.SyncResponse)(answer, True, lic.saltKey), Nothing)
            If response Is Nothing Then
                result.Errors.Add(If(failure?.Message, "The sync server's answer does not unpack."))
                Return results
            End If
            Dim updated, inserted, phones, deleted As Integer
            Queries.Sync.SaveLicenseCodes(True, response.LicenseCodes, updated, 0, inserted)
            Queries.Sync.SaveLicenseCodesParams(response.LicenseCodesParams, updated, 0, 0)
            Queries.Sync.SaveLicenseCodesPhoneIDs(response.LicenseCodesPhoneIDs, updated, 0, phones)
            Queries.Sync.DeletePhoneIDs(response.PhoneIdsDeletes, updated, deleted)
            result.CountLicenseCodesPhoneIDs = phones + deleted
            Return results
        End Function

        ''' <summary>A peer's sync request: the key's code, parameter and phone rows and the GUIDs of its removed phones (none without sync).</summary>
        Public Function ReceiveSyncRequest(lic As ServerLicense.Lic, request As Stream, length As Integer) As Sync.SyncResponse
            Dim response As New Sync.SyncResponse
            If Not SyncEnabled(lic) Then Return response
            Dim values = Unpack(request, length, lic.saltKey)
            Dim key As String = values("LicenseKey")
            If String.IsNullOrEmpty(key) OrElse CInt(values("RequestType")) = Enums.Sync.RequestType.CheckConnectivity Then Return response
            Dim query = Function(table As dbTables) String.Format("SELECT * FROM {0} WHERE LicenseKey=@p0", DB.GetTableName(table))
            response.LicenseCodes = Sql.List(Of Rows.ninja_keys_license_codes)(query(dbTables.ninja_keys_license_codes), key)
            response.LicenseCodesParams = Sql.List(Of Rows.ninja_keys_license_codes_params)(query(dbTables.ninja_keys_license_codes_params), key)
            response.LicenseCodesPhoneIDs = Sql.List(Of Rows.ninja_keys_license_codes_phoneids)(query(dbTables.ninja_keys_license_codes_phoneids), key)
            response.PhoneIdsDeletes = Sql.List(Of Rows.ninja_keys_license_codes_phoneids)(query(dbTables.NinjaLicenses_Codes_INTERNAL_removed_PhoneIDs), key).Select(Function(p) p.GUID).ToList()
            Return response
        End Function

        Public Sub StreamSyncResponse(response As Sync.SyncResponse, saltKey As String)
            HelpersObnorelPublic.HTTP.ResponseBYTE(HelpersObnorelPublic.Data.SerializeObject(response, True, saltKey), "data.bin", HelpersObnorelPublic.HTTP.ResponseType.DownloadFile, Nothing)
        End Sub

        ''' <summary>The primary removed a key: its phone, parameter and code rows go here too (not without sync). Answers whether a code row went.</summary>
        Public Function ReceiveLicenseRemovalFromPrimary(lic As ServerLicense.Lic, request As Stream, length As Integer) As Boolean
            If Not SyncEnabled(lic) Then Return False
            Dim key As String = Unpack(request, length, lic.saltKey)("LicenseKey")
            If String.IsNullOrEmpty(key) Then Return False
            For Each table As dbTables In {dbTables.ninja_keys_license_codes_phoneids, dbTables.ninja_keys_license_codes_params}
                Sql.Execute(String.Format("DELETE FROM {0} WHERE LicenseKey=@p0", DB.GetTableName(table)), key)
            Next
            Return Sql.Execute(String.Format("DELETE FROM {0} WHERE LicenseKey=@p0", DB.GetTableName(dbTables.ninja_keys_license_codes)), key) > 0
        End Function

        Private Function Pack(query As String, saltKey As String) As Byte()
            Return Encoding.UTF8.GetBytes(HelpersNinjaTools.EncryptString(query, saltKey))
        End Function

        Private Function Unpack(request As Stream, length As Integer, saltKey As String) As Specialized.NameValueCollection
            Return HttpUtility.ParseQueryString(HelpersNinjaTools.DecryptString(Encoding.UTF8.GetString(HelpersObnorelPublic.InOut.StreamToByteArray(request, length)), saltKey))
        End Function
    End Module
End Namespace
