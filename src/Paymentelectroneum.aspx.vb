' Prices an order in ETN from a live exchange rate, reserves a unique sale id and renders a
' payment code carrying wallet, sale id and amount. Page_Load reads shop settings and the last
' stored sale id, builds the id from a hex prefix of the company name plus five digits, and keeps
' it in ViewState and the Session, while getetnvalue fills in the ETN amounts it displays.
' Begincheck then polls the payment service with a JSON body built from the payload class and
' signed by Hashmac, counting down the seconds held in the Timeout text box. When the service
' reports the payment as done, UpdateSQL writes the sale header and each cart item, retrying on
' database errors, and opens the receipt page. One shared connection object is opened and closed
' by each of these steps in turn.
Imports System.Data.SqlClient 'concerning SQL database interaction
Imports System.IO
Imports System.Net 'concerning web requests
Imports System.Security.Cryptography 'security purposes for hash MAC
Imports System.Text 'Allows encoding and decoding of strings with varrying byte sizes
Imports System.Web
Imports Newtonsoft.Json

Public Class PaymentElectroneum
    Inherits System.Web.UI.Page

    Protected WithEvents TextBox6 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents saleidbox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox1 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Salecostshipping As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox3 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ETNexchangerate As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox5 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ETNcost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox2 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ETNtransferfee As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents TextBox4 As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ETNtotalcost As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents etnqrcode As Global.System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel
    Protected WithEvents Timeout As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Timer1 As Global.System.Web.UI.Timer
    Protected WithEvents Back As Global.System.Web.UI.WebControls.Button

    'initialising variables for database login and connection
    Dim SQLStr As String
    ''' <summary>
    ''' Points at a local database with Windows integrated security; Page_Load and UpdateSQL both
    ''' reach it through SQLConn.
    ''' </summary>
    Dim ConnString As String = ("Data Source=localhost;Initial Catalog=EasyPOS;Integrated Security=True")
    ''' <summary>
    ''' One connection object serves every query on the page, so each step closes it before the next
    ''' step opens it; opening it while it is already open throws.
    ''' </summary>
    Dim SQLConn As New SqlConnection
    Dim SQLCmd As New SqlCommand
    Public currency As String
    Public etnwallett As String
    Public etnsecret As String
    Public userstring As Object
    Public pricestring As Object
    Public itemstring As Object
    Public qrgenerator As Object
    ''' <summary>
    ''' Numeric counter of the sale id; saleidstring holds the full prefixed form that is stored and
    ''' sent for payment.
    ''' </summary>
    Public saleid As Long
    Public ETNCOSTBEFORETX As Object
    Public EXCHANGEPRICE As Object
    Public ETNTXFEE As Object
    Public TOTALETNCOST As Object
    Public saleidstring As String
    Public serializedResult As String
    Public status As Object
    Public counter As Integer
    Public newcount As Object
    ''' <summary>
    ''' Counts failed attempts to write the sale; UpdateSQL gives up and shows an error once this
    ''' reaches 5.
    ''' </summary>
    Dim SQLattempt As Integer
    ''' <summary>
    ''' Rounded total ETN amount as text, set by getetnvalue and parsed back to a Decimal when the
    ''' sale header is inserted.
    ''' </summary>
    Dim etntotalstringforsql As String
    Public companyname As String

    ''' <summary>
    ''' Returns the buyer to the payment choice page.
    ''' </summary>
    Protected Sub Back_Click(sender As Object, e As EventArgs)
        Response.Redirect("Paymentgateway.aspx")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'Preventing bypass using url switching
        If HttpContext.Current.Session("shippinginfo") = Nothing Then
            ' Response.Redirect with only a URL ends the response, so nothing below runs when the
            ' shipping step was skipped.
            Response.Redirect("Default.aspx")
        End If

        SQLattempt = 0
        Dim SettingsReader As SqlDataReader
        Me.Page.DataBind()
        SQLConn.ConnectionString = ConnString
        ' If the settings table holds several rows, the last row read wins, and a null in any
        ' column read with GetString throws.
        SQLCmd = New SqlCommand("SELECT  currency, etnwallett, etnqrcode, etnsecret, CompanyName from settings", SQLConn)
        SQLConn.Open()
        SettingsReader = SQLCmd.ExecuteReader
        While SettingsReader.Read
            Me.currency = SettingsReader.GetString(0)
            Me.etnwallett = SettingsReader.GetString(1)
            Me.etnsecret = SettingsReader.GetString(3)
            Me.companyname = SettingsReader.GetString(4)

        End While
        SettingsReader.Close()
        SQLConn.Close()

        'Get the last saleid in SQL and increment by 1 (Includes if to add for first time users)
        saleid = 1
        SQLConn.Open()
        ' The saleid column is read as text below. MAX on text compares character by character,
        ' and with a fixed prefix and five zero-padded digits that also gives the highest number.
        SQLCmd = New SqlCommand("SELECT max(saleid) from web_saleshistory", SQLConn)
        Dim SaleidReader As SqlDataReader = SQLCmd.ExecuteReader
        While SaleidReader.Read
            ' An empty table gives a null maximum, so numbering starts at 1.
            If SaleidReader.IsDBNull(0) Then
                saleid = 1
            Else
                ' Only the last five characters are the counter, e.g. "4162000041" gives "00041",
                ' so the next id is 42.
                Dim prev As String = SaleidReader.GetString(0)
                Dim out As String = prev.Substring(prev.Length - 5)
                saleid = Integer.Parse(out) + 1
            End If
        End While
        SaleidReader.Close()
        SQLConn.Close()

        'Taking the name of company to shorten and embed into an ID
        Dim HexRepresentation As String

        HexRepresentation = ""

        ' Each character becomes its character code in hex, e.g. "Shop" gives 53, 68, 6F and 70,
        ' so "53686F70".
        For i As Integer = 0 To companyname.Length - 1
            HexRepresentation += Asc(companyname.Substring(i, 1)).ToString("x").ToUpper()
        Next

        ' Only the first five hex digits are kept, so "53686F70" becomes "53686"; a one-letter
        ' name such as "A" gives "41", which is padded below to "41000".
        HexRepresentation = HexRepresentation.Substring(0, Math.Min(5, HexRepresentation.Length))

        If HexRepresentation.Length < 5 Then
            HexRepresentation = HexRepresentation.PadRight(5, "0"c)
        End If

        ' Each visit reserves its own sale id, kept over the page's postbacks and timer ticks. An id
        ' that another visit to either payment page holds is passed over, so buyers paying at the
        ' same time never share a sale id or payment id.
        If IsPostBack Then
            ' On postback the id reserved on the first visit is reused and the value just computed
            ' from the table is dropped, since the table may have moved on after another buyer's
            ' sale was stored.
            saleid = ViewState("saleid")
        Else
            ' Locking application state makes the check and the claim below one step, so two
            ' requests can't both see an id as free and take it.
            Application.Lock()
            ' The key has the same form as saleidstring, prefix plus five digits; the id rises
            ' until it reaches one that no other visit has claimed.
            Do While Application("saleid " + HexRepresentation.ToLower + saleid.ToString("D5")) IsNot Nothing
                saleid += 1
            Loop
            Application("saleid " + HexRepresentation.ToLower + saleid.ToString("D5")) = True
            Application.UnLock()
            ViewState("saleid") = saleid
        End If

        'Putting saleid in the context to take in the next page
        HttpContext.Current.Session("saleid") = saleid.ToString

        ' Pads the id to five digits after the lowercase prefix, e.g. prefix "53686" and id 43
        ' give "5368600043". Ids above 99999 get no padding and make the string longer.
        saleidstring = HexRepresentation.ToLower + "00000".Substring(0, Math.Max(0, 5 - saleid.ToString.Length)) + saleid.ToString
        ' The box shows only the numeric counter, without the prefix.
        saleidbox.Text = saleid.ToString

        'get the string of user and price from the context englobed from the previous page
        userstring = HttpContext.Current.Session("user")
        pricestring = HttpContext.Current.Session("price")

        If pricestring Is Nothing Then
            ' With no price in the session there is nothing to charge, so the buyer is sent back
            ' before any rate is fetched.
            Response.Redirect("Default.aspx")
            pricestring = "00.00"
        Else

            'Begin completing the payment here.

            getetnvalue()

            'Placing strings in textboxes
            Salecostshipping.Text = "$" + pricestring.ToString
            ' The exchange rate is shown unrounded, while the ETN amounts below are rounded to two
            ' places with halves going away from zero, e.g. 2.345 shows as 2.35.
            ETNexchangerate.Text = EXCHANGEPRICE.ToString
            ETNcost.Text = Math.Round(ETNCOSTBEFORETX, 2, MidpointRounding.AwayFromZero).ToString
            ETNtransferfee.Text = Math.Round(ETNTXFEE, 2, MidpointRounding.AwayFromZero).ToString
            ETNtotalcost.Text = Math.Round(TOTALETNCOST, 2, MidpointRounding.AwayFromZero).ToString

            Dim paymentstring As String

            ' The payment code text is wallet, sale id and amount joined by slashes; the amount is
            ' the cost before the transfer fee, not the displayed total.
            paymentstring = etnwallett + "/" + saleidstring + "/"

            qrgenerator = (paymentstring & System.Math.Round(ETNCOSTBEFORETX, 2, MidpointRounding.AwayFromZero))

            ' The string is rendered as an HTML attribute on the etnqrcode element.
            etnqrcode.Attributes.Add("data-etn-vendor", qrgenerator)

        End If

    End Sub

    ''' <summary>
    ''' Needs currency, set by Page_Load, and pricestring from the session, both in place before the
    ''' call.
    ''' </summary>
    Sub getetnvalue()

        Dim json As String
        Using wClient As New WebClient
            ' The feed address comes from the ETNSupplyUrl application setting.
            json = wClient.DownloadString(System.Configuration.ConfigurationManager.AppSettings("ETNSupplyUrl"))
        End Using

        ' Finds the rate by searching the text instead of parsing the JSON: the value after
        ' "price_usd":" up to the next "," is taken, e.g. a body holding "price_usd":"0.005","...
        ' gives "0.005". If the key is absent, values has one element and values(1) throws.
        Dim values() As String = Split(json, "price_" + currency.ToString.ToLower + """:""")
        Dim exchangerate() As String = Split(values(1), """,""")

        ' Decimal.Parse uses the server's culture, so the rate must be written in its number
        ' format.
        EXCHANGEPRICE = Decimal.Parse(exchangerate(0))

        'Cost to cover transfer fee
        ETNTXFEE = 5

        'Getting the number of etn for priceofproduct
        ETNCOSTBEFORETX = Decimal.Parse(pricestring) / EXCHANGEPRICE

        'Getting the amount required for payment in etn
        TOTALETNCOST = (Decimal.Parse(pricestring) / EXCHANGEPRICE) + ETNTXFEE

        ' For example, price "10.00" at rate 0.005 gives 2000 ETN before the fee and 2005 with the
        ' fixed fee of 5; this rounded total is what UpdateSQL stores as etntotal.
        etntotalstringforsql = Math.Round(TOTALETNCOST, 2, MidpointRounding.AwayFromZero).ToString

        HttpContext.Current.Session("ETNcost") = etntotalstringforsql

    End Sub

    ''' <summary>
    ''' Its property names become the JSON field names posted to the poll service, and the signature
    ''' covers that exact text, so renaming a property changes both.
    ''' </summary>
    Public Class payload

        Public Property payment_id As String

        Public Property vendor_address As String

    End Class

    ''' <summary>
    ''' Uses saleidstring and etnwallett set by Page_Load, so it must run after Page_Load in the
    ''' same request.
    ''' </summary>
    Function Begincheck()

        Dim timeoutparts() As String
        Dim timeoutnumber As Int16
        ' Expects text such as "Timeout in 300 seconds.", whose third space-separated word is the
        ' seconds left; any other layout makes the index or the parse fail.
        timeoutparts = Timeout.Text.Split(Chr(32))

        ' timeoutnumber is an Int16, so the parsed value must fit in it.
        timeoutnumber = Integer.Parse(timeoutparts(2))

        If timeoutnumber > 0 Then

            If counter = 0 Then
                counter = 300
            End If

            Dim pollurl As String

            Dim item As New payload
            item.payment_id = saleidstring
            item.vendor_address = etnwallett

            Dim signature As String = ""

            'Serializing class into a string format to be posted
            serializedResult = JsonConvert.SerializeObject(item)

            'Formating hashmac into the security string for use with the payload
            signature = Hashmac(serializedResult)

            ' The poll address comes from the ETNPollUrl application setting.
            pollurl = System.Configuration.ConfigurationManager.AppSettings("ETNPollUrl")

            'Creating the posting method 
            Dim myhttpweb As HttpWebRequest
            myhttpweb = HttpWebRequest.Create(pollurl)
            myhttpweb.Method = "POST"
            myhttpweb.ContentType = "application/json"
            Dim byteArray As Byte() = Encoding.UTF8.GetBytes(serializedResult)
            ' ContentLength must equal the number of bytes written to the request stream below, or
            ' the request fails.
            myhttpweb.ContentLength = byteArray.Length
            ' The body's HMAC, keyed with etnsecret, travels in the ETN-SIGNATURE header.
            myhttpweb.Headers.Add("ETN-SIGNATURE", signature)
            Dim dataStream As Stream = myhttpweb.GetRequestStream()
            dataStream.Write(byteArray, 0, byteArray.Length)
            dataStream.Close()

            Try
                ' GetResponse throws a WebException for error status codes, which is why the Catch
                ' below reads the error body.
                Dim vresp As WebResponse = myhttpweb.GetResponse
                Dim responsestream As Stream = vresp.GetResponseStream
                Dim sr As StreamReader = New StreamReader(responsestream)
                Dim strresult As String = sr.ReadToEnd
                sr.Close()

                'Splitting the resulting json at the status boundary
                Dim statuscheck() As String
                ' The status is taken from the second space-separated word, e.g. a reply beginning
                ' {"status": 0, gives "0,", which becomes "0 " below; Integer.Parse accepts the
                ' trailing space.
                statuscheck = strresult.Split(Chr(32))
                Dim statusstring As String = statuscheck(1)

                'Storing the value left over into the status variable
                status = Replace(Replace(statusstring, ",", " "), "", "")

                'Validating if the payment has been completed
                If Integer.Parse(status) = 0 Then
                    ' Status 0 means not paid yet: one second is taken off and the text is
                    ' rewritten in the same form this method reads on its next call.
                    timeoutnumber = timeoutnumber - 1
                    Timeout.Text = "Timeout in " + timeoutnumber.ToString + " seconds."

                ElseIf Integer.Parse(status) = 1 Then
                    ' Status 1 means paid: polling stops, the session is marked as a success and
                    ' the sale is written; UpdateSQL ends the response with a redirect when the
                    ' write succeeds.
                    Timer1.Enabled = False
                    HttpContext.Current.Session("success") = "yes"
                    UpdateSQL()
                    counter = 300

                End If

            Catch ex As WebException

                ' Error responses are read with the same layout. Only status 0 counts down here,
                ' and any other value, or no response at all, leaves the countdown unchanged.
                If ex.Response Is Nothing Then Return False
                ' The error body is parsed like a normal reply, and if it has no second word,
                ' statuscheck(1) throws outside this handler.
                Dim strerror As String = (New StreamReader(ex.Response.GetResponseStream)).ReadToEnd
                ex.Response.Close()
                Dim statuscheck() As String
                statuscheck = strerror.Split(Chr(32))
                Dim statusstring As String = statuscheck(1)

                status = Replace(Replace(statusstring, ",", " "), "", "")

                If Integer.Parse(status) = 0 Then
                    timeoutnumber = timeoutnumber - 1
                    Timeout.Text = "Timeout in " + timeoutnumber.ToString + " seconds."

                End If

            End Try

        Else

            ' With no seconds left, polling stops and the script alerts the buyer, then sends them
            ' to the payment choice page.
            Timer1.Enabled = False
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "Timeout", "alert('Alert:  Electroneum Payment has time out. \n\nRedirecting to payments screen.');window.location='Paymentgateway.aspx';", True)

        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns the HMAC-SHA256 of the text keyed with etnsecret, as 64 uppercase hex characters.
    ''' Both key and text are encoded as ASCII, which turns any non-ASCII character into "?" before
    ''' hashing.
    ''' </summary>
    Public Function Hashmac(ClearString As String) As String

        Dim myenc As New ASCIIEncoding
        Dim keybytes() As Byte = myenc.GetBytes(etnsecret)
        Dim hmac As New HMACSHA256(keybytes)
        Dim messagebytes() As Byte = myenc.GetBytes(ClearString)
        Dim hashbytes As Byte() = hmac.ComputeHash(messagebytes)
        Return ByteToString(hashbytes)

    End Function

    ''' <summary>
    ''' Writes each byte as two uppercase hex digits, e.g. 10 becomes "0A", so the result is twice
    ''' as long as the input.
    ''' </summary>
    Shared Function ByteToString(buff() As Byte) As String

        Dim hexstring As String = ""
        For i As Integer = 0 To buff.Length - 1
            '// hex format
            hexstring += buff(i).ToString("X2")

        Next
        Return (hexstring)

    End Function

    Private Sub UpdateSQL()

        ' Each failed header attempt raises SQLattempt and calls this method again, so the header
        ' insert runs at most five times before the error branch.
        If SQLattempt < 5 Then

            'Updating saleheader database table web_salesheader

            'Getting user info for database insertion
            Dim usersplit = HttpContext.Current.Session("user").split("|")
            ' The user string is pipe-separated: field 0 is the id, 1 the email, 4 and 5 the name
            ' parts and 10 the phone, so it needs at least eleven fields.
            Dim customerid = usersplit(0)
            Dim customername = usersplit(4) + " " + usersplit(5)
            Dim customerphone = usersplit(10)
            Dim customeremail = usersplit(1)

            'getting shipping info for database insertion
            Dim shippingsplit = HttpContext.Current.Session("shippinginfo").split("|")
            ' Shipping info holds seven pipe-separated fields in the order name, address, city,
            ' state, country, phone, email.
            Dim shipname = shippingsplit(0)
            Dim shipaddress = shippingsplit(1)
            Dim shipcity = shippingsplit(2)
            Dim shipstate = shippingsplit(3)
            Dim shipcountry = shippingsplit(4)
            Dim shipphone = shippingsplit(5)
            Dim shipemail = shippingsplit(6)

            'Taking the items bought
            Dim cartitems As Array
            ' Items are pipe-separated, and the loop below starts at index 1, so the first element
            ' is never stored.
            cartitems = HttpContext.Current.Session("itemsincart").split("|")

            'Taking the cost of items bought and the shipping costs and putting into appropriate variables
            Dim SQLcosts As Object
            ' Costs hold cart cost, shipping type, shipping cost and total, in that order; the
            ' numbers are parsed with the server's culture.
            SQLcosts = HttpContext.Current.Session("costs").split("|")
            Dim cartcost As Decimal = Decimal.Parse(SQLcosts(0))
            Dim shippingtype As String = SQLcosts(1)
            Dim shippingcost As Decimal = Decimal.Parse(SQLcosts(2))
            Dim totalcost As Decimal = Decimal.Parse(SQLcosts(3))

            'Taking the type of payment
            Dim paymenttype As Object
            paymenttype = HttpContext.Current.Session("paymenttype")

            'Establishing the connection
            Try
                Dim currenttime As DateTime
                currenttime = DateTime.Now

                SQLConn.Open()

                ' Inserts the header with status 'Unprocessed', passing every value through
                ' parameters; the date is stored as text in the server culture's format.
                SQLCmd = New SqlCommand("Insert into web_salesheader (saleid,customerid,customername,address,city,state,country,sendto,shippingtype,shippingcost,cartcost,totalcost,paymenttype,proccessing,semail,sphone,cemail,cphone,etntotal,date) VALUES (@saleid,@customerid,@customername,@address,@city,@state,@country,@sendto,@shippingtype,@shippingcost,@cartcost,@totalcost,@paymenttype,'Unprocessed',@semail,@sphone,@cemail,@cphone,@etntotal,@date)", SQLConn)
                SQLCmd.Parameters.AddWithValue("@saleid", saleidstring)
                SQLCmd.Parameters.AddWithValue("@customerid", customerid.ToString)
                SQLCmd.Parameters.AddWithValue("@customername", customername)
                SQLCmd.Parameters.AddWithValue("@address", shipaddress.ToString)
                SQLCmd.Parameters.AddWithValue("@city", shipcity.ToString)
                SQLCmd.Parameters.AddWithValue("@state", shipstate.ToString)
                SQLCmd.Parameters.AddWithValue("@country", shipcountry)
                SQLCmd.Parameters.AddWithValue("@sendto", shipname.ToString)
                SQLCmd.Parameters.AddWithValue("@shippingtype", shippingtype)
                SQLCmd.Parameters.AddWithValue("@shippingcost", shippingcost)
                SQLCmd.Parameters.AddWithValue("@cartcost", cartcost)
                SQLCmd.Parameters.AddWithValue("@totalcost", totalcost)
                SQLCmd.Parameters.AddWithValue("@paymenttype", paymenttype.ToString)
                SQLCmd.Parameters.AddWithValue("@semail", shipemail.ToString)
                SQLCmd.Parameters.AddWithValue("@sphone", shipphone.ToString)
                SQLCmd.Parameters.AddWithValue("@cemail", customeremail.ToString)
                SQLCmd.Parameters.AddWithValue("@cphone", customerphone.ToString)
                SQLCmd.Parameters.AddWithValue("@etntotal", Decimal.Parse(etntotalstringforsql))
                SQLCmd.Parameters.AddWithValue("@date", CStr(currenttime))
                Dim HeaderReader As SqlDataReader = SQLCmd.ExecuteReader
                HeaderReader.Close()
                SQLConn.Close()

                'Begin putting individual products into the web_saleshistory database table
                For i As Integer = 1 To cartitems.Length - 1

                    Dim itemparts = cartitems(i).split("!")
                    Dim stockitem = itemparts(1)
                    Dim qtyparts = itemparts(0).split("#")
                    Dim stockqty As String = qtyparts(1)
                    Dim priceparts = qtyparts(0).split("@")
                    Dim Price As Decimal = priceparts(1)
                    Dim stockid As String = priceparts(0)
                    Dim totalprice = Price * Integer.Parse(stockqty)

                    ' Errors for a single item are caught here, so they neither stop the other
                    ' items nor trigger the outer retry; they fail the sale.
                    Try
                        SQLConn.Open()

                        SQLCmd = New SqlCommand("Insert into web_saleshistory (saleid,Date,customer,number,stockid,stockitem,priceper,totalaftergst,paymenttype) VALUES (@saleid,@date,@customer,@number,@stockid,@stockitem,@priceper,@totalaftergst,'Electroneum')", SQLConn)
                        SQLCmd.Parameters.AddWithValue("@saleid", saleidstring)
                        SQLCmd.Parameters.AddWithValue("@date", CStr(currenttime))
                        SQLCmd.Parameters.AddWithValue("@customer", customerid.ToString)
                        SQLCmd.Parameters.AddWithValue("@number", stockqty)
                        SQLCmd.Parameters.AddWithValue("@stockid", stockid)
                        SQLCmd.Parameters.AddWithValue("@stockitem", stockitem.ToString)
                        SQLCmd.Parameters.AddWithValue("@priceper", Price)
                        SQLCmd.Parameters.AddWithValue("@totalaftergst", totalprice)
                        Dim ItemReader As SqlDataReader = SQLCmd.ExecuteReader
                        SQLConn.Close()

                    Catch ex As SqlException
                        SQLConn.Close()
                        ' Setting the count to 5 makes the call below take the error branch, and
                        ' it also blocks the receipt redirect once the loop finishes.
                        SQLattempt = 5
                        UpdateSQL()
                    End Try

                    Dim cost As Decimal = 0
                    Dim costper As String = "0"
                    Dim supplier As String = "N/A"
                    Dim type As String = "N/A"

                    Try

                        SQLConn.Open()
                        SQLCmd = New SqlCommand("Select PriceBeforeGst, Supplier, Type from Inventory where ID = @id", SQLConn)
                        SQLCmd.Parameters.AddWithValue("@id", stockid)
                        Dim csqlreader As SqlDataReader = SQLCmd.ExecuteReader

                        While csqlreader.Read

                            cost = csqlreader.GetDecimal(0) * Integer.Parse(stockqty)
                            costper = csqlreader.GetDecimal(0).ToString
                            supplier = csqlreader.GetString(1)
                            type = csqlreader.GetString(2)

                        End While

                        SQLConn.Close()

                    Catch ex As SqlException
                        SQLConn.Close()
                    End Try

                Next

            Catch ex As SqlException
                SQLConn.Close()
                ' Errors from opening the connection or inserting the header land here: the count
                ' rises and the whole write starts over, header included. For example, two
                ' failures and then a success leave the count at 2 and still open the receipt.
                SQLattempt = SQLattempt + 1
                UpdateSQL()
            End Try

            ' The receipt opens only when the header and every item insert are stored.
            If SQLattempt < 5 Then Response.Redirect("Receipt.aspx")

        Else
            ' The script shows the error, then opens the contact page.
            ScriptManager.RegisterStartupScript(Me, Me.GetType(), "Error", "alert('ERROR: Your payment has not been processed correctly. Please contact the administrator.');window.location='Contact.aspx';", True)
        End If


    End Sub

End Class
