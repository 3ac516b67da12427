<%@ Page Language="vb" AutoEventWireup="false" CodeFile="license.aspx.vb" Inherits="licensing_dalmetro_license" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <meta http-equiv="content-type" content="text/html; charset=utf-8" />
    <title></title>
</head>
<body>
    <noscript>
        <div id="div_noscript" runat="server" style="text-align:center; padding:80px 0px; line-height:36px"></div>
    </noscript>
    <script type="text/javascript">
        $(function () {
            $('#div_wrapper').css('display', 'block');
        });
    </script>
    <form runat="server" id="form1">
        
        <asp:HiddenField ID="hid_SoftphoneSession" runat="server" />
        <asp:HiddenField ID="hid_SoftphoneApi" runat="server" />
        <asp:HiddenField ID="hid_License" runat="server" />
        
        <div id="div_overlay" runat="server" class="overlay"></div>
        
        <div id="div_wrapper" runat="server" style="display:none;">

            <div id="div_loading_wrapper" runat="server" class="div_wrapper div_loading_wrapper">
                <div id="div_loading" runat="server" class="div_loading"></div>
            </div>
            <div id="div_check_wrapper" runat="server" class="div_wrapper div_check_wrapper">
                <span id="span_check" runat="server" class="span_check"></span>
            </div>

            <div id="div_footer" runat="server" class="div_footer">
                <div id="div_footer_terminate" runat="server" class="div_button div_footer_terminate"></div>
            </div>

        </div>

    </form>
</body>
</html>
