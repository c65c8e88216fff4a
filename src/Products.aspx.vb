' Shows the inventory catalogue through SqlDataSource1, whose query the page rewrites for
' searching and price filtering. The search button builds a parameterised query from the search
' and price boxes. The clear button empties both boxes and restores the unfiltered query. Page
' load sets the grid width for the device and reads the shop currency. Other handlers redirect to
' the cart or account pages, and a helper turns Base64 text into an image.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Web.Optimization
Imports Newtonsoft
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Products
    Inherits Page
    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Public ra As Integer
    Public Item As String
    Public Description As String
    Public Supplier As String
    Public [Type] As String
    Public InStock As String
    Public PriceAfterGST As String
    Public currency
    Public imagex As String

    Protected Sub Next_Click(sender As Object, e As EventArgs)
        Response.Redirect("Cart.aspx")
    End Sub
    Protected Sub Login_Click(sender As Object, e As EventArgs)
        Response.Redirect("Account.aspx")
    End Sub


    Protected Sub Clearbutton_Click(sender As Object, e As EventArgs) Handles clearbutton.Click
        search.Text = ""
        pricefilterbox.Text = ""
        ' This is the same base query that Searchfilter builds, without the search and price
        ' clauses, so rows with ID 1 or lower stay hidden in both.
        SqlDataSource1.SelectCommand = "SELECT ID, Item, Description, Supplier, Type, InStock, PriceAfterGst, image FROM Inventory WHERE (ID > 1)"

    End Sub
    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Call Searchfilter()

    End Sub

    Public Sub Searchfilter()
        Dim str As String = search.Text
        str = str.Replace("'", "") 'Removes the ' symbol from string, improving code security and preventing me from breaking the filter accidently.
        Dim filter As String = pricefilterbox.Text

        ' The parameters are cleared first because each search adds them again, and a second add
        ' would give the data source duplicate names.
        SqlDataSource1.SelectParameters.Clear()
        Dim filtersql2 As String
        ' An empty price box adds no price clause. Entering 20 appends "and PriceAfterGst <
        ' @pricefilter" with the value 20, so only items cheaper than 20 remain.
        If filter Is Nothing Or filter.Equals("") Then
            filtersql2 = ""
        Else
            filtersql2 = "and PriceAfterGst < @pricefilter"
            SqlDataSource1.SelectParameters.Add("pricefilter", filter)
        End If
        If str Is Nothing Then
            str = ""
        End If
        Dim searchParameter As New Parameter("search", TypeCode.String, str)
        ' An empty search is kept as "" instead of null, so '%' + @search + '%' becomes '%%' and
        ' matches every non-null value; a null would make each LIKE match nothing.
        searchParameter.ConvertEmptyStringToNull = False
        SqlDataSource1.SelectParameters.Add(searchParameter)
        ' The search term is tested against Item, Description and Type. The optional price clause
        ' is appended after the bracketed OR group, so it applies whichever column matched.
        SqlDataSource1.SelectCommand = "SELECT ID, Item, Description, Supplier, Type, InStock, PriceAfterGst, image FROM Inventory WHERE (ID > 1) and " & "(Item like '%' + @search + '%' or Description like '%' + @search + '%' or Type like '%' + @search + '%' )" & filtersql2 & ""

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.Browser.IsMobileDevice Then

            ListView1.GroupItemCount = 1

        Else

            ListView1.GroupItemCount = 5

        End If

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT currency from settings", SQLConn)
        SQLConn.Open()
        Dim rdr As SqlDataReader = SQLCmd.ExecuteReader
        ' If the settings table has several rows, the last one read sets currency.
        Do While rdr.Read

            currency = rdr("currency")

        Loop
        SQLConn.Close()
    End Sub
    Function Base64ToImage(base64string As String) As Drawing.Image
        Dim outputBitmap As Drawing.Image
        Dim imageStream As New MemoryStream()

        ' Spaces are turned back into '+' before decoding, because Base64 text sent through URL or
        ' form encoding can arrive with '+' read as a space.
        Dim imageClean As String = base64string.Replace(" ", "+")
        Dim byteArray = Convert.FromBase64String(imageClean)

        imageStream = New MemoryStream(byteArray)
        ' The stream is left open because an image loaded from a stream needs that stream for as
        ' long as the image is used.
        outputBitmap = Drawing.Bitmap.FromStream(imageStream)
        Return outputBitmap
    End Function

End Class
