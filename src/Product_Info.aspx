<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="Product_Info.aspx.vb" Inherits="WebApplication3.Product_Info" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Product information</title>
</head>
<body id="PageBody" runat="server">
    <form id="form1" runat="server">
        <asp:Image ID="Image1" runat="server" Width="200" Height="200" />
        <table>
            <tr><td><asp:Label ID="Label1" runat="server" Text="Item:" /></td><td><asp:Label ID="itembox" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label2" runat="server" Text="Type:" /></td><td><asp:Label ID="typebox" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label3" runat="server" Text="Supplier:" /></td><td><asp:Label ID="supplierbox" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label8" runat="server" Text="Description:" /></td><td><asp:Label ID="descriptionbox" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label4" runat="server" Text="Price before tax:" /></td><td><asp:Label ID="beforebox" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label5" runat="server" Text="Price after tax:" /></td><td><asp:Label ID="afterbox" runat="server" /></td></tr>
            <tr><td><asp:Label ID="Label6" runat="server" Text="In stock:" /></td><td><asp:Label ID="instockbox" runat="server" /></td></tr>
        </table>
        <asp:Button ID="Button1" runat="server" Text="Email enquiry" />
        <asp:Button ID="Button2" runat="server" Text="Close" />
    </form>
</body>
</html>
