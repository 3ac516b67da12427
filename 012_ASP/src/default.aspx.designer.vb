Option Strict On
Option Explicit On


Partial Public Class licensing_default_license

    '''<summary>
    '''div_noscript control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_noscript As Global.System.Web.UI.HtmlControls.HtmlGenericControl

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
    '''div_overlay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_overlay As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_dialog_confirm_text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_dialog_confirm_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_dialog_confirm_button_ok control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_dialog_confirm_button_ok As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_dialog_confirm_button_cancel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_dialog_confirm_button_cancel As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_dialog control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_dialog As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_loading control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_loading As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_loading_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_loading_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''span_check control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents span_check As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_check_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_check_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer_terminate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_terminate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer_buy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer_buy As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_footer control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_have_license_text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_have_license_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''a_have_license_info control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents a_have_license_info As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''td_start_have_license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td_start_have_license As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''td_start_have_no_license control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td_start_have_no_license As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''div_page_start control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_start As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_phone_starts control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_phone_starts As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_new_info control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_new_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_new_start control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_new_start As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_new_go_demo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_new_go_demo As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_new control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_new As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_not_expired_info control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_not_expired_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_not_expired_start control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_not_expired_start As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_not_expired_go_demo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_not_expired_go_demo As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_not_expired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_not_expired As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_expired_info control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_expired_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_expired_go_license_form control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_expired_go_license_form As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_expired_go_demo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_expired_go_demo As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial_expired control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial_expired As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_trial control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_trial As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_back_button control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_back_button As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_header control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_header As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_text control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_text As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_TfrmLicenseSplash control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_TfrmLicenseSplash As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_summary_status control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_summary_status As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''lbl_summary_cnt_licenseCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_summary_cnt_licenseCounter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''val_summary_cnt_licenseCounter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_summary_cnt_licenseCounter As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_summary_cnt_registeredPhones control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_summary_cnt_registeredPhones As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''val_summary_cnt_registeredPhones control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_summary_cnt_registeredPhones As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lbl_summary_cnt_available control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents lbl_summary_cnt_available As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''val_summary_cnt_available control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents val_summary_cnt_available As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''div_page_license_form_summary control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_summary As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_summary_info control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_summary_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_legend control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_legend As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_deactivate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_deactivate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_page_license_form_TfrmSettingsEditor control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_TfrmSettingsEditor As Global.System.Web.UI.HtmlControls.HtmlGenericControl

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
    '''div_page_license_form_activate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form_activate As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''td_eldatro_cunr_hint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents td_eldatro_cunr_hint As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''tr_eldatro_cunr_hint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents tr_eldatro_cunr_hint As Global.System.Web.UI.HtmlControls.HtmlTableRow

    '''<summary>
    '''div_page_license_form control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_page_license_form As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''div_wrapper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents div_wrapper As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

End Class
