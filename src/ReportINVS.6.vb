' Fetches every sale item order dated within the requested range and adds the shipped quantities
' of its lines into shared per-item tables: monthly quantity and tax-exclusive value buckets, plus
' rows in the Tran* arrays. All pages are loaded into a local Collection first. Orders are then
' walked line by line. Orders converted to invoices, orders outside a selected category, and lines
' whose item UID is not found in INVItemUID are skipped. The code depends on module state prepared
' elsewhere, such as the API dates, ThisMM, the category tables and the item arrays searched by
' BinarySearch.
Partial Module ReportINVS

    Public Sub INVAVL_SaleItemOrders()


        ' Get Server Item Sale Orders for the requested date


        RecCount = 0

        ReadingDBase.Msg.Text = "Requesting Sale Order details ..."
        ReadingDBase.Show()

        '+++++++++++++++++++++++++++++++++++++++++++

        Dim myEntityService As New MYOB.AccountRight.SDK.Services.Sale.ItemOrderService(APIConfig, Nothing, APITokens)
        Dim myCollection As Collection = New Collection
        Dim myPagedCollection As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder)
        Dim myEntity As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder

        Try
            ' The upper bound is exclusive against the day after the end date, so orders on the
            ' end date itself are still included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"

            myPagedCollection = myEntityService.GetRange(APIDataFile, sX, APICredentials)

            For Each myEntity In myPagedCollection.Items
                myCollection.Add(myEntity)
            Next

            ' Each further page is requested with the query from NextPageLink until none remains.
            ' Everything is gathered before processing, so the progress bar maximum can be the
            ' full count.
            While Not myPagedCollection.NextPageLink Is Nothing
                myPagedCollection = myEntityService.GetRange(APIDataFile, myPagedCollection.NextPageLink.Query, APICredentials)
                For Each myEntity In myPagedCollection.Items
                    myCollection.Add(myEntity)
                Next
            End While

        Catch ex As Exception

            ' Any failure while fetching, including one on a later page, is reported as no orders
            ' found. It sets Okay to False and discards the pages already read.
            sX = "No Item Sales Orders found"
            iMsgR = CShort(MsgBox(sX))
            ReadingDBase.Close()
            Okay = False
            Exit Sub

        End Try

        For Each myEntity In myCollection

            ' Progress setup happens on the first order only. With an empty collection the loop
            ' never runs, so the closing ReadingDBase.Close below does the cleanup.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Maximum = myCollection.Count
                Progress.Text = "Reading Item Sale Orders ..."
                Progress.Show()
                ProgressShowing = True
                ' DoEvents frequency: for example, a Count of 250 and an EventItems of 50 give an
                ' interval of 5, so the UI is pumped every fifth order. The interval is never
                ' allowed below 1, which keeps the Mod test from dividing by zero.
                EventInterval = Int(myPagedCollection.Count / EventItems)
                If EventInterval < 1 Then
                    EventInterval = 1
                End If
            End If

            sX = myEntity.Number
            sCrtStatus = myEntity.Status.ToString
            ' Skipped orders still jump to NextSO, so they are counted for progress.
            If sCrtStatus = "ConvertedToInvoice" Then GoTo NextSO

            XSourceUID = myEntity.UID.ToString

            sTrnSrce = "SJ"
            sTrnRef = myEntity.Number

            sTrnDate = Left(myEntity.Date, 10)

            Try
                sPrmDate = Left(myEntity.PromisedDate, 10)
            Catch ex As Exception
                sPrmDate = sTrnDate
            End Try

            sX = sPrmDate
            FlipDateNZ(sX)
            sPrmDateFlipped = sX

            sXDate = sTrnDate
            sDateFlipped = sXDate
            ' The month bucket below reads characters 3 to 4 of this flipped date.
            FlipDateNZ(sDateFlipped)

            CatgySub = 0
            ' The order's category DisplayID is matched linearly against CatgyCode. A missing
            ' category leaves CatgySub at 0, so that order is skipped whenever a category is
            ' selected.
            If SelectedCatgySub > 0 Then
                Try
                    sX = myEntity.Category.DisplayID
                    CatgySub = 0
                    For I = 1 To TotCatgySub
                        If DataTransfer.CatgyCode(I) = sX Then
                            CatgySub = I
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                    CatgySub = 0
                End Try

                If CatgySub <> SelectedCatgySub Then GoTo NextSO

            End If

            For LineNbr = 0 To myEntity.Lines.Count - 1

                Try
                    ' A line with no item throws here and is skipped.
                    XItemUID = myEntity.Lines(LineNbr).Item.UID.ToString
                Catch ex As Exception
                    GoTo NextLine
                End Try

                ItemSub = BinarySearch(INVItemUID, XItemUID, INVSTotItemSub)

                If ItemSub < 1 Then GoTo NextLine

                sCrtItemCode = myEntity.Lines(LineNbr).Item.Number

                sX = AryItemCode(ItemSub)

                XQty = CDbl(myEntity.Lines(LineNbr).ShipQuantity)

                Try
                    sCrtTaxCode = myEntity.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0.0#
                End Try

                TrnTotal = myEntity.Lines(LineNbr).Total

                ' Example at 15% tax: an inclusive 115 gives an exclusive 115 / 115 * 100 = 100,
                ' and an exclusive 100 gives an inclusive 115. Both amounts are then rounded to 2
                ' places.
                If myEntity.IsTaxInclusive = True Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = CDec(CDbl(TrnInclAmt) / (100.0# + XTaxRate) * 100.0#)
                Else
                    TrnInclAmt = CDec(CDbl(TrnTotal) * (100.0# + XTaxRate) / 100.0#)
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                ' N counts months forward from ThisMM and wraps at 12. For example, ThisMM 11 and
                ' MM 2 give 2 - 11 + 1 = -8, plus 12, so N is 4.
                MM = CShort(Val(Mid(sDateFlipped, 3, 2)))
                If MM = ThisMM Then
                    N = 1
                Else
                    N = MM - ThisMM + 1
                    If N < 1 Then N = N + 12
                End If

                DataTransfer.ArySaleOrderQty(N, ItemSub) = CInt(DataTransfer.ArySaleOrderQty(N, ItemSub) + XQty)
                DataTransfer.ArySaleOrderVal(N, ItemSub) += TrnExclAmt


                ' This is a linear search for an existing Tran row for the item. When filtering,
                ' the row must also match the selected category.
                TrnSub = 0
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
                Next

                If TrnSub = 0 Then
                    TranTotSalesSub = TranTotSalesSub + 1
                    ' All eight parallel arrays grow together in blocks of 400, so one index stays
                    ' valid across them.
                    If TranTotSalesSub > TranMaxSalesSub Then
                        TranMaxSalesSub += 400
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
                    TranItemSub(TrnSub) = CShort(ItemSub)
                    TranCatgySub(TrnSub) = CShort(CatgySub)
                End If

                TranSalesOrderQty(TrnSub) = TranSalesOrderQty(TrnSub) + XQty

                If SelectedCatgySub > 0 And CatgySub = SelectedCatgySub Then
                    ' -1 flags the item as having appeared in the selected category.
                    AryCatgyFound(ItemSub) = -1
                End If

NextLine:
            Next LineNbr

NextSO:
            ' Progress value tracks orders handled, skipped ones included.
            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            If RecCount Mod EventInterval = 0 Then Application.DoEvents()

        Next

        ' The progress form is hidden and closed only if it was actually shown.
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ReadingDBase.Close()
    End Sub


End Module
