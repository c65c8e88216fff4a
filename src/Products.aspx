<%@ Page Title="Products" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Products.aspx.vb" Inherits="WebApplication3.Products" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <p>
        <asp:TextBox ID="TextBox2" runat="server" ReadOnly="true" Text="Search:" BorderStyle="None" Width="5em" />
        <asp:TextBox ID="search" runat="server" />
        <asp:TextBox ID="TextBox1" runat="server" ReadOnly="true" Text="Price under:" BorderStyle="None" Width="7em" />
        <asp:TextBox ID="pricefilterbox" runat="server" Width="5em" />
        <asp:Button ID="Button1" runat="server" Text="Search" />
        <asp:Button ID="clearbutton" runat="server" Text="Clear" />
        <asp:Button ID="Login" runat="server" Text="Login" OnClick="Login_Click" />
        <asp:Button ID="Next" runat="server" Text="Next" OnClick="Next_Click" />
    </p>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" EnableViewState="false" ConnectionString="<%$ ConnectionStrings:EasyPOS %>" SelectCommand="SELECT ID, Item, Description, Supplier, Type, InStock, PriceAfterGst, image FROM Inventory WHERE (ID > 1)" />
    <asp:ListView ID="ListView1" runat="server" DataSourceID="SqlDataSource1" GroupItemCount="5" EnableViewState="false">
        <LayoutTemplate><table id="inventory"><tr id="groupPlaceholder" runat="server"></tr></table></LayoutTemplate>
        <GroupTemplate><tr><td id="itemPlaceholder" runat="server"></td></tr></GroupTemplate>
        <ItemTemplate>
            <td class="item">
                <img src='data:image/png;base64,<%# Eval("image") %>' alt='<%# Eval("Item") %>' /><br />
                <span class="name"><%# Eval("Item") %></span><br />
                <span class="description"><%# Eval("Description") %></span><br />
                <span class="type"><%# Eval("Type") %></span><br />
                <span class="price"><%# currency %> $<%# Eval("PriceAfterGst") %></span><br />
                <a href='Product_Info.aspx?productID=<%# Eval("ID") %>' target="_blank">Details</a>
                <button type="button" class="add" onclick='addToCart(<%# Eval("ID") %>, <%# Eval("PriceAfterGst") %>, <%# HttpUtility.JavaScriptStringEncode(Eval("Item"), True) %>)'>Add to cart</button>
            </td>
        </ItemTemplate>
        <EmptyDataTemplate><p>No items found.</p></EmptyDataTemplate>
    </asp:ListView>
</asp:Content>
