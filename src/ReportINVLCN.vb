Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Builds an Excel report of each item's stock on hand at each location. ReadStockbyLocation pages
''' through every item from the AccountRight API and turns each item's location details into rows of
''' the parallel Locn* arrays. Each row is linked to the item arrays by a binary search on ItemUID
''' and to the location arrays by a linear search on Locn_UID. INVLCNReportModule first makes sure
''' items and locations are read, then rereads stock and offers a tick list of the items that have
''' rows. It writes one sheet row per ticked item, with a column per location and a total column,
''' and ends with a totals row. The routines share the global arrays and counters, and signal
''' failure through Okay.
''' </summary>
Module ReportINVLCN

    ''' <summary>
    ''' Reads each item's stock on hand at each location into the Locn* arrays: one row per item
    ''' and location, holding the item code, its subscript in the item arrays (0 when the items
    ''' read do not include it), the location code, its subscript in Locn_Code and the quantity.
    ''' </summary>
    Public Sub ReadStockbyLocation()
        Dim ItemSv As New ItemService(APIConfig, Nothing, APITokens)
        Dim ItemPage As PagedCollection(Of Item)
        Dim AllItems As New List(Of Item)

        ' Row subscripts start at 1 and slot 0 is never filled, so the counters and arrays are
        ' reset before every read.
        TotLocnArySub = 0
        MaxLocnArySub = 0
        ReDim LocnItemCode(0), LocnItemSub(0), LocnLocnIDent(0), LocnLocnSub(0), LocnQtyOnHand(0)

        ' Location subscripts cannot be matched below unless Locn_UID is already filled.
        If LocationsHaveBeenRead = False Then GetLocations(TotLocnSub, MaxLocnSub)

        ReadingDBase.Msg.Text = "Requesting Item stock by Location ..."
        ReadingDBase.Show()
        Try
            ' Pages of 100 in UID order, until a page comes back empty.
            PageSkipV = 0
            Do
                ' $skip grows by 100 each pass, so the third request skips 200 items. The loop
                ' ends only when a page comes back empty.
                ItemPage = ItemSv.GetRange(APIDataFile, "?$orderby=UID&$top=100&$skip=" & PageSkipV, APICredentials)
                If ItemPage.Items.Count = 0 Then Exit Do
                AllItems.AddRange(ItemPage.Items)
                PageSkipV = PageSkipV + 100
            Loop
        Catch ex As Exception
            ' On any API error the Locn* arrays are left empty and Okay is set to False, which the
            ' report checks before going on.
            ReadingDBase.Close()
            MessageBox.Show("Error while reading Items by Location: " & vbCrLf & SelreliaExceptionInterpreter.InterpretMYOBException(ex), "An Error has occured ")
            Okay = False
            Exit Sub
        End Try
        ReadingDBase.Close()

        For Each Itm As Item In AllItems
            If Itm.LocationDetails Is Nothing Then Continue For
            ItemSub = 0
            If TotItemSub > 0 Then ItemSub = BinarySearch(ItemUID, Itm.UID.ToString, TotItemSub)
            ' A negative (not found) result becomes 0, so the row joins no item and is never
            ' printed.
            If ItemSub < 0 Then ItemSub = 0

            For Each Detail As ItemLocationDetail In Itm.LocationDetails
                TotLocnArySub = TotLocnArySub + 1
                If TotLocnArySub > MaxLocnArySub Then
                    ' The arrays grow 200 at a time; writing row 201 raises the capacity from 200
                    ' to 400.
                    MaxLocnArySub = MaxLocnArySub + 200
                    ReDim Preserve LocnItemCode(MaxLocnArySub), LocnItemSub(MaxLocnArySub), LocnLocnIDent(MaxLocnArySub),
                        LocnLocnSub(MaxLocnArySub), LocnQtyOnHand(MaxLocnArySub)
                End If

                LocnSub = 0
                ' LocnSub stays 0 when the detail's location UID is not among those read by
                ' GetLocations.
                For I = 1 To TotLocnSub
                    If Locn_UID(I) = Detail.Location.UID.ToString Then
                        LocnSub = I
                        Exit For
                    End If
                Next I

                LocnItemCode(TotLocnArySub) = Itm.Number
                LocnItemSub(TotLocnArySub) = ItemSub
                LocnLocnIDent(TotLocnArySub) = Detail.Location.Identifier
                LocnLocnSub(TotLocnArySub) = LocnSub
                LocnQtyOnHand(TotLocnArySub) = Detail.QuantityOnHand
            Next Detail
        Next Itm

        ' Set only after a complete read; the failure path exits before reaching it.
        StockByLocationHaveBeenRead = True
    End Sub

    ''' <summary>
    ''' Inventory Locations: for each ticked item, its stock on hand at each location (one column
    ''' per location) and in total, with a totals row.
    ''' </summary>
    Public Sub INVLCNReportModule(ByRef RptNo As String)
        Dim LocnTot() As Decimal
        Dim ItemQty() As Decimal
        Dim ItemTot, GrandTot As Decimal
        Dim Found As Boolean
        Dim RowCount As Integer = 0

        NewPage = 0 : NeedHdg = -1 : PageNbr = 0 : TotLines = 0
        PrtCancelled = 0 : SomethingPrinted = 0 : ShowPrtDialog = -1
        ReportDate = "As at " & Date.Today.ToString("dd/MM/yyyy")

        InventoryOnly = False
        If FullItemsHaveBeenRead = False Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed Or ExitOkay = False Then Exit Sub
        End If
        ' Locations are reread on every run, unlike items, which are read only once.
        GetLocations(TotLocnSub, MaxLocnSub)
        If TotLocnSub = 0 Then
            iMsgR = MsgBox("No Locations found in data file", vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        ' Stock changes between runs, so it is read afresh for this report.
        ReadStockbyLocation()
        ' Okay is False only when ReadStockbyLocation failed, and that routine has already shown
        ' the error.
        If Okay = False Then Exit Sub

        ' The tick list holds the items that have stock rows; all start ticked.
        FilterTickBoxes.LstGroup.Items.Clear()
        For Each ItemSub In ItemsByCode()
            Found = False
            ' An item is listed only if at least one stock row points to its subscript; unmatched
            ' rows (subscript 0) list nothing.
            For I = 1 To TotLocnArySub
                If LocnItemSub(I) = ItemSub Then Found = True : Exit For
            Next I
            If Found Then FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
        Next ItemSub
        If FilterTickBoxes.LstGroup.Items.Count = 0 Then
            iMsgR = MsgBox("No Items found with stock by location", vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        If Not AskTickedEntries("Items", "INVLCN", TotItemSub) Then Exit Sub

        OutputFileType = "EXCEL"
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay = False Then Exit Sub
        PrintToPrinter = 0 : PrintToFile = True : ExcelFile = True : ExcelOutputFile = True

        ' Columns: A item number, B item name, one per location from C, then the item total.
        OpenExcelFile(XLAPP, XLWB, XLWS, IIf(TotLocnSub > 6, "L", "P"))
        XLRow = 1
        ' With 4 locations, columns 3 to 6 (C to F) hold the locations and column 7 holds the item
        ' total.
        sRightCol = ColumnLetter(TotLocnSub + 3)
        HdgText = "Inventory Locations"
        MergeCols = "AF"
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow + 1, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, "A").Value = "Item"
        XLWS.Cells(XLRow + 1, "A").Value = "Number"
        XLWS.Cells(XLRow + 1, "B").Value = "Name"
        For LocnSub = 1 To TotLocnSub
            ' The leading apostrophe makes Excel store the code as text, so numeric-looking codes
            ' keep their form.
            XLWS.Cells(XLRow, ColumnLetter(LocnSub + 2)).Value = "'" & Locn_Code(LocnSub)
            XLWS.Cells(XLRow + 1, ColumnLetter(LocnSub + 2)).Value = Locn_Name(LocnSub)
        Next LocnSub
        XLWS.Cells(XLRow + 1, sRightCol).Value = "Total On Hand"
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow = XLRow + 1

        ' Indexed by location subscript, so slot 0 is not used.
        ReDim LocnTot(TotLocnSub)
        GrandTot = 0
        Progress.PBar.Minimum = 0
        Progress.PBar.Maximum = TotItemSub
        Progress.Text = "Writing to Excel ..."
        Progress.Show()
        ProgressShowing = True

        For Each ItemSub In ItemsByCode()
            RowCount = RowCount + 1
            ' RowCount rises for every item, ticked or not, so the bar tracks the whole item list
            ' against TotItemSub.
            Progress.PBar.Value = RowCount
            If AryTBItemSelected(ItemSub) = 0 Then Continue For

            ' Demo mode stops after 30 lines, leaving the notice as the last row.
            If DemoLimitReached() Then Exit For

            ' ReDim gives a fresh zeroed array for each item.
            ReDim ItemQty(TotLocnSub)
            ItemTot = 0
            For I = 1 To TotLocnArySub
                ' Rows with no matched location are left out of both the columns and the item
                ' total, so the total always equals the sum of the shown columns.
                If LocnItemSub(I) = ItemSub And LocnLocnSub(I) > 0 Then
                    ' Several rows for the same item and location add together.
                    ItemQty(LocnLocnSub(I)) = ItemQty(LocnLocnSub(I)) + LocnQtyOnHand(I)
                    ItemTot = ItemTot + LocnQtyOnHand(I)
                End If
            Next I

            XLWS.Cells(XLRow, "A").Value = "'" & ItemCode(ItemSub)
            XLWS.Cells(XLRow, "B").Value = ItemName(ItemSub)
            For LocnSub = 1 To TotLocnSub
                XLWS.Cells(XLRow, ColumnLetter(LocnSub + 2)).Value = ItemQty(LocnSub)
                LocnTot(LocnSub) = LocnTot(LocnSub) + ItemQty(LocnSub)
            Next LocnSub
            XLWS.Cells(XLRow, sRightCol).Value = ItemTot
            GrandTot = GrandTot + ItemTot
            XLRow = XLRow + 1
            TotLines = TotLines + 1
            SomethingPrinted = True
            Application.DoEvents()
        Next ItemSub

        If Not PrtCancelled Then
            ' Rules the location and total columns of the last detail row, separating them from
            ' the totals row.
            XLWS.Range(XLWS.Cells(XLRow - 1, "C"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            XLWS.Cells(XLRow, "A").Value = "Totals"
            For LocnSub = 1 To TotLocnSub
                XLWS.Cells(XLRow, ColumnLetter(LocnSub + 2)).Value = LocnTot(LocnSub)
            Next LocnSub
            XLWS.Cells(XLRow, sRightCol).Value = GrandTot
            XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
        End If

        Progress.Close()
        ProgressShowing = False
        MainWrapup()
    End Sub

End Module
