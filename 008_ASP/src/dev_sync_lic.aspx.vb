' During Init, fills lit_xml with an indented, HTML-encoded XML dump of the results of a license
' sync run with request type CheckConnectivity. It then registers a script that highlights the pre
' block.
Imports System.Web.SessionState


Public Class dev_dev_sync_lic
Inherits System.Web.UI.Page
Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents lit_xml As Global.System.Web.UI.WebControls.Literal

    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    Protected Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        Dim license As AutoprovLibs.ServerLicense.Lic = Me.Application("AppVarName_License")

        Dim cfg As AutoprovLibs.v2.Structures.Config = AutoprovLibs.v2.Config.GetConfig(True, 0)

        Dim lResults As List(Of AutoprovLibs.v2.Structures.Sync.SyncResult) = HelpersAutoprov.dbSync.PhoneLicensing.SyncLicenses(license, cfg, 0, HelpersAutoprov.Enums.Sync.RequestType.CheckConnectivity, "")

        ' Encoding makes the XML tags display as text inside the pre element instead of being
        ' parsed as markup.
        Me.lit_xml.Text = Server.HtmlEncode(HelpersObnorelPublic.XML.Converts.IndentXML(HelpersObnorelPublic.Data.GenericToXML(lResults, "SyncResults")))

        Dim sb As New System.Text.StringBuilder()
        sb.Append("$('pre').snippet('xml', {style:'acid'});")
        ' Startup scripts render near the end of the form, after the head's jQuery and snippet
        ' scripts have loaded.
        Me.Page.ClientScript.RegisterStartupScript(Me.Page.GetType(), "some_key", sb.ToString(), True)

    End Sub

End Class
