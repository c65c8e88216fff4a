' When the page loads, it sets how many products the ListView1 grid shows per row for the
' requesting device. It then reads the shop currency and the PayPal and ETN acceptance flags from
' two settings tables, using one shared connection and command. Finally it hides the payment
' controls whose flag is zero.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Web.Optimization
Imports Newtonsoft
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class _Default
    Inherits Page
    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    ''' <summary>
    ''' One connection is shared by both queries, so each query opens it and closes it before the
    ''' next query reuses it.
    ''' </summary>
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
    Public totalcartcost As Double
    Public totalcartitems As Int16
    Public cartitems As ArrayList
    Public ispaypalaccepted As Int16
    Public isetnaccepted As Int16
    Public idx As Int16

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Request.Browser.IsMobileDevice Then

            ' Phones get one product per row so the grid fits a narrow screen, and other browsers
            ' get five.
            ListView1.GroupItemCount = 1

        Else

            ListView1.GroupItemCount = 5

        End If

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT currency from settings", SQLConn)
        SQLConn.Open()
        Dim rdr As SqlDataReader = SQLCmd.ExecuteReader
        ' If the settings table has several rows, the last one read sets currency; if it has none,
        ' currency stays Nothing.
        Do While rdr.Read

            currency = rdr("currency")

        Loop
        SQLConn.Close()

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT paypalaccepted, etnaccepted from web_setup", SQLConn)
        SQLConn.Open()
        Dim rdr2 As SqlDataReader = SQLCmd.ExecuteReader
        ' If web_setup has no rows, both flags keep their default of 0 and both payment controls
        ' are hidden below.
        Do While rdr2.Read

            ispaypalaccepted = rdr2("paypalaccepted")
            isetnaccepted = rdr2("etnaccepted")

        Loop
        SQLConn.Close()

        If ispaypalaccepted = 0 Then
            paypalaccepted.Visible = False
        End If

        If isetnaccepted = 0 Then
            etnaccepted.Visible = False
        End If

    End Sub

End Class
