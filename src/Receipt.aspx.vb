' Shows a receipt after a confirmed payment, built entirely from pipe-delimited strings that
' earlier steps left in the session. Page_Load checks the "success" flag, reads the store currency
' from the settings table, then splits the user, shipping and cost strings by fixed field
' positions into the page's labels. Every session read happens before the final removals.
Imports System.Data.SqlClient
Imports System.Web

Public Class Receipt
    Inherits System.Web.UI.Page
    Public paymenttypestring As String
    Public currency As String
    Dim SQLStr As String
    ''' <summary>
    ''' Windows integrated security against the local EasyPOS catalog; only the currency query below
    ''' uses it.
    ''' </summary>
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If HttpContext.Current.Session.Item("success") Is Nothing Then
            ' Response.Redirect(url) ends the response by default, so the rest of Page_Load runs
            ' only when the flag is set.
            Response.Redirect("Default.aspx")
            ' if this statement returns true, then no user is logged in
        End If
        Response.Write("<script>alert('Success: Payment Confirmed!\n\nPlease print your receipt...')</script>")
        paymenttypestring = HttpContext.Current.Session.Item("paymenttype")
        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT currency from settings", SQLConn)
        SQLConn.Open()
        Dim aReader As SqlDataReader
        aReader = SQLCmd.ExecuteReader()
        ' Each row overwrites currency, so the last row wins; an empty settings table leaves
        ' currency Nothing and the box blank.
        Do While aReader.Read()
            currency = aReader.GetString(0)

        Loop

        aReader.Close()
        SQLConn.Close()
        currencybox.Text = currency
        Dim salesid As String = HttpContext.Current.Session.Item("saleid")

        Dim usrinfo = HttpContext.Current.Session.Item("user").split("|")
        Dim customerid As String = usrinfo(0)
        Dim billname = usrinfo(4) + " " + usrinfo(5)
        Dim billphone As String = usrinfo(10)
        Dim useremail = usrinfo(1)

        Dim shpinfo = HttpContext.Current.Session.Item("shippinginfo").split("|")
        Dim shipname = shpinfo(0)
        Dim shipaddress = shpinfo(1)
        Dim shipcity = shpinfo(2)
        Dim shipstate = shpinfo(3)
        Dim shipcountry = shpinfo(4)
        Dim shipphone As String = shpinfo(5)
        Dim shipemail = shpinfo(6)

        Dim cartcontents As Array = HttpContext.Current.Session.Item("itemsincart").split("|")
        ' Order is cart total, shipping type, shipping cost, grand total; "20|Express|5|25" shows
        ' "$ 25" as the grand total.
        Dim costspl = HttpContext.Current.Session.Item("costs").split("|")
        Dim carttotalcost As String = costspl(0)
        Dim shippingtype As String = costspl(1)
        Dim shippingcosts As String = costspl(2)
        Dim grandtotalprice As String = costspl(3)
        ' Exact string match only, so the ETN labels stay hidden for every other payment type.
        If HttpContext.Current.Session.Item("paymenttype").Equals("Crypto: Electroneum") Then
            ETNtotal.Visible = True
            ETNtotalheader.Visible = True
            Dim ETNtotalcost As String = HttpContext.Current.Session.Item("ETNcost")
            ETNtotal.Text = ETNtotalcost & " ETN"
        End If
        ' fill out shipping info
        sname.Text = shipname
        saddress.Text = shipaddress
        sstate.Text = shipstate
        scity.Text = shipcity
        sphone.Text = shipphone
        semail.Text = shipemail
        saleidbox.Text = salesid
        bname.Text = billname
        scountry.Text = shipcountry
        shippingtypebox.Text = shippingtype
        ' The dollar sign is fixed text and does not follow the currency read from settings.
        shippingcostsbox.Text = "$ " & shippingcosts
        paymentmethod.Text = paymenttypestring
        carttotal.Text = "$ " & carttotalcost
        grandtotal.Text = "$ " & grandtotalprice
        ' These removals come after every read above. "success" goes with them, so the page is shown
        ' once per payment; "user", "saleid" and "ETNcost" stay in the session.
        HttpContext.Current.Session.Remove("success")
        HttpContext.Current.Session.Remove("shippinginfo")
        HttpContext.Current.Session.Remove("itemsincart")
        HttpContext.Current.Session.Remove("costs")
        HttpContext.Current.Session.Remove("paymenttype")
    End Sub


End Class
