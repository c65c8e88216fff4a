Imports System.Data.SqlClient
Imports System.Web

''' <summary>
''' A signed-in customer sees their details from the "user" session value; a visitor creates an
''' account in web_customers and is signed in with it.
''' </summary>
Public Class Account_Details
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The connection and command are fields of the page object, so Create_Click reuses them.
    ''' ASP.NET builds a new page for each request, so they are not shared between requests.
    ''' </summary>
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim user = HttpContext.Current.Session("user")
        ' Exactly one of the two panels is shown: the details panel for a signed-in customer, or
        ' the create form for a visitor.
        detailspanel.Visible = user IsNot Nothing
        createpanel.Visible = user Is Nothing
        If user IsNot Nothing Then
            ' Fields in the order Account.Login writes them; the password (2) is left empty and the hint (3) is not shown.
            Dim fields = user.split("|")
            ' Shows the name (fields 4 and 5 joined by a space), then email, address, city, state,
            ' country and phone. Each is HTML-encoded before the <br /> join, so a new account
            ' with "Nina" and "Nguyen" has "Nina Nguyen" as its first line.
            details.Text = String.Join("<br />", {fields(4) + " " + fields(5), fields(1), fields(6), fields(7), fields(8), fields(9), fields(10)}.Select(Function(f) HttpUtility.HtmlEncode(f)))
        End If
    End Sub

    Protected Sub Orders_Click(sender As Object, e As EventArgs) Handles orders.Click
        Response.Redirect("Account_orders.aspx")
    End Sub

    Protected Sub Create_Click(sender As Object, e As EventArgs) Handles create.Click
        ' Only email and password are required; every other field may be left blank.
        If newemail.Text = "" Or newpassword.Text = "" Then
            statusbox.Text = "Error: Enter an Email and Password"
            Return
        End If
        SQLConn.ConnectionString = ConnString
        SQLConn.Open()
        SQLCmd = New SqlCommand("SELECT max(id) from web_customers", SQLConn)
        Dim lastid = SQLCmd.ExecuteScalar()
        ' The new id is one past the largest stored id. An empty table gives DBNull, so the first
        ' account gets 1; a largest id of 30 gives "31".
        Dim ID As String = If(IsDBNull(lastid), 1, lastid + 1).ToString
        Dim values = {ID, newemail.Text, newpassword.Text, newhint.Text, newfirstname.Text, newlastname.Text, newaddress.Text, newcity.Text, newstate.Text, newcountry.Text, newphone.Text, newover18.Checked.ToString.ToLower}
        ' The loop below pairs columns and values by position, so a field added to one array must
        ' go at the same index in the other.
        Dim columns = {"id", "email", "password", "passwordhint", "firstname", "lastname", "address", "city", "state", "country", "phone", "over18"}
        SQLCmd = New SqlCommand("INSERT INTO web_customers (" + String.Join(",", columns) + ") VALUES (@" + String.Join(",@", columns) + ")", SQLConn)
        For i = 0 To columns.Length - 1
            SQLCmd.Parameters.AddWithValue("@" + columns(i), values(i))
        Next
        SQLCmd.ExecuteNonQuery()
        SQLConn.Close()

        ' The password is blanked before the array becomes the session "user" string. Page_Load
        ' splits that string on "|" in this same field order.
        values(2) = ""
        HttpContext.Current.Session("user") = String.Join("|", values)
        ' "payment" is set when a visitor reaches the payment page without signing in, so checkout
        ' resumes once the account exists. When it is unset, the customer lands on their own
        ' details.
        If HttpContext.Current.Session("payment") Then
            Response.Redirect("Paymentgateway.aspx")
        Else
            Response.Redirect("Account_Details.aspx")
        End If
    End Sub
End Class
