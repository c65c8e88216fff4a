<%@ Page Title="Orders" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Account_orders.aspx.vb" Inherits="WebApplication3.Account_orders" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:TextBox ID="divpage" runat="server" ReadOnly="true" Text="Your orders" BorderStyle="None" Font-Bold="true" />
    <asp:Button ID="Button3" runat="server" Text="Refresh" />
    <asp:Button ID="Button4" runat="server" Text="Account details" OnClick="Button4_Click" /><br />
    <asp:TextBox ID="status" runat="server" ReadOnly="true" Text="Status colours: Processed, Delivered, Refunded, other" BorderStyle="None" Width="30em" />
    <asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" Text="Click a shipping website to open it." BorderStyle="None" Width="30em" />
    <div id="mytable" runat="server"></div>
</asp:Content>
