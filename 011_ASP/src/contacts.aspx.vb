Imports System.Data
Imports System.Data.SqlClient
Imports System.Web.SessionState
Imports HelpersAutoprov

''' <summary>
''' Streams a contacts export named contacts.xml while the page initialises. The id query value
''' selects a DataSet of groups and contacts, which is turned into bytes and handed to a response
''' helper; any exception is only logged.
''' </summary>
Public Class contacts
    Inherits System.Web.UI.Page : Implements IRequiresSessionState

    Protected WithEvents form1 As System.Web.UI.HtmlControls.HtmlForm

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return Context.Profile
        End Get
    End Property
    Protected ReadOnly Property ApplicationInstance() As ASP.global_asax
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        Try
            Dim sValue As String

            sValue = Request.QueryString("id")
            ' A missing id key also exits here, because VB treats Nothing as equal to "".
            If sValue = "" Then Exit Sub

            ' The table names passed here must match those given to the exporter below.
            Dim DSContacts As DataSet = Queries2.Contacts.GetContacts(sValue, "GROUPS", "CONTACTS")
            If DSContacts Is Nothing Then Exit Sub

            Dim Binari_State As Byte() = HelpersAutoprov.Contacts.Export.XML(DSContacts, "GROUPS", "CONTACTS")
            If Binari_State Is Nothing OrElse Binari_State.Length = 0 Then
                HelpersObnorelPublic.HTTP.ResponseBYTE("", "contacts.xml", HelpersObnorelPublic.HTTP.ResponseType.Attachment, Nothing, False)
            End If
            HelpersObnorelPublic.HTTP.ResponseBYTE(Binari_State, "contacts.xml", HelpersObnorelPublic.HTTP.ResponseType.TextPlain, Nothing, True)
        Catch ex As Exception
            ' The exception is logged by message only and not rethrown.
            Log.WriteLog("contacts.aspx", ex.Message)
        End Try
    End Sub

End Class
