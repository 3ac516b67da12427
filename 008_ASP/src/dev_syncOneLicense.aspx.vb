' Sends one license code to a peer server when the page's button is clicked. The handler first
' picks a URL from the license settings in application state, then takes SYNC_SERVER_URL from app
' settings. It builds a LicenseCodeSet service URL from a new request GUID and this server's GUID,
' and loads the code for the fixed key. The request is serialized with that GUID as its key and
' posted. Any failed post ends the click silently.
Imports System.Web.UI

Public Class dev_dev_syncOneLicense
    Inherits System.Web.UI.Page

    Protected WithEvents btn_sync As Global.System.Web.UI.WebControls.Button
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private Const licenseKey As String = "XXXX-XXXX-XXXX-XXXX-XXXX"

    Private Sub dev_dev_syncOneLicense_Init(sender As Object, e As EventArgs) Handles Me.Init

    End Sub

    Private Sub btn_sync_Click(sender As Object, e As EventArgs) Handles btn_sync.Click
        Dim autoprovURL As String = ""
        Dim LicenseServer As AutoprovLibs.ServerLicense.Lic = CType(Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)

        ' Primary: the fallback URL, only when fallback is enabled. Secondary: the first primary's
        ' URL, only if the list is non-empty and that entry is enabled. Otherwise the URL stays
        ' empty.
        If LicenseServer.serverType = AutoprovLibs.ServerLicense.Enums.ServerType.Primary Then
            If LicenseServer.enableFallback Then
                autoprovURL = LicenseServer.fallbackAutoprovURL
            End If
        ElseIf LicenseServer.serverType = AutoprovLibs.ServerLicense.Enums.ServerType.Secondary AndAlso LicenseServer.PrimaryServers.Count > 0 AndAlso LicenseServer.PrimaryServers(0).Enabled Then
            autoprovURL = LicenseServer.PrimaryServers(0).AutoprovURL
        End If

        ' This replaces whatever URL was chosen above, so the request always goes to the peer that SYNC_SERVER_URL names.
        autoprovURL = System.Configuration.ConfigurationManager.AppSettings("SYNC_SERVER_URL")

        ' VB compares Nothing as "", so a missing setting gives False here and nothing is sent.
        If autoprovURL > "" Then
            ' This GUID tags the service URL and is the key for both serializing the request and
            ' deserializing the reply.
            Dim requestGUID As String = HelpersObnorelPublic.Common.NewGUID(32)
            Dim serviceURL As String = HelpersAutoprov.Services.BuildServiceURL(autoprovURL, AutoprovSharedLibs.Enums.Services.ServiceType.LicenseCodeSet, requestGUID, LicenseServer.serverGUID, "")
            Dim licenseCode As AutoprovSharedLibs.Structures.LicenseCode = AutoprovLibs.v2.Queries.Licensing.GetLicnseCode(licenseKey)

            Dim licenseRequest As New AutoprovSharedLibs.Structures.Request.LicenseCodeSet With {
                .TimeStamp = Now,
                .RequestType = AutoprovSharedLibs.Structures.Request.RequestType.LicenseCodeSet,
                .LicenseCode = licenseCode
            }

            Dim requestData As Byte() = HelpersObnorelPublic.Data.SerializeObject(Of AutoprovSharedLibs.Structures.Request.LicenseCodeSet)(licenseRequest, True, requestGUID)
            Dim responseData As Byte() = Nothing
            Dim statusCode As System.Net.HttpStatusCode = System.Net.HttpStatusCode.OK
            Dim requestException As Exception = Nothing

            HelpersObnorelPublic.HTTP.RequestPostFromURL(serviceURL, requestData, 3, responseData, statusCode, requestException)

            ' An exception, any status other than 200, or no body: the handler returns without
            ' reading a reply.
            If requestException IsNot Nothing OrElse statusCode <> System.Net.HttpStatusCode.OK OrElse responseData Is Nothing Then
                Exit Sub
            End If

            Dim serviceResponse As AutoprovSharedLibs.Structures.Response.LicenseCodeSet = HelpersObnorelPublic.Data.DeserializeObject(Of AutoprovSharedLibs.Structures.Response.LicenseCodeSet)(responseData, True, requestGUID)
        End If
    End Sub
End Class
