''' <summary>
''' Totals, per item and supplier, the quantity and cost of the period's billed item lines and the
''' quantity and value of open item orders, then lists the ticked items with cost and order-value
''' totals. AddItemPurchase folds bill lines from the Purch arrays and order lines from the Smpl
''' arrays into a SortedDictionary. Its key carries the item code, supplier name and both numbers,
''' and ItemOfKey and the last six characters recover the item and supplier.
''' </summary>
Module ReportPRCHITM
    '================================================
    '  Purchases by Item: billed and on order, per item and supplier
    '================================================

    Public Sub ITMPURCHReportModule(ByRef RptNo As String)
        If Not AskReportDates() Then Exit Sub
        Okay = True
        If Not ReadReportSuppliers() Then Exit Sub
        InventoryOnly = False
        ActiveOnly = False
        If Not FullItemsHaveBeenRead Then ReadItemsByID(MaxItemSub, TotItemSub)
        ' ReadSimplePurchaseItemOrders keeps the order lines whose item account is found.
        ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
        If Okay Then INDP_API_PurchaseItem()
        TotSimpleSub = 0
        MaxSimpleSub = 0
        If Okay Then ReadSimplePurchaseItemOrders()
        If Not Okay Or EscapeKeyPressed Then
            MainWrapup()
            Exit Sub
        End If

        ' Per item and supplier, keyed by item number and supplier name: quantity and cost billed,
        ' quantity and value still on order.
        Dim Totals As New SortedDictionary(Of String, Decimal())(StringComparer.Ordinal)
        For PurchSub As Integer = 1 To TotPurchSub
            ' Bill lines without an item (index 0 or less) are skipped, and billed figures go in
            ' slots 0 and 1.
            If PurchItemSub(PurchSub) > 0 Then AddItemPurchase(Totals, PurchItemSub(PurchSub), PurchCardSub(PurchSub), PurchQty(PurchSub), PurchAmt(PurchSub), 0, 0)
        Next
        For OrderSub As Integer = 1 To TotSimpleSub
            ' Only orders with status "Open" count as on order, and their figures go in slots 2
            ' and 3.
            If SmplStatus(OrderSub) = "Open" Then AddItemPurchase(Totals, SmplItemSub(OrderSub), SmplCardSub(OrderSub), 0, 0, SmplQty(OrderSub), SmplAmount(OrderSub))
        Next
        If Totals.Count = 0 Then
            iMsgR = MsgBox("No Item Purchases were found in the date range.", MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If

        ' Several suppliers of one item give several keys, so ItemListed lets each item into the
        ' tick list only once, in key order.
        Dim ItemListed(TotItemSub) As Boolean
        FilterTickBoxes.LstGroup.Items.Clear()
        For Each Entry In Totals
            ItemSub = ItemOfKey(Entry.Key)
            If Not ItemListed(ItemSub) Then FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
            ItemListed(ItemSub) = True
        Next
        If Not AskTickedEntries("Items", "PRCHITM", TotItemSub) Then Exit Sub

        If Not StartReportSheet("Purchases by Item", "G") Then Exit Sub
        PutReportRow("H", "Item Number", "Item Name", "Supplier", "Quantity", "Cost", "On Order", "Order Value")
        Dim TotCost, TotOrdered As Decimal
        For Each Entry In Totals
            ItemSub = ItemOfKey(Entry.Key)
            If Not AryTBItemSelected(ItemSub) Then Continue For
            If DemoLimitReached() Then Exit For
            ' The supplier number is the last six characters of the key.
            CardSub = Val(Right(Entry.Key, 6))
            PutReportRow("", ItemCode(ItemSub), ItemName(ItemSub), ArySupplName(CardSub), Entry.Value(0), Entry.Value(1), Entry.Value(2), Entry.Value(3))
            TotCost += Entry.Value(1)
            TotOrdered += Entry.Value(3)
        Next
        If Not PrtCancelled Then PutReportRow("T", "", "", "Total", "", TotCost, "", TotOrdered)
        MainWrapup()
    End Sub

    Private Sub AddItemPurchase(ByVal Totals As SortedDictionary(Of String, Decimal()), ByVal ItemNo As Integer, ByVal SupplNo As Integer,
                                ByVal Qty As Decimal, ByVal Cost As Decimal, ByVal OrderQty As Decimal, ByVal OrderValue As Decimal)
        ' The key is the item code padded to 30, the supplier name padded to 50, then the item and
        ' supplier numbers in six digits each; for example, item 12 from supplier 5 ends
        ' "000012000005". In ordinal order, rows sort by code, then supplier name, and the numbers
        ' split equal names.
        Dim sKey As String = Left(ItemCode(ItemNo) & Space(30), 30) & Left(ArySupplName(SupplNo) & Space(50), 50) & Format(ItemNo, "000000") & Format(SupplNo, "000000")
        If Not Totals.ContainsKey(sKey) Then Totals.Add(sKey, New Decimal(3) {})
        Totals(sKey)(0) += Qty
        Totals(sKey)(1) += Cost
        Totals(sKey)(2) += OrderQty
        Totals(sKey)(3) += OrderValue
    End Sub

    Private Function ItemOfKey(ByVal sKey As String) As Integer
        ' The item number sits at positions 81 to 86, after the 30 code and 50 name characters.
        Return Val(Mid(sKey, 81, 6))
    End Function

End Module
