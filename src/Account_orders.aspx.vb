' Renders the signed-in customer's order history. Page_Load reads the customer ID from the
' pipe-delimited session value and queries that customer's sale headers in ascending sale ID
' order. For each sale it adds four kinds of rows to one Table: a heading row, a status-coloured
' summary row, one row per purchased item from a second query, and an empty spacer row. The
' finished table is then added to the mytable control. Per-sale values pass through class-level
' fields that each header row overwrites. Visitors without a session value are sent to
' Account.aspx before any query runs.
Imports System.Drawing
Imports System.Web.UI.WebControls

Public Class Account_orders
    Inherits System.Web.UI.Page
    Dim SQLStr As String
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim ConnString2 As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlClient.SqlConnection
    Dim SqlConn2 As New SqlClient.SqlConnection

    Dim SQLCmd As New SqlClient.SqlCommand
    Dim SQLcmd2 As New SqlClient.SqlCommand
    Dim email As String
    Dim firstname As String
    Dim lastname As String
    Public userid As Integer
    Dim saleid As String
    Dim shippingtype As String
    Dim dates As String
    Dim sendto As String
    Dim cartcost As String
    Dim shippingcost As String
    Dim totalcost As String
    Dim paymenttype As String
    Dim processing As String
    Dim etntotal As String
    ''' <summary>
    ''' These public shipping fields end up holding the last sale read, or stay Nothing when the
    ''' customer has no sales.
    ''' </summary>
    Public shippingcompany As String
    Public shippingdate As String
    Public shippingtracking As String
    Public shippingwebsite As String
    Protected Sub Button4_Click(sender As Object, e As EventArgs)
        Response.Redirect("Account_Details.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect with its default end-response behaviour stops the page here, so the
        ' split below never runs on a missing session value.
        If System.Web.HttpContext.Current.Session("user") Is Nothing Then
            Response.Redirect("Account.aspx")
        End If
        Dim userfields As Object = System.Web.HttpContext.Current.Session("user").split("|")
        userid = Integer.Parse(userfields(0))
        email = userfields(1)
        firstname = userfields(4)
        lastname = userfields(5)

        SQLConn.ConnectionString = ConnString
        ' The query is parameterised by customer ID, and the lowest sale ID comes first.
        SQLCmd = New SqlClient.SqlCommand("SELECT * from web_salesheader where customerid = @customerid ORDER BY saleid asc", SQLConn)
        SQLCmd.Parameters.AddWithValue("@customerid", userid)
        SQLConn.Open()
        Dim SQLRd As SqlClient.SqlDataReader = SQLCmd.ExecuteReader
        Dim Table1 As New Table
        Table1.BorderStyle = BorderStyle.NotSet
        Table1.BorderWidth = 0
        Table1.CellPadding = 20
        Table1.CssClass = "wide"
        Do While SQLRd.Read
            ' Each column is converted to String implicitly, so a NULL value in any of these
            ' columns makes the conversion throw and the page fails.
            saleid = SQLRd.Item("saleid")
            sendto = SQLRd.Item("sendto")
            shippingtype = SQLRd.Item("shippingtype")
            cartcost = SQLRd.Item("cartcost")
            shippingcost = SQLRd.Item("shippingcost")
            totalcost = SQLRd.Item("totalcost")
            paymenttype = SQLRd.Item("paymenttype")
            processing = SQLRd.Item("proccessing")
            etntotal = SQLRd.Item("etntotal")
            dates = SQLRd.Item("date")
            shippingcompany = SQLRd.Item("deliveryname")
            shippingdate = SQLRd.Item("deliverydate")
            shippingtracking = SQLRd.Item("deliverytracking")
            shippingwebsite = SQLRd.Item("deliverywebsite")
            Table1.CellSpacing = 20


            ' A heading row is built for every sale rather than once per table, so each sale's
            ' block carries its own labels.
            Dim tr0 As New TableRow
            Dim tc01 As New TableCell
            tc01.Text = "Date"
            tc01.Width = Unit.Pixel(200)
            Dim tc0 As New TableCell
            tc0.Text = "Sale ID"

            Dim tc1 As New TableCell
            tc1.Text = "To"
            Dim tc2 As New TableCell
            tc2.Text = "Total"
            Dim tc3 As New TableCell
            tc3.Text = "Shipping"

            Dim tc4 As New TableCell
            tc4.Text = "Shipping Cost"
            Dim tc5 As New TableCell
            tc5.Text = "Total"
            Dim tc6 As New TableCell
            tc6.Text = "Payment Type"
            Dim tc7 As New TableCell
            tc7.Text = "Status"
            Dim tc8 As New TableCell
            tc8.Text = "ETN Total"
            tc8.Wrap = False
            Dim tc9 As New TableCell
            tc9.Text = "Shipped Via"
            tc9.Wrap = False
            Dim tc10 As New TableCell
            tc10.Text = "Tracking"
            Dim tc11 As New TableCell
            tc11.Text = "Date Shipped"
            tc11.Width = Unit.Pixel(200)
            tc11.Wrap = False
            Dim tc12 As New TableCell
            tc12.Text = "Shipping Website"
            tc12.Wrap = False
            tc12.Width = Unit.Pixel(100)

            tc01.CssClass = "wide"
            tc0.CssClass = "wide"
            tc1.CssClass = "wide"
            tc2.CssClass = "wide"
            tc4.CssClass = "wide"
            tc5.CssClass = "wide"
            tc6.CssClass = "wide"
            tc7.CssClass = "wide"
            tc8.CssClass = "wide"
            tc3.CssClass = "wide"
            tc9.CssClass = "wide"
            tc10.CssClass = "wide"
            tc11.CssClass = "wide"
            tc12.CssClass = "wide"

            ' Twelve heading cells are added, and their order must match the twelve value cells
            ' added to tr1 below. The order is date, sale ID, to, shipping type, total, payment
            ' type, ETN total, status, shipped via, tracking, date shipped and website.
            tr0.Cells.Add(tc01)
            tr0.Cells.Add(tc0)
            tr0.Cells.Add(tc1)
            tr0.Cells.Add(tc3)
            tr0.Cells.Add(tc5)

            tr0.Cells.Add(tc6)
            tr0.Cells.Add(tc8)
            tr0.Cells.Add(tc7)
            tr0.Cells.Add(tc9)
            tr0.Cells.Add(tc10)
            tr0.Cells.Add(tc11)
            tr0.Cells.Add(tc12)

            tr0.BackColor = System.Drawing.Color.LightBlue

            Table1.Rows.Add(tr0)

            tr0.Font.Bold = True
            Table1.Attributes.Add("border", "1")
            Dim tr1 As New TableRow
            Dim tc1a As New TableCell
            ' TableCell.Text is written to the page as markup, so every database value is
            ' HTML-encoded to show as plain text.
            tc1a.Text = System.Web.HttpUtility.HtmlEncode(dates)
            tc1a.Width = Unit.Pixel(200)
            Dim tc1b As New TableCell
            tc1b.Text = System.Web.HttpUtility.HtmlEncode(saleid)
            Dim tc1c As New TableCell
            tc1c.Text = System.Web.HttpUtility.HtmlEncode(sendto)
            Dim tc1d As New TableCell
            tc1d.Text = " $" + System.Web.HttpUtility.HtmlEncode(cartcost)
            Dim tc1e As New TableCell
            tc1e.Text = System.Web.HttpUtility.HtmlEncode(shippingtype)
            Dim tc1f As New TableCell
            tc1f.Text = " $" + System.Web.HttpUtility.HtmlEncode(shippingcost)
            Dim tc1g As New TableCell
            tc1g.Text = " $" + System.Web.HttpUtility.HtmlEncode(totalcost)
            Dim tc1h As New TableCell
            tc1h.Text = System.Web.HttpUtility.HtmlEncode(paymenttype)
            Dim tc1i As New TableCell
            tc1i.Text = System.Web.HttpUtility.HtmlEncode(processing)
            Dim tc1j As New TableCell
            tc1j.Text = System.Web.HttpUtility.HtmlEncode(etntotal)
            Dim tc1k As New TableCell
            tc1k.Text = System.Web.HttpUtility.HtmlEncode(shippingcompany)
            Dim tc1l As New TableCell
            tc1l.Text = System.Web.HttpUtility.HtmlEncode(shippingtracking)
            Dim tc1m As New TableCell
            tc1m.Text = System.Web.HttpUtility.HtmlEncode(shippingdate)
            tc1m.Width = Unit.Pixel(200)
            tc1m.Wrap = False
            Dim tc1n As New TableCell
            tc1n.Text = System.Web.HttpUtility.HtmlEncode(shippingwebsite)
            tc1n.ForeColor = Color.Blue
            tc1n.ID = shippingwebsite
            tc1n.Font.Underline = True
            tc1n.Attributes.Add("runat", "server")
            tc1n.Width = Unit.Pixel(100)
            tc1n.Wrap = False
            If shippingwebsite.Contains("://") = True AndAlso (shippingwebsite.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse shippingwebsite.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
                tc1n.Attributes.Add("onClick", "window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(tc1n.ID) & "')")
            Else
                tc1n.Attributes.Add("onClick", "window.open('" & System.Web.HttpUtility.JavaScriptStringEncode("http://" & tc1n.ID) & "')")

            End If
            tc1a.Wrap = False
            tc1c.Wrap = False
            tc1h.Wrap = False
            tc1a.CssClass = "wide"
            tc1b.CssClass = "wide"
            tc1c.CssClass = "wide"
            tc1d.CssClass = "wide"
            tc1f.CssClass = "wide"
            tc1g.CssClass = "wide"
            tc1h.CssClass = "wide"
            tc1i.CssClass = "wide"
            tc1j.CssClass = "wide"
            tc1e.CssClass = "wide"
            tc1k.CssClass = "wide"
            tc1l.CssClass = "wide"
            tc1m.CssClass = "wide"
            tc1n.CssClass = "wide"
            tr1.Cells.Add(tc1a)
            tr1.Cells.Add(tc1b)
            tr1.Cells.Add(tc1c)
            tr1.Cells.Add(tc1e)
            tr1.Cells.Add(tc1g)
            tr1.Cells.Add(tc1h)
            tr1.Cells.Add(tc1j)
            tr1.Cells.Add(tc1i)
            tr1.Cells.Add(tc1k)
            tr1.Cells.Add(tc1l)
            tr1.Cells.Add(tc1m)
            tr1.Cells.Add(tc1n)

            ' The status comparison ignores case. Processed gives wheat, delivered gives turquoise
            ' and refunded gives light grey. Any other status, including an empty one, gives
            ' salmon.
            If processing.ToLower.Equals("processed") Then
                tr1.BackColor = Color.Wheat
            ElseIf processing.ToLower.Equals("delivered") Then
                tr1.BackColor = Color.Turquoise
            ElseIf processing.ToLower.Equals("refunded") Then
                tr1.BackColor = Color.LightGray
            Else
                tr1.BackColor = Color.Salmon
            End If

            ' The spacer row has one empty, borderless 50-pixel cell spanning eight columns. It is
            ' added after the sale's item rows to separate one sale block from the next.
            Dim tr7 As New TableRow
            Dim tc7a As New TableCell
            tc7a.Text = ""
            tc7a.ColumnSpan = 8
            tc7a.Height = Unit.Pixel(50)
            tr7.BorderWidth = 0
            tr7.BorderStyle = BorderStyle.NotSet

            tc7a.BorderWidth = 0
            tc7a.BorderStyle = BorderStyle.NotSet
            tr7.Cells.Add(tc7a)
            Table1.Rows.Add(tr1)


            ' A second connection is needed because the item reader opens while the header reader
            ' on SQLConn is still open. Without multiple active result sets, a connection allows
            ' only one open reader.
            SqlConn2.ConnectionString = ConnString2
            SQLcmd2 = New SqlClient.SqlCommand("SELECT * from web_saleshistory where saleid = @saleid", SqlConn2)
            SQLcmd2.Parameters.AddWithValue("@saleid", saleid)

            SqlConn2.Open()
            Dim SQLRd2 As SqlClient.SqlDataReader = SQLcmd2.ExecuteReader


            Do While SQLRd2.Read
                Dim tr3 As New TableRow
                Dim stockitem = SQLRd2.Item("stockitem")
                Dim numberordered = SQLRd2.Item("number")
                Dim priceper = SQLRd2.Item("priceper")
                Dim totalhere = SQLRd2.Item("totalaftergst")


                ' Item cells span 2+2+2+2 columns plus a 4-column blank, 12 in all, the same width
                ' as the heading row.
                Dim tc3a As New TableCell
                tc3a.Text = "Item: " & System.Web.HttpUtility.HtmlEncode(stockitem)
                tc3a.Font.Bold = True
                tc3a.ColumnSpan = 2
                Dim tc3b As New TableCell
                tc3b.Text = "Ordered: " & System.Web.HttpUtility.HtmlEncode(numberordered)
                tc3b.ColumnSpan = 2
                Dim tc3c As New TableCell
                tc3c.Text = "Cost Per: $" & System.Web.HttpUtility.HtmlEncode(priceper)

                tc3c.ColumnSpan = 2
                Dim tc3d As New TableCell
                tc3d.Text = "Total: $ " & System.Web.HttpUtility.HtmlEncode(totalhere)
                tc3d.ColumnSpan = 2
                Dim tc3s As New TableCell
                tc3s.Text = ""
                tc3s.ColumnSpan = 4

                tc3a.CssClass = "wide"
                tc3c.CssClass = "wide"
                tc3b.CssClass = "wide"
                tc3d.CssClass = "wide"
                ' The cells are added as item, cost per, ordered, total, then the blank filler.
                tr3.Cells.Add(tc3a)
                tr3.Cells.Add(tc3c)
                tr3.Cells.Add(tc3b)
                tr3.Cells.Add(tc3d)
                tr3.Cells.Add(tc3s)

                Table1.Rows.Add(tr3)
            Loop
            ' The item reader and its connection are closed before the next header row is read, so
            ' SqlConn2 can open again for the next sale.
            SQLRd2.Close()
            SqlConn2.Close()

            Table1.Rows.Add(tr7)

        Loop
        ' The table is attached even when the customer has no sales, in which case it has no rows.
        mytable.Controls.Add(Table1)
        SQLRd.Close()
        SQLConn.Close()

    End Sub
End Class
