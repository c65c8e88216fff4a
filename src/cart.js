// The visitor's cart, kept in the browser: [{id, price, qty, name}, ...].
function cartItems() { return JSON.parse(localStorage.getItem("cart") || "[]"); }
function saveCart(items) { localStorage.setItem("cart", JSON.stringify(items)); }
function cartTotal(items) { return items.reduce(function (sum, i) { return sum + i.price * i.qty; }, 0); }

function addToCart(id, price, name) {
    var items = cartItems(), found = items.filter(function (i) { return i.id == id; })[0];
    if (found) { found.qty++; } else { items.push({ id: id, price: price, qty: 1, name: name }); }
    saveCart(items);
    return false;
}

function setQuantity(id, qty) {
    saveCart(cartItems().map(function (i) { if (i.id == id) { i.qty = qty; } return i; }).filter(function (i) { return i.qty > 0; }));
}

// allitems is the page's allitemsstring: "|ID<@>image<@>|ID<@>image<@>...".
function pictureFor(allitems, id) {
    var entries = allitems.split("|");
    for (var n = 1; n < entries.length; n++) {
        var parts = entries[n].split("<@>");
        if (parts[0] == String(id)) { return parts[1]; }
    }
    return "";
}

function showCart(table, allitems, currency) {
    var items = cartItems(), rows = "<tr><th></th><th>Item</th><th>Quantity</th><th>Price</th><th>Total</th><th></th></tr>";
    items.forEach(function (i) {
        rows += "<tr class='cartitem'><td>" + (allitems ? "<img width='64' height='64' src='data:image/png;base64," + pictureFor(allitems, i.id) + "' />" : "") + "</td>" +
            "<td>" + i.name.replace(/</g, "&lt;") + "</td>" +
            "<td><input type='number' min='0' value='" + i.qty + "' onchange='setQuantity(" + i.id + ", this.value); location.reload();' /></td>" +
            "<td>" + currency + " $" + i.price.toFixed(2) + "</td><td>" + currency + " $" + (i.price * i.qty).toFixed(2) + "</td>" +
            "<td><button type='button' onclick='setQuantity(" + i.id + ", 0); location.reload();'>Remove</button></td></tr>";
    });
    rows += "<tr><td colspan='4'>Total</td><td>" + currency + " $" + cartTotal(items).toFixed(2) + "</td><td></td></tr>";
    table.innerHTML = rows;
}

// Posts the checkout to Paymentgateway.aspx in the session formats the payment pages read.
function checkout(shippingtype, shippingcost, shipping) {
    var items = cartItems(), carttotal = cartTotal(items), grandtotal = carttotal + shippingcost;
    var fields = {
        itemsincart: items.map(function (i) { return "|" + i.id + "@" + i.price.toFixed(2) + "#" + i.qty + "!" + i.name; }).join(""),
        costs: [carttotal.toFixed(2), shippingtype, shippingcost.toFixed(2), grandtotal.toFixed(2)].join("|"),
        price: grandtotal.toFixed(2),
        shippinginfo: shipping.join("|")
    };
    var form = document.createElement("form");
    form.method = "post";
    form.action = "Paymentgateway.aspx";
    for (var name in fields) {
        var input = document.createElement("input");
        input.type = "hidden"; input.name = name; input.value = fields[name];
        form.appendChild(input);
    }
    document.body.appendChild(form);
    form.submit();
}
