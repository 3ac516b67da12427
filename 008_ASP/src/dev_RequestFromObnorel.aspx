<%@ Page Language="VB" AutoEventWireup="false" CodeFile="dev_RequestFromObnorel.aspx.vb" Inherits="dev_dev_RequestFromObnorel" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title></title>
</head>
<body>
    <form id="form1" runat="server">
    <div>
    <asp:Button ID="btn_request" runat="server" Text="Send request" />
    </div>
    </form>
</body>
</html>
