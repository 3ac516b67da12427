Partial Public Class licensing_calranex_v2_license_TfrmSettingsEditor

	'''<summary>
	'''hid_SoftphoneSession control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_SoftphoneSession As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_License control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_License As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_SoftphoneApi control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_SoftphoneApi As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_disableSoftphoneApiStart control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_disableSoftphoneApiStart As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_real_customerNumber control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_real_customerNumber As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_real_licenseKey control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_real_licenseKey As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_trial_customerNumber control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_trial_customerNumber As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''hid_trial_licenseKey control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents hid_trial_licenseKey As Global.System.Web.UI.WebControls.HiddenField

	'''<summary>
	'''btn_webLink control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents btn_webLink As Global.System.Web.UI.HtmlControls.HtmlButton

	'''<summary>
	'''div_dialog_body control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_dialog_body As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''lit_dialog_deactivate_cancel control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lit_dialog_deactivate_cancel As Global.System.Web.UI.WebControls.Literal

	'''<summary>
	'''lit_dialog_deactivate_confirm control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lit_dialog_deactivate_confirm As Global.System.Web.UI.WebControls.Literal

	'''<summary>
	'''btn_dialog_deactivate control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents btn_dialog_deactivate As Global.System.Web.UI.HtmlControls.HtmlButton

	'''<summary>
	'''div_dialog_footer control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_dialog_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''git_section_dialog control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents git_section_dialog As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''div_loading_body control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_loading_body As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''img_loading_image control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents img_loading_image As Global.System.Web.UI.WebControls.Image

	'''<summary>
	'''div_loading_image control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_loading_image As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''git_section_loading control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents git_section_loading As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''div_message_icon control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_message_icon As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''div_message_body control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_message_body As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''lit_error_close control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lit_error_close As Global.System.Web.UI.WebControls.Literal

	'''<summary>
	'''div_section_message_footer control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_section_message_footer As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''git_section_message control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents git_section_message As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''img_license_state control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents img_license_state As Global.System.Web.UI.WebControls.Image

	'''<summary>
	'''val_license_state control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents val_license_state As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''div_license_state control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_license_state As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''img_license_info control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents img_license_info As Global.System.Web.UI.WebControls.Image

	'''<summary>
	'''val_license_info control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents val_license_info As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''div_license_info control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_license_info As Global.System.Web.UI.HtmlControls.HtmlGenericControl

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
	'''div_license_summary control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_license_summary As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''val_trial_info control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents val_trial_info As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''div_trial_countdown control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_trial_countdown As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''div_license_trial control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_license_trial As Global.System.Web.UI.HtmlControls.HtmlGenericControl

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
	Protected WithEvents tbox_customerNumber As Global.System.Web.UI.HtmlControls.HtmlInputText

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
	Protected WithEvents tbox_licenseKey As Global.System.Web.UI.HtmlControls.HtmlInputText

	'''<summary>
	'''btn_activateSoftware control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents btn_activateSoftware As Global.System.Web.UI.HtmlControls.HtmlButton

	'''<summary>
	'''btn_deactivateSoftware control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents btn_deactivateSoftware As Global.System.Web.UI.HtmlControls.HtmlButton

	'''<summary>
	'''btn_dropLITE control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents btn_dropLITE As Global.System.Web.UI.HtmlControls.HtmlButton

	'''<summary>
	'''lbl_info_available_keys control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lbl_info_available_keys As Global.System.Web.UI.WebControls.Label

	'''<summary>
	'''lnk_info_available_keys control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents lnk_info_available_keys As Global.System.Web.UI.WebControls.HyperLink

	'''<summary>
	'''section_info_available_keys control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents section_info_available_keys As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''div_body_dialog_licenses_list control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents div_body_dialog_licenses_list As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''git_section_dialog_licenses_list control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents git_section_dialog_licenses_list As Global.System.Web.UI.HtmlControls.HtmlGenericControl

	'''<summary>
	'''form1 control.
	'''</summary>
	'''<remarks>
	'''Auto-generated field.
	'''To modify move field declaration from designer file to code-behind file.
	'''</remarks>
	Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm
End Class
