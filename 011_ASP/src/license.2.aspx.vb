Imports System.Web.SessionState

Public Class license
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    Protected Shadows ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected Shadows ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Dim query As String = Request.Url.Query
        ' Request.Url.Query keeps its leading "?", so the timestamp follows "&"; an empty query
        ' gets "?". Redirect ends the response, so later page events never run.
        Response.Redirect("licensing/default/license.aspx" & If(query = "", "?", query & "&") & "__t=" & Format(Now(), "yyyyMMddHHmmssfff"))
    End Sub
End Class
