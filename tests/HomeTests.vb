''' <summary>
''' Checks what the home page builds from the database: the company name, stock links and only the
''' payment badges turned on in web_setup. It also checks that the grid has a different width on
''' desktop and phone, and that extensionless addresses and script bundles are served. The first
''' test changes shared tables and puts them back in Finally.
''' </summary>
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
            ' With etnaccepted set to 0, the Electroneum badge must be left out entirely.
            Assert.DoesNotContain("etnaccepted", html)
        Finally
            Db.Run("DELETE FROM Inventory WHERE ID = 40")
            Db.Run("UPDATE web_setup SET etnaccepted = 1")
        End Try
    End Sub

    <Fact>
    Sub GridHasFiveItemsARowOnADesktopAndOneOnAPhone()
        ' firstRow counts the class="item" cells in the first row of the inventory table.
        ' Singleline lets . cross line breaks, and the lazy match stops at the first </tr>.
        Dim firstRow = Function(html As String) Regex.Matches(Regex.Match(html, "<table id=""inventory""><tr>(.*?)</tr>", RegexOptions.Singleline).Value, "class=""item""").Count
        Dim desktop = New Browser().Get("/")
        ' The desktop row holds up to five items, counting only IDs above 1. With 3 such items it
        ' holds 3, and with 12 it holds 5.
        Assert.Equal(Math.Min(5, CInt(Db.Run("SELECT count(*) FROM Inventory WHERE ID > 1"))), firstRow(desktop))
        Assert.Contains("href=""Cart.aspx""", desktop)
        Dim phone = New Browser(mobile:=True).Get("/")
        Assert.Equal(1, firstRow(phone))
        Assert.Contains("href=""Cart_mobile.aspx""", phone)
    End Sub

    <Fact>
    Sub StartServesExtensionlessAddressesAndBundles()
        Dim b As New Browser
        Assert.Contains("Red mug", b.Get("/Products"))
        ' The browser follows redirects, so a Url still ending in /Products shows the address was
        ' served without a redirect to the .aspx page.
        Assert.EndsWith("/Products", b.Url)
        Assert.Contains("Modernizr", b.Get("/bundles/modernizr"))
    End Sub
End Class
