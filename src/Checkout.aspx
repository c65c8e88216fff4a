<%@ Page Title="Checkout" Language="vb" MasterPageFile="~/site.Master" AutoEventWireup="false" CodeBehind="Checkout.aspx.vb" Inherits="WebApplication3.Checkout" %>
<asp:Content ContentPlaceHolderID="MainContent" runat="server">
    <h2>Checkout</h2>
    <table id="checkoutcart"></table>
    <h3>Shipping details</h3>
    <table>
        <tr><td>Name</td><td><input id="shipname" /></td></tr>
        <tr><td>Address</td><td><input id="shipaddress" /></td></tr>
        <tr><td>City</td><td><input id="shipcity" /></td></tr>
        <tr><td>State</td><td><input id="shipstate" /></td></tr>
        <tr><td>Country</td><td><input id="shipcountry" /></td></tr>
        <tr><td>Phone</td><td><input id="shipphone" /></td></tr>
        <tr><td>Email</td><td><input id="shipemail" /></td></tr>
        <tr><td>Shipping</td><td>
            <select id="shippingtype" onchange="showTotals()">
                <option value="10.00">Standard</option>
                <option value="25.00">Express</option>
                <option value="0.00">Pickup</option>
            </select></td></tr>
    </table>
    <p>Cart total: <span id="carttotal"></span> Shipping: <span id="shippingcost"></span> Grand total: <span id="grandtotal"></span></p>
    <button type="button" id="pay" onclick="payNow()">Continue to payment</button>
    <script>
        var currency = <%= HttpUtility.JavaScriptStringEncode(currency, True) %> + " $";
        function shippingChoice() { return document.getElementById("shippingtype").selectedOptions[0]; }
        function showTotals() {
            var cost = parseFloat(shippingChoice().value), total = cartTotal(cartItems());
            document.getElementById("carttotal").textContent = currency + total.toFixed(2);
            document.getElementById("shippingcost").textContent = currency + cost.toFixed(2);
            document.getElementById("grandtotal").textContent = currency + (total + cost).toFixed(2);
        }
        function payNow() {
            var shipping = ["name", "address", "city", "state", "country", "phone", "email"].map(function (f) { return document.getElementById("ship" + f).value; });
            checkout(shippingChoice().text, parseFloat(shippingChoice().value), shipping);
        }
        showCart(document.getElementById("checkoutcart"), "", currency.replace(" $", ""));
        showTotals();
    </script>
</asp:Content>
