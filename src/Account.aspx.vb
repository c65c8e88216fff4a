Imports System.Data.SqlClient
Imports System.Web
Public Class Account
    Inherits System.Web.UI.Page
    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Public bob As String


    ''' <summary>
    ''' Only a visitor whose session has no "user" value stays on this page. Once Login has stored
    ''' the record string, each later load sends the visitor straight to Account_Details.aspx.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' checks if logged in
        If HttpContext.Current.Session("user") = Nothing Then
            ' do nothing
        Else
            Response.Redirect("Account_Details.aspx")
        End If
    End Sub

    ''' <summary>
    ''' Login scans every row of web_customers. It compares the typed username to each row's email
    ''' without regard to case, and the typed password to the stored password exactly. It returns
    ''' False on every path, so callers learn the outcome only from statusbox, the session and the
    ''' redirects.
    ''' </summary>
    Function Login()
        Dim loginname As String = username.Text
        Dim pwd As String = userpass.Text
        Dim firstname As String = ""
        Dim lastname As String = ""
        Dim address As String = ""
        Dim city As String = ""
        Dim state As String = ""
        Dim country As String = ""
        Dim phone As String = ""
        Dim password As String = ""
        Dim ID As String = ""
        Dim over18 As String = "true"
        Dim passwordhint As String = ""
        Dim email As String = ""
        ' These match flags hold the strings "true" and "false" rather than Booleans, and the
        ' checks below compare them with Equals.
        Dim loginmatch As String = "false"
        Dim pwdmatch As String = "false"

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT * from web_customers", SQLConn)
        SQLConn.Open()
        Dim SQL_reading = SQLCmd.ExecuteReader()
        While SQL_reading.Read()
            firstname = SQL_reading("firstname")
            lastname = SQL_reading("lastname")
            address = SQL_reading("address")
            city = SQL_reading("city")
            state = SQL_reading("state")
            country = SQL_reading("country")
            phone = SQL_reading("phone")
            password = SQL_reading("password")
            ID = SQL_reading("id")
            over18 = SQL_reading("over18")
            passwordhint = SQL_reading("passwordhint")
            email = SQL_reading("email")


            If loginname.ToLower.Equals(email.ToLower) Then
                loginmatch = "true"
            Else
                loginmatch = "false"
                statusbox.text = "Error: Incorrect Login"
            End If
            If pwd.Equals(password) Then
                pwdmatch = "true"
            Else
                pwdmatch = "false"
            End If

            ' A known email with a wrong password ends the scan at once, so no later row with the
            ' same email is tried.
            If (loginmatch.Equals("true") And pwdmatch.Equals("false")) Then
                statusbox.text = "Error: Incorrect Password"
                Exit While
            ElseIf (loginmatch.Equals("true") And pwdmatch.Equals("true")) Then

                ' JavaScriptStringEncode escapes quotes and control characters, so the name and
                ' email stay inside the single-quoted script literal.
                Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "clientscript", "document.getElementById('Loginstatustext').value='" + HttpUtility.JavaScriptStringEncode(firstname + " " + lastname + "   :   " + email) + "';", True)

                statusbox.text = "Success"

                ' The fields go in a fixed order: ID, email, an empty third field (from the double
                ' pipe), hint, first name, last name, address, city, state, country, phone,
                ' over18. Any code that splits this string by position depends on that order.
                Dim ObjStr As String = ID + "|" + email + "||" + passwordhint + "|" + firstname + "|" + lastname + "|" + address + "|" + city + "|" + state + "|" + country + "|" + phone + "|" + over18

                HttpContext.Current.Session("user") = ObjStr

                ' The connection is closed before redirecting because Response.Redirect ends the
                ' response, so nothing after it runs.
                SQLConn.Close()
                ' A truthy "payment" session value sends the user on to the payment page;
                ' otherwise they go to the account details page.
                If HttpContext.Current.Session("payment") Then
                    Response.Redirect("Paymentgateway.aspx")
                Else
                    Response.Redirect("Account_Details.aspx")
                End If

                Return False
            End If
        End While
        ' This line is reached when no row matched both fields, or when a wrong password ended the
        ' loop.
        SQLConn.Close()
        Return False
    End Function

    ''' <summary>
    ''' Passhint uses the same connection and row scan as Login, but it only looks for an email
    ''' matching the typed login and shows that row's hint.
    ''' </summary>
    Function Passhint()
        Dim loginname As String = username.Text
        Dim passwordhint As String = ""
        Dim email As String = ""
        Dim loginmatch As String = "false"
        Dim Loginstatustext As String = ""

        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT * from web_customers", SQLConn)
        SQLConn.Open()
        Dim SQL_reading = SQLCmd.ExecuteReader()
        While SQL_reading.Read()
            ID = SQL_reading("id")
            passwordhint = SQL_reading("passwordhint")
            email = SQL_reading("email")

            ' The empty-login check runs inside the loop. With an empty table no message is set,
            ' and with rows the error is written again on every row.
            If loginname.Equals("") Then
                statusbox.text = "Error: Enter a Login"
            ElseIf loginname.ToLower.Equals(email.ToLower) Then
                loginmatch = "true"

                Loginstatustext = "Hint: " + passwordhint

                statusbox.text = Loginstatustext
                ' The scan stops at the first matching email, so the hint comes from the earliest
                ' matching row.
                Exit While

            Else
                loginmatch = "false"
                statusbox.text = "Error: Incorrect Login"
            End If

        End While
        SQLConn.Close()
        Return False
    End Function


    Protected Sub Createaccount(sender As Object, e As EventArgs)
        Response.Redirect("Account_Details.aspx")
    End Sub

End Class
