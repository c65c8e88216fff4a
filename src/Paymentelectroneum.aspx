<%@ Page Title="Electroneum" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Paymentelectroneum.aspx.vb" Inherits="WebApplication3.PaymentElectroneum" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:TextBox ID="TextBox6" runat="server" ReadOnly="true" Text="Sale:" BorderStyle="None" Width="12em" />
    <asp:TextBox ID="saleidbox" runat="server" ReadOnly="true" /><br />
    <asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" Text="Cost with shipping:" BorderStyle="None" Width="12em" />
    <asp:TextBox ID="Salecostshipping" runat="server" ReadOnly="true" /><br />
    <asp:TextBox ID="TextBox3" runat="server" ReadOnly="true" Text="ETN exchange rate:" BorderStyle="None" Width="12em" />
    <asp:TextBox ID="ETNexchangerate" runat="server" ReadOnly="true" /><br />
    <asp:TextBox ID="TextBox5" runat="server" ReadOnly="true" Text="ETN cost:" BorderStyle="None" Width="12em" />
    <asp:TextBox ID="ETNcost" runat="server" ReadOnly="true" /><br />
    <asp:TextBox ID="TextBox2" runat="server" ReadOnly="true" Text="Transfer fee (ETN):" BorderStyle="None" Width="12em" />
    <asp:TextBox ID="ETNtransferfee" runat="server" ReadOnly="true" /><br />
    <asp:TextBox ID="TextBox4" runat="server" ReadOnly="true" Text="Total ETN:" BorderStyle="None" Width="12em" />
    <asp:TextBox ID="ETNtotalcost" runat="server" ReadOnly="true" /><br />
    <p>Pay with the Electroneum app:</p>
    <div id="etnqrcode" runat="server" class="etn-qr"></div>
    <asp:UpdatePanel ID="UpdatePanel1" runat="server">
        <ContentTemplate>
            <asp:TextBox ID="Timeout" runat="server" Text="Timeout in 300 seconds." ReadOnly="true" Width="20em" />
            <asp:Timer ID="Timer1" runat="server" Interval="1000" OnTick="Begincheck" />
        </ContentTemplate>
    </asp:UpdatePanel>
    <asp:Button ID="Back" runat="server" Text="Back" OnClick="Back_Click" />
    <script>
        var qr = document.getElementById("<%= etnqrcode.ClientID %>");
        qr.textContent = qr.getAttribute("data-etn-vendor");
    </script>
</asp:Content>
