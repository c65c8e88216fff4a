Imports System.Data.SqlClient
Imports System.Web
Public Class PaymentCreditCard
    Inherits System.Web.UI.Page
    Public currency As String
    Public paypalid As String
    Dim SQLStr As String
    ''' <summary>
    ''' Every query in this page opens SQLConn with this connection string and closes it again
    ''' afterwards.
    ''' </summary>
    Dim ConnString As String = "Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True"
    ''' <summary>
    ''' One connection is shared by every query, so each query must close it before the next one
    ''' calls Open.
    ''' </summary>
    Dim SQLConn As New SqlConnection
    ''' <summary>
    ''' A new command replaces this one for each query, and each new command carries only its own
    ''' parameters.
    ''' </summary>
    Dim SQLCmd As New SqlCommand
    ''' <summary>
    ''' Updatesql counts failed header inserts here. A failed cart line sets it straight to 5. Once
    ''' it reaches 5, Updatesql shows the error instead of writing to the database.
    ''' </summary>
    Dim SQLattempt As Integer = 0
    Public saleid As Long
    ''' <summary>
    ''' The sale id padded with zeros to ten digits. Both inserts in Updatesql use it as the saleid
    ''' value.
    ''' </summary>
    Public saleidstring As String
    Public userstring As String
    Public pricestring As String
