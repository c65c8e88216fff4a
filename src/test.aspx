<%@ Page Title="Test" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="test.aspx.vb" Inherits="WebApplication3.test" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <p>Database test: each load adds a row to POSitron_master's test table.</p>
    <p id="labelx" runat="server"></p>
</asp:Content>
