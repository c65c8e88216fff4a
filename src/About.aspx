<%@ Page Title="About" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="About.aspx.vb" Inherits="WebApplication3.About" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>About us</h2>
    <table>
        <tr>
            <td><img id="logo" src="data:image/png;base64,<%= logo %>" alt="Logo" width="120" height="120" /></td>
            <td id="aboutus" runat="server"></td>
        </tr>
    </table>
</asp:Content>
