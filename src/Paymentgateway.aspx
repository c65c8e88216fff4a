<%@ Page Title="Payment" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Paymentgateway.aspx.vb" Inherits="WebApplication3.Paymentgateway" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Choose a payment</h2>
    <asp:TextBox ID="totalbox" runat="server" ReadOnly="true" Width="20em" />
    <p>
        <asp:Button ID="paypal" runat="server" Text="PayPal" />
        <asp:Button ID="electroneum" runat="server" Text="Electroneum" />
    </p>
</asp:Content>
