Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Web.UI

Imports System.Web.Profile
Imports System.Web.SessionState


Public Class licensing_calranex_v2_op
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''hid_SoftphoneSession control.
    '''</summary>
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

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
    ''' Init runs before rendering, so the hidden field's value is already set when form1 is written
    ''' out.
    ''' </summary>
    Private Sub licensing_calranex_v2_op_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' This header is added on every request, whether or not a sessionid parameter is present.
        Response.Headers.Add("melvarex_provisioning", "valid")

        ' QueryString gives Nothing when "sessionid" is absent, and that value is passed on
        ' unchanged.
        Dim sessionid As String = Request.QueryString("sessionid")
        ' The same query value is used as both arguments of EncryptString, and the result is
        ' stored in the hidden input for the client.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(sessionid, sessionid)
    End Sub

End Class
