<%@ Page Title="Account" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Account.aspx.vb" Inherits="WebApplication3.Account" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:TextBox ID="TextBox5" runat="server" ReadOnly="true" Text="Sign in" BorderStyle="None" Font-Bold="true" /><br />
    <asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" Text="Email:" BorderStyle="None" Width="6em" />
    <asp:TextBox ID="username" runat="server" /><br />
    <asp:TextBox ID="TextBox3" runat="server" ReadOnly="true" Text="Password:" BorderStyle="None" Width="6em" />
    <asp:TextBox ID="userpass" runat="server" TextMode="Password" /><br />
    <asp:Button ID="Button1" runat="server" Text="Login" OnClick="Login" />
    <asp:Button ID="passwordhint" runat="server" Text="Password hint" OnClick="Passhint" /><br />
    <asp:TextBox ID="statusbox" runat="server" ReadOnly="true" BorderStyle="None" Width="30em" /><br />
    <asp:TextBox ID="stuff" runat="server" ReadOnly="true" Text="No account yet?" BorderStyle="None" />
    <asp:Button ID="newaccount" runat="server" Text="Create an account" OnClick="Createaccount" />
</asp:Content>
