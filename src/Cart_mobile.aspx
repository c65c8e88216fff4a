<%@ Page Title="Cart" Language="vb" MasterPageFile="~/Site_Mobile1.Master" AutoEventWireup="false" CodeBehind="Cart_mobile.aspx.vb" Inherits="WebApplication3.Cart_mobile" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Your cart</h2>
    <asp:Table ID="Table1mobile" runat="server" CellPadding="6" />
    <p><a href="Checkout.aspx">Checkout</a></p>
    <asp:Button ID="accountstuff" runat="server" Text="Account" OnClick="Account" />
    <asp:Button ID="productstuff" runat="server" Text="Products" OnClick="Products" />
    <script>
        var allitems = <%= HttpUtility.JavaScriptStringEncode(allitemsstring, True) %>;
        showCart(document.getElementById("<%= Table1mobile.ClientID %>"), allitems, <%= HttpUtility.JavaScriptStringEncode(currency, True) %>);
    </script>
</asp:Content>
