''' <summary>
''' Reads the shop currency from the settings table into the public currency field on each load.
''' With several rows the last one read wins, and with none it stays Nothing.
''' </summary>
Public Class Checkout
    Inherits System.Web.UI.Page
    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlClient.SqlConnection
    Dim SQLCmd As New SqlClient.SqlCommand
    Public currency

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlClient.SqlCommand("SELECT currency from settings", SQLConn)
        SQLConn.Open()
        Dim SQLRd0 As SqlClient.SqlDataReader = SQLCmd.ExecuteReader
        Do While SQLRd0.Read
            currency = SQLRd0.Item("currency")
        Loop
        SQLRd0.Close()
        SQLConn.Close()

    End Sub
End Class
