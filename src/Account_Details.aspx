<%@ Page Title="Account details" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Account_Details.aspx.vb" Inherits="WebApplication3.Account_Details" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:Panel ID="detailspanel" runat="server">
        <h2>Your details</h2>
        <asp:Literal ID="details" runat="server" />
        <p><asp:Button ID="orders" runat="server" Text="Your orders" /></p>
    </asp:Panel>
    <asp:Panel ID="createpanel" runat="server">
        <h2>Create an account</h2>
        <table>
            <tr><td>Email</td><td><asp:TextBox ID="newemail" runat="server" /></td></tr>
            <tr><td>Password</td><td><asp:TextBox ID="newpassword" runat="server" TextMode="Password" /></td></tr>
            <tr><td>Password hint</td><td><asp:TextBox ID="newhint" runat="server" /></td></tr>
            <tr><td>First name</td><td><asp:TextBox ID="newfirstname" runat="server" /></td></tr>
            <tr><td>Last name</td><td><asp:TextBox ID="newlastname" runat="server" /></td></tr>
            <tr><td>Address</td><td><asp:TextBox ID="newaddress" runat="server" /></td></tr>
            <tr><td>City</td><td><asp:TextBox ID="newcity" runat="server" /></td></tr>
            <tr><td>State</td><td><asp:TextBox ID="newstate" runat="server" /></td></tr>
            <tr><td>Country</td><td><asp:TextBox ID="newcountry" runat="server" /></td></tr>
            <tr><td>Phone</td><td><asp:TextBox ID="newphone" runat="server" /></td></tr>
            <tr><td>Over 18</td><td><asp:CheckBox ID="newover18" runat="server" /></td></tr>
        </table>
        <asp:Button ID="create" runat="server" Text="Create account" />
        <asp:TextBox ID="statusbox" runat="server" ReadOnly="true" BorderStyle="None" Width="30em" />
    </asp:Panel>
</asp:Content>
