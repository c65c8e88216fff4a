Imports System.Data.SqlClient

''' <summary>
''' On each page load, opens a SQL Server connection, inserts a fixed row into the test table, and
''' shows any insert error in labelx.
''' </summary>
Public Class test
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strCon As String = "User ID=sa;Password=YOUR_PASSWORD;Initial Catalog=POSitron_master;Data Source=127.0.0.1"
        Dim con As New SqlConnection(strCon)
        con.Open()
        Dim strsql As String = "INSERT INTO test(test)VALUES ('1')"
        Dim cmd As New SqlCommand(strsql, con)
        Try
            ' Every load, postbacks included, inserts another row; only insert errors reach
            ' labelx.
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            labelx.InnerText = ex.Message
        End Try
        ' This is reached whether or not the insert succeeded, because the catch handles the
        ' exception instead of rethrowing it.
        con.Close()
    End Sub

End Class
