' Builds an Excel stock transfer or replenishment sheet. CreateTransferSummary collects the date
' range, locations or categories, suppliers, items, stock per location and item sales through
' dialogs and shared loaders. For each item it then works out sales and average monthly quantity
' for the receiving (To) and sending (From) sides, and the quantity needed to cover
' StockSaleMonths. Items go into a fixed-width key array, get sorted, and are written one row
' each. DoNewPage writes the heading rows whenever the line count reaches the page length. The
' private column-letter fields are set before the first DoNewPage call and are read by both
' routines, so the layout must exist before any heading is written.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Module Module2

    ''' <summary>
    ''' On-hand quantity per item at the From location, indexed by item subscript 1..TotItemSub;
    ''' ItemToOnHand holds the same for the To location. Both are redimensioned to zero on each run,
    ''' so an item with no matching stock row shows 0.
    ''' </summary>
    Private ItemFromOnHand() As Integer
    Private ItemToOnHand() As Integer
    ''' <summary>
    ''' Quantity still needed on the To side for the row being written: the monthly average times
    ''' StockSaleMonths, less ItemToOnHand. It goes negative when stock on hand already covers the
    ''' period.
    ''' </summary>
    Private RequiredV As Decimal
    ''' <summary>
    ''' Excel column letters handed out from the layout string in CreateTransferSummary. Which of
    ''' them are used depends on TransferReqd, and DoNewPage reads them.
    ''' </summary>
    Private BuyerCol As String
    Private NbrMthsCol As String
    Private MthsRqdCol As String
    Private UnitCol As String
    Private BuyQtyCol As String
    Private AvQtyCol As String
    Private QtyRqdCol As String
    Private DummyCol As String
    Private AvFromCol As String

    ''' <summary>
    ''' Runs the whole report in a fixed order: dates, locations, categories, filters, suppliers,
    ''' items, stock by location, the optional supplier pick, sales, sort, Excel output. Each cancel
    ''' or empty-data check leaves early, and most of those paths skip the rest of the steps.
    ''' </summary>
    Public Sub CreateTransferSummary(ByRef RptNo As String)
        '/// Report "Stock  Transfer Summary" V8.4
        '/// Uses Sales and on Hand qty to obtain average sales per item and compare with current stock levels.
        '///  Allows a period of time to be selected for sale calcs.
        '///  Can handle stock transfer between two locations or warehouse replenishment from item supplier.
        '///  Caters for locations or categories
        NewPage = -1
        ' With both NewPage and NeedHdg at -1 (True), the first row to be written calls DoNewPage,
        ' so headings come before any data.
        NeedHdg = -1
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = 0
        PageNbr = 0
        SomethingPrinted = 0
        TotSales = 0
        TotQtySold = 0
        '/// get period for sales calcs
        If Not DatefromKeys Then
            '/// select from and to dates Via calendar
            DateRangeMth.ShowDialog()
            ' ExitOkay is False when the picker was cancelled; MainWrapup runs before leaving.
            ' Both branches copy the same date globals and then dispose the form.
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
            '/// Select from and to dates Via calendar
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
        If EscapeKeyPressed Then
            Exit Sub
        End If
        '/// Convert selected date range to YYYYMMDD for ODBC calls
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        '/// flipped dates for History Trans read
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
        '/// Read all company locations
        If LocationsHaveBeenRead = False Then
            ' Locations are read only when LocationsHaveBeenRead is False, so a later run reuses
            ' the tables; finding none ends the report.
            GetLocations(TotLocnSub, MaxLocnSub)
        End If
        If TotLocnSub = 0 Then
            sTxt = ("No Locations found in data file ")
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Locations Found")
            MainWrapup()
            Exit Sub
        End If
        '/// set up category sub table
        ReadCategoriesByID(TotCatgySub, MaxCatgySub)
        '/// select filters for report
        FilterTransferBill.ShowDialog()
        If ExitOkay = False Then
            Exit Sub
        End If
        '/// read all suppliers and store in arrays
        If SuppliersHaveBeenReadByID = False Then
            ' Suppliers are cached the same way, and an escape or cancel during reading ends the
            ' report.
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
            If EscapeKeyPressed Or ExitOkay = False Then
                Exit Sub
            End If
        End If
        If TotSupplSub = 0 Then
            sTxt = ("No Suppliers found for this report ")
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Suppliers for report")
            Exit Sub
        End If
        '/// need to read all items
        InventoryOnly = False
        ' Items are read once and reused; ItemFromOnHand and ItemToOnHand below are sized from
        ' TotItemSub, so this read must come first.
        If FullItemsHaveBeenRead = False Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed Or ExitOkay = False Then
                Exit Sub
            End If
        End If
        If TotItemSub = 0 Then
            sTxt = ("No Items found in data file ")
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        ReDim ItemFromOnHand(TotItemSub)
        ReDim ItemToOnHand(TotItemSub)
        '/// read stock  by locn from MYOB and store in arrays
        If StockByLocationHaveBeenRead = False Then
            ReadStockbyLocation()
        End If
        ' Category mode maps the chosen category codes onto location codes: "NI" and "CAT-A" both
        ' give "01", and "SI" and "CAT-B" both give "11". Stock is then still looked up by
        ' location. Any other code leaves LocationFromCode or LocationToCode as it was.
        If UseCategories Then
            '/// hard coding category codes for now
            If CatgyFromCode = "NI" Then
                LocationFromCode = "01"
            End If
            If CatgyFromCode = "SI" Then
                LocationFromCode = "11"
            End If
            If CatgyToCode = "NI" Then
                LocationToCode = "01"
            End If
            If CatgyToCode = "SI" Then
                LocationToCode = "11"
            End If

            If CatgyFromCode = "CAT-A" Then
                LocationFromCode = "01"
            End If
            If CatgyFromCode = "CAT-B" Then
                LocationFromCode = "11"
            End If
            If CatgyToCode = "CAT-A" Then
                LocationToCode = "01"
            End If
            If CatgyToCode = "CAT-B" Then
                LocationToCode = "11"
            End If

            ' For each item, every location stock row is scanned; a row whose location matches the
            ' From or To code sets that side. If an item has several rows for one location, the
            ' last one wins. Cost is items times location rows.
            For ItemSub = 1 To TotItemSub
                '/// set up item on hand to be transferred
                For I = 1 To TotLocnArySub
                    If LocnItemSub(I) = ItemSub Then
                        If LocnLocnIDent(I) = LocationFromCode Then
                            ItemFromOnHand(ItemSub) = LocnQtyOnHand(I)
                        End If
                        If LocnLocnIDent(I) = LocationToCode Then
                            ItemToOnHand(ItemSub) = LocnQtyOnHand(I)
                        End If
                    End If
                Next
            Next ItemSub
            ' In category mode the From/To names used in the heading come from the category names,
            ' not the location names.
            For CatgySub = 1 To TotCatgySub
                If CatgyCode(CatgySub) = CatgyFromCode Then
                    LocationFromName = CatgyName(CatgySub)
                End If
                If CatgyCode(CatgySub) = CatgyToCode Then
                    LocationToName = CatgyName(CatgySub)
                End If
            Next CatgySub
        End If
        '/// Calculate stock on hand per location
        If UseLocations Then
            ' Location mode does the same stock lookup and also records LocnFromSub and LocnToSub.
            ' The sales totals in the write loop match SmplLocnSub against those two subscripts.
            For ItemSub = 1 To TotItemSub
                '/// set up item on hand to be transferred.
                For I = 1 To TotLocnArySub
                    If LocnItemSub(I) = ItemSub Then
                        If LocnLocnIDent(I) = LocationFromCode Then
                            ItemFromOnHand(ItemSub) = LocnQtyOnHand(I)
                        End If
                        If LocnLocnIDent(I) = LocationToCode Then
                            ItemToOnHand(ItemSub) = LocnQtyOnHand(I)
                        End If
                    End If
                Next
            Next ItemSub
            For LocnSub = 1 To TotLocnSub
                If Locn_Code(LocnSub) = LocationFromCode Then
                    LocationFromName = Locn_Name(LocnSub)
                    LocnFromSub = LocnSub
                End If
                If Locn_Code(LocnSub) = LocationToCode Then
                    LocationToName = Locn_Name(LocnSub)
                    LocnToSub = LocnSub
                End If
            Next LocnSub
        End If

        ' This remap runs after the on-hand lookup, so stock was matched on "01"/"11". Only later
        ' uses see the remapped codes, such as the location-mode column headings in DoNewPage.
        If EVLELORUserFlag Then
            If LocationFromCode = "01" Then
                LocationFromCode = "AKL"
            End If
            If LocationFromCode = "11" Then
                LocationFromCode = "CHC"
            End If
            If LocationToCode = "01" Then
                LocationToCode = "AKL"
            End If
            If LocationToCode = "11" Then
                LocationToCode = "CHC"
            End If
        End If
        If SelectSupplier Then
            ' The tick-box arrays are sized to the supplier count. Each list entry carries its
            ' supplier subscript, blank names are not listed, and every listed entry starts
            ' ticked.
            ReDim AryTBItemSelected(TotSupplSub)
            ReDim TickBoxUID(TotSupplSub)
            FilterTickBoxes.CurrentArray = "INVTFR"
            FilterTickBoxes.Text = "Suppliers"
            FilterTickBoxes.LblHeading.Text = "Select a Supplier"
            FilterTickBoxes.LstGroup.Items.Clear()
            N = 0
            For SupplSub = 1 To TotSupplSub
                sX = ArySupplName(SupplSub).ToString
                If sX <> "" Then
                    FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sX, SupplSub))
                End If
                N = N + 1
            Next SupplSub
            If N = 0 Then
                MsgBox("No Active Suppliers found in the date range",
                       MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
                FilterTickBoxes.LstGroup.SetItemChecked(I, True)
            Next
            FilterTickBoxes.TotTBSub = TotSupplSub
            FilterTickBoxes.CanPreSelect = 0
            FilterTickBoxes.Showing = -1
            FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())
            FilterTickBoxes.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            ' Exactly one supplier must be ticked; none or several ends the report with no output.
            If NbrSelected = 0 Or NbrSelected > 1 Then
                MsgBox("Please select ONE Supplier",
                       MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If

        ' The sales arrays are cut back to a single slot and the count to zero, so
        ' ReadSimpleItemSales starts from an empty table.
        TotSimpleSub = 0
        MaxSimpleSub = 0
        ReDim SmplType(MaxSimpleSub)
        ReDim SmplItemSub(MaxSimpleSub)
        ReDim SmplLocnSub(MaxSimpleSub)
        ReDim SmplJobSub(MaxSimpleSub)
        ReDim SmplAcSub(MaxSimpleSub)
        ReDim SmplCardSub(MaxSimpleSub)
        ReDim SmplCatgyCode(MaxSimpleSub)
        ReDim SmplSrc(MaxSimpleSub)
        ReDim SmplDate(MaxSimpleSub)
        ReDim SmplRef(MaxSimpleSub)
        ReDim SmplQty(MaxSimpleSub)
        ReDim SmplPrice(MaxSimpleSub)
        ReDim SmplCos(MaxSimpleSub)
        ReDim SmplMemo(MaxSimpleSub)
        ReDim SmplAmount(MaxSimpleSub)
        ReDim SmplSupplInv(MaxSimpleSub)
        ReDim SmplStatus(MaxSimpleSub)
        ReadSimpleItemSales()
        ' Column letters are dealt out in order from this string, so the layout can hold at most
        ' 20 columns. With TransferReqd the layout runs A Buyer to Q Order; otherwise it ends at N
        ' AvCost. sRightCol marks the last column for borders, formats and the filter.
        sX = "ABCDEFGHIJKLMNOPQRST"
        NextCol = 1
        BuyerCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        ItemCodeCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        ItemNameCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        SupplierCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        SalesCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        QtyCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        If TransferReqd Then
            NbrMthsCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            AvQtyCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            OnHandToCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            MthsRqdCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            UnitCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            QtyRqdCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            BuyQtyCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            DummyCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            AvCostCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            OnHandFromCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            OrderCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            sRightCol = OrderCol
        Else
            AvQtyCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            AvFromCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            OnHandToCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            OnHandFromCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            UnitCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            QtyRqdCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            BuyQtyCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            AvCostCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            sRightCol = AvCostCol
        End If
        ' BodyFont defaults to 9 and PTLines overrides the line counts. RptLines takes the
        ' portrait count, and TotLines reaching it brings new headings.
        If BodyFont = 0 Then
            BodyFont = 9
        End If
        If PTLines > 0 Then
            PtrtLines = PTLines
            LscpLines = LSLines
        Else
            If BodyFont = 9 Then
                PtrtLines = 66
                LscpLines = 48
            End If
        End If
        RptLines = PtrtLines
        PrnOrient = 1
        SortSub = 0
        ' SortArray has room for every item, but only items that pass the filters below take a
        ' slot; TotSortSub counts those.
        ReDim SortArray(TotItemSub)

        For ItemSub = 1 To TotItemSub
            sCrtItemCode = ItemCode(ItemSub)
            '/// need similar code to build item Sort array
            If SelectedList > 0 Or ShowList > 0 Or SortList > 0 Then
                sXGroup = "Unallocated Group   "
                If SelectedList > 0 Then
                    If SelectedList = 1 Then
                        XListID = ItemList1ID(ItemSub)
                    End If
                    If SelectedList = 2 Then
                        XListID = ItemList2ID(ItemSub)
                    End If
                    If SelectedList = 3 Then
                        XListID = ItemList3ID(ItemSub)
                    End If
                End If
                If SelectedList = 0 And SortList > 0 Then
                    If SortList = 1 Then
                        XListID = ItemList1ID(ItemSub)
                    End If
                    If SortList = 2 Then
                        XListID = ItemList2ID(ItemSub)
                    End If
                    If SortList = 3 Then
                        XListID = ItemList3ID(ItemSub)
                    End If
                End If
                For I = 1 To TotListSub
                    If CustomListType(I) = "I" And CustomListID(I) = XListID Then
                        sXGroup = CustomListText(I)
                    End If
                Next I
            End If
            ' With a supplier chosen, an item is left out when its supplier UID is not found
            ' (result below 1) or that supplier is not ticked.
            If SelectSupplier Then
                sCrtUID = ItemSupplierUID(ItemSub)
                SupplSub = BinarySearch((ArySupplUID), sCrtUID, TotSupplSub)
                If SupplSub < 1 Or Not AryTBItemSelected(SupplSub) Then
                    Continue For
                Else
                    SelectedSupplier = ArySupplName(SupplSub)
                End If
            Else
                SelectedSupplier = ""
            End If
            ' A nonzero SelectedListID keeps only items whose resolved list ID equals it.
            If SelectedListID > 0 Then
                If XListID <> SelectedListID Then
                    Continue For
                End If
            End If
            SortSub = SortSub + 1
            sXSub = LTrim$(Str(ItemSub))
            ' The key is 55 characters: 1-25 primary key, 26-50 secondary key, 51-55 item
            ' subscript. The Mid$ statement overwrites only as many characters as it is given and
            ' never lengthens the string. Longer codes are therefore cut at 25, and "" at 26
            ' changes nothing. Example: item 42 with code "AB1" gets "AB1" padded with spaces,
            ' then "42" at 51-52 and spaces at 53-55.
            SortArray(SortSub) = Space(55)
            If SortbyItem Then
                Mid$(SortArray(SortSub), 1, 25) = sCrtItemCode
                Mid$(SortArray(SortSub), 26, 25) = ""
                Mid$(SortArray(SortSub), 51, 5) = sXSub
            End If

            '/// sort by group
            If SortByGroup Then
                Mid$(SortArray(SortSub), 1, 25) = sXGroup
                Mid$(SortArray(SortSub), 26, 25) = sCrtItemCode
                Mid$(SortArray(SortSub), 51, 5) = sXSub
            End If
            '/// end of code to build item Sort array (generic)

        Next ItemSub
        '/// now Sort array into item code sequence
        TotSortSub = SortSub
        ' Orders slots 1..TotSortSub by the key, so rows come out by item code or by group then
        ' code.
        QSort(SortArray, 1, TotSortSub, sSortOrder)
        '/// have now Sorted report into correct order for printing
        OutputFileType = "EXCEL" 'excel only
        OutputFileAction = "EXCEL"
        ' Output is Excel only; cancelling the file name choice ends the report.
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay Then
            PrintToPrinter = 0
            PrintToFile = -1
            ExcelFile = -1
            ExcelOutputFile = True
        Else
            Exit Sub
        End If
        OpenExcelFile(XLAPP, XLWB, XLWS, "L")
        XLRow = 1
        ExcelFile = -1
        ShowPrtDialog = 0
        For SortSub = 1 To TotSortSub
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0 'initialise the progress bar
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If
            ' The item subscript comes back from the last five key characters. For the example key
            ' that is "42   ", which Val reads as 42.
            ItemSub = Val(Microsoft.VisualBasic.Right(SortArray(SortSub), 5))
            SelectedSupplier = ""
            ' Any exception during the supplier lookup leaves the supplier cell blank instead of
            ' stopping the export.
            Try
                sCrtUID = ItemSupplierUID(ItemSub)
                SupplSub = BinarySearch((ArySupplUID), sCrtUID, TotSupplSub)
                If SupplSub > 0 Then
                    SelectedSupplier = ArySupplName(SupplSub)
                End If
            Catch Ex As Exception
                SelectedSupplier = ""
            End Try
            QtyV = 0
            QtyFromV = 0
            SalesV = 0
            SalesFromV = 0
            ' One full pass over the sales table per written item. The To side adds into
            ' SalesV/QtyV and the From side into SalesFromV/QtyFromV. Location mode matches
            ' location subscripts; category mode matches category codes.
            For I = 1 To TotSimpleSub
                If UseLocations Then
                    If SmplItemSub(I) = ItemSub And SmplLocnSub(I) = LocnToSub Then
                        SalesV = SalesV + SmplAmount(I)
                        QtyV = QtyV + SmplQty(I)
                    End If
                    If SmplItemSub(I) = ItemSub And SmplLocnSub(I) = LocnFromSub Then
                        SalesFromV = SalesFromV + SmplAmount(I)
                        QtyFromV = QtyFromV + SmplQty(I)
                    End If

                End If
                If UseCategories Then
                    If SmplItemSub(I) = ItemSub And SmplCatgyCode(I) = CatgyToCode Then
                        SalesV = SalesV + SmplAmount(I)
                        QtyV = QtyV + SmplQty(I)
                    End If
                    If SmplItemSub(I) = ItemSub And SmplCatgyCode(I) = CatgyFromCode Then
                        SalesFromV = SalesFromV + SmplAmount(I)
                        QtyFromV = QtyFromV + SmplQty(I)
                    End If
                End If
            Next I
            TotV = 0
            ' The average is the quantity sold divided by NbrMthsYtd, passed to Roundit with 0. A
            ' zero quantity or zero month count leaves it 0. Example: 60 sold over 6 months gives
            ' 10.
            If QtyV <> 0 And NbrMthsYtd <> 0 Then
                TotV = QtyV / NbrMthsYtd
                Roundit(TotV, 0)
            End If
            TotFromV = 0
            If QtyFromV <> 0 And NbrMthsYtd <> 0 Then
                TotFromV = QtyFromV / NbrMthsYtd
                Roundit(TotFromV, 0)
            End If
            ' Continuing the example: 10 a month times StockSaleMonths 3 is 30; with 12 on hand at
            ' the To side, 18 is required. With 40 on hand it is -10.
            RequiredV = TotV * StockSaleMonths
            RequiredV = RequiredV - ItemToOnHand(ItemSub)
            ' Once the page's line count is reached, the next row first gets fresh headings from
            ' DoNewPage.
            If TotLines >= RptLines Then
                NewPage = -1
                NeedHdg = 0
            End If
            If NeedHdg Or NewPage Then
                DoNewPage()
            End If
            If PrtCancelled Then
                Exit For
            End If
            ' Demo runs stop after 30 rows unless Lorlaro is set. sCeasePrinting is written one
            ' row down, and PrtCancelled ends the loop.
            If RunMode = "Demo" And (TotLines > 30 Or XLRow > 30) And Not Lorlaro Then
                XLRow = XLRow + 1
                XLWS.Cells((XLRow), "A").Value = sCeasePrinting
                PrtCancelled = -1
                Exit For
            End If
            ' The leading apostrophe makes Excel keep the text as entered, such as codes with
            ' leading zeros. The buyer column shows ItemList3Text.
            XLWS.Cells((XLRow), (BuyerCol)).Value = "'" + (ItemList3Text(ItemSub))
            XLWS.Cells((XLRow), (ItemCodeCol)).Value = "'" + (ItemCode(ItemSub))
            XLWS.Cells((XLRow), (ItemNameCol)).Value = (ItemName(ItemSub))
            XLWS.Cells((XLRow), (SupplierCol)).Value = (SelectedSupplier)
            XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (SalesCol))).NumberFormat = "$###,##0"
            XLWS.Cells((XLRow), (SalesCol)).Value = CStr(SalesV)
            XLWS.Cells((XLRow), (QtyCol)).Value = CStr(QtyV)
            ' The transfer layout puts months, months required and From on hand toward the right.
            ' The other layout shows To and From averages and stock on hand side by side.
            If TransferReqd Then
                XLWS.Cells((XLRow), (NbrMthsCol)).Value = CStr(NbrMthsYtd)
                XLWS.Cells((XLRow), (AvQtyCol)).Value = CStr(TotV)
                XLWS.Cells((XLRow), (OnHandToCol)).Value = (ItemToOnHand(ItemSub))
                XLWS.Cells((XLRow), (MthsRqdCol)).Value = CStr(StockSaleMonths)
                XLWS.Cells((XLRow), (UnitCol)).Value = (ItemBuyUnitMeasure(ItemSub))
                XLWS.Cells((XLRow), (QtyRqdCol)).Value = CStr(RequiredV)
                XLWS.Cells((XLRow), (BuyQtyCol)).Value = CStr(ItemBuyPerUnit(ItemSub))
                XLWS.Cells((XLRow), (AvCostCol)).Value = CStr(ItemAvCost(ItemSub))
                XLWS.Cells((XLRow), (OnHandFromCol)).Value = (ItemFromOnHand(ItemSub))
            Else
                XLWS.Cells((XLRow), (AvQtyCol)).Value = CStr(TotV)
                XLWS.Cells((XLRow), (AvFromCol)).Value = CStr(TotFromV)
                XLWS.Cells((XLRow), (OnHandToCol)).Value = (ItemToOnHand(ItemSub))
                XLWS.Cells((XLRow), (OnHandFromCol)).Value = (ItemFromOnHand(ItemSub))
                XLWS.Cells((XLRow), (UnitCol)).Value = (ItemBuyUnitMeasure(ItemSub))
                XLWS.Cells((XLRow), (QtyRqdCol)).Value = CStr(RequiredV)
                XLWS.Cells((XLRow), (BuyQtyCol)).Value = CStr(ItemBuyPerUnit(ItemSub))
                XLWS.Cells((XLRow), (AvCostCol)).Value = CStr(ItemAvCost(ItemSub))
            End If
            ' Rows still needing stock (RequiredV above 0) get a pink required-quantity cell; zero
            ' or negative stays plain.
            If RequiredV > 0 Then
                XLWS.Range(XLWS.Cells((XLRow), (QtyRqdCol)), XLWS.Cells((XLRow), (QtyRqdCol))).Interior.Color = RGB(255, 204, 204)
            End If
            XLRow += 1
            SomethingPrinted = -1
            ' The running totals feed the grand total row after the loop.
            TotSales = TotSales + SalesV
            TotQtySold = TotQtySold + QtyV
            Progress.PBar.Value = SortSub
            ' DoEvents lets the progress bar repaint and the window respond during long exports.
            Application.DoEvents()
        Next SortSub
        If ProgressShowing Then
            Progress.Close()
            ProgressShowing = False
        End If
        ' Totals are written only when at least one row went out. XLRow already points past the
        ' last item, so the thin border sits under that empty row. The shaded totals row follows
        ' it with a double bottom border.
        If SomethingPrinted Then
            '/// print grand totals
            XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (sRightCol))).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            XLRow += 1
            XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (sRightCol))).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
            XLWS.Cells((XLRow), (SalesCol)).Value = CStr(TotSales)
            XLWS.Cells((XLRow), (QtyCol)).Value = CStr(TotQtySold)
            XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (sRightCol))).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
            XLRow = XLRow + 2
            ' SelectedSupplier still holds the supplier name set for the last row written.
            If SelectSupplier Then
                XLWS.Cells((XLRow), "A").Value = "Note: Selected Supplier: " + SelectedSupplier
                XLRow = XLRow + 1
            End If
        End If
        '/// close down neatly
        MainWrapup()
        Exit Sub

    End Sub
    ''' <summary>
    ''' Called from the write loop when NeedHdg or NewPage is set. It resets TotLines, picks the
    ''' titles, sets page layout the first time, writes two heading rows with widths and formats,
    ''' adds a filter, and leaves XLRow on the first data row.
    ''' </summary>
    Private Sub DoNewPage()
        '/// This Sub-routine executes at the start of at each new page

        TotLines = 0
        ' For EVLELORUserFlag, a transfer gets the replenishment title plus a From-To line;
        ' otherwise it gets the location summary title. Other runs set the From-To line only for a
        ' transfer.
        If EVLELORUserFlag Then
            HdgText = "Warehouse Replenishment Summary"
            If TransferReqd Then
                HdgText2 = LocationFromName + " To " + LocationToName
            Else
                HdgText = "Warehouse Location Summary"
            End If
        Else
            HdgText = "Inventory Transfer Summary"
            If TransferReqd Then
                HdgText2 = LocationFromName + " To " + LocationToName
            End If
        End If

        MergeCols = "CG"
        ' Page setup runs only before the first data row: it clears breaks, adds a vertical break
        ' at column P, and fits one page wide. Zoom must be False for the Fit settings to apply.
        If Not SomethingPrinted Then
            XLWS.ResetAllPageBreaks()
            XLWS.VPageBreaks.Add(XLWS.Cells((1), "P"))
            XLWS.PageSetup.FitToPagesTall = False
            XLWS.PageSetup.FitToPagesWide = 1 '// this means 1 page wide only
            XLWS.PageSetup.Zoom = False
        End If
        ' ReportHeading receives the counters and PrtCancelled. If that comes back set, no column
        ' headings are written and the write loop stops on its next check.
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        If PrtCancelled Then Exit Sub
        XLCol = 1
        XLWS.Range(XLWS.Cells((XLRow), "A"), XLWS.Cells((XLRow), (sRightCol))).Font.Bold = True
        ' The first heading row shows the To and From codes, taken from locations or categories to
        ' match the mode used for the figures.
        If UseLocations Then
            sX1 = LocationToCode
            sX2 = LocationFromCode
        Else
            sX1 = CatgyToCode
            sX2 = CatgyFromCode
        End If
        XLWS.Cells((XLRow), (BuyerCol)).Value = "Buyer"
        XLWS.Cells((XLRow), (SalesCol)).Value = (sX1)
        XLWS.Cells((XLRow), (QtyCol)).Value = (sX1)
        If TransferReqd Then
            XLWS.Cells((XLRow), (NbrMthsCol)).Value = "Months In"
            XLWS.Cells((XLRow), (AvQtyCol)).Value = "Average"
            XLWS.Cells((XLRow), (OnHandToCol)).Value = (sX1)
            XLWS.Cells((XLRow), (MthsRqdCol)).Value = "Months"
            XLWS.Cells((XLRow), (UnitCol)).Value = "Unit Of"
            XLWS.Cells((XLRow), (QtyRqdCol)).Value = "Quantity"
            XLWS.Cells((XLRow), (BuyQtyCol)).Value = "Buying"
            XLWS.Cells((XLRow), (AvCostCol)).Value = "Average"
            XLWS.Cells((XLRow), (OnHandFromCol)).Value = (sX2)
            XLWS.Cells((XLRow), (OrderCol)).Value = "Order"
        Else
            XLWS.Cells((XLRow), (AvQtyCol)).Value = (sX1)
            XLWS.Cells((XLRow), (AvFromCol)).Value = (sX2)
            XLWS.Cells((XLRow), (OnHandToCol)).Value = (sX1)
            XLWS.Cells((XLRow), (OnHandFromCol)).Value = (sX2)
            XLWS.Cells((XLRow), (UnitCol)).Value = "Unit Of"
            XLWS.Cells((XLRow), (QtyRqdCol)).Value = "Quantity"
            XLWS.Cells((XLRow), (BuyQtyCol)).Value = "Buying"
            XLWS.Cells((XLRow), (AvCostCol)).Value = "Average"
        End If
        ' Numeric columns from Sales to sRightCol are right-aligned so labels line up over the
        ' numbers.
        XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (sRightCol))).HorizontalAlignment = Excel.Constants.xlRight
        XLRow += 1
        ' The second heading row completes the two-line labels begun above, such as "Months In"
        ' over "Report".
        XLWS.Range(XLWS.Cells((XLRow), "A"), XLWS.Cells((XLRow), (sRightCol))).Font.Bold = True
        XLWS.Cells((XLRow), (BuyerCol)).Value = "Code"
        XLWS.Cells((XLRow), (ItemCodeCol)).Value = "Item"
        XLWS.Cells((XLRow), (ItemNameCol)).Value = "Description"
        XLWS.Cells((XLRow), (SupplierCol)).Value = "Supplier"
        XLWS.Cells((XLRow), (SalesCol)).Value = "Sales"
        XLWS.Cells((XLRow), (QtyCol)).Value = "Quantity"
        If TransferReqd Then
            XLWS.Cells((XLRow), (NbrMthsCol)).Value = "Report"
            XLWS.Cells((XLRow), (AvQtyCol)).Value = "Monthly"
            XLWS.Cells((XLRow), (OnHandToCol)).Value = "On Hand"
            XLWS.Cells((XLRow), (MthsRqdCol)).Value = "Required"
            XLWS.Cells((XLRow), (UnitCol)).Value = "Measure"
            XLWS.Cells((XLRow), (QtyRqdCol)).Value = "Required"
            XLWS.Cells((XLRow), (BuyQtyCol)).Value = "Quantity"
            XLWS.Cells((XLRow), (DummyCol)).Value = ""
            XLWS.Cells((XLRow), (AvCostCol)).Value = "Cost"
            XLWS.Cells((XLRow), (OnHandFromCol)).Value = "On Hand"
            XLWS.Cells((XLRow), (OrderCol)).Value = "Quantity"
        Else
            XLWS.Cells((XLRow), (AvQtyCol)).Value = "Average"
            XLWS.Cells((XLRow), (AvFromCol)).Value = ("Average")
            XLWS.Cells((XLRow), (OnHandToCol)).Value = "On Hand"
            XLWS.Cells((XLRow), (OnHandFromCol)).Value = "On Hand"
            XLWS.Cells((XLRow), (UnitCol)).Value = "Measure"
            XLWS.Cells((XLRow), (QtyRqdCol)).Value = "Required"
            XLWS.Cells((XLRow), (BuyQtyCol)).Value = "Quantity"
            XLWS.Cells((XLRow), (AvCostCol)).Value = "Cost"
        End If
        ' Widths and number formats set on a heading row apply to whole columns, so data rows
        ' below inherit them.
        XLWS.Range(XLWS.Cells((XLRow), (ItemCodeCol)), XLWS.Cells((XLRow), (ItemCodeCol))).ColumnWidth = 15
        XLWS.Range(XLWS.Cells((XLRow), (ItemNameCol)), XLWS.Cells((XLRow), (ItemNameCol))).ColumnWidth = 25
        XLWS.Range(XLWS.Cells((XLRow), (SupplierCol)), XLWS.Cells((XLRow), (SupplierCol))).ColumnWidth = 20
        XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (SalesCol))).NumberFormat = "$###,##0"
        XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (sRightCol))).ColumnWidth = 9
        XLWS.Range(XLWS.Cells((XLRow), (QtyCol)), XLWS.Cells((XLRow), (sRightCol))).NumberFormat = "###,##0"
        XLWS.Range(XLWS.Cells((XLRow), (SalesCol)), XLWS.Cells((XLRow), (sRightCol))).HorizontalAlignment = Excel.Constants.xlRight
        XLWS.Range(XLWS.Cells((XLRow), (1)), XLWS.Cells((XLRow), (sRightCol))).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow += 1 '/// leave one blank line
        ' AutoFilter covers columns A to sRightCol on the row below the headings, with its
        ' dropdown arrows shown.
        XLWS.Range(XLWS.Cells((XLRow), "A"), XLWS.Cells((XLRow), (sRightCol))).AutoFilter((1), , , , (True))
        XLRow += 1 '/// leave one blank line
        ' Bold is switched off so the data rows that follow are plain.
        XLWS.Range(XLWS.Cells((XLRow), "A"), XLWS.Cells((XLRow), (sRightCol))).Font.Bold = False
    End Sub

End Module
