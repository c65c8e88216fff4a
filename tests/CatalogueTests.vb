''' <summary>
''' Checks the product list search and price filter, the Login and Next buttons, the product detail
''' page, the pages built from web_setup, and the test page that writes to the POSitron_master
''' catalog. Search opens Products.aspx in a new browser and posts Button1 with both fields, so each
''' search starts from an unfiltered page. The catalogue tests read rows seeded outside this file,
''' such as Red mug, and add their own rows with IDs 60 to 63.
''' </summary>
Public Class CatalogueTests
    Shared Function Search(text As String, price As String) As String
        Dim b As New Browser
        b.Get("/Products.aspx")
        Return b.Post("Button1", New Dictionary(Of String, String) From {{"search", text}, {"pricefilterbox", price}})
    End Function

    <Fact>
    Sub SearchMatchesItemDescriptionOrTypeAndPriceFilterAndClearRestores()
        ' Removing IDs 60 to 63 first lets the INSERTs below succeed on a database left seeded by
        ' an earlier run.
        Db.Run("DELETE FROM Inventory WHERE ID BETWEEN 60 AND 63")
        ' Rows 60, 61 and 62 each put "Quokka" in a different column: the first text column, the
        ' second, and the fifth. Row 63 has it nowhere, so a match on all three rows shows that
        ' every one of those columns is searched.
        Db.Run("INSERT INTO Inventory VALUES (60, 'Quokka lamp', 'Lamp', 'S', 'Lighting', 1, 9, 10, 'AAAA')")
        Db.Run("INSERT INTO Inventory VALUES (61, 'Desk', 'Quokka print top', 'S', 'Furniture', 1, 90, 99, 'AAAA')")
        Db.Run("INSERT INTO Inventory VALUES (62, 'Chair', 'Oak chair', 'S', 'Quokka range', 1, 40, 45, 'AAAA')")
        Db.Run("INSERT INTO Inventory VALUES (63, 'Table', 'Oak table', 'S', 'Furniture', 1, 200, 220, 'AAAA')")
        Dim found = Search("quokka", "")
        Assert.Contains("Quokka lamp", found) : Assert.Contains("Desk", found) : Assert.Contains("Chair", found)
        Assert.DoesNotContain("Oak table", found)
        ' With a filter of 50, the lamp (price 10) and the chair (45) stay in the results and the
        ' desk (99) drops out.
        Dim cheap = Search("quokka", "50")
        Assert.Contains("Quokka lamp", cheap) : Assert.Contains("Chair", cheap) : Assert.DoesNotContain("Desk", cheap)
        Dim all = Search("", "")
        ' An empty search and filter list the whole stock, but "Store credit" is still left out.
        Assert.Contains("Oak table", all) : Assert.Contains("Red mug", all) : Assert.DoesNotContain("Store credit", all)
        Dim b As New Browser
        b.Get("/Products.aspx")
        ' The search is posted on the same browser that later presses clearbutton, so the clear
        ' starts from a filtered page and its posted form.
        b.Post("Button1", New Dictionary(Of String, String) From {{"search", "quokka"}})
        Dim cleared = b.Post("clearbutton")
        Assert.Contains("Oak table", cleared)
        ' Clearing must also empty the search box, not only restore the full list.
        Assert.Equal("", b.Value("search"))
    End Sub

    <Fact>
    Sub LoginAndNextLeadToAccountAndCart()
        Dim b As New Browser
        b.Get("/Products.aspx")
        b.Post("Login")
        Assert.EndsWith("/Account.aspx", b.Url)
        b.Get("/Products.aspx")
        b.Post("Next")
        Assert.EndsWith("/Cart.aspx", b.Url)
    End Sub

    <Fact>
    Sub ProductInfoShowsTheItemAndItsPicture()
        ' Redirects are off, so html is this page's own response and not a page reached by
        ' following a redirect.
        Dim b As New Browser(redirects:=False)
        Dim html = b.Get("/Product_Info.aspx?productID=3")
        Assert.Contains(">Garden hose<", html) : Assert.Contains(">Gardenware<", html) : Assert.Contains(">Green hose, 20 m<", html)
        Assert.Contains(">$27.27<", html) : Assert.Contains(">$30.00<", html) : Assert.Contains(">5<", html)
        Assert.Contains("base64,iVBORw0KGgoAAAANSUhEUgAAAAgAAAAICAIAAABLbSncAAAAEUlEQVR4nGOQW2CDFTEMLQkAZLA+gfwfoKUAAAAASUVORK5CYII=", html)
        ' The email enquiry hands the visitor's browser a mailto: link to the store.
        Assert.Contains("href=""mailto:sales@example.com?subject=Expression of Interest: Garden%20hose - Garden&body=", b.Post("Button1"))
    End Sub

    <Fact>
    Sub AboutAndContactShowTheStoreSettings()
        Db.Run("UPDATE web_setup SET about = 'Open since 1999 on the wharf.'")
        Assert.Contains("Open since 1999 on the wharf.", New Browser().Get("/About.aspx"))
        Dim contact = New Browser().Get("/Contact.aspx")
        For Each field In {"12 Harbour Street", "Australia", "2000", "02 9000 0000", "sales@example.com"}
            Assert.Contains(field, contact)
        Next
    End Sub

    <Fact>
    Sub TestPageAddsARowOnEachLoad()
        ' The count reads the POSitron_master catalog, not the default EasyPOS one that Db.Run
        ' uses.
        Dim count = Function() As Long
                        Using conn = Db.Connect("POSitron_master"), cmd = conn.CreateCommand()
                            cmd.CommandText = "SELECT count(*) FROM test"
                            Return CLng(cmd.ExecuteScalar())
                        End Using
                    End Function
        Dim b As New Browser
        b.Get("/test.aspx")
        ' The baseline is read after one load, so only the two loads that follow are measured
        ' against it.
        Dim before = count()
        b.Get("/test.aspx")
        b.Get("/test.aspx")
        Assert.Equal(before + 2, count())
    End Sub
End Class
