Imports Excel = Microsoft.Office.Interop.Excel

Module ReportITSVOL

    ''' <summary>
    ''' Sales by Item (With Volumes): the item sales of the period, each quantity also in volume
    ''' units (quantity times the item's conversion field, VolumeFieldNbr, named UnitDefinition),
    ''' by item, by customer or by item group, as a summary or line by line, with totals.
    ''' </summary>
    Public Sub ITSVOLModule(ByRef RptNo As String)
        ' Parallel row arrays indexed from 1, with slot 0 unused. Each new row grows all of them
        ' together with ReDim Preserve, so a new per-row figure must be added to that ReDim too.
        ' RowSmplSub keeps the first sale line that opened the row, and a detail row takes its
        ' date and invoice from that line.
        Dim RowItemSub(0), RowCardSub(0), RowSmplSub(0) As Integer
        Dim RowQty(0), RowVol(0), RowSales(0), RowCost(0) As Decimal
        ' RowOf maps a row key, built below, to its row number, so further sale lines with the
        ' same key add into that row instead of opening another.
        Dim RowOf As New Dictionary(Of String, Integer)
        Dim ItemSold() As Boolean
        Dim TotRows, RowSub As Integer
        Dim sKey, sMajor, sMinor, sLastMajor As String
        Dim OneLine As Boolean
        Dim SaleDate As Date
        Dim SalesV As Decimal, TaxRate As Double, sTaxCode As String = ""
        ' Both total arrays hold quantity, volume, sales and cost in slots 0 to 3, the order
        ' WriteTotals passes on to WriteFigures.
        Dim GroupTot(3), GrandTot(3) As Decimal
        Dim QtyCol, VolCol, SalesCol, CostCol, MarginCol, PercentCol, AverageCol As String

        NewPage = 0 : NeedHdg = -1 : PageNbr = 0 : TotLines = 0
        PrtCancelled = 0 : SomethingPrinted = 0 : ShowPrtDialog = -1

        ' DateRangeMth is shown when DatefromKeys is false and DateRange otherwise. Both leave the
        ' range in FromDateX and ToDateX, and a cancelled dialog ends the report through
        ' MainWrapup.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If ExitOkay = False Then MainWrapup() : Exit Sub
            sFromDate = FromDateX : sToDate = ToDateX
            sStartFY = StartFinancialYear : sEndFY = EndFinancialYear
            DateRangeMth.Dispose()
        Else
            DateRange.ShowDialog()
            If ExitOkay = False Then MainWrapup() : Exit Sub
            sFromDate = FromDateX : sToDate = ToDateX
            sStartFY = StartFinancialYear : sEndFY = EndFinancialYear
            DateRange.Dispose()
        End If
        If EscapeKeyPressed Then Exit Sub
        ' Both calls take the chosen sFromDate and sToDate, so they must follow the date dialog.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ' Customers and items are read only while their read flags are unset; otherwise the lists
        ' already held are reused.
        If CustomersHaveBeenReadByID = False Then
            ReadCustomersByID(MaxCustSub, TotCustSub, List1ID, List2ID, List3ID)
            If EscapeKeyPressed Or ExitOkay = False Then Exit Sub
        End If
        InventoryOnly = False
        If FullItemsHaveBeenRead = False Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed Or ExitOkay = False Then Exit Sub
        End If
        If TotItemSub = 0 Then
            iMsgR = MsgBox("No Items found in the data file", vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        ' Categories and locations are loaded before FilterITSVOL, and SelectedCategoryNbr and
        ' SelectedLocnSub index into them when the heading is built.
        ReadCategoriesByID(TotCatgySub, MaxCatgySub)
        If LocationsHaveBeenRead = False Then GetLocations(TotLocnSub, MaxLocnSub)

        ' The options form refuses an empty volume unit ("Please select a Volume Definition").
        FilterITSVOL.ShowDialog()
        FilterITSVOL.Dispose()
        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If

        Okay = True
        ' The Smpl counters are zeroed before ReadSimpleItemSales, and the loops below run from 1
        ' to the TotSimpleSub it leaves.
        TotSimpleSub = 0
        MaxSimpleSub = 0
        ReadSimpleItemSales()
        If Okay = False Or EscapeKeyPressed Then Exit Sub

        ' The tick list holds the items sold in the period at the chosen category and location.
        ReDim ItemSold(TotItemSub)
        For SimpleSub = 1 To TotSimpleSub
            If SaleLineWanted(SimpleSub) Then ItemSold(SmplItemSub(SimpleSub)) = True
        Next SimpleSub
        FilterTickBoxes.LstGroup.Items.Clear()
        ' Each CLstItem pairs the shown code and name with the item number, and the list follows
        ' the order ItemsByCode yields.
        For Each ItemSub In ItemsByCode()
            If ItemSold(ItemSub) Then FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
        Next ItemSub
        If FilterTickBoxes.LstGroup.Items.Count = 0 Then
            iMsgR = MsgBox("No Item Sales found in the date range specified", vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If
        ' The ticks come back by item number in AryTBItemSelected, which is tested when rows are
        ' built; a false return ends the report.
        If Not AskTickedEntries("Items", "ITSVOL", TotItemSub) Then Exit Sub

        ' One row per sale line (detail), or per item, customer and item, or customer (summary).
        OneLine = SortbyCustomer And OneLinePerCustomer <> 0 And DetailFormat = 0
        TotRows = 0
        For SimpleSub = 1 To TotSimpleSub
            If Not SaleLineWanted(SimpleSub) Then Continue For
            ItemSub = SmplItemSub(SimpleSub)
            If AryTBItemSelected(ItemSub) = 0 Then Continue For

            CardSub = IIf(SortbyCustomer Or DetailFormat <> 0, SmplCardSub(SimpleSub), 0)
            If DetailFormat <> 0 Then
                sKey = CStr(SimpleSub)
            ElseIf OneLine Then
                sKey = CStr(CardSub)
            Else
                sKey = CardSub & "|" & ItemSub
            End If
            If Not RowOf.TryGetValue(sKey, RowSub) Then
                TotRows = TotRows + 1
                RowSub = TotRows
                RowOf.Add(sKey, RowSub)
                ReDim Preserve RowItemSub(TotRows), RowCardSub(TotRows), RowSmplSub(TotRows), RowQty(TotRows), RowVol(TotRows), RowSales(TotRows), RowCost(TotRows)
                ' Item 0 marks a customer-only row; the sort key and the writing loop test it to
                ' put the customer name in column A.
                RowItemSub(RowSub) = IIf(OneLine, 0, ItemSub)
                RowCardSub(RowSub) = CardSub
                RowSmplSub(RowSub) = SimpleSub
            End If

            ' N is set to the volume field just before GetVolumeMultiplier, and the factor is then
            ' read from VolumeMultiplier.
            N = VolumeFieldNbr
            GetVolumeMultiplier()
            SalesV = SmplAmount(SimpleSub)
            ' With GST inclusive, the net amount is grossed up by the item's selling tax rate and
            ' rounded to cents; for example, 100.00 at rate 15 gives 115.00. Cost stays as read.
            If GSTInclusive <> 0 Then
                GetTaxRate(ItemSellTaxCode(ItemSub), TaxRate, sTaxCode)
                SalesV = Math.Round(SalesV * (100 + TaxRate) / 100, 2)
            End If
            RowQty(RowSub) = RowQty(RowSub) + SmplQty(SimpleSub)
            ' Volume is quantity times the factor; for example, 12 sold at a factor of 0.75 adds 9
            ' volume units. It stays unrounded until it is written.
            RowVol(RowSub) = RowVol(RowSub) + SmplQty(SimpleSub) * VolumeMultiplier
            RowSales(RowSub) = RowSales(RowSub) + SalesV
            RowCost(RowSub) = RowCost(RowSub) + SmplCos(SimpleSub)
        Next SimpleSub

        ' Sort key: main group (customer or item group) in 1-30, the chosen order in 31-60, the
        ' date and invoice in 61-80 for detail lines, and the row number in 81-86.
        ReDim SortArray(TotRows)
        For RowSub = 1 To TotRows
            ItemSub = RowItemSub(RowSub)
            sMajor = MajorName(RowSub, RowCardSub, RowItemSub)
            If SortbySales Then
                ' Subtracting from 10^12 makes the ascending sort put the biggest amount first:
                ' 1000.00 gives "0999999999000.00" and 250.00 gives "0999999999750.00". Both keys
                ' are 16 characters, so text order follows value, and negative amounts give keys
                ' starting with 1, which sort after. The volume key works the same way.
                sMinor = Format(1000000000000D - RowSales(RowSub), "0000000000000.00")
            ElseIf SortbyVolume Then
                sMinor = Format(1000000000000D - RowVol(RowSub), "0000000000000.00")
            ElseIf ItemSub = 0 Then
                ' Customer-only rows sort by customer name.
                sMinor = DT_CustName(RowCardSub(RowSub))
            ElseIf SortbyItemName Then
                sMinor = ItemName(ItemSub)
            Else
                sMinor = ItemCode(ItemSub)
            End If
            ' The Mid statement writes into the 86 blanks and cuts longer text to the field width,
            ' so names over 30 characters compare only by their first 30.
            SortArray(RowSub) = Space(86)
            Mid(SortArray(RowSub), 1, 30) = sMajor
            Mid(SortArray(RowSub), 31, 30) = sMinor
            If DetailFormat <> 0 Then
                ' An unparsable date leaves SaleDate at Date's default, written as 00010101, so
                ' such lines sort ahead of dated lines with the same group and order.
                Date.TryParse(SmplDate(RowSmplSub(RowSub)), SaleDate)
                Mid(SortArray(RowSub), 61, 20) = SaleDate.ToString("yyyyMMdd") & SmplRef(RowSmplSub(RowSub))
            End If
            ' The row number in the last six places breaks ties and is read back after sorting to
            ' find the row.
            Mid(SortArray(RowSub), 81, 6) = CStr(RowSub)
        Next RowSub
        QSort(SortArray, 1, TotRows, "A")

        OutputFileType = "EXCEL"
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay = False Then Exit Sub
        PrintToPrinter = 0 : PrintToFile = True : ExcelFile = True : ExcelOutputFile = True
        OpenExcelFile(XLAPP, XLWB, XLWS, "L")
        XLRow = 1

        ' Columns: A item number (or customer), B item name, then date, invoice and customer for
        ' detail lines, then quantity, volume, sales, and margins or the average per volume unit.
        NextCol = IIf(DetailFormat <> 0, 6, 3)
        QtyCol = ColumnLetter(NextCol) : VolCol = ColumnLetter(NextCol + 1) : SalesCol = ColumnLetter(NextCol + 2)
        CostCol = ColumnLetter(NextCol + 3) : MarginCol = ColumnLetter(NextCol + 4) : PercentCol = ColumnLetter(NextCol + 5)
        AverageCol = ColumnLetter(NextCol + 3)
        sRightCol = IIf(IncludeMargins <> 0, PercentCol, IIf(IncludeAverages <> 0, AverageCol, SalesCol))

        HdgText = "Sales by Item (With Volumes)"
        ' The second heading line names the volume unit and, when one was chosen, the category and
        ' location.
        HdgText2 = "Volumes in " & UnitDefinition
        If SelectedCategoryNbr > 0 Then HdgText2 = HdgText2 & ", Category " & CatgyName(SelectedCategoryNbr)
        If SelectedLocnSub > 0 Then HdgText2 = HdgText2 & ", Location " & Locn_Name(SelectedLocnSub)
        MergeCols = "AF"
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, "A").Value = IIf(OneLine, "Customer", "Item Number")
        XLWS.Cells(XLRow, "B").Value = IIf(OneLine, "", "Item Name")
        If DetailFormat <> 0 Then
            XLWS.Cells(XLRow, "C").Value = "Date"
            XLWS.Cells(XLRow, "D").Value = "Invoice"
            XLWS.Cells(XLRow, "E").Value = "Customer"
        End If
        XLWS.Cells(XLRow, QtyCol).Value = "Quantity"
        XLWS.Cells(XLRow, VolCol).Value = UnitDefinition
        XLWS.Cells(XLRow, SalesCol).Value = IIf(GSTInclusive <> 0, "Sales Incl GST", "Sales")
        If IncludeMargins <> 0 Then
            XLWS.Cells(XLRow, CostCol).Value = "Cost of Sales"
            XLWS.Cells(XLRow, MarginCol).Value = "Margin"
            XLWS.Cells(XLRow, PercentCol).Value = "Margin %"
        ElseIf IncludeAverages <> 0 Then
            XLWS.Cells(XLRow, AverageCol).Value = "Average per " & UnitDefinition
        End If
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow = XLRow + 1

        Progress.PBar.Minimum = 0
        Progress.PBar.Maximum = TotRows
        Progress.Text = "Writing to Excel ..."
        Progress.Show()
        ProgressShowing = True

        ' Nothing, rather than a group name, marks that no group has opened yet, and the IsNot
        ' tests rely on it so the first heading writes no empty totals.
        sLastMajor = Nothing
        For SortSub = 1 To TotRows
            ' Demo mode stops after 30 lines, leaving the notice as the last row.
            If DemoLimitReached() Then Exit For

            ' The row number is read back from positions 81 to 86, and sMajor is the group part
            ' with its padding trimmed.
            RowSub = Val(Mid(SortArray(SortSub), 81, 6))
            ItemSub = RowItemSub(RowSub)
            sMajor = RTrim(Left(SortArray(SortSub), 30))

            ' A change of customer or group closes the last one's totals and heads the next.
            If (SortbyCustomer Or SortByGroup) And Not OneLine And sMajor <> sLastMajor Then
                If sLastMajor IsNot Nothing Then WriteTotals("Totals for " & sLastMajor, GroupTot, QtyCol, VolCol, SalesCol, CostCol, MarginCol, PercentCol, AverageCol)
                XLWS.Cells(XLRow, "A").Value = sMajor
                XLWS.Cells(XLRow, "A").Font.Bold = True
                XLRow = XLRow + 1
                TotLines = TotLines + 1
                sLastMajor = sMajor
                ' ReDim clears the group totals to zero for the next group.
                ReDim GroupTot(3)
            End If

            If ItemSub = 0 Then
                XLWS.Cells(XLRow, "A").Value = DT_CustName(RowCardSub(RowSub))
            Else
                ' The leading apostrophe makes Excel store the code, date and invoice as text, so
                ' a numeric-looking code keeps its leading zeros and the date is not
                ' reinterpreted.
                XLWS.Cells(XLRow, "A").Value = "'" & ItemCode(ItemSub)
                XLWS.Cells(XLRow, "B").Value = ItemName(ItemSub)
            End If
            If DetailFormat <> 0 Then
                Date.TryParse(SmplDate(RowSmplSub(RowSub)), SaleDate)
                XLWS.Cells(XLRow, "C").Value = "'" & SaleDate.ToString("dd/MM/yyyy")
                XLWS.Cells(XLRow, "D").Value = "'" & SmplRef(RowSmplSub(RowSub))
                XLWS.Cells(XLRow, "E").Value = DT_CustName(RowCardSub(RowSub))
            End If
            ' WriteFigures writes on XLRow without moving it, and the loop advances the row
            ' afterwards.
            WriteFigures(RowQty(RowSub), RowVol(RowSub), RowSales(RowSub), RowCost(RowSub), QtyCol, VolCol, SalesCol, CostCol, MarginCol, PercentCol, AverageCol)
            XLRow = XLRow + 1
            TotLines = TotLines + 1
            SomethingPrinted = True

            ' Each row adds into the open group's totals and the grand totals, in the same slot
            ' order.
            GroupTot(0) += RowQty(RowSub) : GroupTot(1) += RowVol(RowSub) : GroupTot(2) += RowSales(RowSub) : GroupTot(3) += RowCost(RowSub)
            GrandTot(0) += RowQty(RowSub) : GrandTot(1) += RowVol(RowSub) : GrandTot(2) += RowSales(RowSub) : GrandTot(3) += RowCost(RowSub)

            Progress.PBar.Value = SortSub
            ' DoEvents lets the progress form repaint during a long write.
            Application.DoEvents()
        Next SortSub

        ' The last group is closed here, since the loop closes a group only when the next one
        ' starts. After a cancel no totals are written, and if the demo limit stopped the loop,
        ' the totals cover only the rows written.
        If Not PrtCancelled Then
            If sLastMajor IsNot Nothing Then WriteTotals("Totals for " & sLastMajor, GroupTot, QtyCol, VolCol, SalesCol, CostCol, MarginCol, PercentCol, AverageCol)
            WriteTotals("Grand Totals", GrandTot, QtyCol, VolCol, SalesCol, CostCol, MarginCol, PercentCol, AverageCol)
        End If

        Progress.Close()
        ProgressShowing = False
        MainWrapup()
    End Sub

    ''' <summary>
    ''' A sale line counts when it has an item and fits the chosen category and location.
    ''' </summary>
    Private Function SaleLineWanted(ByVal SimpleSub As Integer) As Boolean
        ' Lines without an item (index below 1) are dropped. The category is compared by code and
        ' the location by number, each only when one was chosen (above 0).
        If SmplItemSub(SimpleSub) < 1 Then Return False
        If SelectedCategoryNbr > 0 AndAlso SmplCatgyCode(SimpleSub) <> CatgyCode(SelectedCategoryNbr) Then Return False
        If SelectedLocnSub > 0 AndAlso SmplLocnSub(SimpleSub) <> SelectedLocnSub Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The main group of a row: its customer, or its item's entry in the item custom list chosen
    ''' as the group (SelectedList), or nothing when sorting by item.
    ''' </summary>
    Private Function MajorName(ByVal RowSub As Integer, ByVal RowCardSub() As Integer, ByVal RowItemSub() As Integer) As String
        ' Customer sorting takes precedence over group sorting, and sorting by item returns an
        ' empty name.
        If SortbyCustomer Then Return DT_CustName(RowCardSub(RowSub))
        If Not SortByGroup Then Return ""
        MajorName = ""
        ' A SelectedList other than 1 to 3, or an empty list entry, gives "Unallocated Group".
        If SelectedList = 1 Then MajorName = ItemList1Text(RowItemSub(RowSub))
        If SelectedList = 2 Then MajorName = ItemList2Text(RowItemSub(RowSub))
        If SelectedList = 3 Then MajorName = ItemList3Text(RowItemSub(RowSub))
        If MajorName = "" Then MajorName = "Unallocated Group"
    End Function

    ''' <summary>
    ''' Writes one row's figures on XLRow: quantity as is, other amounts rounded to cents. Margin %
    ''' is margin over sales; for example, sales 200 and cost 150 give 50.00 and 25.0. The average
    ''' is sales per volume unit; for example, 90.00 over 9 units gives 10.00. A zero divisor leaves
    ''' its cell blank.
    ''' </summary>
    Private Sub WriteFigures(ByVal Qty As Decimal, ByVal Vol As Decimal, ByVal Sales As Decimal, ByVal Cost As Decimal,
                             ByVal QtyCol As String, ByVal VolCol As String, ByVal SalesCol As String, ByVal CostCol As String,
                             ByVal MarginCol As String, ByVal PercentCol As String, ByVal AverageCol As String)
        XLWS.Cells(XLRow, QtyCol).Value = Qty
        XLWS.Cells(XLRow, VolCol).Value = Math.Round(Vol, 2)
        XLWS.Cells(XLRow, SalesCol).Value = Math.Round(Sales, 2)
        If IncludeMargins <> 0 Then
            XLWS.Cells(XLRow, CostCol).Value = Math.Round(Cost, 2)
            XLWS.Cells(XLRow, MarginCol).Value = Math.Round(Sales - Cost, 2)
            If Sales <> 0 Then XLWS.Cells(XLRow, PercentCol).Value = Math.Round((Sales - Cost) / Sales * 100, 1)
        ElseIf IncludeAverages <> 0 Then
            If Vol <> 0 Then XLWS.Cells(XLRow, AverageCol).Value = Math.Round(Sales / Vol, 2)
        End If
    End Sub

    ''' <summary>
    ''' Underlines the figure columns of the row above, then writes the label and figures in bold on
    ''' XLRow. It moves two rows on, leaving a blank row after each total, and TotLines counts both
    ''' rows.
    ''' </summary>
    Private Sub WriteTotals(ByVal sLabel As String, ByVal Tot() As Decimal,
                            ByVal QtyCol As String, ByVal VolCol As String, ByVal SalesCol As String, ByVal CostCol As String,
                            ByVal MarginCol As String, ByVal PercentCol As String, ByVal AverageCol As String)
        XLWS.Range(XLWS.Cells(XLRow - 1, QtyCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLWS.Cells(XLRow, "A").Value = sLabel
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        WriteFigures(Tot(0), Tot(1), Tot(2), Tot(3), QtyCol, VolCol, SalesCol, CostCol, MarginCol, PercentCol, AverageCol)
        XLRow = XLRow + 2
        TotLines = TotLines + 2
    End Sub

End Module
