' Works out per-item reorder quantities for an inventory reorder report and lays out its pages in
' an Excel worksheet through Office interop, passing everything through module-level variables and
' arrays. LoadPriorSales totals one item's monthly sales and consumed quantities per location and
' derives average demand. SetupAlgorithmValues gathers supplier lead times and on-order, committed
' and on-hand quantities per location. ComputeAlgorithmQty reads what both of those filled, so
' they must run first for the same item; it then turns shortfalls into cartons and decides whether
' the item is shown. DoNewPage sets page breaks and column formatting around ReportHeading.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Partial Module ReportReOrder_S
    Private Sub DoNewPage()
        HdgText = "Inventory ReOrders for " & sCrtSupplName
        HdgText2 = "Sales and Consumed Items"
        ' When both flags are False, neither test matches and the heading keeps "Sales and
        ' Consumed Items".
        If UseSales = True And UseBuiltItems = False Then
            HdgText2 = "Sales Only"
        End If
        If UseBuiltItems = True And UseSales = False Then
            HdgText2 = "Consumed Items Only"
        End If
        MergeCols = "FI"
        ' Breaks are cleared only before anything has printed, so breaks added for earlier pages
        ' survive later calls.
        If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
        ' Turns the one-letter right column into its 1-based number plus one. For example, "M"
        ' gives 77 - 64 + 1 = 14, so the vertical break falls just right of the last report
        ' column.
        N = Asc(sRightCol) - 64 + 1
        XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        ' Zoom must be False for the FitToPages settings to apply, giving one page wide and any
        ' number of pages tall.
        XLWS.PageSetup.Zoom = False
        'If page heading has already been done, this adds a page break
        If SomethingPrinted <> 0 Then
            ' Once something has printed, a call with NeedHdg at zero only clears NewPage and
            ' returns, with no heading or formatting.
            If NeedHdg = 0 Then
                NewPage = 0
                Exit Sub
            Else
                ' A forced new page breaks above the current row, demands a heading and restarts
                ' page numbering.
                If NewPageFlag <> 0 Then
                    XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))
                    NeedHdg = -1
                    PageNbr = 0
                End If
            End If
        End If
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        ' Setting ColumnWidth through a single cell sizes the whole column, while the right
        ' alignment below touches only cells in the current row.
        XLWS.Cells(XLRow, "A").ColumnWidth = 15
        XLWS.Range(XLWS.Cells(XLRow, "B"), XLWS.Cells(XLRow, sRightCol)).ColumnWidth = 10
        XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
        XLRow += 1
        ' TotLines records the first row below the heading.
        TotLines = XLRow
    End Sub
    Public Sub LoadPriorSales(ByVal Itemsub As Integer)
        ' ReDim clears the previous item's per-location totals. ItemSalesQty and ItemBuiltQty are
        ' not cleared here, so they add onto whatever the item already holds.
        ReDim LocnSalesMthQty(TotLocnSub, 12)
        ReDim LocnSalesMthAmt(TotLocnSub, 12)
        ReDim LocnBuiltMthQty(TotLocnSub, 12)
        ReDim LocnBuiltMthAmt(TotLocnSub, 12)
        ReDim TotalItemUnits(TotLocnSub)
        ReDim Locn12MthSales(TotLocnSub)
        ReDim LocnTwelveMthDemand(TotLocnSub)
        ReDim LocnSixMthDemand(TotLocnSub)
        ReDim LocnThreeMthDemand(TotLocnSub)
        ReDim SixMthsTot(TotLocnSub)
        ReDim ThreeMthsTot(TotLocnSub)
        sX = Today.ToString("dd/MM/yyyy")
        ' Takes characters 4 and 5 of today's date as dd/MM/yyyy text as the month.
        ThisMM = Val(Mid(sX, 4, 2))
        For CrtSub = 1 To TotMthSalesSub
            If MonthSalesItemSub(CrtSub) = Itemsub Then
                LocnSub = 0
                For I = 1 To TotLocnSub
                    ' A monthly record whose location code matches no location leaves LocnSub at
                    ' zero and is skipped.
                    If Locn_Code(I) = MonthSalesLocnIdent(CrtSub) Then
                        LocnSub = I
                        sCrtLocationName = Locn_Name(I)
                        Exit For
                    End If
                Next
                If LocnSub > 0 Then
                    MM = MonthSalesMth(CrtSub)
                    LocnSalesMthQty(LocnSub, MM) = LocnSalesMthQty(LocnSub, MM) + MonthSalesQty(CrtSub)
                    LocnSalesMthAmt(LocnSub, MM) = LocnSalesMthAmt(LocnSub, MM) + MonthSalesAmt(CrtSub)
                    LocnBuiltMthQty(LocnSub, MM) = LocnBuiltMthQty(LocnSub, MM) + MonthBuiltQty(CrtSub)
                    LocnBuiltMthAmt(LocnSub, MM) = LocnBuiltMthAmt(LocnSub, MM) + MonthBuiltAmt(CrtSub)
                    ' The yearly total counts sales, consumed quantities or both, depending on the
                    ' flags, while the three- and six-month totals below always use sales
                    ' quantities only.
                    If UseSales Then
                        TotalItemUnits(LocnSub) = TotalItemUnits(LocnSub) + MonthSalesQty(CrtSub)
                    End If
                    If UseBuiltItems Then
                        TotalItemUnits(LocnSub) = TotalItemUnits(LocnSub) + MonthBuiltQty(CrtSub)
                    End If
                    ' For example, in month 2 a record for month 11 gives 2 - 11 = -9, then +12 =
                    ' 3, so it is three months back. A current-month record gives 0, then 12, so
                    ' it falls in neither short total.
                    DiffV = CShort(ThisMM - MM)
                    If DiffV < 1 Then
                        DiffV = DiffV + 12
                    End If
                    ' Only records one to three months back go into the three-month total. The
                    ' six-month total uses one to six months back. Every month still counts in the
                    ' twelve-month total.
                    If DiffV >= 1 And DiffV <= 3 Then
                        ThreeMthsTot(LocnSub) = ThreeMthsTot(LocnSub) + MonthSalesQty(CrtSub)
                    End If
                    If DiffV >= 1 And DiffV <= 6 Then
                        SixMthsTot(LocnSub) = SixMthsTot(LocnSub) + MonthSalesQty(CrtSub)
                    End If
                    GotConsumed = 0
                    If UseSales And MonthSalesQty(CrtSub) > 0 Then
                        ItemSalesQty(Itemsub) = ItemSalesQty(Itemsub) + MonthSalesQty(CrtSub)
                    End If
                    If UseBuiltItems And MonthBuiltQty(CrtSub) > 0 Then
                        GotConsumed = -1
                        ItemBuiltQty(Itemsub) = ItemBuiltQty(Itemsub) + MonthBuiltQty(CrtSub)
                    End If
                End If
            End If
        Next
        For LocnSub = 1 To TotLocnSub
            Locn12MthSales(LocnSub) = TotalItemUnits(LocnSub)
            ' For example, 30 units in the year gives 2.5 per month, and 12 sales units in the
            ' last six months give 2.
            LocnTwelveMthDemand(LocnSub) = (TotalItemUnits(LocnSub) / 12)
            LocnSixMthDemand(LocnSub) = (SixMthsTot(LocnSub) / 6)
            LocnThreeMthDemand(LocnSub) = (ThreeMthsTot(LocnSub) / 3)
            Roundup(LocnTwelveMthDemand(LocnSub), 2)
            Roundup(LocnSixMthDemand(LocnSub), 2)
            Roundup(LocnThreeMthDemand(LocnSub), 2)
        Next
    End Sub
    Private Sub SetupAlgorithmValues(ByVal Itemsub As Integer)
        ReDim LocnAvailStock(TotLocnSub)
        ReDim LocnAvgDemand(TotLocnSub)
        ReDim LocnCurrentDoc(TotLocnSub)
        ReDim LocnLeadTimeCover(TotLocnSub)
        ReDim LocnOneDOC(TotLocnSub)
        ReDim LocnQtyRquired(TotLocnSub)
        ReDim LocnReorderQty(TotLocnSub)
        ReDim LocnQtyOH(TotLocnSub)
        ReDim LocnQtyCommitted(TotLocnSub)
        ReDim LocnQtyOnOrder(TotLocnSub)
        ReDim LocnQtyAvailable(TotLocnSub)
        sCrtSupplUID = ItemSupplierUID(Itemsub)
        ' A result above zero means the supplier was found. Otherwise the per-location arrays stay
        ' zeroed, and the carton and lead-time values keep whatever they held before.
        SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)
        If SupplSub > 0 Then
            ItemCartQty = ItemBuyPerUnit(Itemsub)
            ItemCartVariation = 0
            ' Val returns 0 for text that does not start with a number, so blank custom fields
            ' mean no volume, no cover days or no lead time.
            ItemCartVolume = Val(ItemList1Text(Itemsub))
            ItemDaysOfCoverRqd = Val(ItemField2(Itemsub))
            ItemLeadTimeSuppl = Val(ArySupplCustField1(SupplSub))
            ItemLeadTimeShip = Val(ArySupplCustField2(SupplSub))
            For LocnSub = 1 To TotLocnSub
                LocnQtyOH(LocnSub) = 0
                LocnQtyCommitted(LocnSub) = 0
                LocnQtyOnOrder(LocnSub) = 0
            Next
            For Purchsub = 1 To TotPurchSub
                ' Only "ORDER" purchase lines for this item count as on order. For example, 5 buy
                ' units at 12 items per unit add 60.
                If PurchType(Purchsub) = "ORDER" And PurchItemSub(Purchsub) = Itemsub Then
                    sX = PurchLocation(Purchsub)
                    LocnSub = 0
                    ' The search does not stop at a match, so the last location with a matching
                    ' code wins.
                    For I = 1 To TotLocnSub
                        If Locn_Code(I) = sX Then
                            LocnSub = I
                        End If
                    Next I
                    If LocnSub > 0 Then
                        ItemsperBuyUnit = ItemBuyPerUnit(Itemsub)
                        If ItemsperBuyUnit > 1 Then
                            TotV = PurchQty(Purchsub) * ItemsperBuyUnit
                        Else
                            TotV = PurchQty(Purchsub)
                        End If
                        LocnQtyOnOrder(LocnSub) = LocnQtyOnOrder(LocnSub) + TotV
                    End If
                End If
            Next
            For SaleLineSub = 1 To TotSaleLineSub
                ' Committed quantities come from "ORDER" sale lines and are taken as items, with
                ' no buy-unit conversion.
                If SaleLineType(SaleLineSub) = "ORDER" And SaleLineItemSub(SaleLineSub) = Itemsub Then
                    sX = SaleLineLocation(SaleLineSub)
                    LocnSub = 0
                    For I = 1 To TotLocnSub
                        If Locn_Code(I) = sX Then
                            LocnSub = I
                        End If
                    Next I
                    If LocnSub > 0 Then
                        LocnQtyCommitted(LocnSub) = LocnQtyCommitted(LocnSub) + SaleLineQty(SaleLineSub)
                    End If

                End If
            Next
            For LocnSub = 1 To TotLocnSub
                For iSub = 1 To TotLocnArySub
                    ' On-hand is assigned, not summed, so the last matching row wins, and a
                    ' location with no row keeps 0.
                    If LocnItemSub(iSub) = Itemsub And LocnLocnSub(iSub) = LocnSub Then
                        LocnQtyOH(LocnSub) = LocnQtyOnHand(iSub)
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' For example, with 360 units a year and DaysinMth at 30, demand is 30 a month, or 1 a day.
    ''' Ten lead days need 10 in cover. On-hand 20, committed 5 and nothing on order leave 5
    ''' available. 45 days of cover need 45, so the reorder is 40.
    ''' </summary>
    Private Sub ComputeAlgorithmQty(ByVal Itemsub As Integer)
        TotalLeadTimeCover = 0
        ItemLeadTimeTotal = ItemLeadTimeSuppl + ItemLeadTimeShip
        ItemReOrderQty = 0
        TotalQtyRquired = 0
        ShowItem = 0
        LocnOrders = 0
        For LocnSub = 1 To TotLocnSub
            LocnAvgDemand(LocnSub) = (Locn12MthSales(LocnSub) / 12)
            Roundup(LocnAvgDemand(LocnSub), 2)
            LocnOneDOC(LocnSub) = (LocnAvgDemand(LocnSub) / DaysinMth)
            LocnLeadTimeCover(LocnSub) = (LocnOneDOC(LocnSub) * ItemLeadTimeTotal)
            LocnAvailStock(LocnSub) = LocnQtyOH(LocnSub) - LocnQtyCommitted(LocnSub) + LocnQtyOnOrder(LocnSub) - LocnLeadTimeCover(LocnSub)
            LocnQtyRquired(LocnSub) = (LocnAvgDemand(LocnSub) * ItemDaysOfCoverRqd) / DaysinMth
            If LocnQtyRquired(LocnSub) <> 0 Then
                ShowItem = -1
            End If
            TotalQtyRquired = TotalQtyRquired + LocnQtyRquired(LocnSub)
            LocnReorderQty(LocnSub) = LocnQtyRquired(LocnSub) - LocnAvailStock(LocnSub)
            ' The item total adds every location, including negative ones, so surplus at one site
            ' offsets shortfall at another. LocnOrders counts only the locations that are short.
            ItemReOrderQty = ItemReOrderQty + LocnReorderQty(LocnSub)
            If LocnReorderQty(LocnSub) > 0 Then
                LocnOrders = LocnOrders + 1
            End If
        Next
        ' A zero ItemCartQty is treated as one item per carton. For example, 250 units needed with
        ' 24 per carton gives 10.42, which rounds to 10 cartons. A negative total gives negative
        ' cartons.
        If ItemCartQty = 0 Then
            ItemCartQty = 1
        End If
        ' CInt rounds halves to even, so 10.5 cartons becomes 10 and 11.5 becomes 12.
        ItemFinalTotal = CInt(ItemReOrderQty / ItemCartQty)
        Roundup(ItemFinalTotal, 0)
        ItemFinalTotal = ItemFinalTotal + ItemCartVariation
        ' Litres are whole cartons times the per-carton volume parsed from the item's list text.
        ItemTotalLitres = ItemFinalTotal * ItemCartVolume
        ItemFinalQty(Itemsub) = ItemFinalTotal
        ItemOkay = True
        ' With no short location, the item shows only when it had usage under the active flags.
        ' With both flags False, no branch runs and ShowItem keeps the value set from the required
        ' quantities.
        If LocnOrders = 0 Then
            If UseSales And UseBuiltItems Then
                If ItemSalesQty(Itemsub) = 0 And ItemBuiltQty(Itemsub) = 0 Then
                    ItemOkay = False
                Else
                    ShowItem = -1
                End If
            ElseIf UseSales Then
                If ItemSalesQty(Itemsub) = 0 Then
                    ItemOkay = False
                Else
                    ShowItem = -1
                End If
            ElseIf UseBuiltItems Then
                If ItemBuiltQty(Itemsub) = 0 Then
                    ItemOkay = False
                Else
                    ShowItem = -1
                End If
            End If
            If ItemOkay = False Then
                ShowItem = 0
            End If
        End If
    End Sub

End Module
