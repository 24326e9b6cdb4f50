<%@ Page Language="C#" AutoEventWireup="false" Inherits="Auth_Error" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Error</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>The panel can't be opened</h1>
        <p><asp:Label ID="lblMessage" runat="server" /></p>
        <p><asp:Label ID="lblDetails" runat="server" /></p>
        <p>Error code: <asp:Label ID="lblCode" runat="server" /></p>
    </form>
</body>
</html>
