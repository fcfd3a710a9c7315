' Builds an inventory availability report (or a stock-turn variant when RptNo is not "INVAVL") and
' writes it to an Excel worksheet. The single routine runs in stages that depend on each other: it
' asks for a date range and filters, loads items, suppliers, sales and order totals into
' module-level arrays, and lets the user tick suppliers and items. It then works out monthly
' sales, months of supply and available quantity for each ticked item, and builds fixed-width sort
' keys that end in the item's array index. The keys are sorted and walked in order, and each one
' becomes a worksheet row, with supplier or group subtotals and grand totals. Nearly all state is
' shared module variables, so the resets at the top and the order of the stages both matter.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Module ReportINVS
    Public Sub INVAVLReportModule(ByRef RptNo As String)

        ' Shrinks the exchange and transaction arrays to a single slot so that nothing left over
        ' from an earlier report run is reused.
        MaxExchSub = 0
        ReDim AryExchAcCode(MaxExchSub)

        ' TranTotSalesSub is the count of filled transaction slots, and later loops scan 1 to that
        ' count, so setting it to zero empties the table before sales are read again.
        TranMaxSalesSub = 0
        TranTotSalesSub = 0
        ReDim TranItemSub(TranMaxSalesSub)
        ReDim TranCatgySub(TranMaxSalesSub)
        ReDim TranSalesValue(TranMaxSalesSub)
        ReDim TranCosCost(TranMaxSalesSub)
        ReDim TranProfit(TranMaxSalesSub)
        ReDim TranSalesQty(TranMaxSalesSub)
        ReDim TranSalesOrderQty(TranMaxSalesSub)
        ReDim TranPurchaseOrderQty(TranMaxSalesSub)

        ' XForecastSales takes the months-of-supply figure as a decimal, and X00 holds the
        ' inverted turnover key before it is turned into a string.
        Dim XForecastSales As Decimal
        Dim LineSpacing, SelectTypeLen, TotLineSub As Short
        Dim x As Integer
        Dim TotSalesOrdersQty As Single
        Dim PrntStart, PrintType As Short
        Dim TotItemSalesV As Decimal
        Dim X00 As Double
        Dim sXSupplName, sAvailableQty, sPrpdQty, sTotOnHand, sBalOnOrder, sPurchOrderQty As String
        Dim sTotalSales, sTotalCostV, sTotalMargin, sSalesOrderQty, sBuyQty, sTotalQty As String
        Dim sLastGroupName As String = ""
        Dim sSelectGroup, sSelectGroupName, sSortGroupName As String
        Dim sLastItemCode As String = ""
        Dim TotLineType As String

        ' Width of the group-name field at the front of a group sort key; the item code starts
        ' right after it, at position 26.
        Dim XGroupLen As Short = 25

        ' These page, heading and totals counters are module-level and outlive a single run, so
        ' each one is reset before any output is built.
        HdgText2 = ""
        IncludeNoSP = True
        IncludeJobCol = 0
        IncludeOrders = 0
        LongestItemCode = 0
        NbrWdth = 11
        NewPage = 0
        NeedHdg = -1
        NoMore = 0
        PageNbr = 0
        PrtCancelled = 0
        PageNbr = 0
        PrntStart = 0
        RptCustNameLen = 30
        RptItemCodeLen = 15
        RptItemNameLen = 25
        ShowPrtDialog = -1
        SomethingPrinted = 0
        TotLines = 0
        sLastItemCode = ""
        SupplNameLen = 25
        TotTBItems = 0
        sLastGroupName = ""
        sLastSupplName = ""

        ' The totals sit on three levels, supplier, total and grand, and rows add into them as
        ' they are written, so all of them must start at zero.
        SupplTotSales = 0
        SupplTotCost = 0
        SupplTotUnits = 0
        SupplTotOnHand = 0
        SupplTotOnHand2 = 0
        SupplSOHValue = 0
        TotalSales = 0
        TotalCost = 0
        TotalUnits = 0
        TotalOnHand = 0
        TotalOnHand2 = 0
        TotalSOHValue = 0
        GrTotSales = 0
        GrTotCost = 0
        GrTotProfit = 0
        GrTotUnits = 0
        GrTotOnHand = 0
        GrTotOnHand2 = 0
        GrTotSOHValue = 0

        ' A match on this exact serial number turns on EVLELORUserFlag, which later enables the
        ' two-location stock figures and the second on-hand column.
        If CompanySerialNumber = "642272485044" Then EVLELORUserFlag = True

        ' DatefromKeys chooses between the month-based and the plain date-range dialog; both leave
        ' their results in the same globals, which are copied just below.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()

            ' Cancelling the dialog ends the report through MainWrapup before any data is read.
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If

            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear

            DateRangeMth.Dispose()
        Else
            DateRange.ShowDialog()

            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If

            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear

            DateRange.Dispose()
        End If

        ' An Escape in the dialog ends the routine without calling MainWrapup.
        If EscapeKeyPressed = True Then Exit Sub

        ' Today's date is kept both in dd/MM/yyyy form (sTodaysDate, whose month is read later)
        ' and in the flipped form that FlipDateNZ returns through sX.
        sX = Date.Today.ToString("dd/MM/yyyy")
        sTodaysDate = sX

        ' Set Todays Flipped Date
        FlipDateNZ(sX)
        TodayFlipped = sX

        ' Set Report To Date
        sX = sToDate
        FlipDateNZ(sX)
        sFlippedToDate = sX

        ' Produces the ODBC and API date strings from the chosen range; sAPIFromDate from here is
        ' handed to the sales read further down.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ReadCategoriesByID(TotCatgySub, MaxCatgySub)

        ' The availability filter dialog sets SortByGroup, SortList, ShowList, SelectedCatgySub
        ' and the other flags tested from here on, and it is only shown for INVAVL.
        If RptNo = "INVAVL" Then
            FilterInvAvailability.ShowDialog()
            FilterInvAvailability.Dispose()
        End If

        If ExitOkay = False Then Exit Sub

        ' Group sorting uses the chosen sort list; otherwise SortListNbr is zeroed so that no
        ' sort-group name is looked up later.
        If SortByGroup = True Then
            SortListNbr = SortList
        Else
            SortListNbr = 0
        End If

        ' A non-zero ShowList turns on the extra custom-list column in the worksheet layout.
        If ShowList <> 0 Then
            ShowCustomList = True
            ShowList = ShowList
        Else
            ShowCustomList = 0
            ShowList = 0
        End If

        ' "B" here satisfies the landscape test made before sorting.
        ShowItem = "B"

        If DoubleSpacing <> 0 Then
            LineSpacing = True
        Else
            LineSpacing = 0
        End If
        SelectedList = SelectedList
        SelectedListID = SelectedListID
        ' ***** ANALYSE THE SALES ******

        '28/02/06 - include the items with sales orders too

        If RptNo = "INVAVL" Then
            IncludeOrders = True
            IncludeStockTurn = 0
        Else
            IncludeOrders = 0
            IncludeStockTurn = True
            SeparateOrderCols = 0
        End If

        ' A custom-list column takes the place of separate sales and purchase order columns.
        If ShowList > 0 Then SeparateOrderCols = 0

        ' Suppliers and items are read only once per session; the flags stop them being read again
        ' on later runs.
        If SuppliersHaveBeenReadByID = False Then ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)

        '31/10/04
        InventoryOnly = False

        If FullItemsHaveBeenRead = False Then
            ReadItemsByID(MaxItemSub, TotItemSub)

            If EscapeKeyPressed Or ExitOkay = False Then Exit Sub

        End If

        ' Without any items there is nothing to report, so the run ends here with a message.
        If TotItemSub = 0 Then
            sTxt = "No Items found in data file "
            iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If

        ' INVS_ReadItems fills the INVS item arrays; if it sets Okay to False the routine stops.
        If Not INVS_ItemsRead Then
            INVS_ReadItems()
            If Okay = False Then Exit Sub
        End If

        If INVSTotItemSub = 0 Then
            'error exit 
            sTxt = "No Items found in the data file"
            iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If

        'Allocate array for UID sorting
        ReDim INVItemUID(INVSTotItemSub)
        ReDim INVItemCode(INVSTotItemSub)
        For ItemSub = 1 To INVSTotItemSub
            INVItemUID(ItemSub) = AryItemUID(ItemSub)
            INVItemCode(ItemSub) = AryItemCode(ItemSub)
        Next ItemSub

        'This is to store original Qty on hand in Location 01
        ReDim QtyOnHand1(INVSTotItemSub)
        ReDim QtyOnHand2(INVSTotItemSub)

        ' QtyOnHand1 starts as the overall on-hand figure; in category mode it is later replaced
        ' with the first location's quantity.
        For ItemSub = 1 To INVSTotItemSub
            QtyOnHand1(ItemSub) = AryQtyOnHand(ItemSub)
        Next ItemSub

        ' Job columns and job combining exclude each other, and IncludeJobCol was zeroed above, so
        ' combining is switched on here.
        If IncludeJobCol <> 0 Then
            CanCombineJobs = 0
        Else
            CanCombineJobs = True
        End If

        '29/05/06
        sInvoiceType = "I"

        DontNeedSP = True
        SalesByDate = True
        SalesBySource = False

        '23/11/07
        If IncludeSales <> 0 Then
            sInvoiceStatus = "I"

            TargetTable = "INV"

            sXStartDate = sAPIFromDate

            INVAVL_ReadItemSales()
        End If


        'calc orders
        If RptNo = "INVAVL" And SelectedCatgySub > 0 Then

            ' Twelve monthly buckets per item, indexed (month, ItemSub), for sales and purchase
            ' order quantities and values.
            ReDim ArySaleOrderQty(12, INVSTotItemSub)
            ReDim ArySaleOrderVal(12, INVSTotItemSub)
            ReDim AryPurchOrderQty(12, INVSTotItemSub)
            ReDim AryPurchOrderVal(12, INVSTotItemSub)

            sX = sToDate
            DD = Val(Mid$(sX, 1, 2))
            MM = Val(Mid$(sX, 4, 2))
            YY = Val(Mid$(sX, 7, 4))

            ' Goes back 183 days from the report end date; DateSerial turns the negative day count
            ' into an earlier month and year, which keeps the window at about six months.
            sFromDate = DateSerial(YY, MM, DD - 183).ToString("dd/MM/yyyy")
            sAPIFromDate = Right$(sFromDate, 4) & "-" & Mid$(sFromDate, 4, 2) & "-" & Mid$(sFromDate, 1, 2)

            ' Month arithmetic: if the end month is not after the current month, 12 is added, e.g.
            ' end month 3 and current month 5 give 15-5+1 = 11, which is then set to 12; the same
            ' month in both gives 13, which is kept.
            ThisMM = Val(Mid$(sTodaysDate, 4, 2))
            MM = Val(Mid$(sToDate, 4, 2))
            If MM <= ThisMM Then
                MM = MM + 12
            End If

            ' the number of months between last month and
            ' this year's equivalent, plus 1
            NbrMths = MM - ThisMM + 1
            If NbrMths >= 1 And NbrMths <= 12 Then
                NbrMths = 12
            End If

            sX = sAPIToDatePlusOne

            ' Both order reads fill the monthly arrays above, and they run before the loop below
            ' adds up the twelve buckets.
            INVAVL_SaleItemOrders()
            INVAVL_PurchaseItemOrders()

            ' Each item's twelve monthly order quantities are summed into one total; the Try block
            ' lets one bad entry fail quietly while the loop carries on.
            For ItemSub = 1 To INVSTotItemSub
                Try
                    XItemUID = INVItemUID(ItemSub)

                    ' Finds the item's position by UID; totals are written only when the search
                    ' returns a positive position.
                    ArySub = BinarySearch(INVItemUID, XItemUID, INVSTotItemSub)
                    If ArySub > 0 Then
                        ArySalesOrderQty(ArySub) = 0
                        AryPurchaseOrderQty(ArySub) = 0

                        ' Example: monthly sales orders 2, 0, 5 and zeros elsewhere give
                        ' ArySalesOrderQty = 7 for that item.
                        For I = 1 To 12
                            ArySalesOrderQty(ArySub) = ArySalesOrderQty(ArySub) + ArySaleOrderQty(I, ItemSub)
                            AryPurchaseOrderQty(ArySub) = AryPurchaseOrderQty(ArySub) + AryPurchOrderQty(I, ItemSub)
                        Next

                        sX = INVItemCode(ItemSub)
                    End If

                Catch ex As Exception


                End Try

            Next


        End If

        RecCount = 0


        ' In supplier-sorted mode the user first ticks suppliers; every box starts ticked and the
        ' results go into AryTBListSelected, which the item filter below reads.
        If SortBySupplier = True Then
            ReDim AryTBListSelected(TotSupplSub)
            FilterTickBoxes.LstGroup.Items.Clear()
            For SupplSub = 1 To TotSupplSub
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ArySupplName(SupplSub), SupplSub))
            Next SupplSub
            FilterTickBoxes.TotTBSub = TickBoxEntries
            'Pre-set all boxes
            For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
                FilterTickBoxes.LstGroup.SetItemChecked(I, True)
            Next I
            'then allow to be de-selected
            FilterTickBoxes.CurrentArray = "INVAVL-SUPPL"
            FilterTickBoxes.Text = "Suppliers"
            FilterTickBoxes.LblHeading.Text = "Select your Suppliers"
            FilterTickBoxes.CanPreSelect = 0
            FilterTickBoxes.Showing = True
            FilterTickBoxes.ShowDialog()
            ' Cancelling the supplier list ends the whole report.
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If

        End If

        ' The item tick list is rebuilt from nothing; each entry holds its ArySub index so that a
        ' ticked row can be matched back to the item arrays.
        ReDim AryTBItemSelected(INVSTotItemSub)
        ReDim TickBoxUID(INVSTotItemSub)
        FilterTickBoxes.LstGroup.Items.Clear()

        TickBoxEntries = 0
        For ArySub = 1 To INVSTotItemSub

            Okay = True

            ' SelectedList picks which of the three custom lists gives the item's list ID for the
            ' SelectedListID filter.
            If SelectedList = 1 Then
                XListID = AryList1ID(ArySub)
            End If

            If SelectedList = 2 Then
                XListID = AryList2ID(ArySub)
            End If

            If SelectedList = 3 Then
                XListID = AryList3ID(ArySub)
            End If

            If SelectedListID > 0 And XListID <> SelectedListID Then Okay = False


            ' Available = on hand + purchase orders − sales orders, e.g. 10 + 5 − 8 = 7; the
            ' filters below test this value.
            TotAvailableV = QtyOnHand1(ArySub) + AryPurchaseOrderQty(ArySub) - ArySalesOrderQty(ArySub)

            XMinimumLevel = AryMinimumLevel(ArySub)
            XDefaultOrder = AryDefaultOrder(ArySub)

            sX = AryItemCode(ArySub)

            ' Items with nothing available and no sales orders are left out of the list.
            If TotAvailableV = 0 And ArySalesOrderQty(ArySub) = 0 Then
                'add to skip pile
                Okay = False
            End If

            ' When sales are not included, an item is only listed if it has purchase orders.
            If Not IncludeSales And AryPurchaseOrderQty(ArySub) = 0 Then Okay = False

            If ShowBelowReOrder And TotAvailableV > XMinimumLevel Then Okay = False

            If ShowNegativeonly And TotAvailableV >= 0 Then Okay = False

            ' Without IncludeBuiltItems, only items whose buy/sell/inventory flags contain "B" are
            ' kept.
            If Not IncludeBuiltItems And Not AryBuySellInv(ArySub).Contains("B") Then Okay = False

            If ShowBelowReOrder And TotAvailableV >= XMinimumLevel Then Okay = False

            ' Items from suppliers the user unticked are dropped, using the supplier index stored
            ' with each item.
            If SortBySupplier = True Then
                SupplSub = ArySupplSub(ArySub)
                If Not AryTBListSelected(SupplSub) Then Okay = False
            End If

            ' With a category chosen, only items marked as found in that category stay.
            If SelectedCatgySub > 0 And AryCatgyFound(ArySub) = 0 Then Okay = False

            If Okay = True Then
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(AryItemCode(ArySub) & "   " & AryItemName(ArySub), ArySub))
                TickBoxUID(ArySub) = AryItemUID(ArySub)


                '6/02/06
                TickBoxEntries = TickBoxEntries + 1
            End If

        Next ArySub

        ' If the filters leave nothing, a message is shown and the routine returns before any
        ' Excel output.
        If TickBoxEntries = 0 Then
            N = MsgBox("No Items found matching your selection", vbOKCancel, "No matching Items")
            Exit Sub
        End If

        FilterTickBoxes.TotTBSub = TickBoxEntries

        'Pre-set all boxes
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, True)
        Next I
        'then allow to be de-selected

        PartialSelection = False
        FilterTickBoxes.CurrentArray = "INVAVL"
        FilterTickBoxes.Text = "Items"
        FilterTickBoxes.LblHeading.Text = "Select your Items"
        FilterTickBoxes.CanPreSelect = True
        FilterTickBoxes.Showing = True
        ' The dialog's Load handler is called directly before ShowDialog, with the list and flags
        ' already set above.
        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New EventArgs)
        FilterTickBoxes.ShowDialog()


        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If


        '16/12/06 - Adv loc
        If EVLELORUserFlag Then
            If LocationsHaveBeenRead = False Then GetLocations(TotLocnSub, MaxLocnSub)
            If StockByLocationHaveBeenRead = False Then ReadStockbyLocation()

            If SelectedCatgySub > 0 Then
                If CatgyCode(SelectedCatgySub) = "NI" Then
                    FirstLocnCode = "01"
                    SecondLocnCode = "11"
                    FirstCatgyCode = "NI"
                    SecondCatgyCode = "SI"
                End If

                If CatgyCode(SelectedCatgySub) = "SI" Then
                    FirstLocnCode = "01"
                    SecondLocnCode = "11"
                    FirstCatgyCode = "NI"
                    SecondCatgyCode = "SI"
                End If

                If CatgyCode(SelectedCatgySub) = "CAT-B" Then
                    FirstLocnCode = "MEL"
                    SecondLocnCode = "BNE"
                    FirstCatgyCode = "NI"
                    SecondCatgyCode = "SI"
                End If
            End If

        End If

        RecCount = 0
        ' Works out monthly sales and months of supply for each ticked item, with a progress bar
        ' that is set up on the first pass.
        For ItemSub = 1 To INVSTotItemSub

            If RecCount = 0 Then
                'Show Progress Bar before starting
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = INVSTotItemSub
                Progress.Text = "Calculating Supply Months ..."
                Progress.Show()
                ProgressShowing = True
            End If

            sX = INVItemCode(ItemSub)

            ' Items the user did not tick are skipped, but they still move the progress bar.
            If AryTBItemSelected(ItemSub) = 0 Then
            Else


                '21/05/06 - Calculate Forecast Qty and
                'Calculate supply months

                AryMonthlyQty(ItemSub) = 0

                If SelectedCatgySub = 0 Then
                    Okay = False
                    For I = 1 To TranTotSalesSub
                        If TranItemSub(I) = ItemSub Then
                            Okay = True
                            Exit For
                        End If
                    Next I

                    If Okay = True Then
                        TotQtySold = TranSalesQty(I)
                    Else
                        TotQtySold = 0
                    End If

                    TotOnHand = QtyOnHand1(ItemSub)

                Else

                    ' Category mode reads on-hand quantities per location by scanning all location
                    ' rows for the item's code and the first and second location codes.
                    For LocnSub = 1 To TotLocnArySub
                        If LocnLocnIDent(LocnSub) = FirstLocnCode And LocnItemCode(LocnSub) = INVItemCode(ItemSub) Then QtyOnHand1(ItemSub) = LocnQtyOnHand(LocnSub)
                        If LocnLocnIDent(LocnSub) = SecondLocnCode And LocnItemCode(LocnSub) = INVItemCode(ItemSub) Then QtyOnHand2(ItemSub) = LocnQtyOnHand(LocnSub)
                    Next LocnSub


                    ' Only a transaction for this item and the chosen category counts as sold.
                    Okay = False
                    For I = 1 To TranTotSalesSub
                        If TranItemSub(I) = ItemSub And TranCatgySub(I) = SelectedCatgySub Then
                            Okay = True
                            Exit For
                        End If
                    Next I

                    If Okay = True Then
                        TotQtySold = TranSalesQty(I)
                    Else
                        TotQtySold = 0
                    End If

                    ' The "NI" category uses the first location's stock; any other chosen category
                    ' uses the second location's.
                    If CatgyCode(SelectedCatgySub) = "NI" Then
                        TotOnHand = QtyOnHand1(ItemSub)
                    Else
                        TotOnHand = QtyOnHand2(ItemSub)

                    End If

                End If

                ' Quantities sold are turned into base units when a sell unit size is set, e.g. 4
                ' packs × 12 = 48.
                If ArySellUnitQty(ItemSub) > 0 Then
                    TotQtySold = TotQtySold * ArySellUnitQty(ItemSub)
                End If

                ' Monthly rate = quantity sold ÷ NbrMthsPd, rounded to DecimalsForQty, e.g. 120
                ' over 6 months = 20 a month.
                AryMonthlyQty(ItemSub) = TotQtySold / NbrMthsPd
                Roundup(AryMonthlyQty(ItemSub), DecimalsForQty)

                ' Months of supply is the whole number of months the stock lasts, e.g. Fix(50 ÷
                ' 20) = 2; it is zero when either figure is zero, which also avoids dividing by
                ' zero.
                If TotOnHand <> 0 And AryMonthlyQty(ItemSub) <> 0 Then
                    ArySupply(ItemSub) = Fix(TotOnHand / AryMonthlyQty(ItemSub))
                Else
                    ArySupply(ItemSub) = 0
                End If


                '21/05/06 Write value on
                AryAvStockValue(ItemSub) = AryValOnHand(ItemSub)

            End If


            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            ' DoEvents keeps the progress bar repainting while this long loop runs.
            Application.DoEvents()

        Next ItemSub

        ' Looks up the names of the selected list and the sort list among the item-type ("I")
        ' custom lists.
        If SelectedList > 0 Then
            For I = 1 To TotListSub
                If CustomListNbr(I) = SelectedList And CustomListType(I) = "I" Then
                    sSelectGroupName = CustomListName(I)
                    Exit For
                End If
            Next I
        End If

        '23/05/06

        If SortListNbr > 0 Then
            For I = 1 To TotListSub
                If CustomListNbr(I) = SortListNbr And CustomListType(I) = "I" Then
                    sSortGroupName = CustomListName(I)
                    Exit For
                End If
            Next I
        End If

        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        '**************************************************************

        'get column letters here

        SelectTypeLen = 20
        BodyFont = 9 'standard

        'Option setting of LSLines  'moved 8/2/07
        If PTLines > 0 Then
            PtrtLines = PTLines
            LscpLines = LSLines

        Else

            If BodyFont = 9 Then
                PtrtLines = 66
                LscpLines = 48
            End If

        End If

        ' Columns are given in turn by taking the NextCol-th letter of this string, so the layout
        ' can reach column V at most.
        sX = "ABCDEFGHIJKLMNOPQRSTUV"
        ' Supplier or group sorting leaves column A free for the supplier or group name, which
        ' moves item code and name one column to the right.
        If SortBySupplier Or SortByGroup Then
            ItemCodeCol = "B"
            ItemNameCol = "C"
            NextCol = 4

        Else
            ItemCodeCol = "A"
            ItemNameCol = "B"
            NextCol = 3

        End If

        If ShowCustomList Then
            ShowListCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
        End If

        ' Example: with no sorting and no custom list, Sales=C, Units=D, Average=E, On hand=F,
        ' Supply=G.
        SalesCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1

        UnitsCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        AverageCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        OnHandCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ' sRightCol tracks the last column used, and the font range on each row runs from A to it.
        sRightCol = OnHandCol

        If EVLELORUserFlag And SelectedCatgySub > 0 Then
            OnHand2Col = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            sRightCol = OnHand2Col
        End If



        If RptNo = "INVAVL" Then


            SupplyCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1

            ' Separate order columns add sales orders, purchase orders and available; otherwise
            ' one net-order column sits before available.
            If SeparateOrderCols Then

                SalesOrderCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1

                PurchOrderCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1

                AvailableCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1
                sRightCol = AvailableCol
            Else
                NetOrderCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1

                AvailableCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1
                sRightCol = AvailableCol
            End If

            ReOrderCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            DefaultOrderCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1

            RequiredCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            sRightCol = RequiredCol

            If ShowAverageCost Then
                UnitCostCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1
                sRightCol = UnitCostCol
            End If

            If ShowSupplierItem Then
                SupplItemCol = Mid(sX, NextCol, 1)
                NextCol = NextCol + 1
                sRightCol = SupplItemCol
            End If


        End If


        ' Landscape uses LscpLines and portrait PtrtLines; RptLines is the page length that forces
        ' a new page.
        If ShowCustomList Or SeparateOrderCols Or ShowItem = "B" Then
            RptLines = LscpLines
            PrnOrient = 2
        Else
            RptLines = PtrtLines
            PrnOrient = 1
        End If

        'sort numbers into alpha sequence using String Array

        x = INVSTotItemSub

        ' Sort keys are 1-based, one for each ticked item; x tracks the current array size.
        ReDim SortArray(INVSTotItemSub)
        TotLineSub = 0
        SortSub = 0

        For ArySub = 1 To INVSTotItemSub


            ' Unticked items get no sort key, so they never show up in the output.
            If AryTBItemSelected(ArySub) = 0 Then
                Continue For
            End If

            'need this line for all sort options
            sAvailableQty = QtyOnHand1(ArySub) + AryPurchaseOrderQty(ArySub) - ArySalesOrderQty(ArySub)
            Do While Len(sAvailableQty) < 15
                sAvailableQty = "0" & sAvailableQty
            Loop

            sXItemCode = Left$(AryItemCode(ArySub), FullItemCodeLen)

            ' The item's group text comes from the custom list picked by SelectedList first, then
            ' ShowList, then SortList; items without a match keep the "Unallocated Group" text.
            If SelectedList > 0 Or ShowList > 0 Or SortList > 0 Then

                sXGroup = "Unallocated Group   "

                If SelectedList > 0 Then

                    If SelectedList = 1 Then
                        XListID = AryList1ID(ArySub)
                    End If

                    If SelectedList = 2 Then
                        XListID = AryList2ID(ArySub)
                    End If

                    If SelectedList = 3 Then
                        XListID = AryList3ID(ArySub)
                    End If

                End If

                If SelectedList = 0 And ShowList > 0 Then

                    If ShowList = 1 Then
                        XListID = AryList1ID(ArySub)
                    End If

                    If ShowList = 2 Then
                        XListID = AryList2ID(ArySub)
                    End If

                    If ShowList = 3 Then
                        XListID = AryList3ID(ArySub)
                    End If
                End If

                If SelectedList = 0 And SortList > 0 Then

                    If SortList = 1 Then
                        XListID = AryList1ID(ArySub)
                    End If

                    If SortList = 2 Then
                        XListID = AryList2ID(ArySub)
                    End If

                    If SortList = 3 Then
                        XListID = AryList3ID(ArySub)
                    End If
                End If

                For I = 1 To TotListSub
                    '24/06/06
                    If CustomListType(I) = "I" And CustomListID(I) = XListID Then
                        sXGroup = CustomListText(I)
                    End If
                Next I

            End If

            If SelectedListID > 0 And XListID <> SelectedListID Then
                Continue For
            End If

            ' The group text is stored per item, because the output loop only has the sort key to
            ' work from.
            If ShowList > 0 Then AryShowGroup(ArySub) = sXGroup
            If SortList > 0 Then ArySortGroup(ArySub) = sXGroup

            SupplSub = ArySupplSub(ArySub)

            '19/07/06
            If SupplSub > 0 Then
                sXSupplName = ArySupplName(SupplSub)
            Else
                sXSupplName = "No Supplier"
            End If


            ' Turnover keys: for INVST, stock turn = sales (or cost) ÷ average stock value × 100,
            ' rounded; for INVAVL the quantity sold is used.
            If SortByTurnover Or RankByTurnover Then
                If RptNo = "INVST" Then
                    If UseSales Then
                        TotV = TranSalesValue(ArySub)
                    Else
                        TotV = TranCosCost(ArySub)
                    End If
                    TotItemSalesV = AryAvStockValue(ArySub)
                    If TotV > 0 And TotItemSalesV > 0 Then
                        STVal = TotV / TotItemSalesV
                    Else
                        STVal = 0
                    End If

                    STVal = STVal * 100
                    Roundup(STVal, 0)

                ElseIf RptNo = "INVAVL" Then
                    'versus pointised on qty for INVAVL
                    STVal = TranSalesQty(ArySub)
                End If

                ' Subtracting from 50,000,000 reverses the order so an ascending sort puts the
                ' highest turnover first, e.g. 250 becomes "0049999750" once padded to 10.
                X00 = Int(50000000 - STVal)
                sXTRNOver = CStr(X00)

                Do While Len(sXTRNOver) < 10
                    sXTRNOver = "0" & sXTRNOver
                Loop
                TotV = 50000000D - TotV
                sStockSales = CStr(TotV)
                Do While Len(sStockSales) < FullItemCodeLen
                    sStockSales = "0" & sStockSales
                Loop

            Else
                sXTRNOver = ""
            End If

            sXSub = CStr(ArySub)

            ' Key length is the sum of the fields for each active sort, with 5 characters for the
            ' item index, e.g. group sort with 15-character codes gives 25 + 15 + 5 = 45.
            SortLen = 0
            If SortbyAvailable Then
                SortLen = SortLen + 20
            End If

            If SortbyItem Then
                'item name with item code
                If SortByTurnover Then
                    SortLen = (SortLen + FullItemCodeLen) + FullItemCodeLen + 5
                Else
                    SortLen = SortLen + FullItemCodeLen + 5
                End If

            End If

            If SortBySupplier Then
                SortLen = SortLen + SupplNameLen + FullItemCodeLen + 5

            End If


            If SortByGroup Then
                SortLen = SortLen + XGroupLen + FullItemCodeLen + 5
            End If

            If SortByTurnover And Not (SortByGroup Or SortBySupplier Or SortbyItem) Then
                SortLen = SortLen + 10 + FullItemCodeLen + 5

            End If


            SortSub = SortSub + 1

            ' The array grows by 200 only if the count goes past its starting size.
            If SortSub > x Then
                x = x + 200
                ReDim Preserve SortArray(x)
            End If


            SortArray(SortSub) = Space(SortLen)

            ' Every sort layout writes from position 1, so if several sort flags are on, a later
            ' block writes over the leading characters of an earlier one.
            If SortbyAvailable Then
                Mid$(SortArray(SortSub), 1, 15) = Left$(sAvailableQty, 15)

                Mid$(SortArray(SortSub), 16, 5) = sXSub
            End If


            If SortbyItem Then
                If RankByTurnover Then

                    Mid$(SortArray(SortSub), 1, FullItemCodeLen) = sStockSales
                    Mid$(SortArray(SortSub), FullItemCodeLen + 1, 5) = sXSub
                Else
                    Mid$(SortArray(SortSub), 1, FullItemCodeLen) = sXItemCode
                    Mid$(SortArray(SortSub), FullItemCodeLen + 1, 5) = sXSub

                End If
            End If

            If SortBySupplier Then
                Mid$(SortArray(SortSub), 1, SupplNameLen) = sXSupplName

                If RankByTurnover Then
                    '171207 3a
                    Mid$(SortArray(SortSub), SupplNameLen + 1, FullItemCodeLen) = sXTRNOver

                Else
                    Mid$(SortArray(SortSub), SupplNameLen + 1, FullItemCodeLen) = sXItemCode
                End If


                ' The item index always goes right after the code or turnover field, which puts it
                ' in the last five characters that the output loop reads.
                Mid$(SortArray(SortSub), SupplNameLen + FullItemCodeLen + 1, 5) = sXSub

            End If


            If SortByGroup Then
                Mid$(SortArray(SortSub), 1, XGroupLen) = sXGroup

                If RankByTurnover Then
                    '171207 3a
                    Mid$(SortArray(SortSub), XGroupLen + 1, FullItemCodeLen) = sXTRNOver


                Else
                    Mid$(SortArray(SortSub), XGroupLen + 1, FullItemCodeLen) = sXItemCode
                End If

                Mid$(SortArray(SortSub), XGroupLen + FullItemCodeLen + 1, 5) = sXSub

            End If

            If SortByTurnover And Not (SortbyItem Or SortByGroup Or SortBySupplier) Then
                Mid$(SortArray(SortSub), 1, 10) = sXTRNOver
                Mid$(SortArray(SortSub), 11, FullItemCodeLen) = sXItemCode
                Mid$(SortArray(SortSub), 10 + FullItemCodeLen + 1, 5) = sXSub
            End If

        Next ArySub

        ' TotSortSub is the number of keys made; zero means every ticked item was dropped by the
        ' list filter.
        TotSortSub = SortSub

        If TotSortSub = 0 Then
            N = MsgBox("No entries found matching the selection details", vbOKCancel, "No entries found")
        Else

            ' Sorts the keys in place between positions 1 and TotSortSub, in the direction given
            ' by sSortOrder.
            QSort(SortArray, 1, TotSortSub, sSortOrder)

            'Pass file type to be output here
            OutputFileType = "EXCEL"
            'Prepare output file

            GetOutputFileName(ExitOkay, OutputFileType)
            If ExitOkay = True Then
                PrintToPrinter = 0
                PrintToFile = True
                ExcelFile = True
                ExcelOutputFile = True
            Else
                Exit Sub
            End If

            'required as will claim memory if needed
            OpenExcelFile(XLAPP, XLWB, XLWS, "L")

            XLRow = 1
            ExcelFile = True
            ShowPrtDialog = False

            SortSub = 0

            ' Each pass handles one sorted key, and NoMore is set when the keys run out.
            Do

                TotSales = 0
                TotCost = 0
                TotProfit = 0
                ItemOkay = False
                'Force new location total to be skipped

                LocnSub = 0

                SortSub = SortSub + 1
                If SortSub > TotSortSub Then
                    NoMore = True
                Else

                    If PrintToFile And ProgressShowing = False Then
                        Progress.PBar.Minimum = 0
                        Progress.PBar.Maximum = TotSortSub
                        Progress.Text = "Writing to Excel ..."
                        Progress.Show()
                        ProgressShowing = True
                    End If


                    ' Gets the item's array index back from the last five characters of the key;
                    ' Val skips the padding spaces.
                    ArySub = Val(Right$(SortArray(SortSub), 5))

                    sCrtItemCode = AryItemCode(ArySub)
                    sCrtItemName = AryItemName(ArySub)
                    ItemSub = AryItemSub(ArySub)

                    ' Keys whose item has an empty code are left out of the output.
                    If sCrtItemCode = "" Then
                        ItemOkay = False
                    Else

                        XForecastSales = CStr(ArySupply(ArySub))

                        SupplSub = ArySupplSub(ArySub)

                        If SupplSub > 0 Then
                            sXSupplName = ArySupplName(SupplSub)
                        Else
                            sXSupplName = "No Supplier"
                        End If

                        ' Items with no group stored get "Group not Allocated" as their display or
                        ' sort group.
                        If ShowList > 0 Then
                            sShowGroup = AryShowGroup(ArySub)
                            If sShowGroup = "" Then sShowGroup = "Group not Allocated"
                        End If

                        If SortList > 0 Then
                            sSortGroup = ArySortGroup(ArySub)
                            If sSortGroup = "" Then sSortGroup = "Group not Allocated"
                        End If


                        ' Without a category, orders come from the summed order totals and the
                        ' first matching transaction gives sales, cost and quantity.
                        If SelectedCatgySub = 0 Then

                            'calc orders
                            PurchaseOrderQtyV = AryPurchaseOrderQty(ArySub)
                            'calc orders
                            SalesOrderQtyV = ArySalesOrderQty(ArySub)


                            TotOnHand = QtyOnHand1(ItemSub)
                            TotOnHand1 = QtyOnHand1(ItemSub)

                            '21/05/06
                            TotMthlySales = AryMonthlyQty(ArySub)
                            TotSupply = ArySupply(ArySub)


                            TrnSub = 0
                            For I = 1 To TranTotSalesSub
                                If TranItemSub(I) = ItemSub Then
                                    TrnSub = I
                                    Exit For
                                End If
                            Next I
                            If TrnSub > 0 Then
                                TotSales = TranSalesValue(TrnSub)
                                TotCost = TranCosCost(TrnSub)

                                TotQtySold = TranSalesQty(TrnSub)

                                If ArySellUnitQty(ArySub) > 0 Then
                                    TotQtySold = TotQtySold * ArySellUnitQty(ArySub)
                                End If

                            Else
                                TotSales = 0
                                TotCost = 0
                                TotQtySold = 0
                            End If

                        End If


                        ' With a category, both on-hand figures come from the location arrays, and
                        ' orders come from the matching category transaction instead of the item
                        ' totals.
                        If SelectedCatgySub > 0 Then

                            If CatgyCode(SelectedCatgySub) = "NI" Then
                                TotOnHand = QtyOnHand1(ItemSub)
                            Else
                                TotOnHand = QtyOnHand2(ItemSub)
                            End If


                            TotOnHand1 = QtyOnHand1(ItemSub)
                            TotOnHand2 = QtyOnHand2(ItemSub)

                            '21/05/06
                            TotMthlySales = AryMonthlyQty(ArySub)
                            TotSupply = ArySupply(ArySub)

                            '21/05/06

                            TrnSub = 0
                            For I = 1 To TranTotSalesSub

                                If TranItemSub(I) = ItemSub And TranCatgySub(I) = SelectedCatgySub Then
                                    TrnSub = I
                                    Exit For
                                End If

                            Next I

                            If TrnSub > 0 Then
                                TotSales = TranSalesValue(TrnSub)

                                'calc orders
                                PurchaseOrderQtyV = TranPurchaseOrderQty(TrnSub)
                                'calc orders
                                SalesOrderQtyV = TranSalesOrderQty(TrnSub)


                                TotCost = TranCosCost(TrnSub)

                                TotQtySold = TranSalesQty(TrnSub)

                                If ArySellUnitQty(ArySub) > 0 Then
                                    TotQtySold = TotQtySold * ArySellUnitQty(ArySub)
                                End If

                            Else
                                TotSales = 0
                                TotCost = 0
                                TotQtySold = 0

                                'calc orders
                                PurchaseOrderQtyV = 0
                                'calc orders
                                SalesOrderQtyV = 0

                            End If

                        End If



                        ' Order quantities are changed to base units with the buy and sell unit
                        ' sizes, in the same way as quantity sold.
                        If AryBuyUnitQty(ArySub) > 0 Then
                            PurchaseOrderQtyV = PurchaseOrderQtyV * AryBuyUnitQty(ArySub)
                        End If


                        If ArySellUnitQty(ArySub) > 0 Then
                            SalesOrderQtyV = SalesOrderQtyV * ArySellUnitQty(ArySub)
                        End If


                        ' Each figure goes through PrepareFigs, which returns its formatted text
                        ' in FmtStr; FmtLen is reset before each call because the widths are
                        ' different.
                        FmtStr = CStr(TotSales)
                        PrepareFigs(FmtStr, 0, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sTotalSales = FmtStr

                        FmtStr = CStr(TotCost)
                        PrepareFigs(FmtStr, 0, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sTotalCostV = FmtStr

                        ' Margin = sales − cost, e.g. 500 − 320 = 180.
                        TotMargin = TotSales - TotCost

                        FmtStr = CStr(TotMargin)
                        PrepareFigs(FmtStr, 0, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sTotalMargin = FmtStr

                        FmtStr = LTrim$(Str(TotQtySold))
                        If DecimalsForQty = 0 Then
                            FmtDecimals = True
                        Else
                            FmtDecimals = DecimalsForQty
                        End If

                        FmtLen = 6
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sTotalQty = FmtStr

                        '06/05/06
                        FmtStr = CStr(TotOnHand1)

                        If DecimalsForQty = 0 Then
                            FmtDecimals = True
                        Else
                            FmtDecimals = DecimalsForQty
                        End If

                        FmtLen = 8
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sTotOnHand = FmtStr


                        '21/05/06 - changed from 15/05/06
                        FmtStr = CStr(TotMthlySales)

                        ' 22/12/07

                        If DecimalsForQty = 0 Then
                            FmtDecimals = True
                        Else
                            FmtDecimals = DecimalsForQty
                        End If


                        FmtLen = 8
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sPrpdQty = FmtStr

                        FmtStr = CStr(TotSupply)

                        FmtDecimals = True
                        FmtLen = 8
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sBuyQty = FmtStr


                        '07/08/06

                        If SeparateOrderCols Then

                            TotV = SalesOrderQtyV
                            FmtStr = CStr(TotV)
                            If DecimalsForQty = 0 Then
                                FmtDecimals = True
                            Else
                                FmtDecimals = DecimalsForQty
                            End If

                            FmtLen = 5
                            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                            sSalesOrderQty = FmtStr

                            TotV = PurchaseOrderQtyV
                            FmtStr = CStr(TotV)
                            If DecimalsForQty = 0 Then
                                FmtDecimals = True
                            Else
                                FmtDecimals = DecimalsForQty
                            End If

                            FmtLen = 5
                            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                            sPurchOrderQty = FmtStr


                        Else
                            ' Net orders = purchase orders − sales orders, e.g. 10 − 4 = 6; a
                            ' negative value means more is owed to customers than is on order.
                            TotSalesOrdersQty = PurchaseOrderQtyV - SalesOrderQtyV
                            FmtStr = CStr(TotSalesOrdersQty)

                            FmtDecimals = True

                            FmtLen = 6
                            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                            sBalOnOrder = FmtStr

                        End If


                        sX = sCrtItemCode

                        'Add Orders and Calc Available in the right order

                        TotAvailableV = TotOnHand + PurchaseOrderQtyV - SalesOrderQtyV

                        FmtStr = CStr(TotAvailableV)
                        If DecimalsForQty = 0 Then
                            FmtDecimals = True
                        Else
                            FmtDecimals = DecimalsForQty
                        End If

                        FmtLen = 5
                        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                        sAvailableQty = FmtStr
                        ' A zero balance is shown as a plain "0" instead of the formatted text.
                        If TotAvailableV = 0 Then sAvailableQty = "0"


                        ' Example: forecast 3 months × 20 = 60; available 70 leaves 10, which is
                        ' not above a minimum of 15, so the requirement rises to 15 and then to a
                        ' default order of 24; with 100 available, 40 is left and nothing is
                        ' required.
                        ForecastSales = StockSaleMonths * TotMthlySales

                        UnitsLeft = TotAvailableV - ForecastSales
                        If UnitsLeft > AryMinimumLevel(ArySub) Then
                            XRequired = 0

                        Else

                            XRequired = UnitsLeft
                            If XRequired < AryMinimumLevel(ArySub) Then XRequired = AryMinimumLevel(ArySub)
                            If XRequired < AryDefaultOrder(ArySub) Then XRequired = AryDefaultOrder(ArySub)
                        End If

                        Roundup(XRequired, 0)

                        ' A zero requirement leaves the cell empty.
                        If XRequired > 0 Then
                            sRequired = CStr(XRequired)
                        Else
                            sRequired = ""
                        End If

                        If SelectedList > 0 Then
                            sSelectGroup = Left$(ArySelectGroup(ArySub), SelectTypeLen)
                        End If

                        If ShowCustomList Then sShowGroup = AryShowGroup(ArySub)

                        If ShowAverageCost Then XAvCost = AryAvCost(ArySub)


                        If ShowSupplierItem Then sSupplItemNo = ArySupplItemNo(ArySub)

                        ItemOkay = False


                        'Write values here

                        If TotSales <> 0 Or TotQtySold <> 0 Or IncludeNoSales Then ItemOkay = True
                        If TotOnHand <> 0 Or IncludeItemsZeroStock Or ItemOkay Then ItemOkay = True

                        '22/02/03

                        '21/03/03 added pd and order check to check Okay
                        If PurchaseOrderQtyV <> 0 Or SalesOrderQtyV <> 0 Then ItemOkay = True

                        ' With a category chosen, the item is shown only when it has a transaction
                        ' in that category, whatever the tests above decided.
                        If SelectedCatgySub > 0 Then
                            ItemSub = ArySub
                            Okay = False
                            For I = 1 To TranTotSalesSub
                                If TranItemSub(I) = ItemSub And TranCatgySub(I) = SelectedCatgySub Then
                                    Okay = True
                                    Exit For
                                End If
                            Next I
                            If Okay = True Then ItemOkay = True

                            If Okay = False Then ItemOkay = False

                        End If

                        If PrintToFile Then
                            Progress.PBar.Value = SortSub
                            Application.DoEvents()
                        End If

                    End If

                End If

                If NoMore Then Exit Do

                If ItemOkay = True Then

                    ' A full page sets NewPage, and DoNewPage then writes a fresh heading.
                    If TotLines >= RptLines Then
                        NewPage = True
                        NeedHdg = False
                    End If

                    ' When each supplier or group gets its own page, its name becomes the second
                    ' heading line.
                    If NewPageFlag Then

                        If SortBySupplier Then
                            HdgText2 = sXSupplName

                        End If

                        If SortByGroup Then
                            HdgText2 = sSortGroup

                        End If
                    End If

                    If NeedHdg Or NewPage Then DoNewPage(TotLines, PrintType)

                    If PrtCancelled Then Exit Do

                    ' In Demo run mode, output stops once more than 30 lines are written unless
                    ' Lorlaro is set. The sCeasePrinting text marks where it stopped.
                    If RunMode = "Demo" And TotLines > 30 And Not Lorlaro Then
                        XLRow = XLRow + 1
                        XLWS.Cells(XLRow, "A").Value = sCeasePrinting
                        PrtCancelled = True
                        Exit Do
                    End If

                    ' Every written row is set to Calibri 10 from column A to the last active
                    ' column.
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Name = "Calibri"
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Size = 10

                    ' On a change of supplier, the previous supplier's subtotal is printed first;
                    ' the totals are only added after each row, so they cover only the earlier
                    ' supplier's rows.
                    If SortBySupplier Then
                        If sXSupplName <> sLastSupplName Then

                            If sLastSupplName <> "" Then
                                TotalSales = SupplTotSales
                                TotalCost = SupplTotCost
                                '19/02/03
                                TotalUnits = SupplTotUnits

                                TotalOnHand = SupplTotOnHand
                                TotalOnHand2 = SupplTotOnHand2


                                '21/05/06
                                TotalSOHValue = SupplSOHValue

                                TotLineType = "Supplier Totals"
                                PrintSTSummary(TotalSales, TotalCost, TotalUnits, TotalOnHand, TotalSOHValue, TotLineType, sLastItemCode, TotLines)

                            End If

                            ' With NewPageFlag, each new supplier after the first starts a page
                            ' with a fresh heading; otherwise its name is written on a row of its
                            ' own.
                            If NewPageFlag Then
                                If SomethingPrinted Then
                                    NewPage = True
                                    NeedHdg = True
                                    PageNbr = 0
                                    XLRow = XLRow + 1
                                End If

                                If NeedHdg Or NewPage Then DoNewPage(TotLines, PrintType)

                            Else
                                'single line feed between other elements
                                XLWS.Cells(XLRow, "A").Value = sXSupplName

                                XLRow = XLRow + 1
                            End If


                            sLastSupplName = sXSupplName

                            ' The supplier totals are cleared only after the break has been
                            ' printed, so the new supplier starts counting from zero.
                            SupplTotSales = 0
                            SupplTotCost = 0
                            SupplTotUnits = 0
                            SupplTotOnHand = 0
                            SupplTotOnHand2 = 0
                            SupplSOHValue = 0

                        End If
                    End If

                    ' Group breaks work in the same way as supplier breaks, using sSortGroup and
                    ' the Group* totals.
                    If SortByGroup Then
                        If sSortGroup <> sLastGroupName Then
                            If sLastGroupName <> "" Then
                                TotalSales = GroupTotSales
                                TotalCost = GroupTotCost
                                '19/02/03
                                TotalUnits = GroupTotUnits

                                TotalOnHand = GroupTotOnHand
                                TotalOnHand2 = GroupTotOnHand2

                                '21/05/06
                                TotalSOHValue = GroupSOHValue

                                TotLineType = "Group Totals"
                                PrintSTSummary(TotalSales, TotalCost, TotalUnits, TotalOnHand, TotalSOHValue, TotLineType, sLastItemCode, TotLines)

                            End If

                            If NewPageFlag Then
                                If SomethingPrinted Then
                                    NewPage = True
                                    NeedHdg = True
                                    PageNbr = 0
                                    XLRow = XLRow + 1
                                End If

                                If NeedHdg Or NewPage Then DoNewPage(TotLines, PrintType)

                            Else
                                'single line feed between other elements
                                XLWS.Cells(XLRow, "A").Value = sSortGroup

                                XLRow = XLRow + 1
                            End If


                            sLastGroupName = sSortGroup

                            GroupTotSales = 0
                            GroupTotCost = 0
                            GroupTotUnits = 0
                            GroupTotOnHand = 0
                            GroupTotOnHand2 = 0
                            GroupSOHValue = 0

                        End If
                    End If

                    ' Repeating headings puts the supplier or group name in column A of every row.
                    If RepeatHeadings Then

                        If SortBySupplier Then
                            XLWS.Cells(XLRow, "A").Value = sXSupplName
                        End If


                        If SortByGroup Then
                            XLWS.Cells(XLRow, "A").Value = sSortGroup
                        End If

                    End If

                    ' The leading apostrophe makes Excel keep the code as text, so leading zeros
                    ' and codes that look like numbers are not changed.
                    XLWS.Cells(XLRow, ItemCodeCol).Value = "'" & sCrtItemCode
                    XLWS.Cells(XLRow, ItemNameCol).Value = sCrtItemName

                    If ShowCustomList Then XLWS.Cells(XLRow, ShowListCol).Value = sShowGroup


                    XLWS.Cells(XLRow, SalesCol).Value = sTotalSales
                    XLWS.Cells(XLRow, UnitsCol).Value = sTotalQty
                    XLWS.Cells(XLRow, AverageCol).Value = sPrpdQty
                    XLWS.Cells(XLRow, OnHandCol).Value = sTotOnHand

                    If EVLELORUserFlag And SelectedCatgySub > 0 Then
                        XLWS.Cells(XLRow, OnHand2Col).Value = CStr(TotOnHand2)
                    End If



                    If RptNo = "INVAVL" Then


                        XLWS.Cells(XLRow, SupplyCol).Value = sBuyQty


                        If SeparateOrderCols Then


                            XLWS.Cells(XLRow, SalesOrderCol).Value = sSalesOrderQty
                            XLWS.Cells(XLRow, PurchOrderCol).Value = sPurchOrderQty
                            XLWS.Cells(XLRow, AvailableCol).Value = sAvailableQty


                        Else
                            XLWS.Cells(XLRow, NetOrderCol).Value = sBalOnOrder
                            If ShowList = 0 Then XLWS.Cells(XLRow, AvailableCol).Value = sAvailableQty
                        End If


                        XLWS.Cells(XLRow, ReOrderCol).Value = CStr(AryMinimumLevel(ArySub))
                        XLWS.Cells(XLRow, DefaultOrderCol).Value = CStr(AryDefaultOrder(ArySub))


                        '19/06/06
                        If TotAvailableV < AryMinimumLevel(ArySub) Then
                            ' A pink fill on the available cell marks stock that is below the
                            ' reorder level.
                            XLWS.Range(XLWS.Cells(XLRow, AvailableCol), XLWS.Cells(XLRow, AvailableCol)).Interior.Color = RGB(255, 204, 204)
                        End If


                        XLWS.Cells(XLRow, RequiredCol).HorizontalAlignment = Excel.Constants.xlCenter

                        XLWS.Cells(XLRow, RequiredCol).Value = sRequired

                        If ShowAverageCost Then
                            XLWS.Cells(XLRow, UnitCostCol).Value = CStr(XAvCost)

                        End If

                        If ShowSupplierItem Then
                            XLWS.Cells(XLRow, SupplItemCol).Value = "'" & sSupplItemNo

                        End If


                    End If


                    ' The row counter moves on after every item row; SomethingPrinted tells the
                    ' end-of-report code whether totals are needed.
                    XLRow = XLRow + 1

                    SomethingPrinted = True

                    ' With a list selected, PrintType is set and passed to DoNewPage on the next
                    ' heading.
                    If SelectedList > 0 Then
                        PrintType = True
                    End If

                    ' The row's figures are added to the group, supplier and grand totals only
                    ' after it is written, which the break logic above depends on.
                    GroupTotSales = GroupTotSales + TotSales
                    GroupTotCost = GroupTotCost + TotCost

                    '19/02/03
                    GroupTotUnits = GroupTotUnits + TotQtySold
                    GroupTotOnHand = GroupTotOnHand + TotOnHand1
                    GroupTotOnHand2 = GroupTotOnHand2 + TotOnHand2

                    '21/05/06
                    TotSOHValue = AryAvStockValue(ArySub)
                    GroupSOHValue = GroupSOHValue + TotSOHValue

                    SupplTotSales = SupplTotSales + TotSales
                    SupplTotCost = SupplTotCost + TotCost

                    '19/02/03
                    SupplTotUnits = SupplTotUnits + TotQtySold
                    SupplTotOnHand = SupplTotOnHand + TotOnHand1
                    SupplTotOnHand2 = SupplTotOnHand2 + TotOnHand2

                    '21/05/06
                    SupplSOHValue = SupplSOHValue + TotSOHValue

                    GrTotSales = GrTotSales + TotSales
                    GrTotCost = GrTotCost + TotCost

                    '19/02/03
                    GrTotUnits = GrTotUnits + TotQtySold
                    GrTotOnHand = GrTotOnHand + TotOnHand1
                    GrTotOnHand2 = GrTotOnHand2 + TotOnHand2

                    '21/05/06
                    GrTotSOHValue = GrTotSOHValue + TotSOHValue

                End If

                If PrtCancelled Then Exit Do

            Loop


            'Only call the following missing elements for Groups if report has not been aborted.

            If ProgressShowing = True Then
                Progress.Close()
                ProgressShowing = False

            End If

            ' Closing totals are written only when output finished normally and at least one row
            ' was printed.
            If Not PrtCancelled Then
                If SomethingPrinted Then

                    ' The last supplier or group never gets a break, so its subtotal is printed
                    ' here.
                    If SortBySupplier Or SortByGroup Then

                        If SortBySupplier Then
                            If sLastSupplName <> "" Then
                                TotalSales = SupplTotSales
                                TotalCost = SupplTotCost
                                '19/02/03
                                TotalUnits = SupplTotUnits

                                TotalOnHand = SupplTotOnHand

                                '21/05/06
                                TotalSOHValue = SupplSOHValue

                                TotLineType = "Supplier Totals"
                                PrintSTSummary(TotalSales, TotalCost, TotalUnits, TotalOnHand, TotalSOHValue, TotLineType, sLastItemCode, TotLines)

                            End If


                        End If


                        If SortByGroup Then
                            If sLastGroupName <> "" Then

                                TotalSales = GroupTotSales
                                TotalCost = GroupTotCost
                                '19/02/03
                                TotalUnits = GroupTotUnits

                                TotalOnHand = GroupTotOnHand

                                '21/05/06
                                TotalSOHValue = GroupSOHValue

                                TotLineType = "Group Totals"
                                PrintSTSummary(TotalSales, TotalCost, TotalUnits, TotalOnHand, TotalSOHValue, TotLineType, sLastItemCode, TotLines)

                            End If
                        End If


                    End If


                    ' Grand totals are left out when each supplier or group has its own page.
                    If Not NewPageFlag Then
                        TotalSales = GrTotSales
                        TotalCost = GrTotCost
                        '19/02/03
                        TotalUnits = GrTotUnits

                        TotalOnHand = GrTotOnHand

                        '21/05/06
                        TotalSOHValue = GrTotSOHValue


                        ' "GT" is passed to PrintSTSummary as the item code for the grand-total
                        ' line.
                        sLastItemCode = "GT"
                        TotLineType = "Grand Totals"

                        PrintSTSummary(TotalSales, TotalCost, TotalUnits, TotalOnHand, TotalSOHValue, TotLineType, sLastItemCode, TotLines)

                        ' The stock-turn report adds a note under the totals because the stock
                        ' value used is today's, not the value over the period.
                        If RptNo = "INVST" Then
                            XLRow = XLRow + 1
                            XLWS.Cells(XLRow, "A").value = "Note:  The Stock Turn result should be used as a guide only, as Stock on Hand value is current."
                            XLRow = XLRow + 1
                        End If


                    End If


                Else
                    sTxt = "No output to print for Report "
                    iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
                End If
            Else
                sTxt = "No output to print for Report "
                iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")


            End If
            ' MainWrapup runs after any output finishes, cancelled or not, but not when no sort
            ' keys were made.
            MainWrapup()
        End If
    End Sub
End Module
