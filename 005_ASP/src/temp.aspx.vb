''' <summary>
''' Web page that, when it initializes, reads the request's URL parameters, adds a response header,
''' stores an encrypted session ID in a hidden field and registers a jQuery script.
''' </summary>
Public Class licensing_classic_temp
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private pRequest As HelpersLicenseForm.RequestUrlParams

    Private Sub licensing_classic_temp_Init(sender As Object, e As EventArgs) Handles Me.Init
        ' Must run before the hidden field is set, because that step reads SessionID from
        ' pRequest.
        pRequest = New HelpersLicenseForm.RequestUrlParams(Page.Request, 1033)

        Response.Headers.Add("melvarex_provisioning", "valid")
        ' SessionID is passed as both the text and the key, so the stored value depends only on
        ' that ID.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(pRequest.SessionID, pRequest.SessionID)

        HelpersObnorelPublic.Scripts.RegisterFileHeader(Me.Page, "~/js/jquery.js", True)
    End Sub

End Class
