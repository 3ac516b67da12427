<%@ Page Language="VB" AutoEventWireup="false" CodeFile="sendAccounts.aspx.vb" Inherits="dev_xmlAccountsImporter_sendAccounts" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
    <script src="../../js/jquery.js"></script>
    <script src="../../js/jquery.snippet.js"></script>
    <link href="../../css/jquery.snippet.css" rel="stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <div>
            <asp:FileUpload runat="server" id="file_upload"/>
            <asp:Button runat="server" ID="btn_send" Text="Send"/>
        </div>
        <pre>
            <asp:Literal runat="server" ID="lit_xml"/>
        </pre>
        <script type="text/javascript">
            $(function(){
                $('pre').snippet('xml', { style: 'acid' })
            });
        </script>
    </form>
</body>
</html>
