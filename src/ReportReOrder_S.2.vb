' Builds an Excel reorder report for active items. It resets shared report state, asks for dates
' and options, and, when sales or consumption drive demand, asks the user to pick one supplier. It
' then reads items, stock by location, sales orders, invoices, built items and purchase orders
' into module-level arrays. A first pass scores each item and offers the ones that qualify in a
' tick-box dialog, and the ticked inventory items are sorted by code. A second pass writes a block
' of formulas per shown item on the "ReOrder Report" sheet, plus rows on a "ReOrder File" sheet
' that point back into it. The routines called here share globals, so order matters: the readers
' run before LoadPriorSales, which runs before SetupAlgorithmValues and ComputeAlgorithmQty for
' the same item.
#Region " Imports "

Imports CargoManager.Common_Library
Imports CargoManager.AllCommonStuff
Imports CargoManager.CommonConstants
Imports CargoManager.CommonRoutines
Imports CargoManager.CommonStructures
Imports CargoManager.DataTransfer
Imports CargoManager.Main
Imports Microsoft.Office.Interop.Excel

#End Region


Partial Module ReportReOrder_S

    ''' <summary>
    ''' Runs the whole report in one call. Every Exit Sub in the body comes before the workbook is
    ''' opened, so a cancel, an Escape during reading or an empty result never leaves a half-built
    ''' sheet; the two tick-box cancels call MainWrapup before leaving.
    ''' </summary>
    Public Sub ReOrder_Active_Module(ByRef RptNo As String)

        ' Purchase counters restart at zero for each run; the purchase loops further down walk 1
        ' To TotPurchSub, so a stale count would replay records from an earlier run.
        TotPurchSub = 0
        MaxPurchSub = 0
        DT_ResetPurchArrays()

        TotMthSalesSub = 0
        MaxMthSalesSub = 0
        ' ReDim to an upper bound of 0 discards any monthly-sales entries left by an earlier run,
        ' matching the counters just reset to 0.
        ReDim MonthSalesMth(MaxMthSalesSub)
        ReDim MonthSalesItemSub(MaxMthSalesSub)
        ReDim MonthSalesLocnIdent(MaxMthSalesSub)
        ReDim MonthSalesQty(MaxMthSalesSub)
        ReDim MonthSalesAmt(MaxMthSalesSub)

        MaxLocnSub = 0
        TotLocnSub = 0

        ' The second dimension runs 0 To 12 so months can be indexed 1 to 12 directly, as the
        ' sales grid does with LocnSalesMthQty(LocnSub, MthNbr).
        ReDim LocnSalesMthQty(MaxLocnSub, 12)
        ReDim LocnSalesMthAmt(MaxLocnSub, 12)

        ' PriorItemSales gets 1001 rows of 13 month slots, and MaxRowSub records that upper bound.
        MaxRowSub = 1000
        ReDim PriorItemSales(MaxRowSub, 12)

        MaxShipSub = 0
        TotShipSub = 0
        ReDim ShipRecordRead(MaxShipSub)

        If BodyFont = 0 Then BodyFont = 9 'Font Size for printing (smaller will fit more on the page)

        DaysinMth = 30

        ' Paging and printing flags are reset here. ShowPrtDialog starts at -1 but is set to False
        ' just before the item loop.
        ExcelFile = 0
        sLastLD = "" 'PAD reports printing
        NewPage = 0
        NeedHdg = -1
        PageNbr = 0
        PrtCancelled = 0
        PrtCancelled = 0
        ShowPrtDialog = -1
        sLastSortFlag = ""
        SomethingPrinted = 0
        SortSub = 0
        TotLines = 0
        TotArySub = 0
        TotRptSub = 0
        TotSortRecs = 0
        TotInvceSub = 0
        MaxInvceSub = 0
        TotSaleLineSub = 0
        MaxSaleLineSub = 0

        ' EVLELOROrdering is switched on only for this one company serial number. Nothing here
        ' turns it off, so otherwise it keeps whatever value it already had.
        If CompanySerialNumber = "642272485044" Then
            EVLELOROrdering = True
        End If

        ' Start dates are set first. SetDatesForODBC then fills the ODBC, API, YMD and
        ' financial-year variables passed to it, and GetFlippedDates works from sFromDate and
        ' sToDate.
        ReportReOrder.SetStartDates()

        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate,
                              sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        sX = ReportDate

        'Get date range and other options for selecting the records
        FilterReOrderSingle.ShowDialog()
        ' Dialogs report a cancel through the shared ExitOkay flag, which this routine tests after
        ' each of its dialogs.
        If ExitOkay = False Then Exit Sub


        ' The location count held in TotLocnSub after this call sizes every per-location row and
        ' column in the sheet layout below.
        GetLocations(TotLocnSub, MaxLocnSub)  'build an array containing the warehouse locations

        ' Suppliers are read only while SuppliersHaveBeenReadByID is False, so a run can reuse
        ' supplier arrays from an earlier read.
        If SuppliersHaveBeenReadByID = False Then
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
            If EscapeKeyPressed = True Then Exit Sub
        End If

        ' Without suppliers no item could be matched to one, so the run stops here.
        If TotSupplSub = 0 Then
            sTxt = "No Suppliers found for this report "
            iMsgR = CShort(MsgBox(sTxt, vbOKOnly, "No Suppliers for report"))
            Exit Sub
        End If

        ' Cleared here and set again only after a supplier is picked, so the supplier filter in
        ' the selection pass applies only when the pick dialog ran.
        SuppliersAreSelected = False

        'if doing inventory only then this sets the Inventory properties of the Items against the Suppliers only
        If (UseSales Or UseBuiltItems) <> 0 Then

            ' The tick array is indexed from 1, with slot k matching ArySupplName(k).
            ReDim AryTBSupplierSelected(TotSupplSub)

            'build the group box based on the suppliers
            FilterTickBoxes.LstGroup.Items.Clear()
            TickBoxEntries = 0
            ' Each list entry carries its supplier index next to the name, which ties a tick to a
            ' position in AryTBSupplierSelected.
            For SupplSub = 1 To TotSupplSub
                sCrtSupplName = ArySupplName(SupplSub)
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sCrtSupplName, SupplSub))
                TickBoxEntries = CShort(TickBoxEntries + 1)
            Next SupplSub

            ' Repeats until exactly one supplier is ticked. Cancelling wraps up and leaves the
            ' routine instead.
            Do
                ' Cleared on each pass, so a refused pick leaves no tick behind.
                ReDim AryTBSupplierSelected(TotSupplSub)
                ' The dialog is configured through these shared properties, and its load handler
                ' is then called explicitly before the modal ShowDialog.
                FilterTickBoxes.TotTBSub = TickBoxEntries
                FilterTickBoxes.CurrentArray = "REORDER-SP"
                FilterTickBoxes.Text = "Suppliers"
                FilterTickBoxes.LblHeading.Text = "Select your Suppliers"
                FilterTickBoxes.CanPreSelect = -1
                FilterTickBoxes.Showing = -1

                FilterTickBoxes.FilterTickBoxes_Load(Nothing, New EventArgs)
                FilterTickBoxes.ShowDialog()

                If ExitOkay = False Then
                    MainWrapup()
                    Exit Sub
                End If

                ' NbrSelected is read after the dialog closes. Any other count, including 0, shows
                ' the warning and prompts again.
                If NbrSelected = 1 Then Exit Do
                sTxt = "Please select only ONE Supplier "
                iMsgR = CShort(MsgBox(sTxt, vbOKOnly, "Only one Supplier"))
                ItemOkay = False
            Loop

            SuppliersAreSelected = True

            ' With exactly one tick, this loop leaves SelectedSupplierSub at that supplier's
            ' index, which the no-items message uses.
            For SupplSub = 1 To TotSupplSub
                If AryTBSupplierSelected(SupplSub) = True Then SelectedSupplierSub = SupplSub
            Next SupplSub
        End If

        ' InventoryOnly and ActiveOnly are set just before ReadItemsByID, which leaves the item
        ' count in TotItemSub.
        InventoryOnly = False
        ActiveOnly = True
        ReadItemsByID(MaxItemSub, TotItemSub)
        ' Either an Escape during reading or a cancel inside the read stops the report.
        If EscapeKeyPressed = True OrElse ExitOkay = False Then Exit Sub

        FullItemsHaveBeenRead = True

        ' An empty item list ends the run before any per-item arrays are sized.
        If TotItemSub = 0 Then
            N = CInt(MsgBox("No Items found for the selected Supplier " & ArySupplName(SelectedSupplierSub), vbOKCancel, "No matching Items"))
            Exit Sub
        End If

        ' ReDim without Preserve resets every slot, so buy dates, final quantities and sales or
        ' built totals cannot carry over from an earlier run.
        ReDim AryItemBuyDate(TotItemSub)
        ReDim AryItemBuyPrice(TotItemSub)
        ReDim ItemFinalQty(TotItemSub)
        ReDim ItemSalesQty(TotItemSub)
        ReDim ItemBuiltQty(TotItemSub)

        ' Stock by location is read only when it has not been read already.
        If StockByLocationHaveBeenRead = False Then ReportINVLCN.ReadStockbyLocation()

        ReDim SpecialItemSupplierSub(TotItemSub)
        'For item sub 1 To TotItemsub,find the correct AryCardSupplier() sub and save it in the 'LastID data
        For ItemSub = 1 To TotItemSub

            ' Binary search finds matches only when ArySupplUID is in ascending order. A positive
            ' result is a hit; otherwise the slot keeps the 0 it got from the ReDim above.
            sCrtSupplUID = ItemSupplierUID(ItemSub)
            SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)

            If SupplSub > 0 Then SpecialItemSupplierSub(ItemSub) = SupplSub

        Next ItemSub

        ' The shipping-terms dialog appears only when shipping records are wanted and no shipping
        ' file has been chosen yet.
        If IncludeShippingRecords And ShippingFile = "" Then
            FilterFileTerms.ShowDialog()
            If ExitOkay = False Then Exit Sub
        End If

        ShipDirection = "IN"

        ' DateSetFlag is changed before each reader runs, naming the kind of record being loaded;
        ' only the ORDERS pass calls SetDateRange here.
        DateSetFlag = "ORDERS"
        ReportReOrder.SetDateRange()
        ReadSalesOrders() 'which will then set this array
        If EscapeKeyPressed = True Then Exit Sub

        If UseSales <> 0 Then
            DateSetFlag = "SALES"
            ReportReOrder.Read_SaleInvoices()
            If EscapeKeyPressed = True Then Exit Sub

        End If

        If UseBuiltItems Then
            ' LastMthSalesSub keeps the monthly-sales count as it stood before ReadBuiltItems
            ' runs, so sales entries and built entries can be told apart.
            LastMthSalesSub = CShort(TotMthSalesSub)
            DateSetFlag = "BUILT"
            ReadBuiltItems()
            If EscapeKeyPressed = True Then Exit Sub
        End If

        sX = sToDate

        ' sToDate is sliced by fixed positions as dd/mm/yyyy.
        sYY = Mid(sX, 7, 4)
        sMM = Mid(sX, 4, 2)
        sDD = Mid(sX, 1, 2)
        YY = CShort(Val(sYY))
        MM = CShort(Val(sMM))
        DD = CShort(Val(sDD))

        ' The month moves three on and rolls into the next year past December. For example, a
        ' to-date in November gives month 14, so the year goes up by one and the month becomes 2;
        ' the day becomes MthDays for that month.
        MM = CShort(MM + 3)
        If MM > 12 Then
            YY = CShort(YY + 1)
            MM = CShort(MM - 12)
        End If
        DD = MthDays(MM)

        sYY = CStr(YY)
        sMM = CStr(MM)
        If Len(sMM) < 2 Then sMM = "0" & sMM

        sDD = CStr(DD)

        ' The month is zero-padded but the day is not. This end date is in place for
        ' ReOrder_ReadPurchaseOrders and is overwritten again for the sales check that follows.
        sAPIToDatePlusOne = sYY & "-" & sMM & "-" & sDD

        ReportReOrder.ReOrder_ReadPurchaseOrders()
        If EscapeKeyPressed = True Then Exit Sub

        If UseSales <> 0 Then

            ' CheckValOH is zeroed and the API window is switched to the check range before
            ' ReadSimpleItemSales. The total it leaves is shown for reconciliation, and answering
            ' No ends the run.
            CheckValOH = 0
            sAPIFromDate = CheckFromDate
            sAPIToDatePlusOne = CheckToDatePlusOne


            ReadSimpleItemSales()
            If EscapeKeyPressed = True Then Exit Sub

            sX = sXFromDate
            sX1 = sXToDate

            sTxt = "For " & CheckFromDate & " to " & CheckToDate & " the total Sales Total = $" & CheckValOH & vbCrLf & vbCrLf
            sTxt = sTxt & "  This should match the total from the MYOB report: " & vbCrLf
            sTxt = sTxt & "      '" & "Analyse Sales [Item]'" & vbCrLf
            sTxt = sTxt & "  Do you want to print the report?"
            N = CInt(MsgBox(sTxt, vbYesNo, "Sales Total"))
            If N = vbNo Then Exit Sub
        End If


        ' Item tick state and the UID per entry are sized to the item count; TickBoxUID is filled
        ' only for items added to the list.
        ReDim AryTBItemSelected(TotItemSub)
        ReDim TickBoxUID(TotItemSub)

        'build the group box based on the item records
        FilterTickBoxes.LstGroup.Items.Clear()
        TickBoxEntries = 0

        ' Selection pass: each item is scored, and only those that pass the activity, supplier,
        ' list and quantity checks are offered for ticking.
        For ItemSub = 1 To TotItemSub

            sCrtItemCode = ItemCode(ItemSub)
            ItemOkay = True


            'establish the sales count and quantity from the saleinvoices and various sales files

            LoadPriorSales(ItemSub)

            ' Items with no activity of the measured kind are skipped. With both modes set, an
            ' item needs sales or builds; with one mode, that one must be non-zero; with neither
            ' mode, nothing is skipped here.
            If (UseSales And UseBuiltItems) Then
                If ItemSalesQty(ItemSub) = 0 And ItemBuiltQty(ItemSub) = 0 Then Continue For
            ElseIf UseSales Then
                If ItemSalesQty(ItemSub) = 0 Then Continue For
            Else
                If UseBuiltItems Then
                    If ItemBuiltQty(ItemSub) = 0 Then Continue For
                End If
            End If

            sCrtSupplUID = ItemSupplierUID(ItemSub)
            SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)

            ' An item without a matching supplier is excluded. When sales drive the report,
            ' inventory items raise a warning while MsgTimes is below 6, and answering No ends the
            ' run.
            If SupplSub <= 0 Then

                If UseSales Then 'For consumption - do not show the warning

                    If ItemInventory(ItemSub) = "Y" AndAlso MsgTimes < 6 Then
                        sTxt = "There is no Supplier set up for Item " & ItemCode(ItemSub) & vbCrLf
                        sTxt += "  Do you want to continue?"
                        N = CInt(MsgBox(sTxt, vbYesNo, "No Supplier for Item"))
                        If N = vbNo Then Exit Sub
                        MsgTimes = CShort(MsgTimes + 1)
                    Else
                    End If
                End If
                ItemOkay = False
            End If


            ' When a supplier was picked, items of other suppliers drop out.
            If SuppliersAreSelected Then
                If Not AryTBSupplierSelected(SupplSub) Then
                    ItemOkay = False
                End If
            End If

            ' SelectedList chooses which of the three item list texts must equal SelectedListText,
            ' and the test applies only when SelectedListID is positive.
            If SelectedList > 0 Then

                If SelectedList = 1 Then
                    If SelectedListID > 0 And (ItemList1Text(ItemSub) <> SelectedListText) Then ItemOkay = False
                ElseIf SelectedList = 2 Then
                    If SelectedListID > 0 And (ItemList2Text(ItemSub) <> SelectedListText) Then ItemOkay = False
                ElseIf SelectedList = 3 Then
                    If SelectedListID > 0 And (ItemList3Text(ItemSub) <> SelectedListText) Then ItemOkay = False
                End If
            End If

            ' The two algorithm calls run in this order for the item; afterwards
            ' ItemFinalQty(ItemSub) and the shared ShowItem flag decide whether it is offered.
            If ItemOkay Then
                SetupAlgorithmValues(ItemSub)
                ComputeAlgorithmQty(ItemSub)
                If ItemFinalQty(ItemSub) < 1 And IncludeAllItems = 0 Then Continue For 'leaving below the qty specified means this item is not processed at all
                If ShowItem Then

                    ' The entry shows code and name and carries ItemSub, tying each tick to an
                    ' item index.
                    FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
                    TickBoxUID(ItemSub) = ItemUID(ItemSub)
                    TickBoxEntries = CShort(TickBoxEntries + 1)
                End If
            End If
        Next ItemSub

        ' If no item qualifies, the run ends before a workbook is created.
        If TickBoxEntries = 0 Then
            N = CInt(MsgBox("No Items found matching your selection", vbOKCancel, "No matching Items"))
            Exit Sub

        End If

        FilterTickBoxes.TotTBSub = TickBoxEntries

        'set all the boxes as ticked
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, True)
        Next

        'Select the Items
        FilterTickBoxes.CurrentArray = "REORDER-IT"
        FilterTickBoxes.Text = "Items"
        FilterTickBoxes.LblHeading.Text = "Select your Items"
        FilterTickBoxes.CanPreSelect = -1
        FilterTickBoxes.Showing = -1

        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New EventArgs)
        FilterTickBoxes.ShowDialog()


        ' Cancelling wraps up and ends the run; otherwise AryTBItemSelected is read as the tick
        ' state in the sort step.
        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If

        ' Shipping records are applied only after item selection, through either the many-record
        ' reader or the single-record reader.
        If IncludeShippingRecords Then
            If UseManyShipRecords <> 0 Then
                UpdateFromManyShippingRecords()
            Else
                ReadOneShippingRecord()
            End If
        End If

        ' sAlpha turns a 1-based position into a column letter; the monthly grids use positions 2
        ' to 14, which are columns B to N.
        sAlpha = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

        ' sRightCol is the right edge of the order-table borders, matching the totals column when
        ' there are three locations.
        sRightCol = "T"

        'All in Filters now
        ReDim SortArray(TotItemSub)

        SortSub = 0
        For ItemSub = 1 To TotItemSub

            If Not AryTBItemSelected(ItemSub) Then Continue For

            ' Only ticked items marked as inventory get a sort key, so non-inventory items never
            ' reach the report.
            If ItemInventory(ItemSub) = "Y" Then

                sCrtItemCode = Microsoft.VisualBasic.Left(ItemCode(ItemSub), 25)

                SortSub = CShort(SortSub + 1)
                sXSub = LTrim(Str(ItemSub))
                ' Each key is 30 characters: the code cut to 25 characters, then the item index
                ' from position 26. For example, code ABC with index 42 gives ABC, 22 spaces, 42
                ' and three spaces, so sorting the strings orders by code and the tail gives the
                ' index back.
                SortArray(SortSub) = Space(30)
                Mid(SortArray(SortSub), 1, 25) = Microsoft.VisualBasic.Left(sCrtItemCode, 25)
                Mid(SortArray(SortSub), 26, 5) = sXSub
            End If
        Next ItemSub

        ' TotSortSub is the number of keys built, and 0 ends the run.
        TotSortSub = SortSub

        If TotSortSub = 0 Then
            sTxt = "No Items found for the report "
            iMsgR = CShort(MsgBox(sTxt, vbOKOnly, "Ni Items"))
            Exit Sub
        End If

        ' QSort orders keys 1 To TotSortSub as sSortOrder directs.
        QSort(SortArray, 1, TotSortSub, sSortOrder)

        ' The output type is fixed to Excel here; a cancelled file-name prompt ends the run.
        OutputFileType = "EXCEL"

        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay Then
            PrintToPrinter = 0
            PrintToFile = -1
            ExcelFile = -1
            ExcelOutputFile = True
        Else
            Exit Sub
        End If

        ExcelNotVisible = True
        OpenExcelFile(XLAPP, XLWB, XLWS, "L")
        XLRow = 1

        'add an excel sheet
        ExcelFile = True
        ' XLWS becomes the report sheet, and a second sheet, added after the last existing one,
        ' becomes the order file that refers back to it by sheet name.
        XLWS.Name = "ReOrder Report"
        XLWS2 = XLWB.Sheets.Add(, XLWB.Worksheets(XLWB.Worksheets.Count))
        XLWS2.Name = "ReOrder File"
        XL2Row = 1

        ' Order-file header on row 1, columns A to H with C to H right-aligned; data rows start at
        ' row 2.
        XLWS2.Range("A" & CStr(XL2Row), "H" & CStr(XL2Row)).Font.Bold = True
        XLWS2.Range("C" & CStr(XL2Row), "H" & CStr(XL2Row)).HorizontalAlignment = Constants.xlRight

        XLWS2.Cells(XL2Row, "B").ColumnWidth = 25
        XLWS2.Cells(XL2Row, "A").Value = "Item Code"
        XLWS2.Cells(XL2Row, "B").Value = "Description"
        XLWS2.Cells(XL2Row, "C").Value = "Pack Size"
        XLWS2.Cells(XL2Row, "D").Value = "Location"
        XLWS2.Cells(XL2Row, "E").Value = "Order Qty"
        XLWS2.Cells(XL2Row, "F").Value = "Price"
        XLWS2.Cells(XL2Row, "G").Value = "Total"
        XLWS2.Cells(XL2Row, "H").Value = "Litres"


        XL2Row = CInt(XL2Row + 1)

        ShowPrtDialog = False 'PRinter Properties will not be displayed
        ' Second pass in sorted order. The last five characters of each key give back the item
        ' index, because Val ignores the padding spaces.
        For SortSub = 1 To TotSortSub


            ItemSub = CInt(Val(Microsoft.VisualBasic.Right(SortArray(SortSub), 5)))

            sXItemCode = ItemCode(ItemSub)

            ' Per-item working values are zeroed so nothing carries over from the previous item.
            CalcTotal = 0
            LeadTimeDays = 0
            OneDayCover = 0
            QtyMthCover = 0
            ItemReOrderQty = 0
            sCrtLocationName = ""

            sCrtSupplUID = ItemSupplierUID(ItemSub)
            ' The supplier index found here also picks the lead-time fields and the purchase
            ' records matched below.
            SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)

            If SupplSub > 0 Then
                sCrtSupplItem = ItemSupplierItem(ItemSub)
                sCrtSupplName = ArySupplName(SupplSub)
            End If

            ' The progress bar is set up on the first key, with the key count as its maximum, and
            ' DoNewPage runs once for the first item.
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Processing Items ..."
                Progress.Show()
                ProgressShowing = True
            End If
            If SortSub = 1 Then DoNewPage()

            ' Prior sales and algorithm values are computed again because the shared results,
            ' including ShowItem, were last set for whichever item the selection pass handled
            ' last.
            LoadPriorSales(ItemSub)

            SetupAlgorithmValues(ItemSub)
            ComputeAlgorithmQty(ItemSub)

            If ShowItem = True Then

                LinesPerItem = CShort(7 + TotLocnSub)
                If SortSub = 1 Then
                    ' The first item's block starts at row TotLines.
                    ItemRow = CShort(TotLines)
                Else
                    ' Every item after the first starts below the previous item's block. The step
                    ' is 7 fixed lines plus one per location, plus that item's LinesSaleItems, LinesBuiltItems and
                    ' LinesLastOrders, plus 2 spacer rows. Those counters are reset further down,
                    ' so here they still hold the previous item's values. Example: with 3
                    ' locations, a previous item with sales (6), no consumption (0) and two orders
                    ' (3) moves ItemRow on by 10 + 6 + 0 + 3 + 2 = 21.
                    ItemRow = CShort(ItemRow + LinesPerItem + LinesSaleItems + LinesBuiltItems + LinesLastOrders + 2)
                End If

                ' Block layout relative to ItemRow: headings at +0 and +1, details at +2,
                ' warehouse headings at +4 and +5, location rows from +6, then the warehouse
                ' totals. With 3 locations the totals land at +9 and the carton rows start at +10.
                ItemDetailsRow = CShort(ItemRow + 2)
                WarehouseHdgsRow = CShort(ItemDetailsRow + 2)
                WareHouseTotalRow = CShort(WarehouseHdgsRow + TotLocnSub + 2)

                ' The sales grid and the carton rows share rows from SalesRow onward: sales use
                ' columns A to N and the carton figures use the reorder columns from P.
                SalesRow = CShort(WareHouseTotalRow + 1)
                WareHouseMthsRow = CShort(WareHouseTotalRow + 2)
                WareHouseMthsTotalRow = CShort(WareHouseMthsRow + TotLocnSub + 1)
                ReorderHdgRow = ItemRow

                'ReOrder Details Summary
                CartQtyRow = CShort(WareHouseTotalRow + 1)
                CartTotalRow = CShort(CartQtyRow + 1)
                CartVaryRow = CShort(CartTotalRow + 1)
                CartFinalRow = CShort(CartVaryRow + 1)

                ' TotalLitresRow leaves one blank row under the final carton row.
                TotalLitresRow = CShort(CartFinalRow + 2)

                ' AryItemBuyDate is read as yymmdd text and rearranged into dd/mm/20yy.
                sX = AryItemBuyDate(ItemSub)
                If sX <> "" Then
                    sBuyDate = Mid(sX, 5, 2) & "/" & Mid(sX, 3, 2) & "/20" & Left(sX, 2)
                Else
                    sBuyDate = ""
                End If
                XPrice = Convert.ToDouble(AryItemBuyPrice(ItemSub))

                ' Year-to-date quantity and cost sum the type B purchase records for this supplier
                ' and item. ForeignCode keeps the last match's code and falls back to Local when
                ' none match or the code is blank.
                YTDTotalQty = 0
                YTDTotalCost = 0
                ForeignCode = ""
                For Purchsub = 1 To TotPurchSub
                    If PurchType(Purchsub) = "B" Then
                        If PurchCardSub(Purchsub) = SupplSub AndAlso PurchItemSub(Purchsub) = ItemSub Then
                            YTDTotalQty += PurchQty(Purchsub)
                            YTDTotalCost += PurchAmt(Purchsub)
                            ForeignCode = PurchForeignCode(Purchsub)
                        End If
                    End If
                Next Purchsub
                If ForeignCode = "" Then ForeignCode = "Local"


                ' Item heading block: two heading rows, then the details row at ItemDetailsRow.
                XLRow = ItemRow

                XLWS.Range("A" & CStr(ItemRow), "M" & CStr(XLRow)).Font.Bold = True
                XLWS.Range("D" & CStr(XLRow), "M" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter

                XLWS.Cells(XLRow, "O").ColumnWidth = 4
                XLWS.Range("P" & CStr(XLRow), "S" & CStr(XLRow)).ColumnWidth = 8

                XLWS.Cells(XLRow, "A").Value = "ITEM"
                XLWS.Cells(XLRow, "B").Value = "Description"
                XLWS.Cells(XLRow, "D").Value = "Carton"
                XLWS.Cells(XLRow, "E").Value = "Item"
                XLWS.Cells(XLRow, "F").Value = "Carton"
                XLWS.Cells(XLRow, "G").Value = "Supplier"
                XLWS.Cells(XLRow, "H").Value = "Supplier"
                XLWS.Cells(XLRow, "I").Value = "Shipping"
                XLWS.Cells(XLRow, "J").Value = "Total"
                XLWS.Cells(XLRow, "K").Value = "Days"
                XLWS.Cells(XLRow, "L").Value = "Months"
                XLWS.Cells(XLRow, "M").Value = ""
                XLWS.Cells(XLRow, "N").Value = "Buyer Code"

                XLRow = CInt(XLRow + 1)

                XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                XLWS.Range("D" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter

                XLWS.Cells(XLRow, "D").Value = "Qty"
                XLWS.Cells(XLRow, "E").Value = "Volume"
                XLWS.Cells(XLRow, "F").Value = "Volume"
                XLWS.Cells(XLRow, "G").Value = "Name"
                XLWS.Cells(XLRow, "H").Value = "Lead Time"
                XLWS.Cells(XLRow, "I").Value = "Lead Time"
                XLWS.Cells(XLRow, "J").Value = "Lead Time"
                XLWS.Cells(XLRow, "K").Value = "Cover"
                XLWS.Cells(XLRow, "L").Value = "Cover"
                XLWS.Cells(XLRow, "M").Value = ""
                XLWS.Cells(XLRow, "N").Value = ""

                XLRow = CInt(XLRow + 1)
                XLWS.Range("A" & CStr(XLRow)).Font.Bold = True
                sRW = CStr(XLRow)
                XLWS.Range("D" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter

                XLWS.Range("A" & CStr(XLRow)).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Aqua)
                ' The leading apostrophe keeps the code as text, so Excel does not turn
                ' numeric-looking codes into numbers.
                XLWS.Cells(XLRow, "A").Value = "'" & sXItemCode
                XLWS.Cells(XLRow, "B").Value = ItemName(ItemSub)
                XLWS.Cells(XLRow, "D").Value = CStr(ItemBuyPerUnit(ItemSub))
                XLWS.Cells(XLRow, "E").Value = ItemList1Text(ItemSub)           'Item volume or number of items in the carton
                ' Carton volume in F is carton quantity times item volume, rounded to 2 places;
                ' the Total Litres row multiplies by it.
                XLWS.Cells(XLRow, "F").Value = "=ROUND(D" & sRW & "*E" & sRW & ",2)"
                XLWS.Cells(XLRow, "G").Value = sCrtSupplName

                ' Total lead time in J is the supplier lead time plus the shipping lead time, both
                ' read from supplier custom fields with Val, so non-numeric text counts as 0. For
                ' example, 14 and 28 give 42.
                V1 = CInt(Val(ArySupplCustField1(SupplSub)))
                V2 = CInt(Val(ArySupplCustField2(SupplSub)))
                V3 = V1 + V2
                XLWS.Cells(XLRow, "H").Value = ArySupplCustField1(SupplSub)
                XLWS.Cells(XLRow, "I").Value = ArySupplCustField2(SupplSub)
                XLWS.Cells(XLRow, "J").Value = CStr(V3)

                ' Days cover comes from ItemField2 and is coloured green. It is unlocked further
                ' down so it can be edited, and every location's Quantity formula reads it through
                ' K$ItemDetailsRow.
                XLWS.Cells(XLRow, "K").Value = ItemField2(ItemSub)
                XLWS.Range("K" & CStr(XLRow), "K" & CStr(XLRow)).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LightGreen)

                ' Months cover divides days cover by L three rows down, which is the second
                ' warehouse heading row holding 30. For example, 45 days gives 1.5.
                XLWS.Cells(XLRow, "L").Value = "=ROUND(IF(L" & XLRow + 3 & "> 0,K" & sRW & "/L" & CStr(XLRow + 3) & ",0),2)"
                XLWS.Cells(XLRow, "M").Value = ""
                XLWS.Cells(XLRow, "N").Value = ItemList3Text(ItemSub)

                XLRow = CInt(XLRow + 2)

                XLWS.Range("B" & CStr(XLRow)).Font.Bold = False

                'First Row
                XLRow = WarehouseHdgsRow
                ' Warehouse headings take two rows, and the location formula rows follow directly.
                XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter

                XLWS.Cells(XLRow, "A").Value = "Warehouse"
                XLWS.Cells(XLRow, "B").Value = "On Hand"
                XLWS.Cells(XLRow, "C").Value = "Committed"
                XLWS.Cells(XLRow, "D").Value = "On Order"
                XLWS.Cells(XLRow, "E").Value = "In Transit"
                XLWS.Cells(XLRow, "F").Value = "Available"

                XLWS.Cells(XLRow, "G").Value = "12 Mth Avg"
                XLWS.Cells(XLRow, "H").Value = "6 Mth Avg"
                XLWS.Cells(XLRow, "I").Value = "3 Mth Avg"
                XLWS.Cells(XLRow, "J").Value = "One"
                XLWS.Cells(XLRow, "K").Value = "Current"
                XLWS.Cells(XLRow, "L").Value = "One Month"
                XLWS.Cells(XLRow, "M").Value = "Lead Time"
                XLWS.Cells(XLRow, "N").Value = "Quantity"

                'Second Row
                XLRow = CInt(XLRow + 1)
                XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter

                XLWS.Cells(XLRow, "A").Value = "Code"
                XLWS.Cells(XLRow, "B").Value = ""
                XLWS.Cells(XLRow, "C").Value = ""
                XLWS.Cells(XLRow, "D").Value = ""
                XLWS.Cells(XLRow, "E").Value = ""
                XLWS.Cells(XLRow, "F").Value = "Stock"
                XLWS.Cells(XLRow, "G").Value = "Demand"
                XLWS.Cells(XLRow, "H").Value = "Demand"
                XLWS.Cells(XLRow, "I").Value = "Demand"
                XLWS.Cells(XLRow, "J").Value = "D.O.C."
                XLWS.Cells(XLRow, "K").Value = "D.O.C."
                ' This 30 is more than a label: the daily-demand, quantity and months-cover
                ' formulas all divide by this cell.
                XLWS.Cells(XLRow, "L").Value = "30"
                XLWS.Cells(XLRow, "M").Value = "Cover"

                XLRow = CInt(XLRow + 1)
                'Now do the locations in the sub array LocnSubArray()
                ReDim ColumnTotal(13)
                XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = False

                'do a row of details for each location
                FirstRow = XLRow
                ' One formula row per location. Example: on hand 50, committed 10, on order 20, E
                ' 0, 12-month demand 60, lead time 40 and days cover 45 give J = 2 a day, M = 80,
                ' F = 50 − 10 + 20 + 0 − 80 = −20 and N = 60 × 45 / 30 + 20 = 110.
                For LocnSub = 1 To TotLocnSub
                    sRW = CStr(XLRow)

                    ' sRV is the second warehouse heading row, whose L cell holds the 30.
                    sRV = CInt(Val(CStr(WarehouseHdgsRow + 1)))

                    XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter


                    XLWS.Cells(XLRow, "A").Value = "'" & Locn_Code(LocnSub)               'Code
                    XLWS.Cells(XLRow, "B").Value = CStr(LocnQtyOH(LocnSub))           'on hand
                    XLWS.Cells(XLRow, "C").Value = CStr(LocnQtyCommitted(LocnSub))    'Committed
                    XLWS.Cells(XLRow, "D").Value = CStr(LocnQtyOnOrder(LocnSub))      'On Order
                    XLWS.Cells(XLRow, "E").Value = CStr(LocnQtyAvailable(LocnSub))    'InTransit
                    ' Available stock subtracts the lead-time cover in M from the stock position,
                    ' so demand expected during the lead time is taken out before the quantity is
                    ' worked out.
                    XLWS.Cells(XLRow, "F").Value = "=Round(SUM(B" & CStr(sRW) & "-C" & CStr(sRW) & "+D" & CStr(sRW) & "+E" & CStr(sRW) & ")-M" & CStr(sRW) & ",2)"  'Stock


                    ' The comparison binds tighter than And, so this branch is sales without built
                    ' items. The averages read this location's monthly-grid row: B:M is all twelve
                    ' columns, H:M the last six and K:M the last three.
                    If UseSales And UseBuiltItems = 0 Then
                        'the average over the last 12, 6 and 3 months
                        XLWS.Cells(XLRow, "G").Value = "=ROUND(SUM(B" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/12,2)"  '12 Mth Avg
                        XLWS.Cells(XLRow, "H").Value = "=ROUND(SUM(H" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/6,2)"  '6 Mth Avg
                        XLWS.Cells(XLRow, "I").Value = "=ROUND(SUM(K" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/3,2)"  '3 Mth Avg
                    End If
                    If UseSales And UseBuiltItems Then
                        'special case when there was both sales AND built items.
                        'AND built items - do the differently
                        If ItemSalesQty(ItemSub) > 0 And ItemBuiltQty(ItemSub) > 0 Then
                            sX1 = "=ROUND(SUM(B" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/12,2)"    '12/12Mth Avg
                            sX2 = " + ROUND(SUM(B" & CStr(WareHouseMthsRow + LocnSub + TotLocnSub + 3) & ":M" & CStr(WareHouseMthsRow + LocnSub + TotLocnSub + 3) & ")/12,2)"    '12/12Mth Avg
                            XLWS.Cells(XLRow, "G").Value = CStr(sX1 + sX2)
                            sX1 = "=ROUND(SUM(H" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/6,2)"    '6/6 Mth Avg
                            sX2 = " + ROUND(SUM(H" & CStr(WareHouseMthsRow + LocnSub + TotLocnSub + 3) & ":M" & CStr(WareHouseMthsRow + LocnSub + TotLocnSub + 3) & ")/6,2)"    '6/6 Mth Avg
                            XLWS.Cells(XLRow, "H").Value = CStr(sX1 + sX2)
                            sX1 = "=ROUND(SUM(K" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/3,2)"    '3/3 Mth Avg
                            sX2 = " + ROUND(SUM(K" & CStr(WareHouseMthsRow + LocnSub + TotLocnSub + 3) & ":M" & CStr(WareHouseMthsRow + LocnSub + TotLocnSub + 3) & ")/3,2)"    '3/3 Mth Avg
                            XLWS.Cells(XLRow, "I").Value = CStr(sX1 + sX2)
                        Else
                            XLWS.Cells(XLRow, "G").Value = "=ROUND(SUM(B" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/12,2)"  '12 Mth Avg
                            XLWS.Cells(XLRow, "H").Value = "=ROUND(SUM(H" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/6,2)"  '6 Mth Avg
                            XLWS.Cells(XLRow, "I").Value = "=ROUND(SUM(K" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/3,2)"  '3 Mth Avg
                        End If
                    End If

                    ' With consumption only, the consumption grid takes the rows the sales grid
                    ' would have used, so the plain offsets apply.
                    If UseBuiltItems And UseSales = 0 Then
                        XLWS.Cells(XLRow, "G").Value = "=ROUND(SUM(B" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/12,2)"  '12 Mth Avg
                        XLWS.Cells(XLRow, "H").Value = "=ROUND(SUM(H" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/6,2)"  '6 Mth Avg
                        XLWS.Cells(XLRow, "I").Value = "=ROUND(SUM(K" & CStr(WareHouseMthsRow + LocnSub) & ":M" & CStr(WareHouseMthsRow + LocnSub) & ")/3,2)"  '3 Mth Avg
                    End If

                    ' J is one day's demand: the monthly average over the 30 in L of the heading
                    ' row, kept to 3 places.
                    XLWS.Cells(XLRow, "J").Value = "=ROUND(G" & CStr(sRW) & "/L" & CStr(sRV) & ",3)" 'number of days cover
                    ' K is current days of cover, available stock over daily demand, giving 0
                    ' instead of a division error when J is not positive.
                    XLWS.Cells(XLRow, "K").Value = "=ROUND(IF(J" & CStr(sRW) & ">0,F" & CStr(sRW) & "/J" & CStr(sRW) & ",0),2)" 'months
                    XLWS.Cells(XLRow, "L").Value = ""
                    ' M is lead-time cover: daily demand times the item's total lead time in J of
                    ' the details row.
                    XLWS.Cells(XLRow, "M").Value = "=ROUND(J" & CStr(sRW) & "*J$" & CStr(ItemDetailsRow) & ",2)"
                    ' N is the quantity to order: monthly demand scaled to the days-cover setting,
                    ' less available stock.
                    XLWS.Cells(XLRow, "N").Value = "=ROUND((G" & CStr(sRW) & "*K$" & CStr(ItemDetailsRow) & "/L" & CStr(sRV) & ")-F" & CStr(sRW) & ",2)" 'final total
                    ' G is green and is unlocked later, so an overwritten average recalculates the
                    ' whole row.
                    XLWS.Range("G" & CStr(XLRow)).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LightGreen)
                    LastRow = CShort(XLRow)
                    XLRow = CInt(XLRow + 1)
                Next LocnSub

                'Totals Row
                XLWS.Range("B" & CStr(XLRow - 1), "N" & CStr(XLRow - 1)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

                XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter
                sRW = CStr(XLRow)

                ' Totals sum the location rows FirstRow to LastRow. K is the exception: it is
                ' recomputed from the summed F and J rather than summed.
                XLWS.Cells(XLRow, "B").Value = "=SUM(B" & CStr(FirstRow) & ":B" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "C").Value = "=SUM(C" & CStr(FirstRow) & ":C" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "D").Value = "=SUM(D" & CStr(FirstRow) & ":D" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "E").Value = "=SUM(E" & CStr(FirstRow) & ":E" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "F").Value = "=ROUND(SUM(F" & CStr(FirstRow) & ":F" & CStr(LastRow) & "),2)"
                XLWS.Cells(XLRow, "G").Value = "=SUM(G" & CStr(FirstRow) & ":G" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "H").Value = "=SUM(H" & CStr(FirstRow) & ":H" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "I").Value = "=SUM(I" & CStr(FirstRow) & ":I" & CStr(LastRow) & ")"
                XLWS.Cells(XLRow, "J").Value = "=ROUND(SUM(J" & CStr(FirstRow) & ":J" & CStr(LastRow) & "),3)"
                XLWS.Cells(XLRow, "K").Value = "=ROUND(IF(J" & CStr(sRW) & ">0,F" & CStr(sRW) & "/J" & CStr(sRW) & ",0),2)" 'months
                XLWS.Cells(XLRow, "L").Value = ""
                XLWS.Cells(XLRow, "M").Value = "=ROUND(SUM(M" & CStr(FirstRow) & ":M" & CStr(LastRow) & "),2)"
                XLWS.Cells(XLRow, "N").Value = "=ROUND(SUM(N" & CStr(FirstRow) & ":N" & CStr(LastRow) & "),2)"
                XLWS.Cells(XLRow, "Q").HorizontalAlignment = Constants.xlRight
                ' Q here sums column Q over the location rows; Q is the first location's reorder
                ' column.
                XLWS.Cells(XLRow, "Q").Value = "=ROUND(SUM(Q" & CStr(FirstRow) & ":Q" & CStr(LastRow) & "),2)"


                XLRow = CInt(XLRow + 1)
                SavedRow = CShort(XLRow)

                ' Default start of the orders table: after a sales block of TotLocnSub + 3 rows
                ' and one blank row. A consumption block moves it further down.
                OrderHdgRow = CShort(SalesRow + TotLocnSub + 4)

                'And Now the sales
                LinesSaleItems = 0

                If UseSales = True Then

                    If ItemSalesQty(ItemSub) <> 0 Then
                        ' LinesSaleItems counts this block's rows for the next item's ItemRow
                        ' step.
                        LinesSaleItems = CShort(3 + TotLocnSub)

                        sX = CStr(NbrMonths) & " Mths"
                        ' The title goes on the row after the warehouse totals, which is SalesRow,
                        ' before XLRow is moved there explicitly.
                        XLWS.Cells(XLRow, "A").Value = "SALES (" & sX & ")"

                        XLRow = SalesRow
                        XLWS.Range("A" & CStr(XLRow), "A" & CStr(XLRow)).Font.Bold = True

                        XLRow = CInt(XLRow + 1)
                        XLWS.Range("A" & CStr(XLRow), "A" & CStr(XLRow)).Font.Bold = False

                        XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                        XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter
                        XLWS.Cells(XLRow, "A").Value = "Warehouse"


                        ' Columns B to M hold twelve months starting at CurrentMonth and wrapping
                        ' after December, and N gets the total. For example, CurrentMonth 10
                        ' labels them Mths(10), 11, 12, 1 … 9.
                        N = 1 'needed for the locn name
                        M = CurrentMonth - 1
                        For I = 1 To 12
                            M = CInt(M + 1)
                            If M > 12 Then M = 1

                            N = CInt(N + 1)
                            sX = Mid(sAlpha, N, 1)
                            XLWS.Cells(XLRow, sX).Value = Mths(M) 'will be the month and year
                        Next I
                        N = CInt(N + 1)
                        sX = Mid(sAlpha, N, 1)
                        XLWS.Cells(XLRow, sX).Value = "Total"
                        XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

                        XLRow = CInt(XLRow + 1)
                        ' TotalUnits collects each column's sum across locations, indexed by
                        ' column position 1 to 12 rather than by month.
                        ReDim TotalUnits(12)


                        XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = False

                        For LocnSub = 1 To TotLocnSub
                            XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter
                            XLWS.Cells(XLRow, "A").Value = Locn_Name(LocnSub)

                            ' Each location row walks the months in the same order as the header,
                            ' so column and month stay aligned; TotV is the row total written to
                            ' N.
                            MthNbr = CShort(CurrentMonth - 1)
                            N = 1  'needed for the month sub
                            TotV = 0
                            For I = 1 To 12
                                MthNbr = CShort(MthNbr + 1)
                                If MthNbr = 13 Then MthNbr = 1

                                N = CInt(N + 1)
                                sX = Mid(sAlpha, N, 1)
                                XLWS.Cells(XLRow, sX).Value = CStr(LocnSalesMthQty(LocnSub, MthNbr))
                                TotV += LocnSalesMthQty(LocnSub, MthNbr)

                                'Now accumulate the totals horizontal total per month
                                TotalUnits(I) += LocnSalesMthQty(LocnSub, MthNbr)
                            Next I

                            N = CInt(N + 1)
                            sX = Mid(sAlpha, N, 1)
                            XLWS.Cells(XLRow, sX).Value = CStr(TotV)

                            XLRow = CInt(XLRow + 1)
                        Next LocnSub
                        XLWS.Range("B" & CStr(XLRow - 1), "N" & CStr(XLRow - 1)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

                        XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter
                        XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                        ' The totals row writes TotalUnits by column position, matching the header
                        ' columns, and puts the grand total in N.
                        N = 1 'needed for the locn name
                        TotV = 0
                        For I = 1 To 12
                            MthNbr = CShort(MthNbr - 1)
                            If MthNbr = 0 Then MthNbr = 12
                            N = CInt(N + 1)
                            sX = Mid(sAlpha, N, 1)
                            XLWS.Cells(XLRow, sX).Value = CStr(TotalUnits(I))
                            TotV += TotalUnits(I)
                        Next I
                        N = CInt(N + 1)
                        sX = Mid(sAlpha, N, 1)
                        XLWS.Cells(XLRow, sX).Value = CStr(TotV)
                        ' Moving two rows on leaves one blank row after the totals.
                        XLRow = CInt(XLRow + 2)

                        XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = False
                    End If
                End If

                ' SavedRow is the row after the sales block, or SalesRow when no sales block was
                ' written; the consumption block is placed relative to it.
                SavedRow = CShort(XLRow)

                ' Reorder columns start at P: P holds row labels, Q onward holds one column per
                ' location, and the next column holds totals. With 3 locations that is Q, R and S,
                ' with totals in T.
                sReOrderCols = "PQRSTUVWXYZ"
                sHdgCol = Mid(sReOrderCols, 1, 1)

                sLastLocnCol = Mid(sReOrderCols, TotLocnSub + 1, 1)
                sVertTotCol = Mid(sReOrderCols, TotLocnSub + 2, 1)

                sX = Mid(sReOrderCols, TotLocnSub + 2, 1)
                ' Columns from Q to the totals column are centred for the whole sheet, so later
                ' item blocks share the setting.
                XLWS.Columns("Q:" & sX).HorizontalAlignment = Constants.xlCenter

                ' The warehouse heading and location code go on the first two block rows of each
                ' location column; the code keeps an apostrophe so it stays text.
                For LocnSub = 1 To TotLocnSub

                    sLocnCol = Mid(sReOrderCols, 1 + LocnSub, 1)
                    'load up the headings
                    XLRow = ReorderHdgRow
                    XLWS.Range(sLocnCol & CStr(XLRow)).Font.Bold = True
                    XLWS.Cells(XLRow, sLocnCol).Value = "Warehouse"
                    XLWS.Cells(XLRow + 1, sLocnCol).Value = "'" & Locn_Code(LocnSub)

                Next LocnSub

                XLRow = CInt(ReorderHdgRow + 2)
                XLWS.Range(sHdgCol & CStr(XLRow)).Font.Bold = True
                XLWS.Cells(XLRow, sHdgCol).Value = "Final Total"

                For LocnSub = 1 To TotLocnSub
                    ' The Unit Total labels line up with the location formula rows in columns A to
                    ' N.
                    XLWS.Cells(WarehouseHdgsRow + 1 + LocnSub, sHdgCol).Value = "Unit Total"
                Next LocnSub

                ' A border closes the last location row across the reorder columns.
                XLWS.Cells(CartQtyRow - 2, sVertTotCol).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                XLWS.Range("Q" & CStr(CartQtyRow - 2), CStr(sVertTotCol) & CStr(CartQtyRow - 2)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

                XLWS.Cells(CartQtyRow - 1, sHdgCol).Value = "Total"
                XLWS.Cells(CartQtyRow, sHdgCol).Value = "Carton Qty"
                XLWS.Cells(CartTotalRow, sHdgCol).Value = "Total Cartons"
                XLWS.Cells(CartVaryRow, sHdgCol).Value = "Variation"

                XLWS.Cells(CartFinalRow, sHdgCol).Font.Bold = True
                XLWS.Cells(CartFinalRow, sHdgCol).Value = "Final Total"

                XLWS.Cells(TotalLitresRow, sHdgCol).Value = "Total Litres"

                For LocnSub = 1 To TotLocnSub
                    'do a row of details for each location
                    sX = "QRSTUVWXYZ"
                    ' Because this string is sReOrderCols without P, these give Q, the last
                    ' location column and the same letter as sVertTotCol.
                    sLeftLocnCol = Mid(sX, 1, 1)
                    sRightLocnCol = Mid(sX, TotLocnSub, 1)
                    sFullTotalCol = Mid(sX, TotLocnSub + 1, 1)

                    sRW = WarehouseHdgsRow + 1 + LocnSub
                    sLocnCol = Mid(sReOrderCols, 1 + LocnSub, 1)

                    ' The location's unit total is the positive Quantity from N, and the totals
                    ' column on the same row repeats it.
                    XLWS.Cells(sRW, sLocnCol).Value = "=ROUND(IF(N" & CStr(sRW) & ">0,N" & CStr(sRW) & "),0)"
                    XLWS.Cells(sRW, sFullTotalCol).Value = "=" & sLocnCol & CStr(sRW)

                    ' Carton maths per location: the unit total carried to the warehouse totals
                    ' row is divided by the carton size from D of the details row, then the green
                    ' variation is added and the sum rounded to whole cartons. For example, 110
                    ' units at 12 per carton is 9.17, so 9 cartons.
                    XLWS.Cells(CartQtyRow - 1, sLocnCol).Value = "=" & sLocnCol & CStr(sRW)
                    XLWS.Cells(CartQtyRow, sLocnCol).Value = "=D" & CStr(ItemRow + 2)
                    sX1 = CStr(WareHouseTotalRow)
                    sX2 = CStr(WareHouseTotalRow + 1)
                    N = CInt(Val(XLWS.Cells(CartQtyRow - 1, sLocnCol).Value))
                    M = CInt(Val(XLWS.Cells(CartQtyRow, sLocnCol).Value))

                    XLWS.Cells(CartTotalRow, sLocnCol).Value = "=ROUND(" & sLocnCol & sX1 & "/" & sLocnCol & sX2 & ",2)"
                    XLWS.Cells(CartVaryRow, sLocnCol).Value = "0"
                    XLWS.Cells(CartVaryRow, sLocnCol).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LightGreen)

                    XLWS.Cells(CartFinalRow, sLocnCol).Font.Bold = True
                    sX1 = CStr(CartTotalRow)
                    sX2 = CStr(CartVaryRow)
                    XLWS.Cells(CartFinalRow, sLocnCol).Value = "=ROUND(" & sLocnCol & sX1 & "+" & sLocnCol & sX2 & ",0)"

                    LocnFinalTotal = 0

                    ' Litres are final cartons times the carton volume in F of the details row.
                    XLWS.Cells(TotalLitresRow, sLocnCol).Value = "=ROUND(" & sLocnCol & CStr(CartFinalRow) & "*F" & CStr(ItemDetailsRow) & ",0)"

                Next LocnSub

                ' The ReOrder Quantity column uses the first three block rows; row ItemRow + 2
                ' shows each location's final cartons, and the order file reads that row.
                XLRow = ReorderHdgRow

                XLWS.Cells(XLRow, sVertTotCol).HorizontalAlignment = Constants.xlRight

                XLWS.Cells(XLRow, sVertTotCol).Font.Bold = True
                XLWS.Cells(XLRow, sVertTotCol).Value = "ReOrder"

                XLRow = CInt(XLRow + 1)
                XLWS.Cells(XLRow, sVertTotCol).HorizontalAlignment = Constants.xlRight
                XLWS.Cells(XLRow, sVertTotCol).Font.Bold = True
                XLWS.Cells(XLRow, sVertTotCol).Value = "Quantity"

                XLRow = CInt(XLRow + 1)

                For LocnSub = 1 To TotLocnSub

                    sLocnCol = Mid(sReOrderCols, 1 + LocnSub, 1)
                    XLWS.Cells(XLRow, sLocnCol).Value = "=" & sLocnCol & CStr(CartFinalRow)
                Next LocnSub

                XLWS.Cells(XLRow, sVertTotCol).Font.Bold = True
                ' The totals column on that row points at the summed final cartons and is
                ' highlighted.
                XLWS.Cells(XLRow, sVertTotCol).Value = "=" & sFullTotalCol & CStr(CartFinalRow)
                XLWS.Cells(XLRow, sVertTotCol).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Aqua)

                XLRow = CInt(XLRow + 1)

                ' Vertical totals sum across the locations on each carton row, except the
                ' carton-size row, which repeats the item's carton size.
                XLWS.Cells(CartQtyRow - 1, sVertTotCol).Value = "=SUM(" & sLeftLocnCol & CStr(CartQtyRow - 1) & ":" & sRightLocnCol & CStr(CartQtyRow - 1) & ")"

                XLWS.Cells(CartQtyRow, sVertTotCol).Value = CStr(ItemBuyPerUnit(ItemSub))
                XLWS.Cells(CartTotalRow, sVertTotCol).Value = "=SUM(" & sLeftLocnCol & CStr(CartTotalRow) & ":" & sRightLocnCol & CStr(CartTotalRow) & ")"
                XLWS.Cells(CartVaryRow, sVertTotCol).Value = "=SUM(" & sLeftLocnCol & CStr(CartVaryRow) & ":" & sLastLocnCol & CStr(CartVaryRow) & ")"

                XLWS.Cells(CartFinalRow, sVertTotCol).Font.Bold = True
                XLWS.Cells(CartFinalRow, sVertTotCol).Value = "=SUM(" & sLeftLocnCol & CStr(CartFinalRow) & ":" & sRightLocnCol & CStr(CartFinalRow) & ")"
                XLWS.Cells(TotalLitresRow, sVertTotCol).Value = "=SUM(" & sLeftLocnCol & CStr(TotalLitresRow) & ":" & sRightLocnCol & CStr(TotalLitresRow) & ")"

                'Consumed (Yearly)
                LinesBuiltItems = 0

                ' Consumption block: written only when built items are used, GotConsumed is set
                ' and the item has consumption.
                If UseBuiltItems = True Then

                    If GotConsumed = True Then

                        If ItemBuiltQty(ItemSub) <> 0 Then

                            ' After a sales block it starts on the blank spacer row, which puts
                            ' its grid header TotLocnSub + 3 rows below the sales header, where
                            ' the combined average formulas look.
                            If UseSales And ItemSalesQty(ItemSub) > 0 Then
                                XLRow = SavedRow - 1
                            Else
                                XLRow = SavedRow
                            End If

                            ' LinesBuiltItems feeds the next item's ItemRow step the same way
                            ' LinesSaleItems does.
                            LinesBuiltItems = CShort(3 + TotLocnSub)

                            sX = CStr(NbrMonths) & " Mths"
                            XLWS.Cells(XLRow, "A").Value = "CONSUMED (" & sX & ")"
                            XLWS.Range("A" & CStr(XLRow)).Font.Bold = True
                            XLRow = CInt(XLRow + 1)

                            XLWS.Range("A" & CStr(XLRow)).Font.Bold = False

                            XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                            XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter

                            XLWS.Cells(XLRow, "A").Value = "Warehouse"

                            N = 1 'needed for the locn name
                            M = CurrentMonth - 1
                            For I = 1 To 12
                                M = CInt(M + 1)
                                If M > 12 Then M = 1

                                N = CInt(N + 1)
                                sX = Mid(sAlpha, N, 1)
                                XLWS.Cells(XLRow, sX).Value = Mths(M) 'will be the month and year
                            Next I
                            N = CInt(N + 1)
                            sX = Mid(sAlpha, N, 1)
                            XLWS.Cells(XLRow, sX).Value = "Total"
                            XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

                            XLRow = CInt(XLRow + 1)

                            ReDim TotalUnits(12)

                            XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = False

                            For LocnSub = 1 To TotLocnSub
                                XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter
                                XLWS.Cells(XLRow, "A").Value = Locn_Name(LocnSub)

                                MthNbr = CShort(CurrentMonth - 1)
                                N = 1  'needed for the month sub
                                TotV = 0
                                For I = 1 To 12
                                    MthNbr = CShort(MthNbr + 1)

                                    If MthNbr = 13 Then MthNbr = 1

                                    N = CInt(N + 1)
                                    sX = Mid(sAlpha, N, 1)
                                    XLWS.Cells(XLRow, sX).Value = CStr(LocnBuiltMthQty(LocnSub, MthNbr))
                                    TotV += LocnBuiltMthQty(LocnSub, MthNbr)

                                    'Now accumulate the totals horizontal total per month
                                    TotalUnits(I) += LocnBuiltMthQty(LocnSub, MthNbr)
                                Next I
                                N = CInt(N + 1)
                                sX = Mid(sAlpha, N, 1)
                                XLWS.Cells(XLRow, sX).Value = CStr(TotV)

                                XLRow = CInt(XLRow + 1)
                            Next LocnSub

                            XLWS.Range("B" & CStr(XLRow - 1), "N" & CStr(XLRow - 1)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

                            XLWS.Range("B" & CStr(XLRow), "N" & CStr(XLRow)).HorizontalAlignment = Constants.xlCenter
                            XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = True
                            N = 1 'needed for the locn name
                            TotV = 0
                            For I = 1 To 12
                                MthNbr = CShort(MthNbr - 1)
                                If MthNbr = 0 Then MthNbr = 12
                                N = CInt(N + 1)
                                sX = Mid(sAlpha, N, 1)
                                XLWS.Cells(XLRow, sX).Value = CStr(TotalUnits(I))
                                TotV += TotalUnits(I)
                            Next I
                            N = CInt(N + 1)
                            sX = Mid(sAlpha, N, 1)
                            XLWS.Cells(XLRow, sX).Value = CStr(TotV)

                            XLRow = CInt(XLRow + 2)

                            XLWS.Range("A" & CStr(XLRow), "N" & CStr(XLRow)).Font.Bold = False
                            ' The orders table then starts two rows after the consumption totals
                            ' instead of at its default row.
                            OrderHdgRow = CShort(XLRow)
                        End If
                    End If
                End If

                ' And now the purchase orders

                XLRow = OrderHdgRow
                ' Orders table: a heading row bordered to sRightCol, then one row per matching
                ' order.
                XLWS.Range("A" & CStr(XLRow), "M" & CStr(XLRow)).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = "ORDERS"
                XLWS.Cells(XLRow, "B").Value = "Quantity"
                XLWS.Cells(XLRow, "C").Value = "Order Date"
                XLWS.Cells(XLRow, "D").Value = "Promised Date"
                XLWS.Cells(XLRow, "E").Value = "Supplier"
                XLWS.Cells(XLRow, "F").Value = "Warehouse"
                XLWS.Cells(XLRow, "G").Value = "Shipment No"
                XLWS.Cells(XLRow, "H").Value = "Company"
                XLWS.Cells(XLRow, "I").Value = "Vessel"
                XLWS.Cells(XLRow, "J").Value = "Arrival Port"
                XLWS.Cells(XLRow, "K").Value = "Arrival Date"
                XLWS.Cells(XLRow, "L").Value = "Consignment No"
                XLWS.Cells(XLRow, "M").Value = "Status"
                XLWS.Range("A" & CStr(XLRow), sRightCol & CStr(XLRow)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                XLRow = CInt(XLRow + 1)

                XLWS.Range("A" & CStr(XLRow)).Font.Bold = False

                ' LinesLastOrders counts the heading plus one per order row, for the next item's
                ' ItemRow step.
                LinesLastOrders = 1

                For Purchsub = 1 To TotPurchSub
                    ' Orders match on item only, so orders from any supplier appear, each showing
                    ' the name of its own supplier. Dates keep an apostrophe so Excel stores them
                    ' as text.
                    If PurchType(Purchsub) = "ORDER" And PurchItemSub(Purchsub) = ItemSub Then

                        sCrtSupplName = ArySupplName(PurchCardSub(Purchsub))
                        XLWS.Cells(XLRow, "A").Value = PurchRef(Purchsub)
                        XLWS.Cells(XLRow, "B").Value = CStr(PurchQty(Purchsub))
                        XLWS.Cells(XLRow, "C").Value = "'" & PurchDate(Purchsub)
                        XLWS.Cells(XLRow, "D").Value = "'" & PurchPromisedDate(Purchsub)
                        XLWS.Cells(XLRow, "E").Value = sCrtSupplName
                        XLWS.Cells(XLRow, "F").Value = PurchLocation(Purchsub)
                        XLWS.Cells(XLRow, "G").Value = PurchShipNo(Purchsub)
                        XLWS.Cells(XLRow, "H").Value = PurchCompany(Purchsub)
                        XLWS.Cells(XLRow, "I").Value = PurchVessel(Purchsub)
                        XLWS.Cells(XLRow, "J").Value = PurchArrivalPort(Purchsub)
                        XLWS.Cells(XLRow, "K").Value = "'" & PurchArrivalDate(Purchsub)
                        XLWS.Cells(XLRow, "L").Value = PurchConsignNo(Purchsub)
                        XLWS.Cells(XLRow, "M").Value = PurchStatus(Purchsub)
                        XLRow = CInt(XLRow + 1)
                        LinesLastOrders = CShort(LinesLastOrders + 1)
                    End If
                Next Purchsub

                ' A double border marks the end of the item block.
                XLWS.Range("A" & CStr(XLRow), sRightCol & CStr(XLRow)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble

                XLRow = CInt(XLRow + 2)

                SomethingPrinted = True

                ' The whole block is locked, then the input cells are unlocked: days cover, each
                ' location's variation and each location's 12-month average. Locking has an effect
                ' only once the sheet is protected.
                XLWS.Range("A" & CStr(ItemRow), sRightCol & CStr(XLRow)).Locked = True

                XLWS.Cells(ItemDetailsRow, "K").locked = False

                For LocnSub = 1 To TotLocnSub
                    'so the colour can be changed by VBA code
                    XLWS.Cells(CartVaryRow, Mid(sReOrderCols, 1 + LocnSub, 1)).Interior.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.LightGreen)

                    XLWS.Cells(CartVaryRow, Mid(sReOrderCols, 1 + LocnSub, 1)).locked = False
                Next LocnSub

                ' Starting at the heading row and stepping before each use reaches the location
                ' rows, WarehouseHdgsRow + 2 onward.
                XLRow = CInt(WarehouseHdgsRow + 1)
                For LocnSub = 1 To TotLocnSub
                    XLRow = CInt(XLRow + 1)
                    XLWS.Cells(XLRow, "G").locked = False
                Next LocnSub

                'Merge in the data from the ReOrder Sheet
                sRW = ItemRow + 2
                sRV = TotalLitresRow
                sColLetters = "QRSTUVWXYZ"
                For LocnSub = 1 To TotLocnSub
                    sLocnCol = Mid(sReOrderCols, 1 + LocnSub, 1)
                    ' The price is the item's last cost, written as a literal; G multiplies the
                    ' live quantity cell by it. For example, 9 cartons at 4.50 gives 40.5.
                    XPrice = ItemLastCost(ItemSub)
                    sX = XLWS.Cells(ItemRow + 2, sLocnCol).Value
                    XQty = Val(sX)
                    XAmt = XPrice * XQty

                    If XQty >= 0 Then
                        'Copy the row from CXLWS The first ROw for this same item
                        XLWS2.Cells(XL2Row, "A").Value = "='ReOrder Report'!A" & sRW
                        XLWS2.Cells(XL2Row, "B").Value = "='ReOrder Report'!B" & sRW
                        XLWS2.Cells(XL2Row, "C").Value = "='ReOrder Report'!E" & sRW     'itemList 1 from XLWS in column E
                        XLWS2.Cells(XL2Row, "D").Value = "='ReOrder Report'!" & sLocnCol & CStr(ItemRow + 1)
                        XLWS2.Cells(XL2Row, "E").Value = "='ReOrder Report'!" & sLocnCol & CStr(ItemRow + 2)
                        XLWS2.Cells(XL2Row, "F").Value = CStr(XPrice)
                        XLWS2.Cells(XL2Row, "G").Value = "='ReOrder Report'!" & sLocnCol & CStr(ItemRow + 2) & "*" & CStr(XPrice)
                        sThisCol = Mid(sColLetters, LocnSub, 1)
                        ' The litres cell points at the same column letter as sLocnCol, taken from
                        ' a string starting at Q, on the Total Litres row.
                        XLWS2.Cells(XL2Row, "H").Value = "='ReOrder Report'!" & sThisCol & sRV
                        XL2Row = CInt(XL2Row + 1)
                    End If
                Next LocnSub
            End If

            ' DoEvents lets the progress bar repaint and the window respond during the Excel loop.
            Progress.PBar.Value = CInt(SortSub)
            System.Windows.Forms.Application.DoEvents()
        Next SortSub

        ' File totals cover rows 2 to XL2Row; the border goes under that first empty row and the
        ' totals row comes one below it.
        FirstRow = 2
        LastRow = CShort(XL2Row)
        XLWS2.Range("E" & CStr(XL2Row), "H" & CStr(XL2Row)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

        XL2Row = CInt(XL2Row + 1)
        XLWS2.Cells(XL2Row, "B").Value = "Totals"
        XLWS2.Cells(XL2Row, "D").Value = ""

        ' Each column total is rounded to whole numbers.
        XLWS2.Cells(XL2Row, "E").Value = "=ROUND(SUM(E" & CStr(FirstRow) & ":E" & CStr(LastRow) & "),0)"
        XLWS2.Cells(XL2Row, "F").Value = "=ROUND(SUM(F" & CStr(FirstRow) & ":F" & CStr(LastRow) & "),0)"
        XLWS2.Cells(XL2Row, "G").Value = "=ROUND(SUM(G" & CStr(FirstRow) & ":G" & CStr(LastRow) & "),0)"
        XLWS2.Cells(XL2Row, "H").Value = "=ROUND(SUM(H" & CStr(FirstRow) & ":H" & CStr(LastRow) & "),0)"

        XL2Row = CInt(XL2Row + 1)

        ' The report sheet is brought to the front before wrapping up.
        XLWS.Activate()

        ' A notice appears only when printing was not cancelled and no item block was written.
        If Not PrtCancelled Then
            If SomethingPrinted = 0 Then
                sTxt = "No output to print for Report "
                iMsgR = CShort(MsgBox(sTxt, vbOKOnly, "No data for report"))
            End If
        End If


        ' MainWrapup also runs at the normal end, as it does after a cancelled tick-box dialog.
        MainWrapup()

    End Sub


End Module
