Public Class HomeTests
    <Fact>
    Sub HomePageShowsCompanyNameStockAndOnlyAcceptedBadges()
        Db.Run("UPDATE settings SET CompanyName = 'Quayside Test Store'")
        Db.Run("INSERT INTO Inventory VALUES (40, 'Teal teapot', 'Glazed teapot', 'Potters Co', 'Kitchen', 3, 18.18, 20.00, 'AAAA')")
        Db.Run("UPDATE web_setup SET paypalaccepted = 1, etnaccepted = 0")
        Try
            Dim html = New Browser().Get("/")
            Assert.Contains("value=""Quayside Test Store""", html)
            Assert.Contains("Teal teapot", html)
            Assert.Contains("Product_Info.aspx?productID=40", html)
            Assert.Contains("paypalaccepted", html)
            Assert.DoesNotContain("etnaccepted", html)
        Finally
            Db.Run("DELETE FROM Inventory WHERE ID = 40")
            Db.Run("UPDATE web_setup SET etnaccepted = 1")
        End Try
    End Sub

    <Fact>
    Sub ExtensionlessAddressServesThePage()
        Dim html = New Browser().Get("/Products")
        Assert.Contains("Red mug", html)
    End Sub
End Class
