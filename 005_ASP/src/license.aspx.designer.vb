Partial Public Class licensing_classic_license_TfrmLicenseSplash
    Implements System.Web.SessionState.IRequiresSessionState

    '''<summary>
    '''hid_SoftphoneSession control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_SoftphoneApi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_SoftphoneApi As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_License control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_License As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_customerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_customerNumber As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_licenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_licenseKey As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_stillValidTrial_customerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_stillValidTrial_customerNumber As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_stillValidTrial_licenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_stillValidTrial_licenseKey As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_disableSoftphoneApiStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_disableSoftphoneApiStart As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_REAL_customerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_REAL_customerNumber As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_REAL_licenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_REAL_licenseKey As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_TRIAL_customerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_TRIAL_customerNumber As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''hid_TRIAL_licenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hid_TRIAL_licenseKey As Global.System.Web.UI.WebControls.HiddenField

    '''<summary>
    '''lnk_gotoActivateLicense control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnk_gotoActivateLicense As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''lnk_infoActivateLicense control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnk_infoActivateLicense As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''div_goto_real_license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_goto_real_license As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lnk_gotoActivateTrial control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnk_gotoActivateTrial As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''git_goto_license_trial_link control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents git_goto_license_trial_link As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_trial_hint_label control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_trial_hint_label As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_trial_hint_countdown control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_trial_hint_countdown As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_trial_hint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_trial_hint As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lnk_startInDemoMode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lnk_startInDemoMode As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''div_goto_trial_license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_goto_trial_license As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''git_landing control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents git_landing As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''git_PotentialActivationKeys_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents git_PotentialActivationKeys_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_real_license_header_text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_real_license_header_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_real_license_header_back control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_real_license_header_back As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_real_license_header_back control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_real_license_header_back As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_real_license_main_text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_real_license_main_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_customerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_customerNumber As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_customerNumber control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_customerNumber As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''lbl_licenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_licenseKey As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''tbox_licenseKey control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tbox_licenseKey As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btn_activateLicense control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_activateLicense As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''git_real_license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents git_real_license As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_trial_license_header_text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_trial_license_header_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_trial_license_header_back control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_trial_license_header_back As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_trial_license_header_back control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_trial_license_header_back As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''btn_startTrial control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_startTrial As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_startDemo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_startDemo As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btn_startLite control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn_startLite As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''git_trial_license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents git_trial_license As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_footer_buy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_footer_buy As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer_buy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_buy As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_footer_terminate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_footer_terminate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer_terminate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_terminate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''Profile property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance property.
    '''</summary>
    '''<remarks>
    '''Auto-generated property.
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
