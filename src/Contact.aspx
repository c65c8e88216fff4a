<%@ Page Title="Contact" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Contact.aspx.vb" Inherits="WebApplication3.Contact" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Contact</h2>
    <address>
        <strong id="companyname"><%: companyname %></strong><br />
        <span id="address"><%: address %></span><br />
        <span id="country"><%: country %></span> <span id="postcode"><%: postcode %></span><br />
        Phone: <span id="phone"><%: phone %></span><br />
        Email: <a id="email" href="mailto:<%: email %>"><%: email %></a>
    </address>
</asp:Content>
