' Stands in for the exchange-rate web service that GetTodaysExchangeRate (CommonRoutines.26.vb) asks at a fixed
' address: a local server on the loopback address that answers GET .../latest?base=B&symbols=S with
' {"base": B, "date": ..., "rates": {S: rate}}. The rates come from a rates file (rates.json beside the program:
' every currency's rate against the file's own base currency), read again for each request; a rate between two
' other currencies is the quotient of their rates. Start: ExchangeRates [prefix [rates file]]; the prefix is
' http://127.0.0.1:8790/ unless given, the address the shipped CargoSettings.Ini names.

Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Module ExchangeRates

    Sub Main(ByVal Args() As String)
        Dim Prefix As String = If(Args.Length > 0, Args(0), "http://127.0.0.1:8790/")
        Dim RatesFile As String = If(Args.Length > 1, Args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "rates.json"))
        Dim Listener = Start(Prefix, RatesFile)
        Console.WriteLine("Exchange rates from " & RatesFile & " at " & Prefix & "latest; Enter stops.")
        Console.ReadLine()
        Listener.Stop()
    End Sub

    ''' <summary>Starts answering at the prefix (e.g. "http://127.0.0.1:8790/") until the listener is stopped.</summary>
    Public Function Start(ByVal Prefix As String, ByVal RatesFile As String) As HttpListener
        Dim Listener As New HttpListener()
        Listener.Prefixes.Add(Prefix)
        Listener.Start()
        Dim T As New Thread(Sub()
                                Do
                                    Dim Context As HttpListenerContext
                                    Try
                                        Context = Listener.GetContext()
                                    Catch ex As Exception
                                        Exit Do
                                    End Try
                                    Answer(Context, RatesFile)
                                Loop
                            End Sub)
        T.IsBackground = True
        T.Start()
        Return Listener
    End Function

    Private Sub Answer(ByVal Context As HttpListenerContext, ByVal RatesFile As String)
        Dim Status As Integer = 200
        Dim Body As JObject
        Dim Table = JsonConvert.DeserializeObject(Of JObject)(File.ReadAllText(RatesFile), New JsonSerializerSettings With {.FloatParseHandling = FloatParseHandling.Decimal})
        Dim Rates = CType(Table("rates"), JObject)
        Dim Base As String = UCase(If(Context.Request.QueryString("base"), CStr(Table("base"))))
        Dim Symbols As String = UCase(If(Context.Request.QueryString("symbols"), ""))
        Dim Wanted As List(Of String) = If(Symbols = "", Rates.Properties().Select(Function(P) P.Name).ToList(), Symbols.Split(","c).ToList())
        If Not Context.Request.Url.AbsolutePath.TrimEnd("/"c).EndsWith("/latest") Then
            Status = 404 : Body = New JObject From {{"error", "Not found"}}
        ElseIf Rates(Base) Is Nothing Then
            Status = 400 : Body = New JObject From {{"error", "Base '" & Base & "' is not supported."}}
        ElseIf Wanted.Any(Function(S) Rates(S) Is Nothing) Then
            Status = 400 : Body = New JObject From {{"error", "Symbols '" & Symbols & "' are invalid."}}
        Else
            Dim Quoted As New JObject
            For Each S In Wanted
                Quoted(S) = CDec(Rates(S)) / CDec(Rates(Base))
            Next
            Body = New JObject From {{"base", Base}, {"date", Table("date")}, {"rates", Quoted}}
        End If
        Dim Bytes = Text.Encoding.UTF8.GetBytes(Body.ToString(Formatting.None))
        Context.Response.StatusCode = Status
        Context.Response.ContentType = "application/json"
        Context.Response.ContentLength64 = Bytes.Length
        Context.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        Context.Response.Close()
    End Sub
End Module
