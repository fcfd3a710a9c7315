' Loads every item sale invoice in a date range from the AccountRight API, then adds each invoice
' line's tax-exclusive value, quantity and cost into per-item totals. All pages are gathered into
' one Collection first, so the progress bar's maximum is known before any line is processed. Each
' line's item UID is looked up in INVItemUID through AllCommonStuff.BinarySearch; a hit feeds both
' the Ary* arrays (found again by item code) and the parallel Tran* arrays (keyed by item and
' category). State is shared through AllCommonStuff fields and module-level arrays. A failed fetch
' sets Okay to False and returns before any totals change.
Option Explicit On

Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Contact


Partial Module ReportINVS



    Private Sub INVAVL_ReadItemSales()
        Dim MyCollection As Collection

        AllCommonStuff.RecCount = 0
        AllCommonStuff.SalesByDate = True
        AllCommonStuff.SalesBySource = False
        ' Sets the invoice status and target table on the shared state; the matching date and
        ' source flags are set just above.
        AllCommonStuff.sInvoiceStatus = "I"
        AllCommonStuff.TargetTable = "INV"

        ReadingDBase.Msg.Text = "Requesting Item Sales Invoices ..."
        ReadingDBase.Show()

        ' The service is built from the shared config and tokens; every GetRange call below also
        ' passes APIDataFile and APICredentials.
        Dim InvService As New ItemInvoiceService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
        MyCollection = New Collection

        Dim dc0 As PagedCollection(Of Version2.Sale.ItemInvoice)
        Dim myres0 As New ItemInvoice

        Try
            ' SalesBySource was set to False just above, so the date filter is the branch taken
            ' here.
            If AllCommonStuff.SalesBySource = True Then
                AllCommonStuff.sX = "?$filter=UID eq guid'" + AllCommonStuff.sSaleUID + "'"
            Else
                ' The range is half-open: Date is at or after the from date and before the day
                ' after the to date, so the whole last day is included.
                AllCommonStuff.sX = "?$filter=Date ge datetime'" + AllCommonStuff.sAPIFromDate + "' and Date lt datetime'" + AllCommonStuff.sAPIToDatePlusOne + "'"
            End If
            dc0 = InvService.GetRange(APIDataFile, AllCommonStuff.sX, AllCommonStuff.APICredentials)
            For Each myres0 In dc0.Items
                MyCollection.Add(myres0)
            Next
            ' Follows NextPageLink until the service returns none, adding each page's invoices to
            ' the same Collection.
            Do Until dc0.NextPageLink Is Nothing
                dc0 = InvService.GetRange(APIDataFile, dc0.NextPageLink.Query, AllCommonStuff.APICredentials)
                For Each myres0 In dc0.Items
                    MyCollection.Add(myres0)
                Next
            Loop

        Catch ex As Exception
            Okay = False
            Exit Sub
        End Try

        ' RecCount now counts processed invoices and drives the progress bar value.
        AllCommonStuff.RecCount = 0

        For Each myres0 In MyCollection
            ' The bar is set up only on the first invoice. With an empty collection it is never
            ' shown, and the check at the end skips closing it.
            If AllCommonStuff.RecCount = 0 And AllCommonStuff.SalesByDate = True Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = MyCollection.Count
                Progress.Text = "Reading Item Sales Invoices ..."       ' heading of bar can comment
                Progress.Show()
                AllCommonStuff.ProgressShowing = True
            End If

            AllCommonStuff.CatgySub = 0
            ' When one category is selected, the invoice's Category DisplayID is matched against
            ' CatgyCode(1..TotCatgySub). A missing category, or no match, leaves CatgySub at 0,
            ' which never equals a positive selection. The whole invoice is then skipped but still
            ' counted for progress.
            If AllCommonStuff.SelectedCatgySub > 0 Then               ' Not all categories
                Try                                                 ' fails if Category code is "" is en.Category is Nothing
                    AllCommonStuff.sX = myres0.Category.DisplayID
                    AllCommonStuff.CatgySub = 0
                    For AllCommonStuff.I = 1 To AllCommonStuff.TotCatgySub
                        If DataTransfer.CatgyCode(AllCommonStuff.I) = AllCommonStuff.sX Then
                            AllCommonStuff.CatgySub = AllCommonStuff.I
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    AllCommonStuff.CatgySub = 0
                End Try
                If AllCommonStuff.CatgySub <> AllCommonStuff.SelectedCatgySub Then
                    GoTo NextInvWithLines
                End If
            End If

            ' A line with no Item throws when its UID is read and is skipped.
            For AllCommonStuff.LineNbr = 0 To myres0.Lines.Count - 1
                Try
                    AllCommonStuff.XItemUID = myres0.Lines(AllCommonStuff.LineNbr).Item.UID.ToString
                Catch Cannot_read_XItemUID_for_number1 As Exception
                    Continue For
                End Try

                AllCommonStuff.QtyV = myres0.Lines(AllCommonStuff.LineNbr).ShipQuantity
                ' A line is skipped only when both quantity and total are zero; a zero-quantity
                ' line with a non-zero total still adds value.
                If AllCommonStuff.QtyV = 0 And myres0.Lines(AllCommonStuff.LineNbr).Total = 0 Then Continue For

                ' A result above 0 means the item is in the loaded list; lines for any other item
                ' add nothing.
                AllCommonStuff.ItemSub = AllCommonStuff.BinarySearch(INVItemUID, AllCommonStuff.XItemUID, INVSTotItemSub)

                If AllCommonStuff.ItemSub > 0 Then
                    AllCommonStuff.sX = AryItemName(AllCommonStuff.ItemSub)

                    AllCommonStuff.sXDate = myres0.Date
                    ' Reorders a day/month/four-digit-year string to YYYYMMDD, e.g. "03/06/2024"
                    ' becomes "20240603", so it compares as text against sFromYMD.
                    AllCommonStuff.sXFromDate = Mid(AllCommonStuff.sXDate, 7, 4) + Mid(AllCommonStuff.sXDate, 4, 2) + Mid(AllCommonStuff.sXDate, 1, 2)

                    Try
                        ' A line without a TaxCode throws here; its code becomes blank and its
                        ' rate 0, so the line is treated as untaxed.
                        AllCommonStuff.sCrtTaxCode = myres0.Lines(AllCommonStuff.LineNbr).TaxCode.Code
                        AllCommonStuff.GetTaxRate(AllCommonStuff.sCrtTaxCode, AllCommonStuff.XTaxRate, AllCommonStuff.sCrtTaxCode)
                    Catch Err_sCrtTaxCode_Is_Nothing As Exception
                        AllCommonStuff.sCrtTaxCode = ""
                        AllCommonStuff.XTaxRate = 0
                    End Try

                    AllCommonStuff.TotV = myres0.Lines(AllCommonStuff.LineNbr).UnitPrice                        ' Required for override ?? line level ?? - shouldn't blank out
                    AllCommonStuff.TrnTotal = myres0.Lines(AllCommonStuff.LineNbr).Total

                    ' With a 10% rate, an inclusive total of 110 gives 110 incl and 110/110*100 =
                    ' 100 excl; an exclusive total of 100 gives 100*110/100 = 110 incl.
                    If myres0.IsTaxInclusive = True Then
                        AllCommonStuff.TrnInclAmt = AllCommonStuff.TrnTotal
                        AllCommonStuff.TrnExclAmt = AllCommonStuff.TrnTotal / (100 + AllCommonStuff.XTaxRate) * 100
                        AllCommonStuff.TotV = AllCommonStuff.TotV / (100 + AllCommonStuff.XTaxRate) * 100
                    Else
                        AllCommonStuff.TrnInclAmt = AllCommonStuff.TrnTotal * (100 + AllCommonStuff.XTaxRate) / 100
                        AllCommonStuff.TrnExclAmt = AllCommonStuff.TrnTotal
                    End If

                    AllCommonStuff.Roundup(AllCommonStuff.TrnInclAmt, 2)
                    AllCommonStuff.Roundup(AllCommonStuff.TrnExclAmt, 2)


                    ' These must be separated to avoid "late binding" error
                    AllCommonStuff.TotSales = AllCommonStuff.TrnExclAmt
                    TotCost = myres0.Lines(AllCommonStuff.LineNbr).CostOfGoodsSold
                    ' Profit is the tax-exclusive sale less the line's cost of goods sold.
                    AllCommonStuff.TotProfit = AllCommonStuff.TotSales - TotCost
                    ' Only lines dated on or after sFromYMD add to the totals; text comparison
                    ' works because both strings are YYYYMMDD.
                    If AllCommonStuff.sXFromDate >= AllCommonStuff.sFromYMD Then

                        '03/06/2024

                        AllCommonStuff.iSub = 0
                        ' INVItem* and AryItem* use different orderings, so the item code is
                        ' scanned for linearly and the first match wins; with no match the Ary
                        ' totals are left untouched.
                        For AllCommonStuff.I = 1 To INVSTotItemSub
                            If AryItemCode(AllCommonStuff.I) = INVItemCode(AllCommonStuff.ItemSub) Then
                                AllCommonStuff.iSub = AllCommonStuff.I
                                Exit For
                            End If
                        Next
                        If AllCommonStuff.iSub > 0 Then
                            ArySalesValue(AllCommonStuff.iSub) = ArySalesValue(AllCommonStuff.iSub) + AllCommonStuff.TrnExclAmt
                            ArySalesQty(AllCommonStuff.iSub) = ArySalesQty(AllCommonStuff.iSub) + AllCommonStuff.QtyV          ' Decimal to Double conversion
                        End If
                        '03/06/2024

                        '28/09/2022 begin
                        AllCommonStuff.TrnSub = 0
                        ' Finds this item's existing Tran slot. When a category is selected, the
                        ' slot must also carry that category; otherwise the item alone decides.
                        For AllCommonStuff.I = 1 To TranTotSalesSub
                            If AllCommonStuff.SelectedCatgySub > 0 Then           ' Not all categories
                                If TranItemSub(AllCommonStuff.I) = AllCommonStuff.ItemSub And TranCatgySub(AllCommonStuff.I) = AllCommonStuff.SelectedCatgySub Then        ' added note || AllCommonStuff.TrnSub must be added 04/05/2022
                                    AllCommonStuff.TrnSub = AllCommonStuff.I
                                    Exit For
                                End If
                            Else
                                If TranItemSub(AllCommonStuff.I) = AllCommonStuff.ItemSub Then
                                    AllCommonStuff.TrnSub = AllCommonStuff.I
                                    Exit For
                                End If
                            End If
                        Next

                        If AllCommonStuff.TrnSub = 0 Then                   ' Doesn't yet exist
                            TranTotSalesSub = TranTotSalesSub + 1
                            ' Capacity grows 500 at a time. All eight parallel arrays are resized
                            ' together so one index refers to the same slot in each; the ReDim
                            ' runs for every new slot even when capacity is unchanged.
                            If TranTotSalesSub > TranMaxSalesSub Then TranMaxSalesSub = TranMaxSalesSub + 500
                            ReDim Preserve TranItemSub(0 To TranMaxSalesSub)
                            ReDim Preserve TranCatgySub(0 To TranMaxSalesSub)
                            ReDim Preserve TranSalesValue(0 To TranMaxSalesSub)
                            ReDim Preserve TranCosCost(0 To TranMaxSalesSub)
                            ReDim Preserve TranProfit(0 To TranMaxSalesSub)
                            ReDim Preserve TranSalesQty(0 To TranMaxSalesSub)
                            ReDim Preserve TranSalesOrderQty(0 To TranMaxSalesSub)
                            ReDim Preserve TranPurchaseOrderQty(0 To TranMaxSalesSub)
                            AllCommonStuff.TrnSub = TranTotSalesSub
                            TranItemSub(TranTotSalesSub) = AllCommonStuff.ItemSub
                            ' CatgySub is 0 here unless a category filter is active, since it is
                            ' only looked up while filtering.
                            TranCatgySub(TranTotSalesSub) = AllCommonStuff.CatgySub
                        End If

                        TranSalesValue(AllCommonStuff.TrnSub) = TranSalesValue(AllCommonStuff.TrnSub) + AllCommonStuff.TotSales
                        TranCosCost(AllCommonStuff.TrnSub) = TranCosCost(AllCommonStuff.TrnSub) + TotCost
                        TranSalesQty(AllCommonStuff.TrnSub) = TranSalesQty(AllCommonStuff.TrnSub) + AllCommonStuff.QtyV
                        ' Order quantities add zero from invoices, so new slots hold 0 in these
                        ' arrays.
                        TranSalesOrderQty(AllCommonStuff.TrnSub) = TranSalesOrderQty(AllCommonStuff.TrnSub) + 0
                        TranPurchaseOrderQty(AllCommonStuff.TrnSub) = TranPurchaseOrderQty(AllCommonStuff.TrnSub) + 0
                        '28/09/2022 end

                        If AllCommonStuff.SelectedCatgySub > 0 And AllCommonStuff.CatgySub = AllCommonStuff.SelectedCatgySub Then AryCatgyFound(AllCommonStuff.ItemSub) = True


                    End If

                End If
            Next

NextInvWithLines:
            ' Skipped invoices are counted too, so the bar reaches its Maximum; DoEvents keeps the
            ' form responsive during the loop.
            AllCommonStuff.RecCount = AllCommonStuff.RecCount + 1
            Progress.PBar.Value = AllCommonStuff.RecCount
            Application.DoEvents()
        Next       ' End of "For Comparison" Loop (Pop NxtInvoice)


        ' Hides and closes the bar only if it was shown, then clears the flag for the next report.
        If AllCommonStuff.ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            AllCommonStuff.ProgressShowing = False
        End If
    End Sub
End Module
