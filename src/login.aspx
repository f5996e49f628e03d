<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="login.aspx.vb" Inherits="login" %>
<!DOCTYPE html>
<html>
<head>
    <title>Sign in</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:Label ID="Label1" runat="server" Text="Sign in" />
        <asp:Login ID="Login1" runat="server" />
        <asp:Label ID="Label2" runat="server" Text="Only allowed addresses may sign in." />
        <asp:Label ID="Label3" runat="server" />
        <asp:Label ID="Label4" runat="server" Visible="false" Text="127.0.0.1" />
    </form>
</body>
</html>
