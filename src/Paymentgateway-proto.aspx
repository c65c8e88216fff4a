<%@ Page Title="PayPal" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Paymentgateway-proto.aspx.vb" Inherits="WebApplication3.PaymentCreditCard" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:TextBox ID="TextBox6" runat="server" ReadOnly="true" Text="Pay with PayPal" BorderStyle="None" Font-Bold="true" /><br />
    <asp:TextBox ID="TextBox3" runat="server" ReadOnly="true" Text="Sale:" BorderStyle="None" Width="6em" />
    <asp:TextBox ID="saleidbox" runat="server" ReadOnly="true" /><br />
    <asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" Text="Amount:" BorderStyle="None" Width="6em" />
    <asp:TextBox ID="totalbox" runat="server" ReadOnly="true" Width="20em" /><br />
    <p><a id="paypallink" target="_blank" href="https://www.paypal.com/cgi-bin/webscr?cmd=_xclick&amp;business=<%= HttpUtility.UrlEncode(paypalid) %>&amp;item_name=<%= HttpUtility.UrlEncode("Sale " & saleidstring) %>&amp;amount=<%= HttpUtility.UrlEncode(pricestring) %>&amp;currency_code=<%= HttpUtility.UrlEncode(currency) %>">Pay on PayPal</a></p>
    <asp:TextBox ID="TextBox2" runat="server" ReadOnly="true" Text="When PayPal has taken the payment:" BorderStyle="None" Width="20em" />
    <asp:Button ID="finished" runat="server" Text="Finished" OnClick="Updatesql" />
    <asp:Button ID="Back" runat="server" Text="Back" OnClick="Back_Click" />
</asp:Content>
