' On page Init, reads a sync response saved in a fixed file under the request-log folder and
' deserializes it with the license server's salt key. It then hands the response's license codes,
' code parameters, phone-ID links and phone-ID deletions to the Sync save routines in that order.
Option Strict On
Imports System.Web.UI

Public Class dev_dev_sync
    Inherits System.Web.UI.Page

    Private Sub dev_dev_sync_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' Nothing if the application entry is absent, in which case reading saltKey below throws.
        Dim LicenseServer As AutoprovLibs.ServerLicense.Lic = CType(Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)
        Dim SynchronizationDataFilePath As String = Server.MapPath("~/" & g_WC_LOG_REQUESTS_FILE_PATH & "sync_phone_licenses/29aa_20210129_112836.bin")

        Dim dataFromAutoprov As Byte() = HelpersObnorelPublic.InOut.FileToByteArray("", SynchronizationDataFilePath)
        Dim Response As AutoprovLibs.v2.Structures.Sync.SyncResponse = HelpersObnorelPublic.Data.DeserializeObject(Of AutoprovLibs.v2.Structures.Sync.SyncResponse)(dataFromAutoprov, True, LicenseServer.saltKey)

        Dim listLicenseCodesPhoneIDs As List(Of AutoprovLibs.v2.Structures.DB.ninja_keys_license_codes_phoneids) = Response.LicenseCodesPhoneIDs.FindAll(Function(x) x.GUID = "7229cfcd76d5d51f414399148e21d083")

        ' licensesUpdated goes to all four calls below; the insert, params, phone-ID and delete
        ' counters each go to one.
        Dim licensesUpdated As Integer = 0
        Dim licensesInserted As Integer = 0
        Dim licensesParamsUpdated As Integer = 0
        Dim licensesPhoneIDsUpdated As Integer = 0
        Dim licensesSaltkeyUpdated As Integer = 0
        Dim licensesPhoneIDsDeleted As Integer = 0

        HelpersAutoprov.Queries.Sync.SaveLicenseCodes(True, Response.LicenseCodes, licensesUpdated, 0, licensesInserted)
        HelpersAutoprov.Queries.Sync.SaveLicenseCodesParams(Response.LicenseCodesParams, licensesUpdated, 0, licensesParamsUpdated)
        HelpersAutoprov.Queries.Sync.SaveLicenseCodesPhoneIDs(Response.LicenseCodesPhoneIDs, licensesUpdated, 0, licensesPhoneIDsUpdated)
        HelpersAutoprov.Queries.Sync.DeletePhoneIDs(Response.PhoneIdsDeletes, licensesUpdated, licensesPhoneIDsDeleted)
    End Sub
End Class
