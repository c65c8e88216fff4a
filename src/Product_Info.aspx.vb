' Each load reads the Inventory row named by the productID query value into page fields and shows
' it in text boxes and an image. Button1 reads the company email from settings and redirects to a
' mailto link built from those fields. Button2 closes the browser window with client script. On
' postback, Load runs before the click handlers, so the fields are filled again before Button1
' reads them.
Imports System.Data.SqlClient
Public Class Product_Info
    Inherits System.Web.UI.Page
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    ''' <summary>
    ''' A new page object serves each request, so these fields hold values only after Page_Load has
    ''' filled them in that request.
    ''' </summary>
    Dim IDx As Integer
    Dim Item As String
    Dim Type As String
    Dim Supplier As String
    Dim Description As String
    Dim pricebefore As Decimal
    Dim priceafter As Decimal
    Dim email As String
    Dim instock As Integer
    Dim imageloc As String

    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT * from settings", SQLConn)
        SQLConn.Open()
        Dim Reader = SQLCmd.ExecuteReader
        ' If several settings rows exist, the last row's CompanyEmail is kept; with none, email
        ' stays Nothing and becomes an empty address below.
        While Reader.Read
            email = Reader("CompanyEmail")
        End While
        SQLConn.Close()
        Dim sb As New System.Text.StringBuilder
        'Create email
        sb.Append("mailto:" + System.Uri.EscapeUriString(If(email, String.Empty)))
        ' EscapeDataString encodes characters such as & and ?, so an item named "A&B" becomes
        ' "A%26B" and cannot split the query.
        sb.Append("?subject=Expression of Interest: " + EscapeMailPart(Item) + " - " + EscapeMailPart(Type))
        sb.Append("&body=I would like more information regarding:")
        ' %0A is an encoded line feed, which puts each detail on its own line in the mail body.
        sb.Append("%0A%0A" + EscapeMailPart(Item) + " - " + EscapeMailPart(Type))
        sb.Append("%0AFrom: " + EscapeMailPart(Supplier))
        sb.Append("%0AQuoted Price Before Tax: $" + pricebefore.ToString)
        sb.Append("%0AQuoted Price After Tax: $" + priceafter.ToString)
        sb.Append("%0A%0AInsert your message here:")
        'Open email in the visitor's mail program
        Response.Redirect(sb.ToString)
    End Sub

    Private Shared Function EscapeMailPart(value As String) As String
        Return System.Uri.EscapeDataString(If(value, String.Empty))
    End Function

    Protected Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ClientScript.RegisterClientScriptBlock(Me.GetType(), "Close", "window.close()", True)
    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        PageBody.Attributes.Add("bgcolor", "Gainsboro")

        Dim ID As String = Request.QueryString("productID")

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT * from Inventory where ID = @ID", SQLConn)
        ' Without productID in the query string, no item matches.
        SQLCmd.Parameters.AddWithValue("@ID", Convert.ToString(ID))
        SQLConn.Open()
        Dim Reader = SQLCmd.ExecuteReader
        ' With no matching row, the strings stay Nothing and the numbers stay zero, so the price
        ' boxes show "$0".
        While Reader.Read
            Item = Reader("Item")
            Type = Reader("Type")
            Supplier = Reader("Supplier")
            Description = Reader("Description")
            pricebefore = Reader("PriceBeforeGst")
            priceafter = Reader("PriceAfterGst")
            instock = Reader("InStock")
            imageloc = Reader("image")

        End While
        SQLConn.Close()

        itembox.Text = Item
        typebox.Text = Type
        supplierbox.Text = Supplier
        descriptionbox.Text = Description
        beforebox.Text = "$" + pricebefore.ToString
        afterbox.Text = "$" + priceafter.ToString
        instockbox.Text = instock.ToString


        ' The image column is used as base64 text placed after the data URI prefix.
        Image1.ImageUrl = "data: image/bmp;base64," + imageloc
    End Sub
End Class
