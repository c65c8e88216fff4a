' On load, reads every row of web_setup, keeping the second and third columns of the last row as
' the logo and about text, then puts the about text into the aboutus element as HTML.
Imports System
Imports System.Linq
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient

Public Class About
    Inherits System.Web.UI.Page

    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Public about As String
    Public logo As String


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT * from web_setup", SQLConn)
        SQLConn.Open()

        Dim r As SqlDataReader = SQLCmd.ExecuteReader()

        ' Each row overwrites the previous values, so only the last row counts; an empty table
        ' leaves both fields Nothing, and GetString throws on a DBNull column.
        While r.Read()
            logo = r.GetString(1)
            about = r.GetString(2)

        End While

        ' The assignment is skipped when the aboutus control is Nothing.
        If aboutus IsNot Nothing Then
            aboutus.InnerHtml = about
        End If
        r.Close()
        SQLConn.Close()
    End Sub

End Class
