' Produces an inventory reorder report in an Excel worksheet, with one block per selected
' inventory item showing availability, average monthly demand, the last supplier purchase, twelve
' months of sales by warehouse and open purchase orders. ReOrder_Static_Module drives the whole
' run. It resets shared counters and arrays, derives date ranges through SetStartDates and
' SetDateRange, lets the user tick suppliers and then items, and reads sales invoices, purchase
' bills and purchase orders through the AccountRight SDK services. Sales are folded into
' month/item/location records, while bills and orders go to DT_UpdatePurchaseArrays as BILL and
' ORDER rows that the print loop later scans by item. Nearly all data moves through program-wide
' variables rather than parameters, so call order matters: dates before reads, supplier selection
' before any read that filters on AryTBSupplierSelected, and reads before sorting and printing.
Imports Microsoft.Office.Interop.Excel

''' <summary>
''' Module fields are shared by every routine here and keep their values from one report run to the
''' next, so ReOrder_Static_Module resets the ones the print loop depends on before reading
''' anything.
''' </summary>
Module ReportReOrder

    Dim ItemSales1Year As Short
    Dim ItemSales2Year As Short
    Dim ItemSales1Col As Short
    Dim ItemSales2Col As Short

    Dim XLFstRow() As Short
    Dim XLLstRow() As Short
    Dim sAcSubClass As String
    Dim sInDent As String
    Dim sLastSortFlag As String
    ''' <summary>
    ''' Average units sold per month for the item being printed: the item's twelve-month sales total
    ''' divided by 12, then passed to Roundup with 0 places before it is written to column G.
    ''' </summary>
    Dim Alg_AvgMthDemand As Decimal
    Dim Alg_OneDayCover As Short
    Dim CalcAvailStock() As Short
    Dim CalcAvgMthDemand() As Decimal
    Dim CalcCurrentDoc() As Short
    Dim CalcOneDoc() As Short
    Dim CalcTotal As Short
    ''' <summary>
    ''' Worked out from Alg_AvgMthDemand divided by 30 and written under the "Days Cover" heading;
    ''' for example, an average of 15 units a month gives 0.5 before Roundup is applied.
    ''' </summary>
    Dim DaysCover As Decimal
    Dim JnlRecsRead As Short
    ''' <summary>
    ''' Units sold in the calendar month before the current one, summed only over sales records
    ''' whose location matched a known Locn_Code.
    ''' </summary>
    Dim LastMonth As Short
    Dim NbrActuals As Short
    Dim NbrLocns As Short
    Dim NextAc As Short
    Dim PrintAccount As Short
    ''' <summary>
    ''' Column letters A to T; a running counter N picks one letter with Mid, so month columns can
    ''' be reached by position. With N starting at 1 and stepping once per month, the twelve months
    ''' land in B to M and the total lands in N.
    ''' </summary>
    Dim sAlpha As String
    ''' <summary>
    ''' Last buy date rebuilt for display as DD/MM/20YY from the YYMMDD text held in AryItemBuyDate.
    ''' </summary>
    Dim sBuyDate As String
    Dim sColType As String
    Dim sCrtTotName As String
    Dim SubTotLine As Short
    Dim TotallingLevel As Short
    Dim TotalLine As Short
    Dim sLastAcNbr As String
    Dim sLastAcType As String
    Dim sMonthTypes As String
    Dim sMthLtr As String
    Dim sSortFlag As String
    Dim sXArySub As String
    Dim sXCode As String
    Dim StartMonth As Short
    Dim TotSortRecs As Short
    Dim sThisCol As String
    Dim sThisMth As String
    Dim sTotalCol As String
    Dim XAcLevel As Short
    ''' <summary>
    ''' Year-to-date quantity and cost, summed from BILL rows in the purchase arrays that match both
    ''' the item and its supplier subscript; both are reset to zero for each item.
    ''' </summary>
    Dim YTDTotalQty As Decimal
    Dim YTDTotalCost As Decimal

    ''' <summary>
    ''' Runs the whole report. It resets state, fixes date ranges, reads and filters suppliers,
    ''' items, sales, bills and orders, sorts the ticked inventory items by code, then writes each
    ''' item's block to the open worksheet. Any cancelled dialog, Escape key or empty result set
    ''' ends the run early with Exit Sub.
    ''' </summary>
    Public Sub ReOrder_Static_Module(ByRef RptNo As String)

        ' The purchase counters and arrays are cleared before any read so that BILL and ORDER rows
        ' from an earlier run in the same session are not scanned again by the print loop.
        TotPurchSub = 0
        MaxPurchSub = 0
        DT_ResetPurchArrays()

        MaxLocnSub = 0
        ' Zero-sized per-location month arrays throw away totals from a previous run; they are
        ' re-created at full size for each item inside the print loop.
        ReDim LocnSalesMthQty(MaxLocnSub, 12), LocnSalesMthAmt(MaxLocnSub, 12), LocnBuiltMthQty(MaxLocnSub, 12), LocnBuiltMthAmt(MaxLocnSub, 12)
        MaxRowSub = 0
        ReDim PriorItemSales(MaxRowSub, 12)
        MaxShipSub = 0
        TotShipSub = 0
        ReDim ShipRecordRead(MaxShipSub)
        ' A body font size of 0 means none has been set, so 9 is used.
        If BodyFont = 0 Then BodyFont = 9

        ExcelFile = 0
        sLastLD = ""
        NewPage = 0
        ' -1 is the numeric value of True in Visual Basic; DoNewPage tests NeedHdg as a boolean to
        ' decide whether a heading is needed.
        NeedHdg = -1
        PageNbr = 0
        PrtCancelled = 0
        PrtCancelled = 0
        ' The print dialog flag starts on and is turned off once output is directed to an Excel
        ' file.
        ShowPrtDialog = True
        sLastSortFlag = ""
        SomethingPrinted = 0
        SortSub = 0
        TotLines = 0
        TotArySub = 0
        TotRptSub = 0
        TotSortRecs = 0
        TotPurchSub = 0
        MaxPurchSub = 0
        DT_ResetPurchArrays()

        '=========================================================================
        SetStartDates()
        '=========================================================================
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        '=========================================================================
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
        '=========================================================================
        GetLocations(TotLocnSub, MaxLocnSub)

        '------------------------------------------
        '   READ SUPPLIERS
        '------------------------------------------
        If SuppliersHaveBeenReadByID = False Then
            ' Suppliers are read only once per session, guarded by SuppliersHaveBeenReadByID; the
            ' UID and name arrays are then searched with BinarySearch, whose callers treat a
            ' result of 0 or less as "not found".
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
            If EscapeKeyPressed Then
                Exit Sub
            End If
        End If

        ' With no suppliers there is nothing to select or report, so the run stops after telling
        ' the user.
        If TotSupplSub = 0 Then
            sTxt = "No Suppliers found for this report "
            iMsgR = MsgBox(sTxt, vbOKOnly, "No Suppliers for report")
            Exit Sub
        End If

        '  THE LIST OF PURCHASE CARDS IS OK -->  GET USER SELECTION
        '----------------------------------------------------------
        ReDim AryTBSupplierSelected(TotSupplSub)
        ' AryTBSupplierSelected is indexed by supplier subscript and is what the sales, bill and
        ' order readers test later, so it must be sized to TotSupplSub before the selection dialog
        ' runs.
        ReDim TickBoxUID(TotSupplSub)
        FilterTickBoxes.CurrentArray = "REORDER-SP"
        FilterTickBoxes.Text = "Suppliers"
        FilterTickBoxes.LblHeading.Text = "Select your Suppliers"
        FilterTickBoxes.LstGroup.Items.Clear()
        ' Arrays are 1-based. Suppliers with a blank name are not offered, and each list entry
        ' carries its supplier subscript so a ticked row maps back to the arrays.
        For SupplSub = 1 To TotSupplSub
            sX = ArySupplName(SupplSub).ToString
            If sX <> "" Then
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sX, SupplSub))
            End If
        Next
        '-----------------------------------------------------------------------------
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1   'CHECK ALL THE SUPPLIERS
            ' Every supplier starts ticked, so accepting the dialog unchanged selects all
            ' suppliers.
            FilterTickBoxes.LstGroup.SetItemChecked(I, 1)
        Next I
        '------------------------------------------------------------------------------
        FilterTickBoxes.TotTBSub = TotSupplSub
        FilterTickBoxes.CanPreSelect = False
        FilterTickBoxes.Showing = True
        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())
        FilterTickBoxes.ShowDialog()
        ' ExitOkay is False after the dialog is dismissed without accepting, and the report stops
        ' there.
        If ExitOkay = False Then Exit Sub
        SuppliersAreSelected = True
        InventoryOnly = False
        ' Items are read with InventoryOnly cleared; only items flagged ItemInventory = "Y" are
        ' kept later, when the sort records are built.
        ReadItemsByID(MaxItemSub, TotItemSub)
        If EscapeKeyPressed Or ExitOkay = False Then Exit Sub
        FullItemsHaveBeenRead = True
        InventoryItemsHaveBeenRead = True
        '--------------------------------------------------------------------------------------
        ' Now LINK EACH ITEM TO ITS SUPPLIER
        '--------------------------------------------------------------------------------------
        If TotItemSub = 0 Then
            N = MsgBox("No Items found for the selected Supplier ", vbOKCancel, "No matching Items")
            Exit Sub
        End If
        ' These per-item arrays are sized from the item count just read; PriorItemSales gets
        ' twelve month columns for each item.
        ReDim AryItemBuyDate(TotItemSub)
        ReDim AryItemBuyPrice(TotItemSub)
        ReDim PriorItemSales(TotItemSub, 12)
        ReDim SpecialItemSupplierSub(TotItemSub)

        ' Items whose supplier UID is not among the suppliers read keep a SpecialItemSupplierSub
        ' of 0.
        For ItemSub = 1 To TotItemSub
            sCrtSupplUID = ItemSupplierUID(ItemSub)
            SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)
            If SupplSub > 0 Then SpecialItemSupplierSub(ItemSub) = SupplSub
        Next

        '=========================================================================
        If IncludeShippingRecords And ShippingFile = "" Then
            ' FilterFileTerms is shown only when shipping records are wanted and no ShippingFile
            ' has been set yet.
            FilterFileTerms.ShowDialog()
            If ExitOkay = False Then Exit Sub
        End If

        '-----------------------------------------------------
        '  READ SALES INVOICES AND SALES ORDERS
        '-----------------------------------------------------
        ShipDirection = "IN"
        ' DateSetFlag "SALES" makes SetDateRange, called inside Read_SaleInvoices, end the sales
        ' window at the last day of the previous month.
        DateSetFlag = "SALES"
        Read_SaleInvoices()
        If EscapeKeyPressed = True Or ExitOkay = False Then Exit Sub

        '------------------------------------
        '  READ PURCHASE JOURNAL
        '------------------------------------
        ReOrder_ReadPurchaseBills()
        ' Bills are read after sales and before orders; both readers append to the same purchase
        ' arrays, told apart by PurchType.
        If EscapeKeyPressed Then Exit Sub

        '--------------------------------------
        '  READ PURCHASE ORDERS
        '--------------------------------------
        ReOrder_ReadPurchaseOrders()
        If EscapeKeyPressed Then Exit Sub
        '------------------------------------------
        '   READ ITEMS AGAIN TO START SORTING
        '------------------------------------------
        ReDim AryTBItemSelected(TotItemSub)
        ReDim TickBoxUID(TotItemSub)
        FilterTickBoxes.LstGroup.Items.Clear()
        TickBoxEntries = 0
        For ItemSub = 1 To TotItemSub
            ItemOkay = True
            ' SelectedList 1, 2 or 3 picks which of the item's custom list fields to compare. When
            ' SelectedListID is above 0, an item whose text differs from SelectedListText is left
            ' out. For example, with SelectedList = 2, only items whose ItemList2Text equals
            ' SelectedListText are offered.
            If SelectedList > 0 Then
                If SelectedList = 1 Then
                    If SelectedListID > 0 And ItemList1Text(ItemSub) <> SelectedListText Then ItemOkay = False
                ElseIf SelectedList = 2 Then
                    If SelectedListID > 0 And ItemList2Text(ItemSub) <> SelectedListText Then ItemOkay = False
                ElseIf SelectedList = 3 Then
                    If SelectedListID > 0 And ItemList3Text(ItemSub) <> SelectedListText Then ItemOkay = False
                End If
            End If
            If ItemOkay Then
                ' The entry label is the item code, three spaces and the item name; the stored
                ' value is the item subscript.
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
                TickBoxUID(ItemSub) = ItemUID(ItemSub)
                TickBoxEntries += 1
            End If
        Next ItemSub

        ' If the list filter removed every item, the run stops here.
        If TickBoxEntries = 0 Then
            N = MsgBox("No Items found matching your selection", vbOKCancel, "No matching Items")
            Exit Sub
        End If

        ' TotTBSub is the number of entries actually added, which can be smaller than TotItemSub
        ' when the list filter skipped items.
        FilterTickBoxes.TotTBSub = TickBoxEntries
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1 'CHECK ALL THE ITEMS
            FilterTickBoxes.LstGroup.SetItemChecked(I, 1)
        Next I

        FilterTickBoxes.CurrentArray = "REORDER-IT"
        FilterTickBoxes.Text = "Items"
        FilterTickBoxes.LblHeading.Text = "Select your Items"
        ' Unlike the supplier dialog, pre-selection is allowed for items.
        FilterTickBoxes.CanPreSelect = True
        FilterTickBoxes.Showing = True
        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())
        FilterTickBoxes.ShowDialog()
        ' Cancelling the item dialog still calls MainWrapup before leaving, unlike the earlier
        ' exits.
        If ExitOkay = False Then
            MainWrapup()
            Exit Sub

        End If

        '================================================================
        If IncludeShippingRecords Then
            '================================================================
            If UseManyShipRecords Then
                ' Shipping details are merged from either many shipping records or a single one,
                ' depending on UseManyShipRecords.
                UpdateFromManyShippingRecords()
            Else
                ReadOneShippingRecord()

            End If

        End If

        '-------------------------------------------------
        ' NOW TO DO THE SORT OF PRODUCT CODES
        '-------------------------------------------------
        sAlpha = "ABCDEFGHIJKLMNOPQRST"     'Possible columns
        sRightCol = "N"
        ' One sort record per ticked inventory item; SortSub counts how many are filled.
        ReDim SortArray(TotItemSub)
        SortSub = 0

        For ItemSub = 1 To TotItemSub
            If Not AryTBItemSelected(ItemSub) Then
                Continue For
            End If

            '------------------------------
            '  MAKE A RECORD TO BE SORTED 
            '------------------------------
            If ItemInventory(ItemSub) = "Y" Then

                ' Codes longer than 25 characters are cut to 25, so two codes that agree in their
                ' first 25 characters sort next to each other and are ordered by their subscript
                ' text.
                sCrtItemCode = Left(ItemCode(ItemSub), 25)

                SortSub += 1
                sXSub = ItemSub
                ' Each record is 30 fixed characters: positions 1-25 hold the padded item code and
                ' positions 26-30 hold the item subscript as text. For example, code AB100 with
                ' subscript 42 becomes "AB100", 20 spaces, then "42" and 3 spaces, so sorting the
                ' whole string orders by code.
                SortArray(SortSub) = Space$(30)
                Mid(SortArray(SortSub), 1, 25) = Left(sCrtItemCode, 25)
                Mid(SortArray(SortSub), 26, 5) = sXSub
            End If

        Next ItemSub
        '---------------------------------------------------------
        '   WE HAVE AN ARRAY OF RELEVANT MYOB RECORDS TO SORT
        '   SO NOW DO THE SORT -
        'CompArySub is limited to the 1st 50 chars of each element
        '----------------------------------------------------------
        TotSortSub = SortSub
        If TotSortSub = 0 Then
            sTxt = "No Items found for the report "
            iMsgR = MsgBox(sTxt, vbOKOnly, "Ni Items")
            Exit Sub
        End If

        ' QSort orders elements 1 to TotSortSub in place, using sSortOrder.
        Call QSort(SortArray, 1, TotSortSub, sSortOrder)
        '--------------------------------------------------------------

        '---------------------------------------------------------
        '   WE HAVE A SORTED ARRAY OF RELEVANT MYOB RECORDS
        '   SO NOW WE CAN PRINT THE REPORT 
        '---------------------------------------------------------
        If PrintToFile Then
            ' For file output, the user picks the Excel file name first; declining ends the run
            ' before any workbook is opened.
            OutputFileType = "EXCEL"
            GetOutputFileName(ExitOkay, OutputFileType)
            If ExitOkay Then
                PrintToPrinter = 0
                PrintToFile = True
                ExcelFile = True
                ExcelOutputFile = True

            Else
                Exit Sub
            End If
            ' Writing starts at row 1 of the newly opened worksheet, and ShowPrtDialog is turned
            ' off because output goes to the file.
            OpenExcelFile(XLAPP, XLWB, XLWS, "L")
            XLRow = 1

            ExcelFile = True
            ShowPrtDialog = False

        End If

        '-------------------------------------------------------------
        '  PRINT LINES IN SORTED ARRAY ORDER
        '-------------------------------------------------------------
        For SortSub = 1 To TotSortSub   ' LOOP THRU ALL RECORDS WITH THE SELECTED SUPP
            ' The progress bar is set up on the first record, with one step per sorted item.
            If SortSub = 1 Then     'Show the user what's happening
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Processing Items ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' The heading and page setup are written once, before the first item block.
            If SortSub = 1 Then DoNewPage()

            ' The item subscript is read back from the last five characters of the sort record;
            ' Val skips the trailing spaces, so "42   " gives 42.
            ItemSub = Val(Right(SortArray(SortSub), 5))

            sXItemCode = ItemCode(ItemSub)

            ' LoadPriorSales fills the item's row of PriorItemSales, which is then summed over
            ' months 1 to 12 into TotV.
            LoadPriorSales(ItemSub)

            TotV = 0
            For I = 1 To 12
                TotV = TotV + PriorItemSales(ItemSub, I)
            Next I

            sCrtSupplUID = ItemSupplierUID(ItemSub)
            ' The supplier is looked up again by UID; when it is not found, the supplier name and
            ' supplier item code print blank.
            SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)

            If SupplSub > 0 Then
                sCrtSupplName = ArySupplName(SupplSub)
                sCrtSupplItem = ItemSupplierItem(ItemSub)
            Else
                sCrtSupplName = ""
                sCrtSupplItem = ""
            End If

            ' AryItemBuyDate holds YYMMDD text: characters 5-6 become the day, 3-4 the month, and
            ' 1-2 the year with "20" put in front.
            sX = AryItemBuyDate(ItemSub)
            If sX <> "" Then
                sBuyDate = "" & Mid(sX, 5, 2) & "/" & Mid(sX, 3, 2) & "/20" & Left(sX, 2)
            Else
                sBuyDate = ""
            End If

            ' The Last Buy Price column shows the item's last cost, not a price taken from a bill
            ' line.
            XPrice = ItemLastCost(ItemSub)
            YTDTotalQty = 0
            YTDTotalCost = 0

            ForeignCode = ""

            ' Every purchase row is scanned for each item. Only BILL rows with the same supplier
            ' subscript and item add to the YTD totals, and ForeignCode ends up as the code of the
            ' last matching row.
            For Purchsub = 1 To TotPurchSub
                If PurchType(Purchsub) = "BILL" Then
                    If PurchCardSub(Purchsub) = SupplSub And PurchItemSub(Purchsub) = ItemSub Then
                        YTDTotalQty += PurchQty(Purchsub)
                        YTDTotalCost += PurchAmt(Purchsub)
                        ForeignCode = PurchForeignCode(Purchsub)

                    End If


                End If


            Next Purchsub

            ' A blank currency code is shown as "Local".
            If ForeignCode = "" Then ForeignCode = "Local"

            sCrtLocationName = ""
            ' Re-creating these arrays for each item starts every location/month cell at zero;
            ' rows run over locations 1 to TotLocnSub and columns over months 1 to 12.
            ReDim LocnSalesMthQty(TotLocnSub, 12), LocnSalesMthAmt(TotLocnSub, 12), LocnBuiltMthQty(TotLocnSub, 12), LocnBuiltMthAmt(TotLocnSub, 12)
            ReDim TotalItemUnits(TotLocnSub)

            LastMonth = 0
            TotalItemSales = 0
            '--------------------------------------
            '  LOOP THRU MONTH SALES RECORDS
            '--------------------------------------
            For CrtSub = 1 To TotMthSalesSub
                ' All month-sales records are scanned for each item, so the work grows with items
                ' times records.
                If MonthSalesItemSub(CrtSub) = ItemSub Then

                    '-------------------------------------------------------
                    '   PRINT NAME AND DATA FROM THE MONTHLY SALES RECORD
                    '   AND GET NAME FROM LOCATIONS ARRAY ITEM
                    '-------------------------------------------------------
                    LocnSub = 0
                    ' The record's location ident is matched against Locn_Code by linear search;
                    ' LocnSub stays 0 when no location matches.
                    For I = 1 To TotLocnSub
                        If Locn_Code(I) = MonthSalesLocnIdent(CrtSub) Then
                            LocnSub = I
                            sCrtLocationName = Locn_Name(I)
                            Exit For
                        End If
                    Next I

                    If LocnSub > 0 Then ' ONLY SHOW LOCATIONS COVERED BY THIS REPORT'

                        MM = MonthSalesMth(CrtSub)
                        LocnSalesMthQty(LocnSub, MM) += MonthSalesQty(CrtSub)
                        LocnSalesMthAmt(LocnSub, MM) += MonthSalesAmt(CrtSub)

                        LocnBuiltMthQty(LocnSub, MM) += MonthBuiltQty(CrtSub)
                        LocnBuiltMthAmt(LocnSub, MM) += MonthBuiltAmt(CrtSub)

                        ' "Last month" wraps at the year end: when the current month is 1, month
                        ' 12 records count as last month.
                        If CurrentMonth <> 1 Then
                            If MM = CurrentMonth - 1 Then LastMonth += MonthSalesQty(CrtSub)
                        Else
                            If MM = 12 Then LastMonth += MonthSalesQty(CrtSub)
                        End If

                        TotalItemUnits(LocnSub) += MonthSalesQty(CrtSub)

                    End If

                    ' This total includes records whose location matched nothing, so Avg Mthly
                    ' Demand and Last 12 Months can exceed the sum of the warehouse rows.
                    TotalItemSales += MonthSalesQty(CrtSub)

                End If    'END OF MonthSalesItemSub(CrtSub) = ItemSub 

            Next CrtSub

            ' For example, 150 units over the year gives 12.5 before Roundup is applied with 0
            ' places.
            Alg_AvgMthDemand = TotalItemSales / 12
            Roundup(Alg_AvgMthDemand, 0)

            DaysCover = Alg_AvgMthDemand / 30
            Roundup(DaysCover, 0)

            ' Each item block runs from here to the double border: an ITEM header, availability
            ' figures, the supplier line, a sales grid and an orders list, with XLRow advanced
            ' after every row.
            XLWS.Cells(XLRow, "A").Interior.Color = RGB(204, 255, 102)
            XLWS.Cells(XLRow, "A").Font.Bold = True

            XLWS.Cells(XLRow, "A").Value = "ITEM"
            XLWS.Cells(XLRow, "B").Value = "Description"
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

            XLRow += 1
            XLWS.Cells(XLRow, "A").Font.Bold = True
            ' A leading apostrophe makes Excel store the value as text, so item codes, supplier
            ' codes and dates keep leading zeros and are not turned into numbers or dates.
            XLWS.Cells(XLRow, "A").Value = "'" & sXItemCode
            XLWS.Cells(XLRow, "B").Value = ItemName(ItemSub)

            XLRow += 2
            XLWS.Cells(XLRow, "A").Font.Bold = False
            XLWS.Cells(XLRow, "A").Font.Bold = True


            ' Column headings span two rows, for example "Avail" over "Stock" in F and "Reorder"
            ' over "Quantity" in K.
            XLWS.Cells(XLRow, "A").Value = "AVAILABILITY"
            XLWS.Cells(XLRow, "E").Value = "In"

            XLWS.Cells(XLRow, "F").Value = "Avail"
            XLWS.Cells(XLRow, "G").Value = "Avg Mthly"
            XLWS.Cells(XLRow, "H").Value = "Days"
            XLWS.Cells(XLRow, "I").Value = "Last"
            XLWS.Cells(XLRow, "J").Value = "Last 12"
            XLWS.Cells(XLRow, "K").Value = "Reorder"
            XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLRow += 1

            XLWS.Cells(XLRow, "A").Value = "Code"
            XLWS.Cells(XLRow, "B").Value = "On Hand"
            XLWS.Cells(XLRow, "C").Value = "Committed"
            XLWS.Cells(XLRow, "D").Value = "Order"
            XLWS.Cells(XLRow, "E").Value = "Transit"
            XLWS.Cells(XLRow, "F").Value = "Stock"
            XLWS.Cells(XLRow, "G").Value = "Demand"
            XLWS.Cells(XLRow, "H").Value = "Cover"
            XLWS.Cells(XLRow, "I").Value = "Month"
            XLWS.Cells(XLRow, "J").Value = "Months"
            XLWS.Cells(XLRow, "K").Value = "Quantity"

            XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

            ' Values row: stock figures come from the item arrays, while G to J come from the
            ' sales totals worked out above; E and K are left empty.
            XLRow += 1
            XLWS.Cells(XLRow, "B").Value = ItemQtyOH(ItemSub)
            XLWS.Cells(XLRow, "C").Value = ItemQtyCommitted(ItemSub)
            XLWS.Cells(XLRow, "D").Value = ItemQtyOnOrder(ItemSub)

            ' The available stock cell alone is shaded.
            XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "F")).Interior.Color = RGB(204, 255, 255)
            XLWS.Cells(XLRow, "F").Value = ItemQtyAvailable(ItemSub)

            XLWS.Cells(XLRow, "G").Value = Alg_AvgMthDemand
            XLWS.Cells(XLRow, "H").Value = DaysCover
            XLWS.Cells(XLRow, "I").Value = LastMonth
            XLWS.Cells(XLRow, "J").Value = TotalItemSales

            XLRow += 2
            XLWS.Cells(XLRow, "A").Font.Bold = True
            XLWS.Cells(XLRow, "A").Value = "SUPPLIER"
            XLWS.Cells(XLRow, "B").Value = "Item Code"
            XLWS.Cells(XLRow, "C").Value = "Last Buy Date"
            XLWS.Cells(XLRow, "D").Value = "Last Buy Price"
            XLWS.Cells(XLRow, "E").Value = "Pack"
            XLWS.Cells(XLRow, "F").Value = "Per"
            XLWS.Cells(XLRow, "G").Value = "Per"
            XLWS.Cells(XLRow, "H").Value = "YTD Quantity"
            XLWS.Cells(XLRow, "I").Value = "Currency"
            XLWS.Cells(XLRow, "J").Value = "YTD Cost"

            XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

            XLRow += 1
            XLWS.Cells(XLRow, "A").Font.Bold = False
            XLWS.Cells(XLRow, "A").Value = sCrtSupplName
            XLWS.Cells(XLRow, "B").Value = "'" & sCrtSupplItem
            XLWS.Cells(XLRow, "C").Value = "'" & sBuyDate
            XLWS.Cells(XLRow, "D").Value = XPrice

            XLWS.Cells(XLRow, "H").Value = YTDTotalQty
            XLWS.Cells(XLRow, "I").Value = ForeignCode
            XLWS.Cells(XLRow, "J").Value = YTDTotalCost
            ' Only the YTD cost cell gets a currency number format.
            XLWS.Cells(XLRow, "J").NumberFormat = "$###,##0.00"

            XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight

            XLRow += 2
            ' NbrMonths is set to 12 by SetDateRange.
            sX = NbrMonths & " Mths"
            XLWS.Cells(XLRow, "A").Font.Bold = True
            XLWS.Cells(XLRow, "A").Value = "SALES" & " (" & sX & ")"

            XLRow += 1
            XLWS.Cells(XLRow, "A").Font.Bold = False
            XLWS.Cells(XLRow, "A").Value = "Warehouse"

            ' Month headings run backwards from the current month. With CurrentMonth 3, M starts
            ' at 4, so column B shows Mths(3), C shows Mths(2), D shows Mths(1), E shows Mths(12),
            ' and so on until M shows Mths(4).
            N = 1
            M = CurrentMonth + 1
            For I = 1 To 12
                M -= 1
                If M = 0 Then M = 12
                N += 1
                sX = Mid(sAlpha, N, 1)
                XLWS.Cells(XLRow, sX).Value = Mths(M)

            Next I

            ' After twelve steps N is 14, so "Total" lands in column N, the same letter as
            ' sRightCol.
            N += 1
            sX = Mid(sAlpha, N, 1)
            XLWS.Cells(XLRow, sX).Value = "Total"
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous 'Below the Mthly headers

            XLWS.Range(XLWS.Cells(XLRow, "B"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLRow += 1

            ' TotalUnits is indexed by column position I, not by month number, so each entry lines
            ' up with its column in the totals row.
            ReDim TotalUnits(12)
            For LocnSub = 1 To TotLocnSub

                XLWS.Cells(XLRow, "A").Value = Locn_Name(LocnSub)

                ' MthNbr restarts from the current month for each location so that every row uses
                ' the same month-to-column order as the headings.
                MthNbr = CurrentMonth + 1

                N = 1
                TotV = 0

                For I = 1 To 12
                    MthNbr -= 1
                    If MthNbr = 0 Then MthNbr = 12
                    N += 1
                    sX = Mid(sAlpha, N, 1)
                    XLWS.Cells(XLRow, sX).Value = LocnSalesMthQty(LocnSub, MthNbr)
                    TotV += LocnSalesMthQty(LocnSub, MthNbr)
                    TotalUnits(I) += LocnSalesMthQty(LocnSub, MthNbr)
                Next I

                N += 1
                sX = Mid(sAlpha, N, 1)
                XLWS.Cells(XLRow, sX).Value = TotV

                XLRow += 1

            Next LocnSub

            ' The border goes under the last location row, separating the grid from the totals row
            ' that follows.
            XLWS.Range(XLWS.Cells(XLRow - 1, "B"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

            ' The totals row carries no label in column A; it adds the per-column totals across
            ' all locations and their overall sum in column N.
            N = 1
            TotV = 0
            For I = 1 To 12
                MthNbr -= 1
                If MthNbr = 0 Then MthNbr = 12
                N += 1
                sX = Mid(sAlpha, N, 1)
                XLWS.Cells(XLRow, sX).Value = TotalUnits(I)
                TotV += TotalUnits(I)
            Next I

            N += 1
            sX = Mid(sAlpha, N, 1)
            XLWS.Cells(XLRow, sX).Value = TotV

            '------------------------------------
            ' PRINT HEADINGS FOR THE ORDERS
            '------------------------------------

            XLRow += 2
            XLWS.Cells(XLRow, "A").Font.Bold = True
            XLWS.Cells(XLRow, "A").Value = "ORDERS"
            XLWS.Cells(XLRow, "B").Value = "Quantity"
            XLWS.Cells(XLRow, "C").Value = "Order Date"
            XLWS.Cells(XLRow, "D").Value = "Due Date"
            XLWS.Cells(XLRow, "E").Value = "Supplier"
            XLWS.Cells(XLRow, "F").Value = "Warehouse"
            XLWS.Cells(XLRow, "G").Value = "Shipment No"
            XLWS.Cells(XLRow, "H").Value = "Company"
            XLWS.Cells(XLRow, "I").Value = "Vessel"
            XLWS.Cells(XLRow, "J").Value = "Arrival Port"
            XLWS.Cells(XLRow, "K").Value = "Arrival Date"
            XLWS.Cells(XLRow, "L").Value = "Consignment No"
            XLWS.Cells(XLRow, "M").Value = "Status"
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
            XLRow += 1
            XLWS.Cells(XLRow, "A").Font.Bold = False


            '------------------------------------------------------------------
            '  LOOP THRU ALL PURCHASE JNL TBL RECORDS DISPLAYING PURCHASES
            '------------------------------------------------------------------

            For Purchsub = 1 To TotPurchSub
                ' Every ORDER row for this item is listed whatever its supplier; the supplier name
                ' comes from the row's own card subscript.
                If PurchType(Purchsub) = "ORDER" And PurchItemSub(Purchsub) = ItemSub Then
                    sCrtSupplName = ArySupplName(PurchCardSub(Purchsub))
                    sCrtLocationIdent = PurchLocation(Purchsub)
                    ' The warehouse name is looked up from the order line's location identifier.
                    GetLocationName(sCrtLocationIdent, sCrtLocationName)

                    ' Column A holds the order reference under the "ORDERS" heading.
                    XLWS.Cells(XLRow, "A").Value = PurchRef(Purchsub)
                    XLWS.Cells(XLRow, "B").Value = PurchQty(Purchsub)
                    XLWS.Cells(XLRow, "C").Value = PurchDate(Purchsub)
                    XLWS.Cells(XLRow, "D").Value = "'" & PurchArrivalDate(Purchsub)
                    XLWS.Cells(XLRow, "E").Value = sCrtSupplName
                    XLWS.Cells(XLRow, "F").Value = sCrtLocationName
                    XLWS.Cells(XLRow, "G").Value = PurchShipNo(Purchsub)
                    XLWS.Cells(XLRow, "H").Value = PurchCompany(Purchsub)      'Field named Company 20110926
                    XLWS.Cells(XLRow, "I").Value = PurchVessel(Purchsub)       'Field named Vessel 20110926
                    XLWS.Cells(XLRow, "J").Value = PurchArrivalPort(Purchsub)
                    XLWS.Cells(XLRow, "K").Value = "'" & PurchArrivalDate(Purchsub)
                    XLWS.Cells(XLRow, "L").Value = PurchConsignNo(Purchsub)
                    XLWS.Cells(XLRow, "M").Value = PurchStatus(Purchsub)
                    XLRow += 1
                End If

            Next Purchsub
            ' A double bottom border marks the end of the item block, followed by a blank row.
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
            XLRow += 2

            SomethingPrinted = True
            ' DoEvents lets the progress form repaint and other window messages run between items.
            Progress.PBar.Value = SortSub
            System.Windows.Forms.Application.DoEvents()

        Next SortSub

        '=================================================================================

        If PrtCancelled = False Then
            ' The "no output" message appears only when printing was not cancelled and no item
            ' block was written.
            If SomethingPrinted = False Then ' THEN THERE'S NOTHING TO PRINT
                sTxt = "No output to print for Report "
                iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
            End If
        End If

        ' MainWrapup is also reached when the loop finished normally.
        MainWrapup()

    End Sub

    ''' <summary>
    ''' Works out every date range from today's date: CurrentMonth, the last day of the previous
    ''' month as YYMMDD text (sFlippedLastMonth), the twelve-month sales window (sFromDate,
    ''' sToDate), the financial year bounds, and the last ten days of the previous month in
    ''' year-month-day form. It must run before SetDatesForODBC and GetFlippedDates, which take
    ''' sFromDate and sToDate.
    ''' </summary>
    Public Sub SetStartDates()

        ' Today is written as dd/MM/yyyy text and picked apart by position: characters 4-5 give
        ' the month, 7-10 the four-digit year and 9-10 the two-digit year.
        sTxt = Today.ToString("dd/MM/yyyy") '= current date
        '================================================================
        '   FROM/TO DATES FOR LAST YEAR AND LAST MONTH

        CurrentMonth = Val(Mid(sTxt, 4, 2))
        '=================================================================

        '----------------------------------------------------------
        '   FROM AND TO DATES FOR LAST MONTH  -  UP TO 8/9/2016
        '----------------------------------------------------------
        YY = Val(Mid(sTxt, 9, 2))
        ' Going back one month from month 1 gives 12 and also steps the two-digit year back by
        ' one.
        MM = Val(Mid(sTxt, 4, 2)) 'Curr mth eg 09
        MM -= 1     ' eg 08
        If MM = 0 Then
            MM = 12
            YY -= 1
        End If
        ' Month and day are zero-padded to two characters so that sFlippedLastMonth is a
        ' six-character YYMMDD string that compares correctly as text against invoice dates.
        sMM = MM
        If Len(sMM) = 1 Then sMM = "0" & sMM
        sYY = YY
        ' MthDays supplies the last day number of the month, used as the closing day of last
        ' month.
        M = MthDays(MM)
        sDD = M
        If Len(sX1) = 1 Then sDD = "0" & sDD
        sFlippedLastMonth = sYY & sMM & sDD
        '-------------------------------------------------------------------
        '   FROM AND TO DATES FOR THE LAST 12 MONTHS (FOR SALES    
        '-------------------------------------------------------------------
        YY = Val(Mid(sTxt, 7, 4))
        MM = Val(Mid(sTxt, 4, 2))
        DD = 1      'FIRST DAY OF THE MONTH
        ' DateSerial accepts a day of 1 - 365 and counts back from the first of the current month,
        ' giving the date 365 days earlier. Mid positions used elsewhere on this text assume a
        ' one-character date separator.
        sFromDate = DateSerial(YY, MM, DD - 365).ToString("dd/MM/yyyy")
        '----------------------------------------
        'SET END DATE
        '----------------------------------------
        YY = Val(Mid(sTxt, 7, 4))
        MM = Val(Mid(sTxt, 4, 2))
        DD = 1
        ' Day 0 of the current month rolls back to the last day of the previous month.
        sToDate = DateSerial(YY, MM, DD - 1).ToString("dd/MM/yyyy")

        '---------------------------------------------------
        '   FROM AND TO DATES FOR LAST FINANCIAL YEAR
        '---------------------------------------------------
        '===================================================================================================
        N = CurrentYear
        If FirstMonth > 1 Then N -= 1
        sYY = N

        sMM = FirstMonth
        If Len(sMM) = 1 Then sMM = "0" & sMM
        sDD = "01"
        ' WinDateFormat "DMY" gives day/month/year text; any other value gives month/day/year.
        If WinDateFormat = "DMY" Then
            sStartFY = sDD & "/" & sMM & "/" & sYY
        Else
            sStartFY = sMM & "/" & sDD & "/" & sYY
        End If

        sYY = CurrentYear
        ' The last month of the financial year is FirstMonth + 11, wrapped past 12; FirstMonth 1
        ' gives 12, so the year ends in month 12 of CurrentYear.
        N = FirstMonth + 11
        If N > 12 Then N -= 12
        sMM = N
        If Len(sMM) = 1 Then sMM = "0" & sMM
        sDD = MthDays(N)
        If WinDateFormat = "DMY" Then
            sEndFY = sDD & "/" & sMM & "/" & sYY
        Else
            sEndFY = sMM & "/" & sDD & "/" & sYY
        End If

        '-----------------------------------------------------------------
        '   FROM AND TO DATES FOR THE LAST 10 DAYS OF LAST MONTH  
        '-----------------------------------------------------------------
        YY = Val(Mid(sTxt, 7, 4))
        MM = Val(Mid(sTxt, 4, 2)) '8 = August
        MM -= 1     ' 7
        If MM = 0 Then
            MM = 12
            YY -= 1
        End If
        sMM = MM
        If Len(sMM) = 1 Then sMM = "0" & sMM
        sYY = YY
        ' The check window runs from ten days before the month's last day to the last day. For a
        ' 31-day month that is day 21 to day 31; the day is not padded, but it always has two
        ' digits here.
        DD = MthDays(MM) - 10
        sDD = DD
        CheckFromDate = sYY & "-" & sMM & "-" & sDD
        DD += 10
        sDD = DD
        CheckToDate = sYY & "-" & sMM & "-" & sDD

        '-----------------------------------------------------------------
        '   THE DAY AFTER THE CHECK TO DATE 
        '-----------------------------------------------------------------
        sX = DateSerial(YY, MM, DD + 1).ToString("dd/MM/yyyy")
        ' DD + 1 past the month end rolls into the next month, and the result is rebuilt as
        ' year-month-day text.
        CheckToDatePlusOne = Mid(sX, 7, 4) & "-" & Mid(sX, 4, 2) & "-" & Mid(sX, 1, 2)

    End Sub

    ''' <summary>
    ''' Converts the sales window into the year-month-day text used in API filters: sXFromDate from
    ''' sFromDate, and sXToDate chosen by DateSetFlag. Any flag other than SALES, BUILT or ORDERS
    ''' leaves sXToDate as it was.
    ''' </summary>
    Public Sub SetDateRange()

        ' With NbrMonths fixed at 12, the month offset below is 0, so sXFromDate is sFromDate with
        ' its parts reordered.
        NbrMonths = 12

        sX = sFromDate

        sYY = Mid(sX, 7, 4)
        sMM = Mid(sX, 4, 2)
        sDD = Mid(sX, 1, 2)
        YY = Val(sYY)
        MM = Val(sMM)
        DD = Val(sDD)

        N = 12 - NbrMonths
        ' DateSerial normalises month numbers above 12, so a positive offset would move into later
        ' years.
        sX = DateSerial(YY, MM + N, DD).ToString("dd/MM/yyyy")
        sYY = Mid(sX, 7, 4)
        sMM = Mid(sX, 4, 2)
        sDD = Mid(sX, 1, 2)
        '-------------------------------------------------------
        sXFromDate = "" & sYY & "-" & sMM & "-" & sDD

        ' An unset flag is treated as SALES.
        If DateSetFlag = "" Then DateSetFlag = "SALES"
        '=================================================================================================
        If DateSetFlag = "SALES" Or DateSetFlag = "BUILT" Then 'ALWAYS DO TO TODAY UNLESS ITS ORDERS  
            '=================================================================================================
            sX = Today.ToString("dd/MM/yyyy")
            sYY = Mid(sX, 7, 4)
            sMM = Mid(sX, 4, 2)
            sDD = Mid(sX, 1, 2)
            YY = Val(sYY)
            MM = Val(sMM)
            DD = 1
            ' Day 0 of the current month gives the last day of the previous month, so sales
            ' windows end at the last full month.
            sX = DateSerial(YY, MM, DD - 1).ToString("dd/MM/yyyy")         'END OF LAST MONTH
            sYY = Mid(sX, 7, 4)
            sMM = Mid(sX, 4, 2)
            sDD = Mid(sX, 1, 2)
            '-------------------------------------------------------
            sXToDate = "" & sYY & "-" & sMM & "-" & sDD

        End If

        '*******************************************************************
        If DateSetFlag = "ORDERS" Then '20110926 USE SALES END DATE (NOT TODAY PLUS ONE YEAR) 
            '*******************************************************************
            sX = sToDate
            ' For orders, the end date is sToDate moved twelve months forward.
            sYY = Mid(sX, 7, 4)
            sMM = Mid(sX, 4, 2)
            sDD = Mid(sX, 1, 2)
            YY = Val(sYY)
            MM = Val(sMM)
            DD = Val(sDD)
            N = 12
            ' For example, an sToDate at the end of month 5 becomes the same day of month 5 one
            ' year later; DateSerial adds the 12 months with any year rollover.
            sX = DateSerial(YY, MM + N, DD).ToString("dd/MM/yyyy")
            sYY = Mid(sX, 7, 4)
            sMM = Mid(sX, 4, 2)
            sDD = Mid(sX, 1, 2)

            sXToDate = "" & sYY & "-" & sMM & "-" & sDD

            '**************************************************************************************
        End If
        '**************************************************************************************

    End Sub

    ''' <summary>
    ''' Sets up printing for the worksheet and writes the report heading through ReportHeading. Once
    ''' something has been printed, it returns without a heading unless NeedHdg is set.
    ''' </summary>
    Private Sub DoNewPage()

        TotLines = 0
        HdgText = "Inventory ReOrder Report"
        HdgText2 = ""
        MergeCols = "FI"

        'MERGECOLS = THE MERGES THAT ARE UNDER EG "Credit" OR "Debit"
        '---------------------------------------------------------------

        If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
        ' The vertical break goes one column right of sRightCol: Asc("N") = 78, so 78 - 64 + 1 =
        ' 15, and the break falls before column O, keeping A to N on one page width.
        N = Asc(sRightCol) - 64 + 1                  'RIGHT COL MOST TIMES = "L" 12TH COL
        XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))     'BECAUSE ADD STARTS AT "A"

        ' Excel applies FitToPagesWide only when Zoom is False, giving one page wide and as many
        ' pages tall as needed.
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1           '1 page wide 
        XLWS.PageSetup.Zoom = False

        ' Before anything is printed, the heading is always written; afterwards NeedHdg decides,
        ' and NewPageFlag adds a row break and resets the page number.
        If SomethingPrinted Then
            If NeedHdg = False Then
                NewPage = 0
                Exit Sub
            End If

            If NewPageFlag Then
                XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))
                NeedHdg = -1
                PageNbr = 0
            End If

        End If

        ' ReportHeading is handed the heading texts, merge columns, XLRow, TotLines and the cancel
        ' flag, and writes the heading rows.
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)

        ' Column A is 15 wide and B to N are 10; the widths apply to whole columns even though
        ' they are set through cells on the current row.
        XLWS.Cells(XLRow, "A").ColumnWidth = 15

        XLWS.Range(XLWS.Cells(XLRow, "B"), XLWS.Cells(XLRow, sRightCol)).ColumnWidth = 10
        XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
        XLRow += 1

    End Sub

    ''' <summary>
    ''' Resets the month-sales store, fixes the date window and reads sales invoices into it.
    ''' ExitOkay is set to True at the end whatever the read did, so an aborted read is signalled to
    ''' the caller only by EscapeKeyPressed.
    ''' </summary>
    Public Sub Read_SaleInvoices()

        ItemSalesTotal = 0
        '-----------------------------------
        '  CLEAR OUT THE REPORT ARRAYS  
        '-----------------------------------

        TotMthSalesSub = 0
        MaxMthSalesSub = 0
        ' Both Tot and Max counters start at 0 with one-element arrays, so the reader grows the
        ' arrays in blocks as records are added.
        ReDim MonthSalesMth(TotMthSalesSub), MonthSalesItemSub(TotMthSalesSub)
        ReDim MonthSalesLocnIdent(TotMthSalesSub), MonthSalesQty(TotMthSalesSub), MonthSalesAmt(TotMthSalesSub), MonthBuiltQty(TotMthSalesSub), MonthBuiltAmt(TotMthSalesSub)
        '----------------------------------------------------------
        SetDateRange()

        ' SetDateRange must run first because the invoice filter uses sXFromDate and sXToDate.
        Reorder_ReadSalesInvoices()

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close() 'Don't Dispose, Form needs to be used repeatedly
            ProgressShowing = False
        End If

        ' Set unconditionally, so the caller's ExitOkay test after this call always passes.
        ExitOkay = True

    End Sub

    ''' <summary>
    ''' Pages through item invoices in the sXFromDate to sXToDate window, then folds each item line
    ''' into a month/item/location record holding the quantity and the tax-exclusive amount. Lines
    ''' without an item, with zero quantity and total, outside the YYMMDD window or belonging to an
    ''' unticked supplier are skipped.
    ''' </summary>
    Public Sub Reorder_ReadSalesInvoices()

        SalesByDate = True
        SalesBySource = False
        sInvoiceStatus = "I" ' "I" = INVOICES
        TargetTable = "INV"

        RecCount = 0
        ItemSalesTotal = 0
        '--------------------------------------------------------
        'READ THE SALES JOURNAL TABLE FROM sFromDate TO sToDate
        '--------------------------------------------------------
        '--------------------------------------------
        ReadingDBase.Msg.Text = "Requesting Item Sales ..."
        ReadingDBase.Show()
        '--------------------------------------------
        Dim invoiceResponse As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice)
        Dim invoiceCommand = New MYOB.AccountRight.SDK.Services.Sale.ItemInvoiceService(APIConfig, Nothing, APITokens)
        Dim invoices = New Collection
        Dim invoice = New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice

        '--------------------------------------------------------
        PageTopV = 100
        ' The skip starts at -100 because it is raised by 100 before the first request, giving
        ' skips of 0, 100, 200 and so on.
        PageSkipV = -100
        '--------------------------------------------------------
        Do
            Try
                ' Each pass asks for the next 100 invoices; an empty page means the previous one
                ' was the last.
                PageSkipV += 100
                ' Both date bounds are inclusive (ge and le) in the OData filter.
                sX = "?$filter=Date ge datetime'" & sXFromDate & "' and Date le datetime'" & sXToDate & "'&$top=" & PageTopV & "&$skip=" & PageSkipV
                invoiceResponse = invoiceCommand.GetRange(APIDataFile, sX, APICredentials)
                '------------------------------------------------------------------------------------------------------------------
                'CHECK IF FINISHED - THAT IS, THE PREVOUS PAGE WAS THE LAST (CHECK IF NEXT PAGE HAS NOT RECORDS) 
                If invoiceResponse.Items.Count = 0 Then
                    ReadingDBase.Close()
                    Exit Do     'get all the records that are required and were read
                End If

                ' Invoices are collected first and processed after all pages are in, so the
                ' progress bar maximum is known.
                For Each invoice In invoiceResponse.Items
                    invoices.Add(invoice)
                Next
            Catch ex As Exception
                Okay = False
                sX = "Error when reading " & "Item Sales" & " Invoices " & vbCrLf
                sX &= SelreliaExceptionInterpreter.InterpretMYOBException(ex)
                ' On a timeout the user may continue. The read then restarts from the first page
                ' with the collected invoices cleared, so nothing is added twice; any other error,
                ' or answering No, ends the read.
                If TimeOutError Then
                    sX &= "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, vbYesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False
                    Exit Sub
                Else
                    PageTopV = 100
                    PageSkipV = -100
                    TimeOutError = False
                    invoices.Clear()
                End If
            End Try
        Loop        'ENDS LOOP FROM 100 RECORDS TO COMPLETE DATASET TO GET ALL RECORDS IN A MONTH
        '------------------------------------------------------------------------------------------------------------------

        For Each invoice In invoices
            ' The progress bar is set up on the first invoice, with one step per invoice.
            If RecCount = 0 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = invoices.Count 'TotRepRecs
                Progress.Text = "Reading " & "Item Sales Invoices ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' An exception while reading the line's item UID or number skips the line, so lines
            ' without an item are ignored.
            For LineNbr = 0 To invoice.Lines.Count - 1

                Try
                    XItemUID = invoice.Lines(LineNbr).Item.UID.ToString
                    sX = invoice.Lines(LineNbr).Item.Number

                Catch ex As Exception
                    Continue For ' OR NOT - IF RAISED AN ERROR, IF ITEM UID IS NOTHING CLASSIFIES AS SERVICE OR MISC AND SO CAN SKIP LINE

                End Try

                ' Lines with both zero shipped quantity and zero total carry no sale and are
                ' dropped.
                If invoice.Lines(LineNbr).ShipQuantity = 0 And invoice.Lines(LineNbr).Total = 0 Then Continue For
                ' ItemSub above 0 means the item is among those read; other lines are ignored.
                ItemSub = BinarySearch(ItemUID, XItemUID, TotItemSub)

                If ItemSub > 0 Then
                    QtyV = invoice.Lines(LineNbr).ShipQuantity
                    '=================================================================================================
                    '   PROCESS ALL RECORDS WITH DATES INSIDE THE FROM/TO DATE RANGE  
                    '=================================================================================================
                    '------------------------------------------------
                    '   GET ALL PROCESSING RESULTS IN ONE NEW SALES RECORD 
                    '------------------------------------------------
                    sXDate = Left(invoice.Date, 10)
                    ' The first ten characters of the date text are expected in day/month/year
                    ' order; characters 9-10, 4-5 and 1-2 give YYMMDD.
                    sX = "" & Mid(sXDate, 9, 2) & Mid(sXDate, 4, 2) & Mid(sXDate, 1, 2)
                    ' The YYMMDD text is compared as text with sFlippedFromDate and
                    ' sFlippedLastMonth, so both bounds must use the same six-character layout for
                    ' text order to match date order.
                    If sX < sFlippedFromDate Or sX > sFlippedLastMonth Then Continue For

                    ' Only the month number is kept, so sales from different years with the same
                    ' month add into one record.
                    MM = Val(Mid(sXDate, 4, 2)) '2 digit month 01 thru 12
                    '-------------------
                    '   LOCATION
                    '-------------------
                    Try
                        ' A line without a location gets an empty ident; its record then matches
                        ' no Locn_Code in the print loop.
                        sCrtLocationIdent = invoice.Lines(LineNbr).Location.Identifier
                    Catch ex As Exception
                        sCrtLocationIdent = ""
                    End Try

                    '-------------------
                    '   TAX CODE
                    '-------------------
                    Try
                        ' A missing tax code counts as a 0 rate, making inclusive and exclusive
                        ' amounts equal.
                        sCrtTaxCode = invoice.Lines(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch ex As Exception
                        sCrtTaxCode = ""
                        XTaxRate = 0
                    End Try

                    TrnTotal = invoice.Lines(LineNbr).Total

                    If invoice.IsTaxInclusive Then
                        TrnInclAmt = TrnTotal
                        ' A tax-inclusive total is converted to exclusive as total / (100 + rate)
                        ' * 100; for example, 110 at rate 10 gives 100. The exclusive branch does
                        ' the reverse: 100 becomes 110.
                        TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                        XPrice = XPrice / (100 + XTaxRate) * 100
                    Else
                        TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                        TrnExclAmt = TrnTotal
                    End If
                    Roundup(TrnInclAmt, 2)
                    Roundup(TrnExclAmt, 2)
                    Roundup(XPrice, 2)

                    ItemSalesTotal += TrnExclAmt

                    ' When suppliers were ticked, lines for items whose supplier was not ticked
                    ' are skipped before any record is touched.
                    If SuppliersAreSelected Then
                        sCrtSupplUID = ItemSupplierUID(ItemSub)
                        SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)
                        If Not AryTBSupplierSelected(SupplSub) Then Continue For
                    End If

                    '-----------------------------------------------------
                    '  FIND THE APPROPRIATE MONTHLY SALES ARRAY ITEM
                    '  (ADD A MONTHLY SALES ARRAY ITEM IF NEEDED) 
                    '  CrtSub = ITEM IN THE ARRAY BEING ADDED TO
                    '-----------------------------------------------------
                    CrtSub = 0
                    ' Records are unique per month, item and location ident, and are found by
                    ' linear search.
                    For I = 1 To TotMthSalesSub
                        If MonthSalesMth(I) <> MM Then Continue For
                        If MonthSalesItemSub(I) <> ItemSub Then Continue For
                        If MonthSalesLocnIdent(I) <> sCrtLocationIdent Then
                            Continue For
                        End If
                        CrtSub = I
                        Exit For
                    Next I

                    ' A new record takes the next slot, and CrtSub points at it so the totals
                    ' below add into it.
                    If CrtSub = 0 Then  'NOT FOUND - SO ADD THIS ONE 
                        TotMthSalesSub += 1
                        ' Max is the allocated size and Tot the used count; the first record takes
                        ' Max from 0 to 1000, and later growth adds 1000 at a time with ReDim
                        ' Preserve keeping existing records.
                        If TotMthSalesSub > MaxMthSalesSub Then 'TOO MANY RECORDS FOR THE ARRAY SIZE THEN ADD 1000 MORE
                            MaxMthSalesSub += 1000 'RESIZE THE ARRAY WHICH SHOULD SPEED UP THE PROCESSING
                            ReDim Preserve MonthSalesMth(MaxMthSalesSub), MonthSalesItemSub(MaxMthSalesSub)
                            ReDim Preserve MonthSalesLocnIdent(MaxMthSalesSub), MonthSalesQty(MaxMthSalesSub), MonthSalesAmt(MaxMthSalesSub), MonthBuiltQty(MaxMthSalesSub), MonthBuiltAmt(MaxMthSalesSub)
                        End If

                        MonthSalesMth(TotMthSalesSub) = MM      ' Store month number
                        MonthSalesItemSub(TotMthSalesSub) = ItemSub ' STORE ITEM SUB
                        MonthSalesLocnIdent(TotMthSalesSub) = sCrtLocationIdent 'STORE LOCATION IDENT (CODE)  
                        CrtSub = TotMthSalesSub
                    End If
                    '-------------------------------------------------------------------------------

                    MonthSalesQty(CrtSub) += QtyV    ' ACCUMULATE MONTHLY SALES BY MONTH/PROD CODE/LOCN CODE  
                    MonthSalesAmt(CrtSub) += TrnExclAmt ' ACCUMULATE MONTHLY SALES BY MONTH/PROD CODE/LOCN CODE  

                    ' ItemSalesQty keeps a running quantity per item across all months and
                    ' locations.
                    ItemSalesQty(ItemSub) += QtyV

                End If
                '=================================================================================================
            Next LineNbr

            ' Escape is checked once per invoice, after all its lines.
            If EscapeKeyPressed Then Exit For ' NO POINT IN CONTINUING
            RecCount += 1
            Progress.PBar.Value = RecCount
            System.Windows.Forms.Application.DoEvents()
        Next invoice

        ' The reading form is closed here as well as on the empty-page and error paths.
        ReadingDBase.Close()

    End Sub
    '**********************************************************************
    Public Sub ReOrder_ReadPurchaseBills()
        '**********************************************************************
        '------------------------------------
        '  READ PURCHASE JOURNAL
        '------------------------------------
        'Read purchase bills = raised on suppliers
        '-------------------------------------------
        Dim b1Response As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemBill)
        ' Reads item bills dated from sAPIFromDate up to but not including sAPIToDatePlusOne.
        ' Lines with an item and an expense account are recorded as BILL rows through
        ' DT_UpdatePurchaseArrays, and these rows feed the YTD quantity and cost in the print
        ' loop.
        Dim bill1Cmd = New MYOB.AccountRight.SDK.Services.Purchase.ItemBillService(APIConfig, Nothing, APITokens)
        Dim bills1 = New Collection
        Dim bill1 = New MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemBill
        Try

            ' Using "lt" with the day after the end date takes in the whole final day.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            b1Response = bill1Cmd.GetRange(APIDataFile, sX, APICredentials)
            For Each bill1 In b1Response.Items
                bills1.Add(bill1)
            Next

            ' Unlike the other readers, this one follows NextPageLink until the service returns
            ' none.
            Do While b1Response.NextPageLink IsNot Nothing
                b1Response = bill1Cmd.GetRange(APIDataFile, b1Response.NextPageLink.Query, APICredentials)
                For Each bill1 In b1Response.Items
                    bills1.Add(bill1)
                Next

            Loop

        Catch
            ' Any exception while fetching is reported as no bills found, and the method returns
            ' with nothing added to the purchase arrays.
            sX = "No Purchase Bills found"
            iMsgR = MsgBox(sX)
            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        ' Counting restarts for the progress bar, which is sized to the number of bills collected.
        RecCount = 0

        ReadingDBase.Close()

        For Each bill1 In bills1
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = bills1.Count 'TotRepRecs
                Progress.Text = "Reading Purchase Bills ..."
                Progress.Show()
                ProgressShowing = True

            End If

            ' Header fields are copied into shared variables that DT_UpdatePurchaseArrays may read
            ' for each line.
            sCrtUID = bill1.UID.ToString
            XSourceUID = bill1.UID.ToString
            sJournalType = "Purchase"

            sCrtRef = bill1.Number
            sCrtInvNo = bill1.Number
            sXDate = Left(bill1.Date, 10)

            sXMemo = bill1.JournalMemo
            sXComment = bill1.Comment
            sXStatus = bill1.Status.ToString
            sXPONbr = bill1.SupplierInvoiceNumber

            ' A missing promised date, which raises when its Value is read, leaves sDueDate empty.
            Try
                sDueDate = Left(bill1.PromisedDate.Value, 10)
            Catch ex As Exception
                sDueDate = ""
            End Try

            XCardUID = bill1.Supplier.UID.ToString
            ' When suppliers were ticked, bills from unticked suppliers are skipped whole.
            CardSub = BinarySearch(ArySupplUID, XCardUID, TotSupplSub)
            If SuppliersAreSelected Then
                If Not AryTBSupplierSelected(CardSub) Then Continue For
            End If

            '************************************************************************
            ' UPDATE FREIGHT PURCHASE
            '*************************************************************************

            '-------------------
            '   TAX CODE
            '-------------------
            Try
                sCrtTaxCode = bill1.FreightTaxCode.Code
                GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try

            ' Freight is split into inclusive and exclusive parts using the freight tax rate, and
            ' the exclusive part is kept in XFreight.
            TotV = bill1.Freight.Value

            If bill1.IsTaxInclusive Then
                FreightInclAmt = bill1.Freight.Value
                FreightExclAmt = TotV / (100 + XTaxRate) * 100
            Else
                FreightInclAmt = TotV * (100 + XTaxRate) / 100
                FreightExclAmt = bill1.Freight.Value
            End If
            Roundup(FreightInclAmt, 2)
            Roundup(FreightExclAmt, 2)
            XFreight = FreightExclAmt

            '------------------------------------------------------------------------
            '   GET THE FOREIGN CURRENCY CODE FOR ALL TRANSACTIONS IN THIS INVOICE 
            '------------------------------------------------------------------------
            Try
                ' A bill without a foreign currency raises here; the code is left empty and the
                ' foreign totals are zeroed.
                ForeignCode = bill1.ForeignCurrency.Code
            Catch ex As Exception
                ForeignCode = ""
                ForeignBalanceDue = 0
                ForeignTotal = 0

                ForeignFreight = 0
                ForeignTax = 0
            End Try
            '----------------------------
            '  READ PURCHASE LINES
            '----------------------------

            For LineNbr = 0 To bill1.Lines.Count - 1
                ' Only lines whose Type text starts with "T" are processed.
                If Left(bill1.Lines(LineNbr).Type.ToString, 1) = "T" Then
                    Try
                        sCrtItemUID = bill1.Lines(LineNbr).Item.UID.ToString
                    Catch ex As Exception
                        sCrtItemUID = ""
                    End Try
                    '*************************************************************************
                    '   GET INCOME / EXPENSE / INVENTORY A/C'S RELATING TO THIS ITEM
                    '*************************************************************************
                    GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)

                    ' ItemSub is not set in this method; a line is recorded only when the shared
                    ' ItemSub is at least 1 after GetItemAccount has run.
                    If ItemSub >= 1 Then
                        sCrtItemCode = ItemCode(ItemSub)

                        XQty = bill1.Lines(LineNbr).BillQuantity
                        XPrice = bill1.Lines(LineNbr).UnitPrice

                        XDiscount = bill1.Lines(LineNbr).DiscountPercent
                        sXDescr = bill1.Lines(LineNbr).Description
                        Try
                            sCrtLocationName = bill1.Lines(LineNbr).Location.Name
                        Catch ex As Exception
                            sCrtLocationName = ""
                        End Try
                        '-----------------------------------------------------------------------
                        '   LOCATE INVENTORY PRODUCT CODE IN MYOB ITEM ARRAY AS HAVE THE ID  
                        '-----------------------------------------------------------------------
                        Try
                            ' Job numbers are upper-cased before being matched against JobCode; a
                            ' line without a job leaves JobSub at 0.
                            sCrtJobCode = UCase(bill1.Lines(LineNbr).Job.Number)
                            JobSub = 0
                            For I = 1 To TotJobSub
                                If sCrtJobCode = JobCode(I) Then
                                    JobSub = I
                                    Exit For
                                End If
                            Next I
                        Catch ex As Exception
                            sCrtJobCode = ""
                            JobSub = 0
                        End Try
                        '************************************************************************************
                        XQty = bill1.Lines(LineNbr).BillQuantity
                        XPrice = bill1.Lines(LineNbr).UnitPrice

                        XDiscount = bill1.Lines(LineNbr).DiscountPercent
                        sXDescr = bill1.Lines(LineNbr).Description
                        '************************************************************************************
                        '   GET THE TAX RATE AGAINST THIS ITEM (ASSUMING ITS THE SAME GST RATE )
                        '************************************************************************************
                        If QtyV = 0 And sCrtItemCode <> "SHIPNBR" And bill1.Lines(LineNbr).Total = 0 Then Continue For

                        Try
                            sCrtTaxCode = bill1.Lines(LineNbr).TaxCode.Code
                            GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                        Catch ex As Exception
                            sCrtTaxCode = ""
                            XTaxRate = 0
                        End Try
                        ' Tax is split out the same way as for sales lines, and the unit price is
                        ' made tax-exclusive for tax-inclusive bills.
                        TrnTotal = bill1.Lines(LineNbr).Total

                        If bill1.IsTaxInclusive Then
                            TrnInclAmt = TrnTotal
                            TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                            XPrice = XPrice / (100 + XTaxRate) * 100
                        Else
                            TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                            TrnExclAmt = TrnTotal
                        End If
                        Roundup(TrnInclAmt, 2)
                        Roundup(TrnExclAmt, 2)
                        Roundup(XPrice, 2)
                        '----------------------------------------------------------------------------------------------------
                        '   ADD TO THE TOTAL PURCHASES AMT ARRAY FOR THIS COMPANY (CARD SUB) 
                        '----------------------------------------------------------------------------------------------------
                        ForeignCOS = 0
                        ' Lines without foreign values raise here, and all foreign amounts become
                        ' 0.
                        Try
                            ForeignUnitPrice = bill1.Lines(LineNbr).UnitPriceForeign.Value
                            ForeignDiscount = bill1.Lines(LineNbr).DiscountPercent
                            ForeignLineTotal = bill1.Lines(LineNbr).TotalForeign.Value
                        Catch ex As Exception
                            ForeignUnitPrice = 0
                            ForeignDiscount = 0
                            ForeignLineTotal = 0
                        End Try
                        ForeignLineTotal = ForeignLineTotal

                        If bill1.IsTaxInclusive Then
                            ForeignInclAmt = ForeignLineTotal
                            ForeignExclAmt = ForeignInclAmt / (100 + XTaxRate) * 100
                            ForeignUnitPrice = ForeignUnitPrice / (100 + XTaxRate) * 100
                        Else
                            ForeignInclAmt = ForeignLineTotal * (100 + XTaxRate) / 100
                            ForeignExclAmt = ForeignLineTotal
                        End If
                        Roundup(ForeignInclAmt, 2)
                        Roundup(ForeignExclAmt, 2)
                        ' The foreign tax is the difference between the rounded inclusive and
                        ' exclusive foreign amounts.
                        ForeignGST = ForeignInclAmt - ForeignExclAmt
                        '-------------------------
                        '   ADD TO PURCHASE ARRAYS
                        '-------------------------
                        sX = sCrtInvNo       'invoice nbr
                        N = SupplSub        'series cust/aar cust sub
                        L = ItemSub         'item sub index
                        AmtV = TrnExclAmt   'cost price
                        ' Lines whose item has no expense account code are not recorded.
                        If sExpenseAcCode <> "" Then
                            'Expenses

                            sCrtAcCode = sExpenseAcCode        'actual account code (9999/-XX)
                            XAmount = TrnExclAmt    'cost value
                            ' Zero and negative amounts are both flagged as credit values.
                            If XAmount > 0 Then
                                IsCreditValue = False
                            Else
                                IsCreditValue = True
                            End If
                            sPurchasetype = "BILL"
                            DT_UpdatePurchaseArrays()

                        End If

                    End If
                    '************************************************************************************

                End If

            Next LineNbr

            ' The progress step and Escape check run once per bill, even when the bill was skipped
            ' with Continue For before this point.
            RecCount += 1
            Progress.PBar.Value = RecCount
            System.Windows.Forms.Application.DoEvents()
            If EscapeKeyPressed Then Exit For ' NO POINT IN CONTINUING

        Next bill1  'NEXT ITEM

        ' The progress form is closed but not disposed, so the next reader can show it again.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close() 'Don't Dispose, Form needs to be used repeatedly
            ProgressShowing = False
        End If

    End Sub

    ''' <summary>
    ''' Pages through item purchase orders in the same API date window as bills, skipping orders
    ''' already converted to bills and orders from unknown or unticked suppliers. Every remaining
    ''' item line becomes an ORDER row, with its location, and these rows make up the ORDERS list in
    ''' each item block.
    ''' </summary>
    Public Sub ReOrder_ReadPurchaseOrders()
        '-------------------------------
        ReadingDBase.Msg.Text = "Requesting Item Purchase Orders ..."
        ReadingDBase.Show()
        Dim b1Response As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemPurchaseOrder)
        Dim bill1Cmd = New MYOB.AccountRight.SDK.Services.Purchase.ItemPurchaseOrderService(APIConfig, Nothing, APITokens)
        Dim bills1 = New Collection
        Dim bill1 = New MYOB.AccountRight.SDK.Contracts.Version2.Purchase.ItemPurchaseOrder

        ' Paging works as in the invoice reader: the skip is raised before each request, so it
        ' runs 0, 100, 200 until an empty page.
        PageTopV = 100
        PageSkipV = -100

        Do
            PageSkipV += 100    '100 recs up to end
            Try
                sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'&$top=" & PageTopV & "&$skip=" & PageSkipV

                b1Response = bill1Cmd.GetRange(APIDataFile, sX, APICredentials)
                ' An empty page ends the fetch.
                If b1Response.Items.Count = 0 Then Exit Do
                For Each bill1 In b1Response.Items
                    bills1.Add(bill1)
                Next

            Catch ex As Exception
                ' On a timeout the user may continue, and the fetch restarts from the first page
                ' with the collected orders cleared; otherwise the method returns.
                Okay = False
                sX = "Error when reading Professional Sales - " & vbCrLf
                sX &= SelreliaExceptionInterpreter.InterpretMYOBException(ex)
                If TimeOutError Then
                    sX &= "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, vbYesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False
                    Exit Sub
                Else
                    PageTopV = 100
                    PageSkipV = -100
                    TimeOutError = False
                    bills1.Clear()
                End If
            End Try

        Loop

        RecCount = 0

        ReadingDBase.Close()

        For Each bill1 In bills1
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = bills1.Count 'TotRepRecs
                Progress.Text = "Reading Item Purchase Orders ..."
                Progress.Show()
                ProgressShowing = True

            End If
            '--------------------------------
            '   SET UP PURCHASE JNL ITEM
            '--------------------------------
            sCrtUID = bill1.UID.ToString
            XSourceUID = bill1.UID.ToString

            sJournalType = "Purchase"

            sCrtRef = bill1.Number
            sCrtInvNo = bill1.Number
            sXDate = Left(bill1.Date, 10)

            sXMemo = bill1.JournalMemo
            sXComment = bill1.Comment
            sXStatus = bill1.Status.ToString
            sXPONbr = bill1.SupplierInvoiceNumber
            ' Orders whose status text is "ConvertedToBill" are not recorded or counted.
            If bill1.Status.ToString = "ConvertedToBill" Then Continue For

            Try
                ' The first ten characters of the promised date are kept; an order without one
                ' raises and gets an empty string.
                sPromisedDate = Left(bill1.PromisedDate.Value, 10)
                ' e.g 2012-01-31T14:30:00
                ' 0123456789
            Catch ex As Exception
                sPromisedDate = ""
            End Try


            ' NbrPurchases counts orders that passed the status check, before the supplier tests
            ' below, and is copied to N when the method ends.
            NbrPurchases += 1

            '-----------------------------------
            XCardUID = bill1.Supplier.UID.ToString
            ' Unlike the bill reader, an order whose supplier is not found is skipped before the
            ' selection test.
            CardSub = BinarySearch(ArySupplUID, XCardUID, TotSupplSub)
            If CardSub < 1 Then Continue For

            If SuppliersAreSelected Then
                If Not AryTBSupplierSelected(CardSub) Then Continue For
            End If

            '**************************************************************************************
            '   PURCHASE ORDER - ADD FREIGHT PURCHASE TO PURCHASES ARRAY
            '**************************************************************************************

            '-------------------
            '   TAX CODE
            '-------------------
            Try
                sCrtTaxCode = bill1.FreightTaxCode.Code
                GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try

            ' Freight handling matches the bill reader: the exclusive freight ends in XFreight.
            TotV = bill1.Freight.Value
            If bill1.IsTaxInclusive Then
                FreightInclAmt = bill1.Freight.Value
                FreightExclAmt = TotV / (100 + XTaxRate) * 100
            Else
                FreightInclAmt = TotV * (100 + XTaxRate) / 100
                FreightExclAmt = bill1.Freight.Value
            End If
            Roundup(FreightInclAmt, 2)
            Roundup(FreightExclAmt, 2)
            XFreight = FreightExclAmt

            '-------------------------------------------------
            '   GET THE FOREIGN CURRENCY CODE 
            '-------------------------------------------------
            Try
                ' Orders without a foreign currency raise here, leaving the code empty and the
                ' foreign totals zeroed.
                ForeignCode = bill1.ForeignCurrency.Code
            Catch ex As Exception
                ForeignCode = ""
                ForeignBalanceDue = 0
                ForeignTotal = 0
                ForeignFreight = 0
                ForeignTax = 0

            End Try


            '-------------------------------------
            '  PROCESS THRU PURCHASE ORDER LINES
            '-------------------------------------

            For LineNbr = 0 To bill1.Lines.Count - 1
                ' As with bills, only lines whose Type text starts with "T" are looked at.
                If Left(bill1.Lines(LineNbr).Type.ToString, 1) = "T" Then

                    Try
                        sCrtItemUID = bill1.Lines(LineNbr).Item.UID.ToString
                    Catch
                        sCrtItemUID = ""
                    End Try
                    '*************************************************************************
                    '   GET INCOME / EXPENSE / INVENTORY A/C'S RELATING TO THIS ITEM
                    '*************************************************************************
                    GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)

                    If ItemSub >= 1 Then                                'Means Items record... 
                        sCrtItemCode = ItemCode(ItemSub)

                        XQty = bill1.Lines(LineNbr).BillQuantity
                        XPrice = bill1.Lines(LineNbr).UnitPrice

                        XDiscount = bill1.Lines(LineNbr).DiscountPercent
                        sXDescr = bill1.Lines(LineNbr).Description

                        ' Zero-quantity, zero-total lines are dropped unless the item code is
                        ' SHIPNBR.
                        If XQty = 0 And sCrtItemCode <> "SHIPNBR" And bill1.Lines(LineNbr).Total = 0 Then Continue For

                        ' The location ident and name are both cleared when the line has no
                        ' location.
                        Try
                            sCrtLocationIdent = bill1.Lines(LineNbr).Location.Identifier 'Local
                            sCrtLocationName = bill1.Lines(LineNbr).Location.Name
                        Catch ex As Exception
                            sCrtLocationIdent = ""
                            sCrtLocationName = ""
                        End Try
                        '-----------------------------------------------------------------------
                        '   LOCATE INVENTORY PRODUCT CODE IN MYOB ITEM ARRAY AS NEED A JOB SUB
                        '-----------------------------------------------------------------------
                        Try
                            sCrtJobCode = UCase(bill1.Lines(LineNbr).Job.Number)
                            JobSub = 0
                            For I = 1 To TotJobSub
                                If sCrtJobCode = JobCode(I) Then
                                    JobSub = I
                                    Exit For
                                End If
                            Next I
                        Catch ex As Exception
                            sCrtJobCode = ""
                            JobSub = 0

                        End Try

                        sCrtDescr = bill1.Lines(LineNbr).Description

                        '************************************************************************************
                        '   GET THE TAX RATE AGAINST THIS ITEM (ASSUMING ITS THE SAME GST RATE )
                        '************************************************************************************
                        Try
                            sCrtTaxCode = bill1.Lines(LineNbr).TaxCode.Code
                            GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                        Catch ex As Exception
                            sCrtTaxCode = ""
                            XTaxRate = 0
                        End Try


                        ' Tax is split out as for bills and sales: a tax-inclusive total of 110 at
                        ' rate 10 gives 100 exclusive.
                        TrnTotal = bill1.Lines(LineNbr).Total
                        If bill1.IsTaxInclusive Then
                            TrnInclAmt = TrnTotal
                            TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                            XPrice = XPrice / (100 + XTaxRate) * 100
                        Else
                            TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                            TrnExclAmt = TrnTotal
                        End If
                        Roundup(TrnInclAmt, 2)
                        Roundup(TrnExclAmt, 2)
                        Roundup(XPrice, 2)

                        '-----------------------------
                        '   FOREIGN CURRENCY AMOUNTS 
                        '-----------------------------
                        ForeignCOS = 0
                        Try
                            ForeignUnitPrice = bill1.Lines(LineNbr).UnitPriceForeign.Value
                            ForeignDiscount = bill1.Lines(LineNbr).DiscountPercent
                            ForeignLineTotal = bill1.Lines(LineNbr).TotalForeign.Value
                        Catch ex As Exception
                            ForeignUnitPrice = 0
                            ForeignDiscount = 0
                            ForeignLineTotal = 0
                        End Try
                        ForeignLineTotal = ForeignLineTotal

                        ' Foreign amounts follow the same inclusive/exclusive split as the local
                        ' ones.
                        If bill1.IsTaxInclusive Then
                            ForeignInclAmt = ForeignLineTotal
                            ForeignExclAmt = ForeignInclAmt / (100 + XTaxRate) * 100
                            ForeignUnitPrice = ForeignUnitPrice / (100 + XTaxRate) * 100
                        Else
                            ForeignInclAmt = ForeignLineTotal * (100 + XTaxRate) / 100
                            ForeignExclAmt = ForeignLineTotal
                        End If
                        Roundup(ForeignInclAmt, 2)
                        Roundup(ForeignExclAmt, 2)

                        ForeignGST = ForeignInclAmt - ForeignExclAmt

                        'expenses - where all the purchasing goes thru - straight out when sold, you have assets inc stock held in inventory as assets
                        sCrtAcCode = sExpenseAcCode       'actual account code (9999/-XX)   
                        ' Zero and negative amounts are flagged as credit values.
                        XAmount = TrnExclAmt    'cost value   
                        If XAmount > 0 Then
                            IsCreditValue = False
                        Else
                            IsCreditValue = True
                        End If

                        ' Unlike bills, order lines are recorded whether or not the item has an
                        ' expense account code.
                        sPurchasetype = "ORDER"
                        DT_UpdatePurchaseArrays()

                    End If

                End If
            Next LineNbr
            ' Progress and the Escape check advance once per order, including orders skipped
            ' earlier in the loop.
            RecCount += 1
            Progress.PBar.Value = RecCount
            System.Windows.Forms.Application.DoEvents()
            If EscapeKeyPressed Then Exit For ' NO POINT IN CONTINUING

        Next bill1  'Ends orders loop

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close() 'Don't Dispose, Form needs to be used repeatedly
            ProgressShowing = False

        End If

        '---------------------------------------------

        N = NbrPurchases


    End Sub

End Module
