''' <summary>
''' Lists the period's bills either line by line with bill and grand totals, or one line per bill.
''' The four purchase readers fill the shared Purch arrays with bill lines, and a sort key of bill
''' number and line index orders them. The walk over the sorted keys starts a bill whenever the bill
''' number changes. BillAmount gathers the current bill, and PutBillTotal closes it either as a
''' total row under its lines or as the bill's single summary row.
''' </summary>
Module ReportPRCHDS
    '================================================
    '  Purchases Details (PRCHDTL: each bill with its lines) and Summary (PRCHSUM: one line per bill)
    '================================================

    Public Sub PRCHDS_ReportModule(ByRef RptNo As String)
        ' Any report key other than "PRCHDTL" gives the summary.
        Dim Details As Boolean = (RptNo = "PRCHDTL")
        If Not AskReportDates() Then Exit Sub
        Okay = True
        If Not ReadReportSuppliers() Then Exit Sub
        InventoryOnly = False
        ActiveOnly = False
        ' every bill layout, as ReportINVS.Get_API_Purchases reads them
        INDP_API_PurchaseItem()
        INDP_API_PurchaseService()
        INDP_API_PurchaseProfessional()
        INDP_API_PurchaseMiscellaneous()
        If Not Okay Or EscapeKeyPressed Then
            MainWrapup()
            Exit Sub
        End If
        If TotPurchSub = 0 Then
            iMsgR = MsgBox("No Purchases were found in the date range.", MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        ' by bill number; the lines of a bill keep their order
        ReDim SortArray(TotPurchSub)
        For PurchSub As Integer = 1 To TotPurchSub
            SortArray(PurchSub) = Left(PurchRef(PurchSub) & Space(20), 20) & Format(PurchSub, "000000")
        Next
        TotSortSub = TotPurchSub
        QSort(SortArray, 1, TotSortSub, "A")

        If Details Then
            If Not StartReportSheet("Purchases Details", "H") Then Exit Sub
            PutReportRow("H", "Date", "Bill No", "Supplier", "Item", "Description", "Quantity", "Unit Price", "Amount")
        Else
            If Not StartReportSheet("Purchases Summary", "D") Then Exit Sub
            PutReportRow("H", "Date", "Bill No", "Supplier", "Amount")
        End If
        Dim BillAmount, GrandAmount As Decimal
        Dim LastSub As Integer = 0
        For SortSub As Integer = 1 To TotSortSub
            If DemoLimitReached() Then Exit For
            Dim PurchSub As Integer = Val(Right(SortArray(SortSub), 6))
            ' LastSub 0 means no bill has started; a new bill number closes the previous bill
            ' before the next one is headed.
            If LastSub = 0 OrElse PurchRef(PurchSub) <> PurchRef(LastSub) Then
                If LastSub > 0 Then PutBillTotal(Details, LastSub, BillAmount)
                If Details Then PutReportRow("T", PurchDate(PurchSub), PurchRef(PurchSub), ArySupplName(PurchCardSub(PurchSub)))
                BillAmount = 0
            End If
            ' account lines (no item) have no quantity or price
            If Details And PurchItemSub(PurchSub) > 0 Then
                PutReportRow("", "", "", "", PurchItemCode(PurchSub), PurchDescr(PurchSub), PurchQty(PurchSub), PurchPrice(PurchSub), PurchAmt(PurchSub))
            ElseIf Details Then
                PutReportRow("", "", "", "", "", PurchDescr(PurchSub), "", "", PurchAmt(PurchSub))
            End If
            BillAmount += PurchAmt(PurchSub)
            GrandAmount += PurchAmt(PurchSub)
            LastSub = PurchSub
        Next
        ' The loop closes a bill only when the next one begins, so the last bill is closed here,
        ' before the grand total.
        If Not PrtCancelled Then
            PutBillTotal(Details, LastSub, BillAmount)
            If Details Then
                PutReportRow("T", "", "", "", "", "Total", "", "", GrandAmount)
            Else
                PutReportRow("T", "", "", "Total", GrandAmount)
            End If
        End If
        MainWrapup()
    End Sub

    ''' <summary>
    ''' Ends a bill: its total under its lines, or its one summary line.
    ''' </summary>
    Private Sub PutBillTotal(ByVal Details As Boolean, ByVal PurchSub As Integer, ByVal BillAmount As Decimal)
        ' In the summary, the bill's date, number and supplier come from PurchSub, the bill's last
        ' line.
        If Details Then
            PutReportRow("", "", "", "", "", "Bill Total", "", "", BillAmount)
        Else
            PutReportRow("", PurchDate(PurchSub), PurchRef(PurchSub), ArySupplName(PurchCardSub(PurchSub)), BillAmount)
        End If
    End Sub

End Module
