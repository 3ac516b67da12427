' Holds the license-check page's form field and an empty Init handler.
Imports System.Web.UI

Public Class dev_dev_masterXLicenseCheck
    Inherits System.Web.UI.Page

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Private Sub dev_dev_masterXLicenseCheck_Init(sender As Object, e As EventArgs) Handles Me.Init

    End Sub
End Class
