''' <summary>
''' Drives the account pages through a Browser session and reads the database back with Db. It
''' covers sign-in errors, the password hint, account creation both on its own and in the middle of
''' checkout, and a signed-in customer's orders page. Apart from the hint test, each test first
''' deletes or adds the rows it needs, so a rerun starts from the same state. Redirects are checked
''' by the ending of the current URL, and page values by control id.
''' </summary>
Public Class AccountTests
    <Fact>
    Sub LoginReportsWrongEmailThenWrongPasswordThenSignsIn()
        Db.AddCustomer(30, "login@example.com", "right")
        Dim b As New Browser
        b.SignIn("nobody@example.com", "right")
        Assert.Equal("Error: Incorrect Login", b.Value("statusbox"))
        b.SignIn("login@example.com", "wrong")
        Assert.Equal("Error: Incorrect Password", b.Value("statusbox"))
        ' Upper-case letters in the email still sign in, so the email match ignores case.
        b.SignIn("LOGIN@example.com", "right")
        Assert.EndsWith("/Account_Details.aspx", b.Url)
        ' Compared exactly, the spaces around the colon included.
        Assert.Equal("  First30 Last   :   login@example.com", b.Value("Loginstatustext"))
        b.Get("/Account.aspx")
        Assert.EndsWith("/Account_Details.aspx", b.Url)
    End Sub

    <Fact>
    Sub PasswordHintForAKnownEmailAndAskForALoginWhenEmpty()
        Dim b As New Browser
        b.Get("/Account.aspx")
        b.Post("passwordhint", New Dictionary(Of String, String) From {{"username", "jane@example.com"}})
        Assert.Equal("Hint: first pet", b.Value("statusbox"))
        b.Post("passwordhint", New Dictionary(Of String, String) From {{"username", ""}})
        Assert.Equal("Error: Enter a Login", b.Value("statusbox"))
    End Sub

    <Fact>
    Sub NewAccountIsStoredSignedInAndCanLogIn()
        Db.Run("DELETE FROM web_customers WHERE email = 'new@example.com'")
        Dim b As New Browser
        b.Get("/Account.aspx")
        b.Post("newaccount")
        ' The browser is not signed in yet, so Account_Details shows its create panel.
        Assert.EndsWith("/Account_Details.aspx", b.Url)
        b.Post("create", New Dictionary(Of String, String) From {{"newemail", ""}, {"newpassword", "pw"}})
        ' Create_Click stops at the empty email before the database is touched.
        Assert.Equal("Error: Enter an Email and Password", b.Value("statusbox"))
        Dim fields As New Dictionary(Of String, String) From {{"newemail", "new@example.com"}, {"newpassword", "pw9"}, {"newhint", "nine"}, {"newfirstname", "Nina"}, {"newlastname", "Nguyen"}, {"newaddress", "9 Lane"}, {"newcity", "Darwin"}, {"newstate", "NT"}, {"newcountry", "Australia"}, {"newphone", "999"}, {"newover18", "on"}}
        Dim html = b.Post("create", fields)
        Assert.Contains("Nina Nguyen<br />new@example.com<br />9 Lane<br />Darwin<br />NT<br />Australia<br />999", html)
        ' The checkbox posts "on" and is stored as lowercase "true". The password is matched in
        ' the table, because only the session copy is blanked.
        Assert.Equal("Nina|Nguyen|nine|true", Db.Run("SELECT firstname || '|' || lastname || '|' || passwordhint || '|' || over18 FROM web_customers WHERE email = 'new@example.com' AND password = 'pw9'"))
        Dim again As New Browser
        ' A fresh browser has no session, so this sign-in proves the stored row alone is enough.
        again.SignIn("new@example.com", "pw9")
        Assert.EndsWith("/Account_Details.aspx", again.Url)
    End Sub

    <Fact>
    Sub NewAccountDuringCheckoutReturnsToThePaymentChoice()
        Db.Run("DELETE FROM web_customers WHERE email = 'late@example.com'")
        Dim b As New Browser
        b.Checkout()
        b.Post("newaccount")
        b.Post("create", New Dictionary(Of String, String) From {{"newemail", "late@example.com"}, {"newpassword", "pw"}})
        ' Create_Click returns to the payment choice only when the session holds "payment", and
        ' the total must survive the round trip.
        Assert.EndsWith("/Paymentgateway.aspx", b.Url)
        Assert.Equal("Total = $45.00", b.Value("totalbox"))
    End Sub

    <Fact>
    Sub OrdersListOnlyTheCustomersSalesWithStatusColours()
        Db.AddCustomer(31, "orders@example.com", "pw")
        Db.Run("DELETE FROM web_salesheader WHERE customerid IN (31, 32)")
        Db.Run("DELETE FROM web_saleshistory WHERE customer IN (31, 32)")
        Dim header = "INSERT INTO web_salesheader (saleid, customerid, customername, address, city, state, country, sendto, shippingtype, shippingcost, cartcost, totalcost, paymenttype, proccessing, semail, sphone, cemail, cphone, etntotal, date, deliverywebsite) VALUES (@p0, @p1, 'C', 'A', 'C', 'S', 'N', 'Sam', 'Express', 5, 20, 25, 'PayPal', @p2, 'e', 'p', 'c', 'p', 0, '1/1/2026', 'track.example.com')"
        Db.Run(header, "0000000801", 31, "Delivered")
        Db.Run(header, "0000000802", 31, "Unprocessed")
        ' Customer 32's sale must not appear on customer 31's page.
        Db.Run(header, "0000000803", 32, "Processed")
        Db.Run("INSERT INTO web_saleshistory VALUES ('0000000801', '1/1/2026', 31, 2, 3, 'Garden hose', 10, 20, 'PayPal')")
        Dim b As New Browser
        b.SignIn("orders@example.com", "pw")
        Dim html = b.Get("/Account_orders.aspx")
        Assert.Contains("0000000801", html) : Assert.Contains("0000000802", html) : Assert.DoesNotContain("0000000803", html)
        Assert.Equal(2, Regex.Matches(html, "background-color:LightBlue").Count)
        ' Delivered rows are expected in Turquoise and Unprocessed rows in Salmon, each row
        ' starting with its date and sale id.
        Assert.Matches("background-color:Turquoise[^>]*>\s*<td[^>]*>1/1/2026</td><td[^>]*>0000000801", html)
        Assert.Matches("background-color:Salmon[^>]*>\s*<td[^>]*>1/1/2026</td><td[^>]*>0000000802", html)
        Assert.Contains("Item: Garden hose", html) : Assert.Contains("Ordered: 2", html) : Assert.Contains("Total: $ 20.00", html)
        ' The quote before the link may come out HTML-encoded or plain.
        Assert.Matches("window.open\((&#39;|')http://track.example.com", html)
        b.Post("Button4")
        Assert.EndsWith("/Account_Details.aspx", b.Url)
        Dim visitor As New Browser
        visitor.Get("/Account_orders.aspx")
        ' A visitor who is not signed in is sent to Account.aspx.
        Assert.EndsWith("/Account.aspx", visitor.Url)
    End Sub
End Class
