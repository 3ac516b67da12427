<%@ Page Language="VB" AutoEventWireup="false" CodeFile="license.aspx.vb" Inherits="licensing_default_license" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="content-type" content="text/html; charset=utf-8" />
    <title></title>
    <style>
        
    </style>
</head>
<body>
    <noscript>
        <div id="div_noscript" runat="server" style="text-align:center; padding:80px 0px; line-height:36px"></div>
    </noscript>
    <script type="text/javascript">
        $(function () {
            $('#div_wrapper').css({ 'display': 'block' });
        });
    </script>
    
    <form id="form1" runat="server">

        <asp:HiddenField runat="server" ID="hid_SoftphoneSession" />
        <asp:HiddenField runat="server" ID="hid_SoftphoneApi" />
        <asp:HiddenField runat="server" ID="hid_License" />
        <asp:HiddenField runat="server" ID="hid_customerNumber" />
        <asp:HiddenField runat="server" ID="hid_licenseKey" />
        <asp:HiddenField runat="server" ID="hid_stillValidTrial_customerNumber" />
        <asp:HiddenField runat="server" ID="hid_stillValidTrial_licenseKey" />
        <asp:HiddenField runat="server" ID="hid_disableSoftphoneApiStart" />
                       
        <div id="div_overlay" runat="server" class="overlay"></div>

        <div id="div_dialog" runat="server" class="dialog">
            <div class="dialog_box">
                <div id="div_dialog_confirm_text" runat="server" class="confirm_text"></div>
                <div class="confirm_buttons">
                    <span id="span_dialog_confirm_button_ok" runat="server" class="confirm_button_ok"></span>
                    <span id="span_dialog_confirm_button_cancel" runat="server" class="confirm_button_cancel"></span>
                </div>
            </div>
        </div>

        <div id="div_wrapper" runat="server" style="display:none; height:100%;">
            
            <div id="div_loading_wrapper" runat="server" class="div_loading_wrapper">
                <div id="div_loading" runat="server" class="div_loading"></div>
            </div>

            <div id="div_check_wrapper" runat="server" class="div_check_wrapper">
                <span id="span_check" runat="server" class="span_check"></span>
            </div>

            <div id="div_footer" runat="server" class="div_footer">
                <div id="div_footer_terminate" runat="server" class="div_button div_footer_terminate"></div>
                <div id="div_footer_buy" runat="server" class="div_button div_footer_buy"></div>
            </div>

            <div id="div_page_start" runat="server" class="div_page_start">
                <table>
                    <tr>
                        <td id="td_start_have_license" runat="server" class="td_start_have_license">
                            <div id="div_have_license_text" runat="server"></div>
                            <div class="div_have_license_info">
                                <asp:HyperLink ID="a_have_license_info" runat="server"></asp:HyperLink>
                            </div>
                        </td>
                    </tr>
                    <tr><td id="td_start_have_no_license" runat="server" class="td_start_have_no_license"></td></tr>
                </table>
            </div>

            <div id="div_phone_starts" runat="server" class="div_phone_starts"></div>

            <div id="div_page_license_trial" runat="server" class="div_page_license_trial">
                <div id="div_page_license_trial_new" runat="server" class="div_page_license_trial_new">
                    <div id="div_page_license_trial_new_info" runat="server" class="div_info"></div>
                    <div id="div_page_license_trial_new_start" runat="server" class="div_button div_start"></div>
                    <div id="div_page_license_trial_new_go_demo" runat="server" class="div_button div_go_demo"></div>
                </div>
                <div id="div_page_license_trial_not_expired" runat="server" class="div_page_license_trial_not_expired">
                    <div id="div_page_license_trial_not_expired_info" runat="server" class="div_info"></div>
                    <div id="div_page_license_trial_not_expired_start" runat="server" class="div_button div_start"></div>
                    <div id="div_page_license_trial_not_expired_go_demo" runat="server" class="div_button div_go_demo"></div>
                </div>
                <div id="div_page_license_trial_expired" runat="server" class="div_page_license_trial_expired">
                    <div id="div_page_license_trial_expired_info" runat="server" class="div_info"></div>
                    <div id="div_page_license_trial_expired_go_license_form" runat="server" class="div_button div_go_license_form"></div>
                    <div id="div_page_license_trial_expired_go_demo" runat="server" class="div_button div_go_demo"></div>
                </div>
            </div>

            <div id="div_page_license_form" runat="server" class="div_page_license_form">
                <div id="div_page_license_form_TfrmLicenseSplash" runat="server">
                    <div id="div_page_license_form_back_button" runat="server" class="back_button"></div>
                    <div id="div_page_license_form_header" runat="server" class="header"></div>
                    <div id="div_page_license_form_text" runat="server" class="text"></div>
                </div>
                <div id="div_page_license_form_TfrmSettingsEditor" runat="server">
                    <div id="div_page_license_form_summary_status" runat="server" class="summary_status clearfix"></div>
                    <div id="div_page_license_form_summary" runat="server" class="summary clearfix">
                        <div class="summary_item"><asp:Label ID="lbl_summary_cnt_licenseCounter" runat="server"></asp:Label><asp:Label ID="val_summary_cnt_licenseCounter" runat="server" CssClass="summary_value blue"></asp:Label></div>
                        <div class="summary_item"><asp:Label ID="lbl_summary_cnt_registeredPhones" runat="server"></asp:Label><asp:Label ID="val_summary_cnt_registeredPhones" runat="server" CssClass="summary_value red"></asp:Label></div>
                        <div class="summary_item"><asp:Label ID="lbl_summary_cnt_available" runat="server"></asp:Label><asp:Label ID="val_summary_cnt_available" runat="server" CssClass="summary_value green"></asp:Label></div>
                    </div>
                    <div id="div_page_license_form_summary_info" runat="server" class="summary_info clearfix"></div>
                    <div id="div_page_license_form_legend" runat="server" class="legend clearfix"></div>
                    <div class="div_deactivate_wrapper">
                        <div id="div_page_license_form_deactivate" runat="server" class="div_deactivate"></div>
                    </div>
                </div>
                <table class="inputs">
                    <tr>
                        <td><asp:Label ID="lbl_customerNumber" runat="server"></asp:Label></td>
                        <td><asp:TextBox runat="server" ID="tbox_customerNumber"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <td><asp:Label ID="lbl_licenseKey" runat="server"></asp:Label></td>
                        <td><asp:TextBox runat="server" ID="tbox_licenseKey"></asp:TextBox></td>
                    </tr>
                    <tr>
                        <td></td>
                        <td><div id="div_page_license_form_activate" runat="server" class="div_button div_activate"></div></td>
                    </tr>
                    <tr id="tr_eldatro_cunr_hint" runat="server"><td id="td_eldatro_cunr_hint" runat="server" class="td_placetel_cunr_hint" colspan="2"></td></tr>
                </table>
            </div>
        </div>
    </form>
</body>
</html>
