''' <summary>
''' Loads product images and the shop currency for the cart page. Page_Load hides accountstuff for
''' signed-in visitors and shows it otherwise. It then reads each Inventory row's ID and image into
''' both allitems and allitemsstring, and finally reads the currency setting. Account and Products
''' only redirect.
''' </summary>
Public Class Cart
    Inherits System.Web.UI.Page
    Dim moo As String
    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlClient.SqlConnection
    Dim SQLCmd As New SqlClient.SqlCommand
    Public ra As Integer
    Public IDnum As String
    Public Item As String
    Public Image As String
    Public currency
    Public imagex As String
    Public allitems As New ArrayList()
    Public allitemsstring As String = ""
    Sub Account()
        Response.Redirect("Account.aspx")
    End Sub
    Sub Products()
        Response.Redirect("Products.aspx")
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not System.Web.HttpContext.Current.Session("user") Is Nothing Then
            accountstuff.Visible = False
        Else
            accountstuff.Visible = True
        End If

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlClient.SqlCommand("SELECT ID, Item, image from Inventory", SQLConn)
        SQLConn.Open()
        Dim SQLRd As SqlClient.SqlDataReader = SQLCmd.ExecuteReader
        Do While SQLRd.Read
            IDnum = SQLRd.Item("ID")
            Item = SQLRd.Item("Item")
            Image = SQLRd.Item("image")

            ' Each entry is ID<@>image<@>, and the string version puts a pipe before each entry.
            ' For example, IDs 3 and 7 with images a.png and b.png give
            ' "|3<@>a.png<@>|7<@>b.png<@>".
            allitems.Add(IDnum + "<@>" + Image + "<@>")
            allitemsstring = allitemsstring + "|" + IDnum + "<@>" + Image + "<@>"


        Loop


        SQLRd.Close()
        SQLConn.Close()

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlClient.SqlCommand("SELECT currency from settings", SQLConn)
        SQLConn.Open()
        Dim SQLRd0 As SqlClient.SqlDataReader = SQLCmd.ExecuteReader
        ' If settings has several rows, the last one read wins. With no rows, currency stays
        ' Nothing.
        Do While SQLRd0.Read
            currency = SQLRd0.Item("currency")
        Loop
        SQLRd0.Close()
        SQLConn.Close()

    End Sub
End Class
