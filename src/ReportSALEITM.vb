''' <summary>
''' Sums the period's item sale lines by item number into quantity, sales and cost, and offers the
''' items with any quantity or sales, in item-code order, for ticking. It then writes one row per
''' ticked item with margin and margin percent, followed by a total row. The sums are arrays indexed
''' by item number, and SortArray carries the item code for ordering with the item number in its
''' last six characters.
''' </summary>
Module ReportSALEITM
    '================================================
    '  Sales by Item
    '================================================

    Public Sub ITMSALEReportModule(ByRef RptNo As String)
        If Not AskReportDates() Then Exit Sub
        Okay = True
        If Not CustomersHaveBeenReadByID Then
            ReadCustomersByID(MaxCustSub, TotCustSub, List1ID, List2ID, List3ID)
            If EscapeKeyPressed Or Not ExitOkay Then
                MainWrapup()
                Exit Sub
            End If
        End If
        InventoryOnly = False
        ActiveOnly = False
        If Not FullItemsHaveBeenRead Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If Not Okay Or EscapeKeyPressed Or Not ExitOkay Then
                MainWrapup()
                Exit Sub
            End If
        End If
        ' ReadSimpleItemSales adds one Smpl row per item line of the invoices in the period.
        TotSimpleSub = 0
        MaxSimpleSub = 0
        ReadSimpleItemSales()
        If TotSimpleSub = 0 Then
            iMsgR = MsgBox("No Item Sales were found in the date range.", MsgBoxStyle.OkOnly, "No Sales found")
            MainWrapup()
            Exit Sub
        End If

        ' The sums are indexed 0 to TotItemSub by item number; lines whose item index is 0 add
        ' into slot 0, which the loops from 1 never list.
        Dim Qty(TotItemSub) As Double, Sales(TotItemSub), Cost(TotItemSub) As Decimal
        For SaleSub As Integer = 1 To TotSimpleSub
            Qty(SmplItemSub(SaleSub)) += SmplQty(SaleSub)
            Sales(SmplItemSub(SaleSub)) += SmplAmount(SaleSub)
            Cost(SmplItemSub(SaleSub)) += SmplCos(SaleSub)
        Next
        ' the items sold, by item number, all ticked
        TotSortSub = 0
        ReDim SortArray(TotItemSub)
        For SoldSub As Integer = 1 To TotItemSub
            ' Items with neither quantity nor sales are left out, even when they carry a cost.
            If Qty(SoldSub) = 0 And Sales(SoldSub) = 0 Then Continue For
            TotSortSub += 1
            ' The key is the code padded or cut to 30, then the item number in six digits; for
            ' example, item 8 gives its code, blanks and "000008". The number breaks ties and is
            ' read back with Right.
            SortArray(TotSortSub) = Left(ItemCode(SoldSub) & Space(30), 30) & Format(SoldSub, "000000")
        Next
        QSort(SortArray, 1, TotSortSub, "A")
        FilterTickBoxes.LstGroup.Items.Clear()
        For SortSub As Integer = 1 To TotSortSub
            ItemSub = Val(Right(SortArray(SortSub), 6))
            FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
        Next
        If Not AskTickedEntries("Items", "SALEITM", TotItemSub) Then Exit Sub

        If Not StartReportSheet("Sales by Item", "G") Then Exit Sub
        PutReportRow("H", "Item Number", "Item Name", "Quantity", "Sales", "Cost", "Margin", "Margin %")
        Dim TotQty As Double, TotSales, TotCost As Decimal
        For SortSub As Integer = 1 To TotSortSub
            ItemSub = Val(Right(SortArray(SortSub), 6))
            If Not AryTBItemSelected(ItemSub) Then Continue For
            If DemoLimitReached() Then Exit For
            PutReportRow("", ItemCode(ItemSub), ItemName(ItemSub), Qty(ItemSub), Sales(ItemSub), Cost(ItemSub), Sales(ItemSub) - Cost(ItemSub), MarginPercent(Sales(ItemSub), Cost(ItemSub)))
            TotQty += Qty(ItemSub)
            TotSales += Sales(ItemSub)
            TotCost += Cost(ItemSub)
        Next
        If Not PrtCancelled Then PutReportRow("T", "", "Total", TotQty, TotSales, TotCost, TotSales - TotCost, MarginPercent(TotSales, TotCost))
        MainWrapup()
    End Sub

    ''' <summary>
    ''' The margin as a percentage of sales, to one decimal; blank without sales.
    ''' </summary>
    Private Function MarginPercent(ByVal Sales As Decimal, ByVal Cost As Decimal) As Object
        ' For example, sales 200 and cost 150 give 25.0; the empty string leaves the cell blank
        ' where zero sales would otherwise be a divisor.
        If Sales = 0 Then Return ""
        Return Math.Round(CDbl((Sales - Cost) / Sales * 100), 1)
    End Function

End Module
