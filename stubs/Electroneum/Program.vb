' Stand-in for Electroneum's services (no run here may reach them), on http://127.0.0.1:8081/:
' - GET /app-value-v2.json: the supply feed, one "price_<currency>":"<rate>", entry per currency.
' - POST /vendor/check-payment: the vendor poll service. It checks the ETN-SIGNATURE header, the
'   HMAC-SHA256 of the body keyed with the vendor secret (settings.etnsecret in the EasyPOS
'   database of the data folder), and answers {"status": 0, ...} while the payment id is unpaid,
'   {"status": 1, ...} once paid.
' - POST /test/mark-paid?payment_id=ID: only a test calls this, to mark a payment id paid.
' Usage: Electroneum <data folder> [port]
Module Program
    ''' <summary>
    ''' These rates are fixed and the same for every request, unlike the live supply feed, whose
    ''' prices follow the market.
    ''' </summary>
    ReadOnly Rates As New Dictionary(Of String, String) From {{"usd", "0.0020"}, {"aud", "0.0031"}, {"eur", "0.0019"}, {"gbp", "0.0016"},
        {"nzd", "0.0034"}, {"cad", "0.0027"}, {"jpy", "0.3000"}, {"chf", "0.0018"}, {"cny", "0.0144"}, {"hkd", "0.0156"}, {"sgd", "0.0027"},
        {"inr", "0.1660"}, {"zar", "0.0370"}, {"sek", "0.0210"}, {"nok", "0.0214"}, {"dkk", "0.0138"}, {"pln", "0.0080"}, {"brl", "0.0100"},
        {"mxn", "0.0350"}, {"krw", "2.7000"}, {"php", "0.1120"}, {"myr", "0.0092"}, {"thb", "0.0700"}, {"idr", "31.2000"}, {"ngn", "3.0000"}}
    ReadOnly Paid As New HashSet(Of String)

    Sub Main(args As String())
        Dim database = Path.Combine(Path.GetFullPath(args(0)), "EasyPOS.db")
        Dim port = If(args.Length > 1, args(1), "8081")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Console.WriteLine("Electroneum stand-in listening on 127.0.0.1:" & port)
        Do
            Dim context = listener.GetContext()
            Dim status = 200
            Dim reply As String
            Try
                Select Case context.Request.Url.AbsolutePath
                    Case "/app-value-v2.json"
                        reply = "{" & String.Join("", Rates.Select(Function(r) """price_" & r.Key & """:""" & r.Value & """,")) & """source"":""stand-in""}"
                    Case "/vendor/check-payment"
                        Dim body As String
                        Using reader As New StreamReader(context.Request.InputStream, Encoding.UTF8)
                            body = reader.ReadToEnd()
                        End Using
                        If Not String.Equals(Sign(body, VendorSecret(database)), context.Request.Headers("ETN-SIGNATURE"), StringComparison.OrdinalIgnoreCase) Then
                            status = 401
                            reply = "{""status"": -1, ""message"": ""Invalid signature""}"
                        Else
                            Dim id = CStr(Text.Json.JsonDocument.Parse(body).RootElement.GetProperty("payment_id").GetString())
                            SyncLock Paid
                                reply = If(Paid.Contains(id), "{""status"": 1, ""message"": ""Payment confirmed""}", "{""status"": 0, ""message"": ""Payment not yet received""}")
                            End SyncLock
                        End If
                    Case "/test/mark-paid"
                        SyncLock Paid
                            Paid.Add(context.Request.QueryString("payment_id"))
                        End SyncLock
                        reply = "{""status"": 1}"
                    Case Else
                        status = 404
                        reply = "{""status"": -1, ""message"": ""Not found""}"
                End Select
            Catch ex As Exception
                status = 400
                reply = "{""status"": -1, ""message"": """ & ex.Message.Replace("""", "'") & """}"
            End Try
            Dim bytes = Encoding.UTF8.GetBytes(reply)
            context.Response.StatusCode = status
            context.Response.ContentType = "application/json"
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Loop
    End Sub

    Function VendorSecret(database As String) As String
        Using conn As New SqliteConnection("Data Source=" & database & ";Mode=ReadOnly")
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "SELECT etnsecret FROM settings"
                Return CStr(cmd.ExecuteScalar())
            End Using
        End Using
    End Function

    Function Sign(body As String, secret As String) As String
        Using hmac As New HMACSHA256(Encoding.ASCII.GetBytes(secret))
            Return Convert.ToHexString(hmac.ComputeHash(Encoding.ASCII.GetBytes(body)))
        End Using
    End Function
End Module
