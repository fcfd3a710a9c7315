Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Builds the Inventory Item Details worksheet. Items are read, ticked by the user, then written
''' one row each in item number order, and MainWrapup finishes the output.
''' </summary>
Module ReportINVDTL

    ''' <summary>
    ''' Inventory Item Details: one row per item ticked in the "INVDTL" tick boxes, with the
    ''' item's details as ReadItemsByID holds them.
    ''' </summary>
    Public Sub INVDTLReportModule(ByRef RptNo As String)
        Dim Hdgs() As String = {"Item Number", "Item Name", "Description", "Buy", "Sell", "Inventory",
            "Buying Unit", "Per Buying Unit", "Last Cost", "Standard Cost", "Average Cost",
            "Selling Unit", "Per Selling Unit", "Selling Price", "Tax Inclusive", "Selling Tax Code",
            "On Hand", "Value On Hand", "Committed", "On Order", "Available", "Minimum Level",
            "Default ReOrder", "Supplier", "Supplier Item Number", "Custom List 1", "Custom List 2",
            "Custom List 3", "Custom Field 1", "Custom Field 2", "Custom Field 3"}
        Dim Values() As Object
        Dim Col As Integer
        Dim sSupplName As String
        Dim RowCount As Integer = 0

        ' These page and print counters are reset so that a report run earlier in the session does
        ' not carry its counts into this one.
        NewPage = 0 : NeedHdg = -1 : PageNbr = 0 : TotLines = 0
        PrtCancelled = 0 : SomethingPrinted = 0 : ShowPrtDialog = -1
        ReportDate = "As at " & Date.Today.ToString("dd/MM/yyyy")

        ' Suppliers are read only once; the supplier name column looks them up by UID in
        ' ArySupplUID.
        If SuppliersHaveBeenReadByID = False Then ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)

        InventoryOnly = False
        ' Items already read are reused; a cancelled or escaped read ends the report with no
        ' output.
        If FullItemsHaveBeenRead = False Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed Or ExitOkay = False Then Exit Sub
        End If
        If TotItemSub = 0 Then
            iMsgR = MsgBox("No Items found in the data file", vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If

        ' Every item starts ticked; the user unticks the ones to leave out.
        FilterTickBoxes.LstGroup.Items.Clear()
        ' The tick list is built in the same ItemsByCode order as the rows, and each entry carries
        ' its ItemSub.
        For Each ItemSub In ItemsByCode()
            FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
        Next ItemSub
        If Not AskTickedEntries("Items", "INVDTL", TotItemSub) Then Exit Sub

        OutputFileType = "EXCEL"
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay = False Then Exit Sub
        PrintToPrinter = 0 : PrintToFile = True : ExcelFile = True : ExcelOutputFile = True

        OpenExcelFile(XLAPP, XLWB, XLWS, "L")
        XLRow = 1
        ' For the 31 headings, ColumnLetter(31) gives (30 Mod 26) = 4, so "E", and 30 \ 26 = 1
        ' adds "A", giving "AE".
        sRightCol = ColumnLetter(Hdgs.Length)
        HdgText = "Inventory Item Details"
        MergeCols = "AF"
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        For Col = 1 To Hdgs.Length
            XLWS.Cells(XLRow, ColumnLetter(Col)).Value = Hdgs(Col - 1)
        Next Col
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow = XLRow + 1

        Progress.PBar.Minimum = 0
        Progress.PBar.Maximum = TotItemSub
        Progress.Text = "Writing to Excel ..."
        Progress.Show()
        ProgressShowing = True

        ' Progress counts every item, ticked or not, so the bar reaches TotItemSub at the end.
        For Each ItemSub In ItemsByCode()
            RowCount = RowCount + 1
            Progress.PBar.Value = RowCount
            If AryTBItemSelected(ItemSub) = 0 Then Continue For

            ' Demo mode stops after 30 lines, leaving the notice as the last row.
            If DemoLimitReached() Then Exit For

            SupplSub = 0
            ' The lookup runs only for items with a supplier UID; SupplSub stays 0, giving a blank
            ' name, when none is found.
            If ItemSupplierUID(ItemSub) <> "" And TotSupplSub > 0 Then SupplSub = BinarySearch(ArySupplUID, ItemSupplierUID(ItemSub), TotSupplSub)
            If SupplSub > 0 Then sSupplName = ArySupplName(SupplSub) Else sSupplName = ""

            ' The leading apostrophe makes Excel keep item and supplier item numbers as text, so
            ' leading zeros survive. This array must stay in the same order as Hdgs, one value per
            ' heading.
            Values = {"'" & ItemCode(ItemSub), ItemName(ItemSub), ItemDescr(ItemSub), ItemBuy(ItemSub), ItemSell(ItemSub), ItemInventory(ItemSub),
                ItemBuyUnitMeasure(ItemSub), ItemBuyPerUnit(ItemSub), ItemLastCost(ItemSub), ItemStdCost(ItemSub), ItemAvCost(ItemSub),
                ItemSellUnitMeasure(ItemSub), ItemSellPerUnit(ItemSub), ItemSellPrice(ItemSub), ItemSellIsIncl(ItemSub), ItemSellTaxCode(ItemSub),
                ItemQtyOH(ItemSub), ItemValOH(ItemSub), ItemQtyCommitted(ItemSub), ItemQtyOnOrder(ItemSub), ItemQtyAvailable(ItemSub), ItemMinimumLevel(ItemSub),
                ItemDefaultReOrder(ItemSub), sSupplName, "'" & ItemSupplierItem(ItemSub), ItemList1Text(ItemSub), ItemList2Text(ItemSub),
                ItemList3Text(ItemSub), ItemField1(ItemSub), ItemField2(ItemSub), ItemField3(ItemSub)}
            For Col = 1 To Values.Length
                XLWS.Cells(XLRow, ColumnLetter(Col)).Value = Values(Col - 1)
            Next Col
            XLRow = XLRow + 1
            TotLines = TotLines + 1
            SomethingPrinted = True
            ' DoEvents lets the progress window repaint between rows.
            Application.DoEvents()
        Next ItemSub

        Progress.Close()
        ProgressShowing = False
        MainWrapup()
    End Sub

    ''' <summary>
    ''' The subscripts of the items read, in item number order.
    ''' </summary>
    Friend Function ItemsByCode() As Integer()
        ' Ordinal order compares character codes, so "10" sorts before "9" and "B1" sorts before
        ' "a1".
        Return Enumerable.Range(1, TotItemSub).OrderBy(Function(i) ItemCode(i), StringComparer.Ordinal).ToArray()
    End Function

    ''' <summary>
    ''' The worksheet column letter for a column number, e.g. 1 gives "A" and 28 gives "AB".
    ''' </summary>
    Friend Function ColumnLetter(ByVal ColNbr As Integer) As String
        ' For 28, (27 Mod 26) = 1 gives "B", and 27 \ 26 = 1 puts "A" before it, giving "AB"; for
        ' 52, the result is "AZ".
        ColumnLetter = Chr(65 + (ColNbr - 1) Mod 26)
        If ColNbr > 26 Then ColumnLetter = Chr(64 + (ColNbr - 1) \ 26) & ColumnLetter
    End Function

End Module
