''' <summary>
''' Checks the cart page and the visitor's path from checkout through sign-in to each payment page.
''' Each test uses a fresh Browser, so cookies and sign-in never carry over between tests. Every
''' Inventory row is matched against the cart page's item list, and a signed-in customer must not
''' see the account block.
''' </summary>
Public Class CartTests
    <Fact>
    Sub CartListsEveryItemPictureAndAccountButtonOnlyForVisitors()
        Dim b As New Browser
        Dim html = b.Get("/Cart.aspx")
        Dim ids = Db.Run("SELECT group_concat(ID) FROM Inventory").Split(","c)
        For Each id In ids
            Assert.Contains("|" & id & "<@>" & Db.Run("SELECT image FROM Inventory WHERE ID = @p0", CInt(id)) & "<@>", html.Replace("\u003c", "<").Replace("\u003e", ">"))
        Next
        Assert.Contains("accountstuff", html)
        Db.AddCustomer(20, "cart@example.com", "pw")
        b.SignIn("cart@example.com", "pw")
        Assert.DoesNotContain("accountstuff", b.Get("/Cart.aspx"))
        Assert.DoesNotContain("accountstuff", b.Get("/Cart_mobile.aspx"))
    End Sub

    <Fact>
    Sub VisitorCheckoutSignsInThenChoosesAPayment()
        Db.AddCustomer(21, "buyer@example.com", "pw")
        Dim b As New Browser
        b.Checkout()
        Assert.EndsWith("/Account.aspx", b.Url)
        b.SignIn("buyer@example.com", "pw")
        Assert.EndsWith("/Paymentgateway.aspx", b.Url)
        ' The $45.00 is the price posted by Checkout, which is 35.00 for the cart plus 10.00 for
        ' shipping.
        Assert.Equal("Total = $45.00", b.Value("totalbox"))
        b.Post("paypal")
        Assert.EndsWith("/Paymentgateway-proto.aspx", b.Url)
        Assert.Equal("Total = AUD $45.00", b.Value("totalbox"))
        b.Post("Back")
        b.Post("electroneum")
        Assert.EndsWith("/Paymentelectroneum.aspx", b.Url)
    End Sub

    <Fact>
    Sub PaymentPagesSendAVisitorWithoutACheckoutHome()
        For Each page In {"/Paymentgateway.aspx", "/Paymentgateway-proto.aspx", "/Paymentelectroneum.aspx"}
            Dim b As New Browser
            b.Get(page)
            Assert.EndsWith("/Default.aspx", b.Url)
        Next
    End Sub
End Class
