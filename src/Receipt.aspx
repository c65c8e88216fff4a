<%@ Page Title="Receipt" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Receipt.aspx.vb" Inherits="WebApplication3.Receipt" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Receipt</h2>
    <table>
        <tr><td><asp:TextBox ID="TextBox14" runat="server" ReadOnly="true" Text="Sale ID" BorderStyle="None" /></td><td><asp:TextBox ID="saleidbox" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" Text="Billed to" BorderStyle="None" /></td><td><asp:TextBox ID="bname" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox2" runat="server" ReadOnly="true" Text="Ship to" BorderStyle="None" /></td><td><asp:TextBox ID="sname" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox3" runat="server" ReadOnly="true" Text="Address" BorderStyle="None" /></td><td><asp:TextBox ID="saddress" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox4" runat="server" ReadOnly="true" Text="City" BorderStyle="None" /></td><td><asp:TextBox ID="scity" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox6" runat="server" ReadOnly="true" Text="State" BorderStyle="None" /></td><td><asp:TextBox ID="sstate" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox5" runat="server" ReadOnly="true" Text="Country" BorderStyle="None" /></td><td><asp:TextBox ID="scountry" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox7" runat="server" ReadOnly="true" Text="Phone" BorderStyle="None" /></td><td><asp:TextBox ID="sphone" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox8" runat="server" ReadOnly="true" Text="Email" BorderStyle="None" /></td><td><asp:TextBox ID="semail" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox9" runat="server" ReadOnly="true" Text="Shipping" BorderStyle="None" /></td><td><asp:TextBox ID="shippingtypebox" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox10" runat="server" ReadOnly="true" Text="Cart total" BorderStyle="None" /></td><td><asp:TextBox ID="carttotal" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox11" runat="server" ReadOnly="true" Text="Shipping cost" BorderStyle="None" /></td><td><asp:TextBox ID="shippingcostsbox" runat="server" ReadOnly="true" /></td></tr>
        <tr><td><asp:TextBox ID="TextBox12" runat="server" ReadOnly="true" Text="Grand total" BorderStyle="None" /></td><td><asp:TextBox ID="grandtotal" runat="server" ReadOnly="true" /> <asp:TextBox ID="currencybox" runat="server" ReadOnly="true" Width="4em" /></td></tr>
        <tr><td><asp:TextBox ID="ETNtotalheader" runat="server" ReadOnly="true" Text="ETN total" BorderStyle="None" Visible="false" /></td><td><asp:TextBox ID="ETNtotal" runat="server" ReadOnly="true" Visible="false" /></td></tr>
        <tr><td>Payment</td><td><asp:TextBox ID="paymentmethod" runat="server" ReadOnly="true" Width="15em" /></td></tr>
    </table>
</asp:Content>
