Imports HelpersLicenseForm
Imports System.Web
Imports System.Web.UI

Imports System.Web.Profile
Imports System.Web.SessionState

Public Class licensing_calranex_v2_license
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Parsed request parameters, set once in Init and used there to pick a redirect target.
    ''' </summary>
    Private pRequest As RequestUrlParams

    Protected ReadOnly Property Profile() As DefaultProfile
        Get
            Return DirectCast(Context.Profile, DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return DirectCast(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Init routes by the parsed window value: LicenseSplash and SettingsEditor each go to their
    ''' own page, and any other value lets this page render normally.
    ''' </summary>
    Private Sub licensing_calranex_license_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init

        ' Url.Query keeps its leading "?" or is empty, so appending it directly forwards the same
        ' parameters to the target page.
        Dim url As String = Request.Url.Query


        pRequest = New RequestUrlParams(Page.Request, 1033)

        If pRequest.Window = ParentWindow.LicenseSplash Then
            ' Response.Redirect with one argument ends the response, so no later page events run
            ' after either branch.
            Response.Redirect("license_TfrmLicenseSplash.aspx" + url)
        ElseIf (pRequest.Window = ParentWindow.SettingsEditor) Then
            Response.Redirect("license_TfrmSettingsEditor.aspx" + url)
        End If
    End Sub
End Class
