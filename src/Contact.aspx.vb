' On load, queries the settings table for the company's name, address, country, postcode, phone
' and email, and copies them into public fields. The reader and then the connection are closed
' once every row has been read.
Imports System.Data.SqlClient
Imports System.Web.UI

Public Class Contact
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These fields have no declared type, so they are Object and hold whatever the reader returns,
    ''' including DBNull.Value for null columns.
    ''' </summary>
    Public companyname
    Public address
    Public country
    Public postcode
    Public phone
    Public email

    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Public ra As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'sql query
        SQLStr = "SELECT CompanyName, CompanyAddress, Country, postcode, CompanyPhone, CompanyEmail from settings"
        SQLConn.ConnectionString = ConnString
        SQLConn.Open()
        SQLCmd.Connection = SQLConn
        SQLCmd.CommandText = SQLStr

        Dim r As SqlDataReader = SQLCmd.ExecuteReader()

        ' Each row overwrites the fields, so only the last row's values remain; with no rows,
        ' every field stays Nothing.
        While r.Read()
            companyname = r("CompanyName")
            address = r("CompanyAddress")
            postcode = r("postcode")
            country = r("Country")
            phone = r("CompanyPhone")
            email = r("CompanyEmail")

        End While
        r.Close()
        SQLConn.Close()

    End Sub

End Class
