' Drives the running store over HTTP as a browser would, and reads or seeds its database (the
' SQLite files of the SQL Server stand-in, in DATA_DIR).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Browser
    ReadOnly Cookies As New CookieContainer
    ReadOnly Client As HttpClient
    Public Html As String
    Public Url As String

    Sub New(Optional mobile As Boolean = False, Optional redirects As Boolean = True)
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = Cookies, .AllowAutoRedirect = redirects}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
        Client.DefaultRequestHeaders.UserAgent.ParseAdd(If(mobile, "Mozilla/5.0 (iPhone; CPU iPhone OS 16_0 like Mac OS X) AppleWebKit/605.1.15 Mobile/15E148", "Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0"))
    End Sub

    Function [Get](path As String) As String
        Return Take(Client.GetAsync(path).Result)
    End Function

    ' Posts fields to a page as a plain form, as cart.js posts the checkout.
    Function PostTo(path As String, fields As Dictionary(Of String, String)) As String
        Return Take(Client.PostAsync(path, New FormUrlEncodedContent(fields)).Result)
    End Function

    Function SignIn(email As String, password As String) As String
        [Get]("/Account.aspx")
        Return Post("Button1", New Dictionary(Of String, String) From {{"username", email}, {"userpass", password}})
    End Function

    ' A checkout of two red mugs and a blue cap with standard shipping, posted as Checkout.aspx posts it.
    Function Checkout() As String
        Return PostTo("/Paymentgateway.aspx", New Dictionary(Of String, String) From {
            {"itemsincart", "|2@10.00#2!Red mug|4@15.00#1!Blue cap"}, {"costs", "35.00|Standard|10.00|45.00"}, {"price", "45.00"},
            {"shippinginfo", "Ann Lee|5 Bay St|Perth|WA|Australia|0411 111 111|ann@example.com"}})
    End Function

    ' Posts the current page's form back with its hidden fields, the given fields and a button (by
    ' the end of its name) or an __EVENTTARGET.
    Function Post(button As String, Optional fields As Dictionary(Of String, String) = Nothing, Optional eventTarget As String = Nothing) As String
        Dim form As New Dictionary(Of String, String)
        For Each tag As Match In Regex.Matches(Html, "<input[^>]*type=""hidden""[^>]*>")
            form(Attr(tag.Value, "name")) = WebUtility.HtmlDecode(Attr(tag.Value, "value"))
        Next
        If button IsNot Nothing Then form(Field(button)) = "x"
        If eventTarget IsNot Nothing Then form("__EVENTTARGET") = Field(eventTarget)
        If fields IsNot Nothing Then
            For Each f In fields
                form(Field(f.Key)) = f.Value
            Next
        End If
        Dim action = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return Take(Client.PostAsync(New Uri(New Uri(Url), action), New FormUrlEncodedContent(form)).Result)
    End Function

    ' The full name of the form field whose name ends with "$" + id (or is id).
    Function Field(id As String) As String
        Dim m = Regex.Match(Html, "name=""([^""]*\$" & Regex.Escape(id) & "|" & Regex.Escape(id) & ")""")
        If m.Success Then Return m.Groups(1).Value
        ' A control with no field of its own (a Timer): its unique name from its client id.
        m = Regex.Match(Html, "id=""([^""]*_" & Regex.Escape(id) & ")""")
        Return If(m.Success, m.Groups(1).Value.Replace("_", "$"), id)
    End Function

    ' The value of the input whose id ends with id.
    Function Value(id As String) As String
        For Each tag As Match In Regex.Matches(Html, "<input[^>]*>")
            If Regex.IsMatch(tag.Value, "id=""([^""]*_)?" & Regex.Escape(id) & """") Then Return WebUtility.HtmlDecode(Attr(tag.Value, "value"))
        Next
        Return Nothing
    End Function

    Shared Function Attr(tag As String, name As String) As String
        Return Regex.Match(tag, "\b" & name & "=""([^""]*)""").Groups(1).Value
    End Function

    Function Take(response As HttpResponseMessage) As String
        Html = response.Content.ReadAsStringAsync().Result
        Url = response.RequestMessage.RequestUri.ToString()
        Assert.DoesNotContain("exceptionMessage", Html)
        Return Html
    End Function
End Class

Public Module Db
    Function Connect(Optional catalog As String = "EasyPOS") As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & IO.Path.Combine(Environment.GetEnvironmentVariable("DATA_DIR"), catalog & ".db") & ";Default Timeout=30")
        conn.Open()
        Return conn
    End Function

    Sub AddCustomer(id As Integer, email As String, password As String)
        Run("DELETE FROM web_customers WHERE id = @p0", id)
        Run("INSERT INTO web_customers VALUES (@p0, @p1, @p2, 'hint', 'First' || @p0, 'Last', '1 Road', 'Town', 'ST', 'Land', '555', 'true')", id, email, password)
    End Sub

    Function Run(sql As String, ParamArray values As Object()) As String
        Using conn = Connect(), cmd = conn.CreateCommand()
            cmd.CommandText = sql
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return Convert.ToString(cmd.ExecuteScalar(), Globalization.CultureInfo.InvariantCulture)
        End Using
    End Function
End Module
