' Fetches the item purchase orders dated inside the report window from the AccountRight API, page
' by page, then adds each open order's lines into the purchase-order totals for the inventory
' availability report. All pages are gathered into XList before any totals change, so a failed
' request leaves the arrays untouched. Orders already converted to a bill, or outside the selected
' category, are skipped. Each remaining line whose item is found in INVItemUID adds its bill
' quantity and tax-exclusive value to a month bucket, and adds the quantity to a per-item row in
' the Tran arrays, which is created when first needed.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Company
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Services.List
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.List
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

Partial Module ReportINVS

    Public Sub INVAVL_PurchaseItemOrders()

        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Purchase Order details ..."
        ReadingDBase.Show()

        Dim PurchaseOrderService As New ItemPurchaseOrderService(APIConfig, Nothing, APITokens)

        Dim XList As New Collection
        Dim CusO As New ItemPurchaseOrder

        Dim PagedCollection As PagedCollection(Of ItemPurchaseOrder)

        Try
            ' The range is from-date inclusive to the day after the to-date exclusive, so every
            ' order on the final day is included.
            sX = "?$filter=" & "Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            RecCount = 0
            PagedCollection = PurchaseOrderService.GetRange(APIDataFile, sX, APICredentials)

            For Each CusO In PagedCollection.Items
                XList.Add(CusO)
            Next

            ' Each next-page query replaces the filter string and already carries the original
            ' conditions, so pages are followed until NextPageLink is Nothing.
            While PagedCollection.NextPageLink IsNot Nothing

                PagedCollection = PurchaseOrderService.GetRange(APIDataFile, PagedCollection.NextPageLink.Query, APICredentials)
                For Each CusO In PagedCollection.Items
                    XList.Add(CusO)
                Next
            End While
        Catch ex As Exception
            ' Any exception from the requests is reported as no entries, and Okay = False tells
            ' the caller the data was not loaded.
            sX = "No Purchase entries found"
            iMsgR = MsgBox(sX)
            Okay = False
            ReadingDBase.Close()
            Exit Sub
        End Try

        For Each CusO In XList
            ' Setup happens on the first order only, so an empty list never shows the progress
            ' form.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Maximum = XList.Count
                Progress.Text = "Reading Item Purchase Orders ..."
                Progress.Show()
                ProgressShowing = True
                ' The floor of 1 keeps the later Mod from dividing by zero.
                EventInterval = Int(PagedCollection.Count / EventItems)
                If EventInterval < 1 Then EventInterval = 1
            End If

            sCrtStatus = CusO.Status.ToString
            ' Converted orders jump to L7, so they still advance the progress count.
            If sCrtStatus = "ConvertedToBill" Then GoTo L7
            XSourceUID = CusO.UID.ToString
            sTrnSrce = "PJ"
            sCrtRef = CusO.Number
            sTrnDate = Left(CusO.Date, 10)
            sPchDate = Left(CusO.Date, 10)
            Try
                ' When PromisedDate has no value, reading .Value throws and the order date is used
                ' instead.
                sPrmDate = Left(CusO.PromisedDate.Value, 10)
            Catch Ex As Exception
                sPrmDate = sTrnDate
            End Try
            sX = sPrmDate
            FlipDateNZ(sX)
            sPrmDateFlipped = sX

            sXDate = sTrnDate
            sDateFlipped = sXDate
            FlipDateNZ(sDateFlipped)

            CatgySub = 0
            ' When a category filter is active, an order with no category or an unknown code gets
            ' CatgySub 0 and is skipped.
            If SelectedCatgySub > 0 Then
                Try
                    sX = CusO.Category.DisplayID
                    CatgySub = 0
                    For I = 1 To TotCatgySub
                        If CatgyCode(I) = sX Then
                            CatgySub = I
                            Exit For
                        End If
                    Next I
                Catch ex As Exception
                    CatgySub = 0
                End Try
                If CatgySub <> SelectedCatgySub Then GoTo L7
            End If

            For LineNbr = 0 To CusO.Lines.Count - 1

                Try
                    ' A line with no item throws here and is skipped.
                    XItemUID = CusO.Lines(LineNbr).Item.UID.ToString
                Catch ex As Exception
                    Continue For
                End Try
                ' BinarySearch expects INVItemUID sorted over 1..INVSTotItemSub; a result below 1
                ' means the item is not in the report.
                ItemSub = BinarySearch(INVItemUID, XItemUID, INVSTotItemSub)
                If ItemSub < 1 Then Continue For

                sCrtItemCode = CusO.Lines(LineNbr).Item.Number
                XQty = CusO.Lines(LineNbr).BillQuantity

                Try
                    sCrtTaxCode = CusO.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                TrnTotal = CusO.Lines(LineNbr).Total
                If CusO.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    ' For example, inclusive 115 at 15% gives 115 / 115 * 100 = 100 exclusive; an
                    ' exclusive 100 gives 115 inclusive on the other branch.
                    TrnExclAmt = (TrnInclAmt / (100 + XTaxRate)) * 100
                Else
                    TrnInclAmt = (TrnTotal * (100 + XTaxRate)) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                ' Characters 3-4 of the flipped date are read as the month, and bucket 1 is
                ' ThisMM; for example, ThisMM 11 and MM 2 give 2 - 11 + 1 = -8, which wraps to 4.
                MM = Val(Mid(sDateFlipped, 3, 2))
                If MM = ThisMM Then
                    N = 1
                Else
                    N = MM - ThisMM + 1
                    If N < 1 Then N = N + 12
                End If

                AryPurchOrderQty(N, ItemSub) = AryPurchOrderQty(N, ItemSub) + XQty
                AryPurchOrderVal(N, ItemSub) = AryPurchOrderVal(N, ItemSub) + TrnExclAmt

                TrnSub = 0

                ' A linear search reuses an existing row for the item, and also matches the
                ' category when a filter is active.
                For I = 1 To TranTotSalesSub
                    If SelectedCatgySub > 0 Then
                        If TranItemSub(I) = ItemSub And TranCatgySub(I) = SelectedCatgySub Then
                            TrnSub = I
                            Exit For
                        End If
                    Else
                        If TranItemSub(I) = ItemSub Then
                            TrnSub = I
                            Exit For
                        End If
                    End If
                Next I
                If TrnSub = 0 Then
                    TranTotSalesSub = TranTotSalesSub + 1
                    ' All eight parallel Tran arrays grow together by 400 so their indices stay
                    ' aligned.
                    If TranTotSalesSub > TranMaxSalesSub Then
                        TranMaxSalesSub = TranMaxSalesSub + 400
                        ReDim Preserve TranItemSub(TranMaxSalesSub)
                        ReDim Preserve TranCatgySub(TranMaxSalesSub)
                        ReDim Preserve TranSalesValue(TranMaxSalesSub)
                        ReDim Preserve TranCosCost(TranMaxSalesSub)
                        ReDim Preserve TranProfit(TranMaxSalesSub)
                        ReDim Preserve TranSalesQty(TranMaxSalesSub)
                        ReDim Preserve TranSalesOrderQty(TranMaxSalesSub)
                        ReDim Preserve TranPurchaseOrderQty(TranMaxSalesSub)
                    End If
                    TrnSub = TranTotSalesSub
                    TranItemSub(TrnSub) = ItemSub
                    TranCatgySub(TrnSub) = CatgySub
                End If
                TranPurchaseOrderQty(TrnSub) = TranPurchaseOrderQty(TrnSub) + XQty
                ' Marks the item as having activity in the selected category.
                If SelectedCatgySub > 0 And CatgySub = SelectedCatgySub Then
                    AryCatgyFound(ItemSub) = True
                End If

            Next LineNbr
L7:
            ' Skipped orders also arrive here, so the bar ends at XList.Count.
            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            If RecCount Mod EventInterval = 0 Then
                Application.DoEvents()
            End If
        Next CusO
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' Closed again here because, for an empty list, the loop never closed it.
        ReadingDBase.Close()

    End Sub

End Module
