''' <summary>
''' Sales by Currency turns each customer sale read into a CurrencyEntry and passes the entries,
''' with MainCrdName for card names, to CurrencyReport. CurrencyReport notes the currency codes
''' present, asks which currency to show, filters and sorts by code and number, then asks which
''' cards to include. It writes each currency group with its foreign and local totals and ends with
''' a local grand total.
''' </summary>
Module ReportSALECRY
    '================================================
    '  Sales by Currency (SALECRY); its body also serves Purchases by Currency (PRCHCRY)
    '================================================

    ''' <summary>
    ''' One invoice or bill of a currency report, its amounts net of tax and freight.
    ''' </summary>
    Friend Structure CurrencyEntry
        Dim CardSub As Integer
        Dim sDate, sRef, sCode As String
        Dim ForeignAmt, LocalAmt As Decimal
    End Structure

    Public Sub SalesByCurrencyReport(ByRef RptNo As String)
        If Not AskReportDates() Then Exit Sub
        Okay = True
        ReadMainCards(TotMainCrdSub)
        ' ReadSimpleCustomerSales grows its arrays by this many at a time.
        If TotalArrayLimit = 0 Then TotalArrayLimit = 500
        If Okay Then ReadSimpleCustomerSales()
        If Not Okay Or EscapeKeyPressed Then
            MainWrapup()
            Exit Sub
        End If
        Dim Entries As New List(Of CurrencyEntry)
        For SaleSub As Integer = 1 To TotArySub
            Entries.Add(New CurrencyEntry With {.CardSub = SaleCardSub(SaleSub), .sDate = SaleDate(SaleSub), .sRef = SaleRef(SaleSub),
                        .sCode = SaleCurrCode(SaleSub), .ForeignAmt = SaleForeignAmount(SaleSub), .LocalAmt = SaleLocalAmount(SaleSub)})
        Next
        CurrencyReport("Sales by Currency", "Customer", "SALECRY", "Invoice", MainCrdName, Entries)
    End Sub

    ''' <summary>
    ''' Asks the currency (all, local or one found) and the cards, then lists the entries grouped by
    ''' currency, with foreign and local totals per currency and a local grand total.
    ''' </summary>
    Friend Sub CurrencyReport(ByVal sTitle As String, ByVal sCard As String, ByVal sKey As String, ByVal sEntry As String,
                              ByVal CardName() As String, ByVal Entries As List(Of CurrencyEntry))
        If Entries.Count = 0 Then
            iMsgR = MsgBox("No " & sEntry & "s were found in the date range.", MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        If TotCurrencySub = 0 Then ReadCurrencies()
        ' CurrencyCodeFound is cleared to 31 slots, then each entry's code goes through the shared
        ' ForeignCode to UpdatePurchaseCurrencyCodeArray before FilterCurrency is shown.
        ReDim CurrencyCodeFound(30)
        For Each Entry In Entries
            ForeignCode = Entry.sCode
            UpdatePurchaseCurrencyCodeArray()
        Next
        SingleCurrency = 0
        FilterCurrency.ShowDialog()
        If Not ExitOkay Then
            MainWrapup()
            Exit Sub
        End If
        ' An entry without a foreign currency carries the local code (as the readers set it).
        Dim sWanted As String = SelectedCurrCode
        ' An empty choice means the local currency, taken as AUD or NZD from UserCountry.
        If sWanted = "" Then sWanted = If(UserCountry = "AU", "AUD", "NZD")
        ' "ALL" keeps every entry; otherwise only entries with the wanted code stay.
        Entries = Entries.FindAll(Function(E) SelectedCurrCode = "ALL" Or E.sCode = sWanted)
        ' Ordinal order on code then number puts each currency's entries together; for example,
        ' "AUD" with "INV7" comes before "USD" with "INV1".
        Entries.Sort(Function(A, B) String.CompareOrdinal(A.sCode & A.sRef, B.sCode & B.sRef))

        ' CardListed covers every card index of CardName, so each card is offered once, and
        ' UBound(CardName) is also passed as the card count for the ticks.
        Dim CardListed(UBound(CardName)) As Boolean
        FilterTickBoxes.LstGroup.Items.Clear()
        For Each Entry In Entries
            If Not CardListed(Entry.CardSub) Then FilterTickBoxes.LstGroup.Items.Add(New CLstItem(CardName(Entry.CardSub), Entry.CardSub))
            CardListed(Entry.CardSub) = True
        Next
        If Not AskTickedEntries(sCard & "s", sKey, UBound(CardName)) Then Exit Sub

        If Not StartReportSheet(sTitle, "E") Then Exit Sub
        PutReportRow("H", "Date", sEntry & " No", sCard, "Foreign Amount", "Local Amount")
        Dim sLastCode As String = ""
        Dim CodeForeign, CodeLocal, GrandLocal, CurrRate As Decimal
        Dim sCurrCode As String = "", sCurrName As String = "", sCurrSymbol As String = ""
        For Each Entry In Entries
            If Not AryTBItemSelected(Entry.CardSub) Then Continue For
            If DemoLimitReached() Then Exit For
            ' A new code closes the previous currency's totals (an empty sLastCode means none
            ' yet), heads the next currency and zeroes its sums.
            If Entry.sCode <> sLastCode Then
                If sLastCode <> "" Then PutReportRow("T", "", "", "Total " & sLastCode, CodeForeign, CodeLocal)
                ' GetCurrencyValues is given the code through sCrtForeignCode, so that is set
                ' first; only the returned name is shown.
                sCrtForeignCode = Entry.sCode
                GetCurrencyValues(sCurrCode, sCurrName, sCurrSymbol, CurrRate)
                PutReportRow("T", Entry.sCode & " - " & sCurrName)
                sLastCode = Entry.sCode
                CodeForeign = 0
                CodeLocal = 0
            End If
            PutReportRow("", Entry.sDate, Entry.sRef, CardName(Entry.CardSub), Entry.ForeignAmt, Entry.LocalAmt)
            CodeForeign += Entry.ForeignAmt
            CodeLocal += Entry.LocalAmt
            GrandLocal += Entry.LocalAmt
        Next
        ' The last currency is closed after the loop. The grand total is local only, since foreign
        ' amounts in different currencies are not added.
        If Not PrtCancelled Then
            PutReportRow("T", "", "", "Total " & sLastCode, CodeForeign, CodeLocal)
            PutReportRow("T", "", "", "Total in Local Currency", "", GrandLocal)
        End If
        MainWrapup()
    End Sub

End Module
