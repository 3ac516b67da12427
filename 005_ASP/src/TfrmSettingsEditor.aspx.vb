' Backs a web page that requires session state; during page initialization it turns the
' "sessionid" query-string value into an encrypted token stored in a hidden field, and tags the
' response with a provisioning header. The protected control fields bind to the page markup by ID,
' and only the softphone session hidden field is written here.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.SessionState

Public Class licensing_classic_license_TfrmSettingsEditor
    Inherits System.Web.UI.Page
    Implements IRequiresSessionState

    ''' <summary>
    ''' These fields bind to same-named controls in the markup, so renaming one means renaming its
    ''' markup ID too.
    ''' </summary>
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_SoftphoneApi As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_License As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_customerNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_licenseKey As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_stillValidTrial_customerNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_stillValidTrial_licenseKey As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_disableSoftphoneApiStart As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents div_status As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_summary_cnt_licenseCounter As Global.System.Web.UI.WebControls.Label
    Protected WithEvents val_summary_cnt_licenseCounter As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_summary_cnt_registeredPhones As Global.System.Web.UI.WebControls.Label
    Protected WithEvents val_summary_cnt_registeredPhones As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_summary_cnt_available As Global.System.Web.UI.WebControls.Label
    Protected WithEvents val_summary_cnt_available As Global.System.Web.UI.WebControls.Label
    Protected WithEvents div_summary As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_trial_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Handling Init rather than Load sets the hidden value before the later page stages run.
    ''' </summary>
    Private Sub licensing_bs30_license_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' This is Nothing when the query string lacks the key.
        Dim strSessionId As String = Request.QueryString("sessionid")

        Response.Headers.Add("melvarex_provisioning", "valid")
        ' The session id is passed as both arguments, so the stored result depends on that single
        ' value alone.
        hid_SoftphoneSession.Value = HelpersAutoprov.HelpersNinjaTools.EncryptString(strSessionId, strSessionId)

    End Sub
End Class
