''' <summary>
''' Checks what each payment route shows and stores. Buyer creates a customer, signs in and posts
''' the fixed checkout, leaving the browser on Paymentgateway.aspx. From there the tests go to
''' PayPal or Electroneum. Payments are marked paid through the local service on port 8081. Sale ids
''' are checked against web_saleshistory and web_salesheader. New sale ids depend on the rows
''' already stored, so tests that add history rows delete them in Finally.
''' </summary>
Public Class PaymentTests
    Shared Function Buyer(id As Integer) As Browser
        ' AddCustomer replaces any earlier row with this id, and each test passes its own id (40
        ' to 45), so tests and reruns do not share a customer.
        Db.AddCustomer(id, "pay" & id & "@example.com", "pw")
        Dim b As New Browser
        b.SignIn("pay" & id & "@example.com", "pw")
        b.Checkout()
        Return b
    End Function

    <Fact>
    Sub PayPalFinishedStoresTheSaleAndShowsTheReceipt()
        Dim b = Buyer(40)
        b.Post("paypal")
        ' The page reserves the next sale id past the stored ones and those other visits hold.
        Dim saleid = b.Value("saleidbox").Substring("Sale ID = ".Length)
        ' coalesce turns an empty history table into 0, so the reserved id only has to be above 0
        ' there.
        Assert.True(CLng(saleid) > CLng(Db.Run("SELECT coalesce(max(CAST(saleid AS INTEGER)), 0) FROM web_saleshistory")))
        Assert.Contains("business=payments%40example.com", b.Html)
        b.Post("finished")
        Assert.EndsWith("/Receipt.aspx", b.Url)
        ' Pairs of field id and expected value. bname comes from AddCustomer's 'First' || id, and
        ' the amounts come from Checkout: 35.00 cart plus 10.00 shipping makes 45.00.
        Dim expected = {"saleidbox", saleid, "bname", "First40 Last", "sname", "Ann Lee", "saddress", "5 Bay St", "scity", "Perth", "sstate", "WA", "scountry", "Australia", "sphone", "0411 111 111", "semail", "ann@example.com", "shippingtypebox", "Standard", "carttotal", "$ 35.00", "shippingcostsbox", "$ 10.00", "grandtotal", "$ 45.00", "paymentmethod", "PayPal"}
        For i = 0 To expected.Length - 1 Step 2
            Assert.Equal(expected(i + 1), b.Value(expected(i)))
        Next
        ' Value returns Nothing when no input has that id, so a PayPal receipt has no ETN total
        ' field.
        Assert.Null(b.Value("ETNtotal"))
        ' The receipt is shown once: opened again, it sends the buyer home.
        b.Get("/Receipt.aspx")
        Assert.EndsWith("/Default.aspx", b.Url)
        ' Stored sale ids are padded to ten digits, for example 123 becomes 0000000123.
        Dim padded = saleid.PadLeft(10, "0"c)
        Assert.Equal("Ann Lee|5 Bay St|Perth|WA|Australia|ann@example.com|0411 111 111|Standard|10|35|45|PayPal|Unprocessed", Db.Run("SELECT sendto || '|' || address || '|' || city || '|' || state || '|' || country || '|' || semail || '|' || sphone || '|' || shippingtype || '|' || shippingcost || '|' || cartcost || '|' || totalcost || '|' || paymenttype || '|' || proccessing FROM web_salesheader WHERE saleid = @p0 AND customerid = 40", padded))
        Assert.Contains(">" & padded & "<", b.Get("/Account_orders.aspx"))
        ' One history row per cart line, in cart order. Red mug is 2 at 10 for a total of 20, and
        ' Blue cap is 1 at 15 for a total of 15.
        Assert.Equal("2:Red mug:10:20|1:Blue cap:15:15", Db.Run("SELECT group_concat(number || ':' || stockitem || ':' || priceper || ':' || totalaftergst, '|') FROM web_saleshistory WHERE saleid = @p0", padded))
    End Sub

    <Fact>
    Sub ElectroneumShowsTheConversionCountsDownAndStoresThePaidSale()
        Dim b = Buyer(41)
        Try
            b.Post("electroneum")
            ' The stand-in's feed gives 0.0031 for AUD: 45 / 0.0031 = 14516.129..., plus the 5 ETN fee.
            Assert.Equal("0.0031", b.Value("ETNexchangerate"))
            Assert.Equal("14516.13", b.Value("ETNcost"))
            Assert.Equal("5", b.Value("ETNtransferfee"))
            Assert.Equal("14521.13", b.Value("ETNtotalcost"))
            ' The payment id is the ten word characters in the vendor payload, which carries the
            ' cost before the fee.
            Dim payload = Regex.Match(b.Html, "data-etn-vendor=""etnkDemoVendorWallet/(\w{10})/14516.13""")
            Assert.True(payload.Success)
            ' A tick before the payment is marked leaves the buyer waiting, with the countdown at
            ' 299 seconds.
            b.Post(Nothing, eventTarget:="Timer1")
            Assert.Equal("Timeout in 299 seconds.", b.Value("Timeout"))
            Using http As New HttpClient
                http.PostAsync("http://127.0.0.1:8081/test/mark-paid?payment_id=" & payload.Groups(1).Value, Nothing).Wait()
            End Using
            b.Post(Nothing, eventTarget:="Timer1")
            Assert.EndsWith("/Receipt.aspx", b.Url)
            Assert.Equal("14521.13 ETN", b.Value("ETNtotal"))
            Assert.Equal("Crypto: Electroneum", b.Value("paymentmethod"))
            ' The header row is keyed by the same id that was sent as the payment id.
            Assert.Equal("14521.13|Crypto: Electroneum", Db.Run("SELECT etntotal || '|' || paymenttype FROM web_salesheader WHERE saleid = @p0", payload.Groups(1).Value))
            ' Two history rows are stored, one for each cart line.
            Assert.Equal("2", Db.Run("SELECT count(*) FROM web_saleshistory WHERE saleid = @p0 AND paymenttype = 'Electroneum'", payload.Groups(1).Value))
        Finally
            ' A sale id that starts with letters stops the PayPal page from reading the last sale id.
            Db.Run("DELETE FROM web_saleshistory WHERE customer = 41")
        End Try
    End Sub

    <Fact>
    Sub ElectroneumTimeoutReturnsToThePaymentChoice()
        Dim b = Buyer(42)
        b.Post("electroneum")
        ' Posting the countdown as 0 seconds together with a Timer1 tick reaches the timeout
        ' without waiting the real time.
        Dim html = b.Post(Nothing, New Dictionary(Of String, String) From {{"Timeout", "Timeout in 0 seconds."}}, "Timer1")
        Assert.Contains("window.location='Paymentgateway.aspx'", html)
    End Sub

    Shared Function PaymentId(b As Browser) As String
        Return Regex.Match(b.Html, "data-etn-vendor=""[^/]*/(\w+)/").Groups(1).Value
    End Function

    <Fact>
    Sub BuyersOnThePaymentPagesAtTheSameTimeGetTheirOwnSaleIds()
        ' The last stored sale was paid with Electroneum.
        Db.Run("INSERT INTO web_saleshistory VALUES ('4861700050', 'x', 43, 1, 2, 'Red mug', 10, 10, 'Electroneum')")
        Try
            ' Both buyers check out before either pays, so their sale ids are reserved while both
            ' are on the payment pages.
            Dim first = Buyer(43), second = Buyer(44)
            first.Post("paypal") : second.Post("paypal")
            Assert.NotEqual(first.Value("saleidbox"), second.Value("saleidbox"))
            ' One buyer pays with PayPal while the other pays with Electroneum.
            second.Post("Back") : second.Post("electroneum")
            ' D10 pads the PayPal sale id to ten digits, the same width as an Electroneum payment
            ' id.
            Assert.NotEqual(CLng(first.Value("saleidbox").Substring("Sale ID = ".Length)).ToString("D10"), PaymentId(second))
            Assert.Equal(10, PaymentId(second).Length)
            first.Post("Back") : first.Post("electroneum")
            Assert.NotEqual(PaymentId(first), PaymentId(second))
        Finally
            Db.Run("DELETE FROM web_saleshistory WHERE customer = 43")
        End Try
    End Sub

    <Fact>
    Sub ASaleThatCannotBeStoredShowsTheErrorAndNoReceipt()
        For Each table In {"web_salesheader", "web_saleshistory"}
            ' The trigger makes every insert into one table fail. The loop runs once with the
            ' header table failing and once with the history table failing.
            Db.Run("CREATE TRIGGER failsave BEFORE INSERT ON " & table & " BEGIN SELECT RAISE(ABORT, 'disk full'); END")
            Try
                Dim b = Buyer(45)
                b.Post("paypal")
                b.Post("finished")
                ' A failed save keeps the buyer on the PayPal page, with a script that sends them
                ' to Contact.aspx, and no receipt.
                Assert.EndsWith("/Paymentgateway-proto.aspx", b.Url)
                Assert.Contains("window.location='Contact.aspx'", b.Html)
                b.Post("Back")
                b.Post("electroneum")
                Using http As New HttpClient
                    http.PostAsync("http://127.0.0.1:8081/test/mark-paid?payment_id=" & PaymentId(b), Nothing).Wait()
                End Using
                b.Post(Nothing, eventTarget:="Timer1")
                Assert.EndsWith("/Paymentelectroneum.aspx", b.Url)
                Assert.Contains("window.location='Contact.aspx'", b.Html)
            Finally
                Db.Run("DROP TRIGGER failsave")
                ' Deleting this customer's header rows at the end of each pass keeps rows left by
                ' that pass out of the next pass and later runs.
                Db.Run("DELETE FROM web_salesheader WHERE customerid = 45")
            End Try
        Next
    End Sub
End Class
