<%@ Page Title="Home" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Default.aspx.vb" Inherits="WebApplication3._Default" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:EasyPOS %>" SelectCommand="SELECT about FROM web_setup" />
    <asp:ListView ID="ListView2" runat="server" DataSourceID="SqlDataSource2">
        <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
        <ItemTemplate><p class="about"><%# Eval("about") %></p></ItemTemplate>
    </asp:ListView>
    <p>
        <img id="paypalaccepted" runat="server" src="~/Images/paypalaccepted.png" alt="PayPal accepted" width="80" height="30" />
        <img id="etnaccepted" runat="server" src="~/Images/etnaccepted.png" alt="Electroneum accepted" width="80" height="30" />
    </p>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:EasyPOS %>" SelectCommand="SELECT ID, Item, Description, Supplier, Type, InStock, PriceAfterGst, image FROM Inventory WHERE (ID > 1)" />
    <asp:ListView ID="ListView1" runat="server" DataSourceID="SqlDataSource1" GroupItemCount="5">
        <LayoutTemplate><table id="inventory"><tr id="groupPlaceholder" runat="server"></tr></table></LayoutTemplate>
        <GroupTemplate><tr><td id="itemPlaceholder" runat="server"></td></tr></GroupTemplate>
        <ItemTemplate>
            <td class="item">
                <img src='data:image/png;base64,<%# Eval("image") %>' alt='<%# Eval("Item") %>' /><br />
                <span class="name"><%# Eval("Item") %></span><br />
                <span class="price"><%# currency %> $<%# Eval("PriceAfterGst") %></span><br />
                <a href='Product_Info.aspx?productID=<%# Eval("ID") %>' target="_blank">Details</a>
                <button type="button" class="add" onclick='addToCart(<%# Eval("ID") %>, <%# Eval("PriceAfterGst") %>, <%# HttpUtility.JavaScriptStringEncode(Eval("Item"), True) %>)'>Add to cart</button>
            </td>
        </ItemTemplate>
    </asp:ListView>
</asp:Content>
