<%@ Page Language="vb" AutoEventWireup="false" EnableEventValidation="false" CodeBehind="default.aspx.vb" Inherits="_Default" %>
<!DOCTYPE html>
<html>
<head>
    <title>Sites</title>
</head>
<body>
    <form id="form1" runat="server">
        <p>
            <asp:Label ID="Label1" runat="server" Text="Commissioned site IDs:" />
            <asp:TextBox ID="txtSiteIDList" runat="server" Columns="60" />
            <asp:Button ID="Button1" runat="server" Text="Save" />
        </p>
        <p>
            <asp:Label ID="Label2" runat="server" Text="Commissioned sites" />
            <asp:Button ID="Button2" runat="server" Text="Export" />
        </p>
        <asp:GridView ID="GridView1" runat="server" DataSourceID="SqlDataSource1" DataKeyNames="id"
            AllowPaging="True" AutoGenerateEditButton="True" />
        <asp:SqlDataSource ID="SqlDataSource1" runat="server"
            ConnectionString="<%$ ConnectionStrings:Sites %>" ProviderName="<%$ ConnectionStrings:Sites.ProviderName %>"
            SelectCommand="SELECT id, name, commissioned FROM sites WHERE commissioned ORDER BY id"
            UpdateCommand="UPDATE sites SET name = @name, commissioned = @commissioned WHERE id = @id" />
        <p>
            <asp:Label ID="A" runat="server" Text="Sites not commissioned" />
            <asp:Button ID="Button3" runat="server" Text="Export" />
        </p>
        <asp:GridView ID="GridView2" runat="server" DataSourceID="SqlDataSource2" DataKeyNames="id"
            AllowPaging="True" AutoGenerateEditButton="True" />
        <asp:SqlDataSource ID="SqlDataSource2" runat="server"
            ConnectionString="<%$ ConnectionStrings:Sites %>" ProviderName="<%$ ConnectionStrings:Sites.ProviderName %>"
            SelectCommand="SELECT id, name, commissioned FROM sites WHERE NOT commissioned ORDER BY id"
            UpdateCommand="UPDATE sites SET name = @name, commissioned = @commissioned WHERE id = @id" />
    </form>
</body>
</html>
