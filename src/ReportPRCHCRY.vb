''' <summary>
''' Purchases by Currency turns each supplier bill read by ReadSimpleSupplierPurchases into a
''' CurrencyEntry and leaves the currency and supplier choice, grouping and totals to
''' CurrencyReport, with supplier names from ArySupplName.
''' </summary>
Module ReportPRCHCRY
    '================================================
    '  Purchases by Currency
    '================================================

    Public Sub PurchCryReport(ByRef RptNo As String)
        If Not AskReportDates() Then Exit Sub
        Okay = True
        If Not ReadReportSuppliers() Then Exit Sub
        ReadSimpleSupplierPurchases()
        ' Okay is reset before the reads, and a false Okay or a pressed Escape afterwards ends the
        ' report.
        If Not Okay Or EscapeKeyPressed Then
            MainWrapup()
            Exit Sub
        End If
        Dim Entries As New List(Of CurrencyEntry)
        For PurchSub As Integer = 1 To TotArySub
            Entries.Add(New CurrencyEntry With {.CardSub = SmplPurchCardSub(PurchSub), .sDate = SmplPurchDate(PurchSub), .sRef = SmplPurchRef(PurchSub),
                        .sCode = SmplPurchCurrCode(PurchSub), .ForeignAmt = SmplPurchForeignAmount(PurchSub), .LocalAmt = SmplPurchLocalAmount(PurchSub)})
        Next
        CurrencyReport("Purchases by Currency", "Supplier", "PURCHCRY", "Bill", ArySupplName, Entries)
    End Sub

End Module
