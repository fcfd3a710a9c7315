' Finds the exchange rate between the user's local currency (NZD or AUD) and the code in
' sCrtForeignCode, and leaves it in XExchRate; inputs and results all pass through module-level
' variables. GetCurrencyRate uses the CurrencyToForeign and CurrencytoLocal flags to decide which
' currency is the base and which is requested. It then calls GetTodaysExchangeRate, which queries
' a web service and reads the rate from the JSON "rates" object. A pair where the code is the
' user's own currency skips the request and gives a rate of 1.
Imports System.IO
Imports System.Net

Partial Module CommonRoutines


    ''' <summary>
    ''' XDec is the number of decimal places for the foreign-direction rate; it is ByVal, so the
    ''' value written back into it does not reach the caller.
    ''' </summary>
    Public Sub GetCurrencyRate(ByVal XDec As Integer)
        '   convert foreign currency to local
        CurrencyIsLocal = False
        Dim ZDec, xRate As Decimal
        Dim ZDecSt As Short
        ' Foreign direction: the local currency is the base and the foreign code is requested,
        ' e.g. an NZ user with "usd" gives base NZD and requested USD.
        If CurrencyToForeign <> 0 Then
            sCrtForeignCode = UCase(sCrtForeignCode)
            ' Only NZ and AU/AUS set BaseCurrency, so for any other country BaseCurrency keeps
            ' whatever value it already held.
            If UserCountry = "NZ" Then
                If sCrtForeignCode = "NZD" Then
                    CurrencyIsLocal = True
                    XExchRate = 1
                End If
                BaseCurrency = ECurrency.NZD
            End If
            If UserCountry = "AUS" Or UserCountry = "AU" Then
                If sCrtForeignCode = "AUD" Then
                    CurrencyIsLocal = True
                    XExchRate = 1
                End If
                BaseCurrency = ECurrency.AUD
            End If
            '   now deal with everybody else
            If sCrtForeignCode = "AUD" Then RequestedCurrency = ECurrency.AUD
            ' A code not in this list leaves RequestedCurrency at its previous value.
            If sCrtForeignCode = "CAD" Then RequestedCurrency = ECurrency.CAD
            If sCrtForeignCode = "CHF" Then RequestedCurrency = ECurrency.CHF
            If sCrtForeignCode = "CNY" Then RequestedCurrency = ECurrency.CNY
            If sCrtForeignCode = "EUR" Then RequestedCurrency = ECurrency.EUR
            If sCrtForeignCode = "FJD" Then RequestedCurrency = ECurrency.FJD
            If sCrtForeignCode = "GBP" Then RequestedCurrency = ECurrency.GBP
            If sCrtForeignCode = "HKD" Then RequestedCurrency = ECurrency.HKD
            If sCrtForeignCode = "JPY" Then RequestedCurrency = ECurrency.JPY
            If sCrtForeignCode = "NZD" Then RequestedCurrency = ECurrency.NZD
            If sCrtForeignCode = "SGD" Then RequestedCurrency = ECurrency.SGD
            If sCrtForeignCode = "USD" Then RequestedCurrency = ECurrency.USD
            If sCrtForeignCode = "VND" Then RequestedCurrency = ECurrency.VND
            If sCrtForeignCode = "WST" Then RequestedCurrency = ECurrency.WST
            ' CurrencyIsLocal is True only when the code matches the user's own country's
            ' currency.
            If Not CurrencyIsLocal Then
                XExchRate = GetTodaysExchangeRate(RequestedCurrency, BaseCurrency)
                ZDec = XExchRate
                ' Roundup is given Decimal and Short working copies, and the results are copied
                ' back afterwards.
                ZDecSt = XDec
                Roundup(ZDec, ZDecSt)
                XDec = ZDecSt
                XExchRate = ZDec
            Else
                XExchRate = 1
            End If
        End If
        ' Local direction swaps the roles, so the foreign code is the base; if both flags are
        ' nonzero, this block runs second and its rate replaces the first one.
        If CurrencytoLocal <> 0 Then
            sCrtForeignCode = UCase(sCrtForeignCode)
            If UserCountry = "NZ" Then
                If sCrtForeignCode = "NZD" Then
                    CurrencyIsLocal = True
                    XExchRate = 1
                End If
                RequestedCurrency = ECurrency.NZD
            End If
            If UserCountry = "AUS" Or UserCountry = "AU" Then
                If sCrtForeignCode = "AUD" Then
                    CurrencyIsLocal = True
                    XExchRate = 1
                End If
                RequestedCurrency = ECurrency.AUD
            End If
            If sCrtForeignCode = "AUD" Then BaseCurrency = ECurrency.AUD
            If sCrtForeignCode = "CAD" Then BaseCurrency = ECurrency.CAD
            If sCrtForeignCode = "CHF" Then BaseCurrency = ECurrency.CHF
            If sCrtForeignCode = "CNY" Then BaseCurrency = ECurrency.CNY
            If sCrtForeignCode = "EUR" Then BaseCurrency = ECurrency.EUR
            If sCrtForeignCode = "FJD" Then BaseCurrency = ECurrency.FJD
            If sCrtForeignCode = "GBP" Then BaseCurrency = ECurrency.GBP
            If sCrtForeignCode = "HKD" Then BaseCurrency = ECurrency.HKD
            If sCrtForeignCode = "JPY" Then BaseCurrency = ECurrency.JPY
            If sCrtForeignCode = "NZD" Then BaseCurrency = ECurrency.NZD
            If sCrtForeignCode = "SGD" Then BaseCurrency = ECurrency.SGD
            If sCrtForeignCode = "USD" Then BaseCurrency = ECurrency.USD
            If sCrtForeignCode = "VND" Then BaseCurrency = ECurrency.VND
            If sCrtForeignCode = "WST" Then BaseCurrency = ECurrency.WST
            If Not CurrencyIsLocal Then
                XExchRate = GetTodaysExchangeRate(RequestedCurrency, BaseCurrency)
                xRate = XExchRate
                ZDecSt = 2              '   always round to 2 decimals
                Roundup(xRate, ZDecSt)
                XExchRate = xRate
            Else
                XExchRate = 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the Decimal default of 0 when both currencies match or when the response cannot be
    ''' read, because those paths end without a Return.
    ''' </summary>
    Private Function GetTodaysExchangeRate(ByVal RequestedCurrency As ECurrency, _
                                           ByVal BaseCurrency As ECurrency) As Decimal
        If BaseCurrency = RequestedCurrency Then
            sTxt = "The base currency and to currency cannot be the same."
            N = MsgBox(sTxt, vbOK, "Same Currency")
            Exit Function
        End If
        ' The query sends the enum member names, and the lookup below must use the same name to
        ' find the rate. The settings key ExchangeRateAddress, when set, replaces the service's
        ' address.
        Dim endpointUri As String = If(ExchangeRateAddress <> "", ExchangeRateAddress, "https://api.exchangeratesapi.io/latest") & "?base=" & _
            BaseCurrency.ToString & "&symbols=" & RequestedCurrency.ToString
        ' For base NZD and requested USD, the query string is "?base=NZD&symbols=USD".
        Dim request As WebRequest = WebRequest.Create(endpointUri)
        ' The request and response are outside the Try, so a network failure is thrown to the
        ' caller rather than shown in the message below.
        Using reader As New StreamReader(request.GetResponse.GetResponseStream)
            Try
                Dim ratesObject As Newtonsoft.Json.Linq.JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(reader.ReadToEnd)
                Dim rates As Newtonsoft.Json.Linq.JObject = ratesObject.GetValue("rates")
                ' The JToken is converted to Decimal on return, e.g. {"rates":{"USD":0.61}} yields
                ' 0.61.
                Return rates.GetValue(RequestedCurrency.ToString)
            Catch ex As Exception
                ' After the message, control falls out of the function, so the caller receives 0.
                sTxt = "There is a problem obtaining todays exchange rate for " & RequestedCurrency
                N = MsgBox(sTxt, vbOK, "Same Currency")
            End Try
        End Using
    End Function
End Module
