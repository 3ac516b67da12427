' Sends every request for this page, during Init, to the calranex-v2 license page, keeping the
' original query string so that page gets the same parameters.
Partial Class licensing_calranex_license
    Inherits System.Web.UI.Page

    Private pRequest As HelpersLicenseForm.RequestUrlParams
    Private Sub licensing_calranex_license_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' Query includes its leading question mark, or is empty when the URL has none, so it can
        ' be appended straight to each target path.
        Dim urlQuery As String = Request.Url.Query
        ' The relative path resolves from this page's folder to the sibling calranex-v2 folder.
        Response.Redirect("../calranex-v2/license.aspx" & urlQuery)

        pRequest = New HelpersLicenseForm.RequestUrlParams(Page.Request, 1033)
        ' Window values other than main and editor trigger no redirect here.
        If pRequest.Window = HelpersLicenseForm.ParentWindow.main Then

            Response.Redirect("license_TfrmLicenseSplash.aspx" & urlQuery)

        ElseIf pRequest.Window = HelpersLicenseForm.ParentWindow.editor Then

            Response.Redirect("license_TfrmSettingsEditor.aspx" & urlQuery)

        End If

    End Sub

End Class
