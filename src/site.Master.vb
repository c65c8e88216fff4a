' Fills the header with the company name from the settings table on each load. When the session
' holds a user, it also shows the signed-in name and username. The database query always runs
' before the session is checked.
Imports System.Data.SqlClient
Public Class SiteMaster
    Inherits MasterPage
    Public cartnumber
    Public cartcost
    Public Shared firsttry
    Private SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Public companynamestring
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each load starts this page's count and cost at zero.
        cartnumber = 0
        cartcost = 0.0

        SQLConn.ConnectionString = ConnString
        ' Rows are read one after another, so with several settings rows the last CompanyName is
        ' shown; with none, the header keeps its markup text.
        SQLCmd = New SqlCommand("SELECT CompanyName from settings", SQLConn)
        SQLConn.Open()
        Dim sdr As SqlDataReader = SQLCmd.ExecuteReader
        While sdr.Read
            companynamestring = sdr("CompanyName")
            companynameheader.Text = companynamestring
        End While
        sdr.Close()
        SQLConn.Close()

        If System.Web.HttpContext.Current.Session("user") IsNot Nothing Then
            Dim splitter
            ' The session value splits on "|" into fields where index 1 is the username and 4 and
            ' 5 the first and last name, so "a|b|c|d|e|f" gives "e f : b". Fewer than six fields
            ' makes the indexing throw.
            splitter = System.Web.HttpContext.Current.Session("user").split("|")

            Dim firstname = splitter(4)
            Dim lastname = splitter(5)
            Dim username = splitter(1)
            Loginstatustext.Text = "  " + firstname + " " + lastname + "   :   " + username
        End If

    End Sub

End Class