Private companyname As String


    Protected Sub Back_Click(sender As Object, e As EventArgs)
        Response.Redirect("Paymentgateway.aspx")
    End Sub
    ''' <summary>
    ''' Reads the shop settings, works out a sale id for this visit, publishes it to the session,
    ''' and fills the sale id and total labels from the session price.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        SQLConn.ConnectionString = ConnString
        SQLCmd = New SqlCommand("SELECT currency, paypalid, CompanyName from settings", SQLConn)
        SQLConn.Open()
        Dim SQLReader As SqlDataReader = SQLCmd.ExecuteReader()
        ' Each row overwrites the previous one, so if the table has several rows the last one read
        ' wins. If it has no rows, the three fields stay Nothing.
        While SQLReader.Read()
            currency = SQLReader.GetString(0)
            paypalid = SQLReader.GetString(1)
            companyname = SQLReader.GetString(2)
        End While
        SQLReader.Close()
        SQLConn.Close()

        saleid = 1
        SQLConn.Open()
        SQLCmd = New SqlCommand("SELECT max(saleid) from web_saleshistory", SQLConn)
        Dim SQLReader2 As SqlDataReader = SQLCmd.ExecuteReader()
        While SQLReader2.Read()
            ' MAX over an empty table returns one row holding NULL, so the first sale gets id 1.
            ' Otherwise the result is the highest id plus one; for example, a max of 41 gives 42.
            If SQLReader2.IsDBNull(0) = True Then
                saleid = 1
            Else
                saleid = Int64.Parse(SQLReader2.GetString(0)) + 1
            End If

        End While
        SQLReader2.Close()
        SQLConn.Close()

        ' Each visit reserves its own sale id, kept over the page's postbacks. An id that another
        ' visit to either payment page holds is passed over, so buyers paying at the same time never
        ' share one.
        If IsPostBack Then
            ' On a postback the reserved id is taken from view state, and the value just computed
            ' is dropped. The id therefore stays fixed for the whole visit even after other sales
            ' are stored.
            saleid = ViewState("saleid")
        Else
            ' The lock keeps two first visits from both finding the same key free and taking the
            ' same id.
            Application.Lock()
            ' Steps past ids that other visits already hold. For example, if the keys for 42 and
            ' 43 exist, this visit gets 44. The key name for 44 is "saleid 0000000044".
            Do While Application("saleid " + saleid.ToString("D10")) IsNot Nothing
                saleid += 1
            Loop
            ' The key is written while the lock is still held, and none of this code removes it.
            Application("saleid " + saleid.ToString("D10")) = True
            Application.UnLock()
            ViewState("saleid") = saleid
        End If

        HttpContext.Current.Session("saleid") = saleid.ToString
        ' Left-pads the id with zeros, so 42 becomes "0000000042". Math.Max keeps Substring from
        ' failing for ids of ten or more digits, which are used as they are.
        saleidstring = "0000000000".Substring(0, Math.Max(0, 10 - saleid.ToString.Length)) + saleid.ToString

        saleidbox.Text = saleid.ToString

        userstring = HttpContext.Current.Session("user")
        pricestring = HttpContext.Current.Session("price")
        ' With no price in the session there is nothing to pay for, so the visitor is sent to
        ' Default.aspx. By default Response.Redirect ends the response there.
        If pricestring Is Nothing Then
            Response.Redirect("Default.aspx")
            pricestring = "00.00"
        Else
            saleidbox.Text = "Sale ID = " & saleid
            totalbox.Text = "Total = " & currency & " $" & pricestring
        End If


    End Sub
    ''' <summary>
    ''' Stores the sale: one web_salesheader row, then one web_saleshistory row per cart item, all
    ''' built from pipe-separated session strings. A failed header insert retries the whole method
    ''' by calling itself.
    ''' </summary>
    Public Sub Updatesql()
        HttpContext.Current.Session("success") = "yes"

        ' Session "user" must have at least eleven fields. Index 0 is the customer id, 1 the
        ' email, 4 and 5 the name parts, and 10 the phone.
        Dim customerdetails = HttpContext.Current.Session("user").split("|")

        Dim customeridtext = customerdetails(0)
        Dim customernametext = customerdetails(4) + " " + customerdetails(5)
        Dim customerphonetext = customerdetails(10)

        Dim cemailtext As Object
        cemailtext = customerdetails(1)

        ' Session "shippinginfo" needs seven fields in this order: name, address, city, state,
        ' country, phone and email.
        Dim shippingdetails = HttpContext.Current.Session("shippinginfo").split("|")


        Dim shippingnametext = shippingdetails(0)
        Dim shippingaddresstext = shippingdetails(1)
        Dim shippingcitytext = shippingdetails(2)
        Dim shippingstatetext = shippingdetails(3)
        Dim shippingcountrytext = shippingdetails(4)
        Dim sphonetext = shippingdetails(5)
        Dim semailtext = shippingdetails(6)


        Dim carttext As Array
        ' Element 0 of the cart string, the text before the first "|", is never read. The item
        ' loop below starts at 1.
        carttext = HttpContext.Current.Session("itemsincart").split("|")

        ' Session "costs" holds the cart cost, shipping type, shipping cost and total.
        ' Decimal.Parse reads the numbers using the current culture.
        Dim costdetails = HttpContext.Current.Session("costs").split("|")
        Dim cartcost As Decimal
        cartcost = Decimal.Parse(costdetails(0))

        Dim shippingtypetext As String
        shippingtypetext = costdetails(1)

        Dim shippingcost As Decimal
        shippingcost = Decimal.Parse(costdetails(2))

        Dim totalcost As Decimal
        totalcost = Decimal.Parse(costdetails(3))

        Dim paymenttypesession As Object
        paymenttypesession = HttpContext.Current.Session("paymenttype")

        ' Now get a connection to the database
        If SQLattempt < 5 Then

            ' Only a SqlException from the header insert reaches the outer catch. Each cart line
            ' has its own catches.
            Try
                Dim datetoday = DateTime.Now
                SQLConn.Open()
                ' The processing status is always 'Unprocessed' and etntotal is always 0. The date
                ' is sent as text in the current culture's format.
                SQLCmd = New SqlCommand("Insert into web_salesheader (saleid,customerid,customername,address,city,state,country,sendto,shippingtype,shippingcost,cartcost,totalcost,paymenttype,proccessing,semail,sphone,cemail,cphone,etntotal,date) VALUES (@saleid,@customerid,@customername,@address,@city,@state,@country,@sendto,@shippingtype,@shippingcost,@cartcost,@totalcost,@paymenttype,'Unprocessed',@semail,@sphone,@cemail,@cphone,0,@date)", SQLConn)
                SQLCmd.Parameters.AddWithValue("@saleid", saleidstring)
                SQLCmd.Parameters.AddWithValue("@customerid", customeridtext.ToString)
                SQLCmd.Parameters.AddWithValue("@customername", customernametext)
                SQLCmd.Parameters.AddWithValue("@address", shippingaddresstext.ToString)
                SQLCmd.Parameters.AddWithValue("@city", shippingcitytext.ToString)
                SQLCmd.Parameters.AddWithValue("@state", shippingstatetext.ToString)
                SQLCmd.Parameters.AddWithValue("@country", shippingcountrytext)
                SQLCmd.Parameters.AddWithValue("@sendto", shippingnametext.ToString)
                SQLCmd.Parameters.AddWithValue("@shippingtype", shippingtypetext)
                SQLCmd.Parameters.AddWithValue("@shippingcost", shippingcost)
                SQLCmd.Parameters.AddWithValue("@cartcost", cartcost)
                SQLCmd.Parameters.AddWithValue("@totalcost", totalcost)
                SQLCmd.Parameters.AddWithValue("@paymenttype", paymenttypesession.ToString)
                SQLCmd.Parameters.AddWithValue("@semail", semailtext.ToString)
                SQLCmd.Parameters.AddWithValue("@sphone", sphonetext.ToString)
                SQLCmd.Parameters.AddWithValue("@cemail", cemailtext.ToString)
                SQLCmd.Parameters.AddWithValue("@cphone", customerphonetext.ToString)
                SQLCmd.Parameters.AddWithValue("@date", CStr(datetoday))
                Dim SQLRea As SqlDataReader = SQLCmd.ExecuteReader()
                SQLRea.Close()
                SQLConn.Close()

                For i = 1 To carttext.Length - 1
                    Dim itemparts As Object
                    itemparts = carttext(i).split("!")
                    Dim stockname = itemparts(1)
                    Dim qtyparts As Object
                    qtyparts = itemparts(0).split("#")
                    Dim itemqty As String = qtyparts(1)
                    Dim priceparts As Object
                    priceparts = qtyparts(0).split("@")
                    Dim stockprice As Decimal
                    ' The string is converted to Decimal by late binding, using the current
                    ' culture.
                    stockprice = priceparts(1)
                    Dim stockid As String = priceparts(0)
                    Dim total = stockprice * Integer.Parse(itemqty)

                    Try

                        SQLConn.Open()
                        ' Every history row is stored with the payment type 'PayPal', whatever is
                        ' held in the session's payment type.
                        SQLCmd = New SqlCommand("Insert into web_saleshistory (saleid,Date,customer,number,stockid,stockitem,priceper,totalaftergst,paymenttype) VALUES (@saleid,@date,@customer,@number,@stockid,@stockitem,@priceper,@totalaftergst,'PayPal')", SQLConn)
                        SQLCmd.Parameters.AddWithValue("@saleid", saleidstring)
                        SQLCmd.Parameters.AddWithValue("@date", CStr(datetoday))
                        SQLCmd.Parameters.AddWithValue("@customer", customeridtext.ToString)
                        SQLCmd.Parameters.AddWithValue("@number", itemqty)
                        SQLCmd.Parameters.AddWithValue("@stockid", stockid)
                        SQLCmd.Parameters.AddWithValue("@stockitem", stockname.ToString)
                        SQLCmd.Parameters.AddWithValue("@priceper", stockprice)
                        SQLCmd.Parameters.AddWithValue("@totalaftergst", total)
                        Dim SQLRead As SqlDataReader = SQLCmd.ExecuteReader()
                        SQLRead.Close()
                        SQLConn.Close()
                    Catch ex As SqlException
                        ' A cart line that is not stored fails the sale; the other lines are still stored.
                        SQLConn.Close()
                        ' Setting the counter to 5 makes the call below show the error alert at
                        ' once. Back in this frame, the loop then goes on to the next cart line,
                        ' and the receipt redirect is skipped.
                        SQLattempt = 5
                        Updatesql()
                    End Try

                    ' These defaults stay in place when no Inventory row matches the stock id or
                    ' when the query fails.
                    Dim stockcost As Decimal = 0.0
                    Dim stockcostper As String = "0"
                    Dim stocksupplier As String = "N/A"
                    Dim stocktype As String = "N/A"
                    Try

                        SQLConn.Open()
                        SQLCmd = New SqlCommand("Select PriceBeforeGst, Supplier, Type from Inventory where ID = @id", SQLConn)
                        SQLCmd.Parameters.AddWithValue("@id", stockid)
                        Dim SQLReadStock As SqlDataReader = SQLCmd.ExecuteReader
                        While SQLReadStock.Read()
                            ' Cost is the pre-GST price times the quantity; for example, 2.00 × 3
                            ' gives 6.00.
                            stockcost = SQLReadStock.GetDecimal(0) * Integer.Parse(itemqty)
                            stockcostper = SQLReadStock.GetDecimal(0).ToString
                            stocksupplier = SQLReadStock.GetString(1)
                            stocktype = SQLReadStock.GetString(2)
                        End While
                        SQLConn.Close()
                    Catch ex As SqlException
                        ' A failed stock lookup is ignored, and the sale goes on to the next cart
                        ' line.
                        SQLConn.Close()
                    End Try
                Next
            Catch ex As SqlException
                SQLConn.Close()
                ' The recursive call retries everything from the header insert. No cart line has
                ' been written yet at this point. After five failures the recursion ends in the
                ' error alert.
                SQLattempt = SQLattempt + 1
                Updatesql()
            End Try

            ' The receipt opens only when the header and every cart line are stored.
            If SQLattempt < 5 Then Response.Redirect("Receipt.aspx")
        Else
            ' The script shows the error, then opens the contact page.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "Error", "alert('ERROR: Your payment has not been processed correctly. Please contact the administrator.');window.location='Contact.aspx';", True)
        End If

    End Sub


End Class
