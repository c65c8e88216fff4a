<%@ Page Title="Cart" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Cart.aspx.vb" Inherits="WebApplication3.Cart" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Your cart</h2>
    <asp:Table ID="Table1" runat="server" CellPadding="6" />
    <p><a href="Checkout.aspx">Checkout</a></p>
    <asp:Button ID="accountstuff" runat="server" Text="Account" OnClick="Account" />
    <asp:Button ID="productstuff" runat="server" Text="Products" OnClick="Products" />
    <script>
        var allitems = <%= HttpUtility.JavaScriptStringEncode(allitemsstring, True) %>;
        showCart(document.getElementById("<%= Table1.ClientID %>"), allitems, <%= HttpUtility.JavaScriptStringEncode(currency, True) %>);
    </script>
</asp:Content>
