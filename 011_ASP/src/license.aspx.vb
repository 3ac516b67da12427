' Sends every request for this page on to licensing/default/license.aspx, so none of its own
' markup is ever rendered. The work happens in Page_Init, which rebuilds the target URL from the
' incoming query string plus a millisecond timestamp. The control fields and the two typed
' accessors are page plumbing that the redirect does not touch.
Partial Class license
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each field is bound by ID to a server control in the page markup. WithEvents lets handlers
    ''' attach to a field with a Handles clause.
    ''' </summary>
    Protected WithEvents div_noscript As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents hid_SoftphoneApi As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_License As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_req_aid As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_CustomerNumber As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents hid_LicenseKey As Global.System.Web.UI.WebControls.HiddenField
    Protected WithEvents div_header As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_subheader As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_activationStatus As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_activationStatusText As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_LicenseCounter As Global.System.Web.UI.WebControls.Label
    Protected WithEvents val_LicenseCounter As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_RegisteredPhones As Global.System.Web.UI.WebControls.Label
    Protected WithEvents val_RegisteredPhones As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_AvailableSeats As Global.System.Web.UI.WebControls.Label
    Protected WithEvents val_AvailableSeats As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbl_licInfo As Global.System.Web.UI.HtmlControls.HtmlTable
    Protected WithEvents lnk_showTrialLicense As Global.System.Web.UI.WebControls.HyperLink
    Protected WithEvents div_subInfo As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents div_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lbl_text As Global.System.Web.UI.WebControls.Label
    Protected WithEvents lbl_CustomerNumber As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbox_CustomerNumber As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents lbl_LicenseKey As Global.System.Web.UI.WebControls.Label
    Protected WithEvents tbox_LicenseKey As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents img_PhoneStatus As Global.System.Web.UI.WebControls.Image
    Protected WithEvents td_alertAnchor As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents div_inputs As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents td_alert_image As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents td_alert_message As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents div_alert As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents btn_register As Global.System.Web.UI.WebControls.Button
    Protected WithEvents btn_unregister As Global.System.Web.UI.WebControls.Button
    Protected WithEvents div_register As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents td_btn_buy As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents td_btn_terminate As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents td_btn_start As Global.System.Web.UI.HtmlControls.HtmlTableCell
    Protected WithEvents div_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Exposes the request's profile as DefaultProfile. CType throws InvalidCastException if the
    ''' configured profile is some other type.
    ''' </summary>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    ''' <summary>
    ''' Exposes the running application object typed as the site's global_asax class. This fails the
    ''' same way if the cast does not hold.
    ''' </summary>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Runs at Init, before any control state or postback data is processed.
    ''' </summary>
    Protected Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        ' Request.Url.Query already starts with "?" when it is not empty. "?id=5" becomes
        ' "licensing/default/license.aspx?id=5&__t=…", and an empty query gives
        ' "…license.aspx?__t=…". The 17-digit stamp gives each redirect a distinct URL. Redirect
        ' ends the response here, so later page events never run.
        Response.Redirect("licensing/default/license.aspx" & If(Request.Url.Query = "", "?", Request.Url.Query & "&") & "__t=" & Format(Now, "yyyyMMddHHmmssfff"))
    End Sub
End Class
