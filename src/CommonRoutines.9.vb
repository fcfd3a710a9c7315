' Loads every AccountRight inventory item into the module's parallel Item arrays.
' ItemService.GetRange fetches them in pages of 100, ordered by UID, and the pages are buffered in
' one collection. The collection is then walked. Items are skipped by the active, supplier and
' inventory filters, and each item's fields are read with blank or zero fallbacks. Inclusive and
' exclusive selling prices are derived, and each custom list text is mapped to a list ID before
' the values go to Dt_UpdateItemsByID. Module-level flags carry cancellation (EscapeKeyPressed,
' Okay) and completion (FullItemsHaveBeenRead, InventoryItemsHaveBeenRead, CustomListsItemLoaded,
' ExitOkay) back to callers.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Services.Inventory

Partial Module CommonRoutines

    ''' <summary>
    ''' Read Items for MYOB AccountRight in pages of 100 records, ordered by UID
    ''' </summary>
    Friend Sub ReadItemsByID(ByRef MaxItemSub As Integer,
                             ByRef TotItemSub As Integer)
        ' sBadItemCode and sBadItemUID stay blank here and are only handed on to
        ' Dt_UpdateItemsByID with each item.
        Dim sBuy As String = ""
        Dim sSell As String = ""
        Dim sInventoried As String = ""
        Dim sBadItemCode As String = ""
        Dim sBadItemUID As String = ""

        ' Both counters come in ByRef and are zeroed, so each call starts a fresh load rather than
        ' appending to an earlier one.
        TotItemSub = 0
        MaxItemSub = 0

        RecCount = 0
        CheckQtyOH = 0D
        CheckValOH = 0D

        EscapeKeyPressed = False

        ' The three custom-list counters are reset only when lists are wanted and not yet loaded,
        ' so UpdateItemCustomlists rebuilds them from this read.
        If Not CustomListsItemLoaded And NeedCustomLists Then
            MaxItemListSub1 = 0
            MaxItemListSub2 = 0
            MaxItemListSub3 = 0
        End If

        ' ReDim without Preserve discards any earlier contents. With MaxItemSub at 0, each array
        ' holds a single slot at index 0.
        ReDim ItemUID(MaxItemSub)
        ReDim ItemGUID(MaxItemSub)
        ReDim ItemCode(MaxItemSub)
        ReDim ItemName(MaxItemSub)
        ReDim ItemDescr(MaxItemSub)
        ReDim ItemBuy(MaxItemSub)
        ReDim ItemSell(MaxItemSub)
        ReDim ItemInventory(MaxItemSub)
        ReDim ItemBuyPrice(MaxItemSub)
        ReDim ItemBuyPerUnit(MaxItemSub)
        ReDim ItemBuyTaxCode(MaxItemSub)
        ReDim ItemBuyUnitMeasure(MaxItemSub)
        ReDim ItemSellPerUnit(MaxItemSub)
        ReDim ItemSellTaxCode(MaxItemSub)
        ReDim ItemSellUnitMeasure(MaxItemSub)
        ReDim ItemSellPrice(MaxItemSub)
        ReDim ItemSellIsIncl(MaxItemSub)
        ReDim ItemSellPriceExcl(MaxItemSub)
        ReDim ItemSellPriceIncl(MaxItemSub)
        ReDim ItemQtyOH(MaxItemSub)
        ReDim ItemValOH(MaxItemSub)
        ReDim ItemQtyCommitted(MaxItemSub)
        ReDim ItemQtyOnOrder(MaxItemSub)
        ReDim ItemQtyAvailable(MaxItemSub)
        ReDim ItemAvCost(MaxItemSub)
        ReDim ItemLastCost(MaxItemSub)
        ReDim ItemStdCost(MaxItemSub)
        ReDim ItemInvAcCode(MaxItemSub)
        ReDim ItemIncAcCode(MaxItemSub)
        ReDim ItemCOSAcCode(MaxItemSub)
        ReDim ItemExpAcCode(MaxItemSub)
        ReDim ItemList1ID(MaxItemSub)
        ReDim ItemList2ID(MaxItemSub)
        ReDim ItemList3ID(MaxItemSub)
        ReDim ItemList1Text(MaxItemSub)
        ReDim ItemList2Text(MaxItemSub)
        ReDim ItemList3Text(MaxItemSub)
        ReDim ItemField1(MaxItemSub)
        ReDim ItemField2(MaxItemSub)
        ReDim ItemField3(MaxItemSub)
        ReDim ItemLocation(MaxItemSub)
        ReDim ItemSupplierUID(MaxItemSub)
        ReDim ItemSupplierItem(MaxItemSub)
        ReDim ItemMinimumLevel(MaxItemSub)
        ReDim ItemDefaultReOrder(MaxItemSub)
        ReDim ItemFound(MaxItemSub)
        ReDim ItemSalesQty(MaxItemSub)
        ReDim ItemBuiltQty(MaxItemSub)

        ' Locations count as present only when more than one is known.
        GotLocations = False
        If TotLocnSub > 1 Then
            GotLocations = True
        End If

        ' The reading form stays up while pages download. It is closed later, either when the
        ' first item is processed or at once if nothing came back.
        If NoProgressBar = False Then
            ReadingDBase.Msg.Text = "Requesting Item details ..."
            ReadingDBase.Show()
        End If

        ' Note any tightening optimising should be done in the People or Supplier version
        '  of this routine
        Dim CurVal As Decimal
        ' A single service instance, built from the module's config and tokens, is reused for
        ' every page request.
        Dim customerService = New ItemService(APIConfig, Nothing, APITokens)
        Dim Items2 As PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item)

        ' All pages are buffered before processing so the progress bar maximum can be set to the
        ' full item count.
        Dim MItemsTmp As New Collection
        Dim MyItem As New MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item()

        ' The skip starts at -100 because the loop adds 100 before the first request, which makes
        ' the first page skip 0.
        PageTopV = 100
        PageSkipV = -100

        Do

            ' Now Read the Items - Must repeat => MYOB/AccountRight SDK call max value = 100 !

            Try
                ' Successive passes give skips of 0, 100, 200 and so on. The third request is
                ' therefore "?$orderby=UID&$top=100&$skip=200". Ordering by UID keeps the pages
                ' from overlapping or leaving gaps.
                PageSkipV = PageSkipV + 100
                sX = "?$orderby=UID" & "&$top=" & PageTopV & "&$skip=" & PageSkipV
                Items2 = customerService.GetRange(APIDataFile, sX, APICredentials)

                ' An empty page is the only normal exit from the loop, so a final request is
                ' always made past the last item.
                If Items2.Items.Count = 0 Then
                    Exit Do
                Else
                    For Each MyItem In Items2.Items
                        MItemsTmp.Add(MyItem)
                    Next
                End If

            Catch ex As Exception
                ' InterpretMYOBException supplies the readable error text that follows the
                ' heading.
                sX = "Error while reading Items: " & vbCrLf
                sX = sX & InterpretMYOBException(ex) & vbCrLf

                ' For a timeout the user may retry. Any other error, or answering No, sets
                ' EscapeKeyPressed and leaves with Okay False.
                If TimeOutError Then
                    sX = sX & "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, vbYesNo, "An Error has occured")
                    If iMsgR = vbNo Then
                        EscapeKeyPressed = True
                    End If
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If

                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False
                    Exit Sub
                End If

                ' A retry restarts from the first page. The buffered items are cleared so nothing
                ' is added twice, and TimeOutError is reset for the next attempt.
                PageTopV = 100
                PageSkipV = -100
                TimeOutError = 0
                MItemsTmp.Clear()

            End Try
        Loop

        ' When nothing was read, the reading form is closed here, because the per-item loop below
        ' never runs to close it.
        If MItemsTmp.Count = 0 And NoProgressBar = False Then
            ReadingDBase.Close()
        End If

        For Each MyItem In MItemsTmp
            If EscapeKeyPressed Then
                Exit For
            ElseIf RecCount = 0 And Not NoProgressBar Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 1
                Progress.PBar.Maximum = MItemsTmp.Count

                Progress.Text = "Reading Item details"
                Progress.Show()

                ProgressShowing = True

                ' Int truncates the division, and any result below 1 is raised to 1, so the
                ' interval is never zero.
                EventInterval = Int(Items2.Count / EventItems)

                If EventInterval < 1 Then
                    EventInterval = 1
                End If

            End If

            ' Skipped items jump to NextItem, so they still advance the progress bar.
            If ActiveOnly Then
                If Not MyItem.IsActive Then
                    GoTo NextItem
                End If
            End If

            ' Any missing link in the supplier chain throws, and the supplier UID then becomes
            ' blank.
            Try
                sCrtSupplUID = MyItem.BuyingDetails.RestockingInformation.Supplier.UID.ToString
            Catch ex As Exception
                sCrtSupplUID = ""
            End Try

            ' A search result below 1 is treated as not found. An item is kept only when its
            ' supplier is found and marked selected.
            If SuppliersAreSelected Then
                SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)
                If SupplSub < 1 Or Not AryTBSupplierSelected(SupplSub) Then
                    GoTo NextItem
                End If
            End If

            sCrtUID = MyItem.UID.ToString
            XCrtGuid = MyItem.UID
            sXItemCode = MyItem.Number
            sXItemName = MyItem.Name

            ' Tabs and line breaks are stripped so the stored name stays on one line.
            sXItemName = Replace(sXItemName, vbTab, "")
            sXItemName = Replace(sXItemName, vbLf, "")
            sXItemName = Replace(sXItemName, vbCr, "")

            sCrtDescr = MyItem.Description
            BasePrice = CDbl(MyItem.BaseSellingPrice)       ' 2023

            sBuy = ""
            If MyItem.IsBought Then
                sBuy = "Y"
            End If

            sSell = ""
            If MyItem.IsSold Then
                sSell = "Y"
            End If

            sInventoried = ""
            If MyItem.IsInventoried Then
                sInventoried = "Y"
            End If

            ' With InventoryOnly set, items not flagged as inventoried are dropped before any more
            ' fields are read.
            If InventoryOnly Then
                If Not sInventoried = "Y" Then
                    GoTo NextItem
                End If
            End If

            XQty = MyItem.QuantityOnHand
            CurVal = MyItem.CurrentValue

            XQtyCommittedV = MyItem.QuantityCommitted
            XQtyOnOrderV = MyItem.QuantityOnOrder
            XQtyAvailableV = MyItem.QuantityAvailable

            ' Each optional detail below follows the same pattern: a missing parent object throws,
            ' and the catch stores zero or a blank.
            XCrtSellPerUnit = 0D
            Try
                XCrtSellPerUnit = MyItem.SellingDetails.ItemsPerSellingUnit
            Catch ExceptionX As Exception
                XCrtSellPerUnit = 0
            End Try

            Try
                sCrtSellUnitMeasure = MyItem.SellingDetails.SellingUnitOfMeasure
            Catch ex As Exception
                sCrtSellUnitMeasure = ""
            End Try

            BasePrice = CDbl(MyItem.BaseSellingPrice)       ' 2023

            sInclusive = ""
            Try
                If MyItem.SellingDetails.IsTaxInclusive Then sInclusive = "Y"
            Catch exSellIncl As Exception
                sInclusive = ""
            End Try

            ' GetTaxRate fills XTaxRate from the code. With no tax code, the rate is 0 and the
            ' inclusive and exclusive prices come out equal.
            Try
                sTaxCode = MyItem.SellingDetails.TaxCode.Code.ToString
                GetTaxRate(sTaxCode, XTaxRate, TrnTaxCode)
            Catch ex As Exception
                sTaxCode = ""
                XTaxRate = 0
            End Try
            TrnTotal = BasePrice

            ' The base price is taken as inclusive or exclusive according to the flag. At a rate
            ' of 10, an inclusive 110 gives exclusive 110/110*100 = 100. An exclusive 100 gives
            ' inclusive 100*110/100 = 110. Both are then passed to Roundup with 2.
            If sInclusive = "Y" Then
                TrnInclAmt = TrnTotal
                TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100

            Else
                TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                TrnExclAmt = TrnTotal
            End If
            Roundup(TrnInclAmt, 2)
            Roundup(TrnExclAmt, 2)

            ' AverageCost is read through .Value, so an item with no average cost throws and gets
            ' 0.
            Try
                AvCost = MyItem.AverageCost.Value
            Catch ExAV As Exception
                AvCost = 0.0
            End Try
            Roundup(AvCost, 2)

            Try
                LastCost = MyItem.BuyingDetails.LastPurchasePrice
            Catch ExpLC As Exception
                LastCost = 0.0
            End Try
            Roundup(LastCost, 2)

            Try
                StdCost = MyItem.BuyingDetails.StandardCost
            Catch ExpStd As Exception
                StdCost = 0.0
            End Try
            Roundup(StdCost, 2)

            ' BuyPrice repeats the last purchase price but, unlike LastCost, is not passed to
            ' Roundup.
            Try
                BuyPrice = MyItem.BuyingDetails.LastPurchasePrice
            Catch ExBP As Exception
                BuyPrice = 0
            End Try

            Try
                sCrtBuyTaxCode = MyItem.BuyingDetails.TaxCode.Code.ToString
            Catch ex As Exception
                sCrtBuyTaxCode = ""
            End Try

            XCrtBuyPerUnit = 0D
            Try
                XCrtBuyPerUnit = MyItem.BuyingDetails.ItemsPerBuyingUnit
            Catch ExceptionB As Exception
                XCrtBuyPerUnit = 0
            End Try

            Try
                sCrtBuyUnitMeasure = MyItem.BuyingDetails.BuyingUnitOfMeasure
            Catch ex As Exception
                sCrtBuyUnitMeasure = ""
            End Try

            Try
                XMinLevelV = MyItem.BuyingDetails.RestockingInformation.MinimumLevelForRestockingAlert
            Catch ex As Exception
                XMinLevelV = 0
            End Try

            Try
                XDefaultReOrderV = MyItem.BuyingDetails.RestockingInformation.DefaultOrderQuantity
            Catch ex As Exception
                XDefaultReOrderV = 0
            End Try

            Try
                sCrtSupplItem = MyItem.BuyingDetails.RestockingInformation.SupplierItemNumber
            Catch ex As Exception
                sCrtSupplItem = ""
            End Try

            Try
                XInventoryAcCode = MyItem.AssetAccount.DisplayID
            Catch ex As Exception
                XInventoryAcCode = ""
            End Try

            Try
                XIncomeAcCode = MyItem.IncomeAccount.DisplayID
            Catch ex As Exception
                XIncomeAcCode = ""
            End Try

            Try
                XCostofSalesAcCode = MyItem.CostOfSalesAccount.DisplayID
            Catch ex As Exception
                XCostofSalesAcCode = ""
            End Try

            Try
                XExpenseAcCode = MyItem.ExpenseAccount.DisplayID
            Catch ex As Exception
                XExpenseAcCode = ""
            End Try

            ' For each custom list, a missing list, value or label leaves that text blank. A blank
            ' list text later gives an ID of 0.
            If Not MyItem.CustomList1 Is Nothing Then
                If Not MyItem.CustomList1.Value Is Nothing Then
                    sList1Text = MyItem.CustomList1.Value.ToString
                Else
                    sList1Text = ""
                End If
                If Not MyItem.CustomList1.Label Is Nothing Then
                    sXA1 = MyItem.CustomList1.Label.ToString
                Else
                    sXA1 = ""
                End If
            Else
                sList1Text = ""
                sXA1 = ""
            End If

            If Not MyItem.CustomList2 Is Nothing Then
                If Not MyItem.CustomList2.Value Is Nothing Then
                    sList2Text = MyItem.CustomList2.Value.ToString
                Else
                    sList2Text = ""
                End If
                If Not MyItem.CustomList2.Label Is Nothing Then
                    sXA2 = MyItem.CustomList2.Label.ToString
                Else
                    sXA2 = ""
                End If
            Else
                sList2Text = ""
                sXA2 = ""
            End If

            If Not MyItem.CustomList3() Is Nothing Then
                If Not MyItem.CustomList3.Value Is Nothing Then
                    sList3Text = MyItem.CustomList3.Value.ToString
                Else
                    sList3Text = ""
                End If
                If Not MyItem.CustomList3.Label Is Nothing Then
                    sXA3 = MyItem.CustomList3.Label.ToString
                Else
                    sXA3 = ""
                End If
            Else
                sList3Text = ""
                sXA3 = ""
            End If

            If Not MyItem.CustomField1 Is Nothing Then
                If Not MyItem.CustomField1.Value Is Nothing Then
                    sCrtField1 = MyItem.CustomField1.Value.ToString
                Else
                    sCrtField1 = ""
                End If
            Else
                sCrtField1 = ""
            End If

            If Not MyItem.CustomField2 Is Nothing Then
                If Not MyItem.CustomField2.Value Is Nothing Then
                    sCrtField2 = MyItem.CustomField2.Value.ToString
                Else
                    sCrtField2 = ""
                End If
            Else
                sCrtField2 = ""
            End If

            If Not MyItem.CustomField3 Is Nothing Then
                If Not MyItem.CustomField3.Value Is Nothing Then
                    sCrtField3 = MyItem.CustomField3.Value.ToString
                Else
                    sCrtField3 = ""
                End If
            Else
                sCrtField3 = ""
            End If

            ' Until the lists are marked loaded, every item's list values and labels are offered
            ' to UpdateItemCustomlists so the list tables can be built up.
            If Not CustomListsItemLoaded Then
                UpdateItemCustomlists(sList1Text, sList2Text, sList3Text, sXA1, sXA2, sXA3)
            End If

            ' The IDs are reset for each item so a blank list leaves 0 rather than the previous
            ' item's ID.
            XList1ID = 0
            XList2ID = 0
            XList3ID = 0

            For I = 1 To 3
                If I = 1 Then
                    sX = sList1Text
                    If sX <> "" Then
                        FindItemCustomListID(I, sX, XLong)
                        XList1ID = XLong
                    End If
                End If

                If I = 2 Then
                    sX = sList2Text
                    If sX <> "" Then
                        FindItemCustomListID(I, sX, XLong)
                        XList2ID = XLong
                    End If
                End If

                If I = 3 Then
                    sX = sList3Text
                    If sX <> "" Then
                        FindItemCustomListID(I, sX, XLong)
                        XList3ID = XLong
                    End If
                End If


            Next I

            ItemOkay = True
            If InventoryOnly Then
                If MyItem.IsInventoried = False Then
                    ItemOkay = False
                End If
            End If


            sCrtUID = MyItem.UID.ToString
            If ItemOkay Then
                ' The extracted values and the counters are passed together to Dt_UpdateItemsByID,
                ' which does the storing.
                Dt_UpdateItemsByID(sXItemCode, sXItemName, sBuy, sSell, sInventoried, sBadItemUID, XQty, CurVal, BasePrice, AvCost, LastCost, StdCost, XList1ID, XList2ID, XList3ID, sCrtField1, sCrtField2, sCrtField3, sBadItemCode, TotItemSub, MaxItemSub)
            End If
' Filtered items land here as well, so RecCount counts every buffered item whether it was kept or
' not.
NextItem:
            If NoProgressBar = False Then
                RecCount += 1

                Progress.PBar.Value = RecCount
                ' DoEvents lets the progress form repaint and handle input, which can set
                ' EscapeKeyPressed for the check below.
                Application.DoEvents()
            End If

            If EscapeKeyPressed Then Exit For
        Next

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' A cancelled read returns before any completion flag or ExitOkay is set, so callers see
        ' the load as unfinished.
        If EscapeKeyPressed = True Then
            Exit Sub
        End If

        ' Which flag is set depends on whether this was a full read or an inventory-only read.
        If InventoryOnly = False Then
            FullItemsHaveBeenRead = True
        End If

        If InventoryOnly = True Then
            InventoryItemsHaveBeenRead = True
        End If

        ' The custom lists count as loaded only when they were requested for this read.
        ' NeedCustomLists is then cleared so later reads skip rebuilding them.
        If NeedCustomLists Then
            CustomListsItemLoaded = True
        End If

        NeedCustomLists = False
        ExitOkay = True
    End Sub

 End Module
