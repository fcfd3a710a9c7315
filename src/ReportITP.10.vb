' The print routines of ReportITP: the group list (ITP_AddGroupName), the group headings and the
' item, customer, currency, group and grand total lines that ITPReportModule and GrandSummary write
' to the Excel sheet.

Partial Module ReportITP

    ''' <summary>
    ''' Adds the current group (XGroupID) to the AryGroup* arrays unless it is there already, and
    ''' leaves GroupSub on its entry. A customer group (sListType "C") is named from sXGroup, an
    ''' item group from sGroupName.
    ''' </summary>
    Private Sub ITP_AddGroupName()
        Dim iGrp As Integer

        GroupSub = 0
        For iGrp = 1 To TotGroupSub
            If AryGroupID(iGrp) = XGroupID Then
                GroupSub = iGrp
                Exit For
            End If
        Next iGrp
        If GroupSub > 0 Then Exit Sub

        TotGroupSub = TotGroupSub + 1
        ' The five group arrays grow together, 100 at a time.
        If TotGroupSub > MaxGroupSub Then
            MaxGroupSub = MaxGroupSub + 100
            ReDim Preserve AryGroupID(MaxGroupSub)
            ReDim Preserve AryGroupName(MaxGroupSub)
            ReDim Preserve AryGroupSales(MaxGroupSub)
            ReDim Preserve AryGrouptype(MaxGroupSub)
            ReDim Preserve AryGroupFound(MaxGroupSub)
        End If
        AryGroupID(TotGroupSub) = XGroupID
        If sListType = "C" Then
            AryGroupName(TotGroupSub) = sXGroup
        Else
            AryGroupName(TotGroupSub) = sGroupName
        End If
        AryGrouptype(TotGroupSub) = sListType
        AryGroupFound(TotGroupSub) = -1
        GroupSub = TotGroupSub
    End Sub

    ''' <summary>
    ''' Writes the heading of a new group (sCrtGroup, in column HdgCol) and starts its totals. With
    ''' NewPageFlag each group after the first begins a new page. With GroupTotalsOnly no heading is
    ''' written, because the group summary line carries the name.
    ''' </summary>
    Private Sub PrintGroupHeading()
        If NewPageFlag And SomethingPrinted Then
            NeedHdg = -1
            DoNewPage()
            If PrtCancelled Then Exit Sub
        End If

        If Not GroupTotalsOnly Then
            If HdgCol = "" Then HdgCol = "A"
            XLWS.Cells(XLRow, HdgCol).Value = sCrtGroup
            XLWS.Cells(XLRow, HdgCol).Font.Bold = True
            XLRow = XLRow + 1
            TotLines = TotLines + 1
        End If

        ' An item group heading inside a customer group leaves the customer group's totals running.
        If Not (RptNo = "ITSCIT" And ReportByCustGroup And sHdgType = "Item") Then
            GroupTotSales = 0 : GroupTotCost = 0 : GroupTotProfit = 0 : GroupTotUnits = 0 : GroupTotGST = 0
        End If
        DelayGroupHeading = 0
    End Sub

    ''' <summary>
    ''' Writes the total line of the group just closed: the customer group (sLastCustGroup) when
    ''' grouping by customer, otherwise the item group (sLastItemGroup).
    ''' </summary>
    Private Sub PrintGroupSummary()
        Dim sName As String

        If FilterByCustGroup Or ReportByCustGroup Then
            sName = sLastCustGroup
        Else
            sName = sLastItemGroup
        End If
        If GroupTotalsOnly Then
            ' One line per group, so no rule is drawn between them.
            NoUnderline = -1
            ITP_PrintTotalLine(sName, GroupCol, GroupTotSales, GroupTotCost, GroupTotProfit, GroupTotUnits, GroupTotGST)
        Else
            ITP_PrintTotalLine("Total " & sName, GroupCol, GroupTotSales, GroupTotCost, GroupTotProfit, GroupTotUnits, GroupTotGST)
        End If
    End Sub

    ''' <summary>
    ''' Writes a subtotal line chosen by sTotalType: "FC" the currency block (ForeignTot*), "I" the
    ''' item within a customer (ItemTot*), "G" the group (GroupTot*), anything else the current
    ''' block, a customer on ITSCIT or an item on ITSITM (CustTot*). The block's line counts are
    ''' then cleared so it is not totalled twice. sTotalType is cleared afterwards.
    ''' </summary>
    Private Sub PrintSubTotals()
        Select Case sTotalType
            Case "FC"
                ITP_PrintTotalLine("Total " & sLastCurrencyText, "A", ForeignTotSales, ForeignTotCost, ForeignTotProfit, ForeignTotUnits, ForeignTotGST)
            Case "I"
                ITP_PrintTotalLine("Total " & sLastItemCode, ItemCodeCol, ItemTotSales, ItemTotCost, ItemTotProfit, ItemTotUnits, ItemTotGST)
            Case "G"
                ITP_PrintTotalLine("Total " & sLastGroup, GroupCol, GroupTotSales, GroupTotCost, GroupTotProfit, GroupTotUnits, GroupTotGST)
            Case Else
                If RptNo = "ITSCIT" Then
                    ITP_PrintTotalLine("Total " & sLastName, CustNameCol, CustTotSales, CustTotCost, CustTotProfit, CustTotUnits, CustTotGST)
                ElseIf SummariseByLocn Or ReportByItemGroup Or ReportByCustGroup Then
                    ' These layouts write no item headings, so the block is named by its group.
                    ITP_PrintTotalLine("Total " & sLastGroup, GroupCol, CustTotSales, CustTotCost, CustTotProfit, CustTotUnits, CustTotGST)
                Else
                    ITP_PrintTotalLine("Total " & sLastItemCode, ItemCodeCol, CustTotSales, CustTotCost, CustTotProfit, CustTotUnits, CustTotGST)
                End If
                LinesPrinted = 0
                CustLinesPrinted = 0
        End Select
        sTotalType = ""
    End Sub

    ''' <summary>
    ''' Writes the summary line that GrandSummary prepares in TotSales, TotCost, TotProfit, TotUnits
    ''' and TotGST ("Grand Total" for sSummaryType "GT").
    ''' </summary>
    Private Sub PrintSummary()
        If sSummaryType = "GT" Then
            ITP_PrintTotalLine("Grand Total", "A", TotSales, TotCost, TotProfit, TotUnits, TotGST)
        Else
            ITP_PrintTotalLine("Total", "A", TotSales, TotCost, TotProfit, TotUnits, TotGST)
        End If
    End Sub

    ''' <summary>
    ''' Writes one total line at XLRow: the label in sLabelCol and the figures in the columns the
    ''' detail lines use, formatted the same way, in bold. A rule is drawn under the lines above
    ''' unless NoUnderline is set, and a double rule under the total when DoubleLine is set.
    ''' DoubleLine, NoUnderline, sSummaryType and the currency sCrtCurr apply to this line only and
    ''' are cleared.
    ''' </summary>
    Private Sub ITP_PrintTotalLine(ByVal sLabel As String, ByVal sLabelCol As String, ByVal TSales As Decimal, ByVal TCost As Decimal,
                                   ByVal TProfit As Decimal, ByVal TUnits As Double, ByVal TGST As Decimal)
        Dim sFirstCol, sLastCol As String
        Dim sTSales, sTCost, sTProfit, sTPercent, sTUnits, sTRate, sTAvCost, sTUnitsPd, sTGST As String
        Dim PcV As Decimal, AmtX As Double, NbrPds As Integer

        If sLabelCol = "" Then sLabelCol = "A"
        ' Amounts converted to local currency carry no currency code.
        If ConvertToLocal Then sCrtCurr = ""
        ' The figures start at the sales column, or at the quantity or price column when the cost
        ' columns are left out.
        sFirstCol = SalesCol
        If NoCostCols Then
            If InclQty Then
                sFirstCol = QtyCol
            ElseIf InclPrice Then
                sFirstCol = RateCol
            End If
        End If
        If sFirstCol = "" Then sFirstCol = sLabelCol
        sLastCol = sRightCol
        If sLastCol = "" Then sLastCol = sFirstCol

        If Not NoUnderline And XLRow > 1 Then DrawExcelLine(sFirstCol, sLastCol)

        FmtStr = TSales : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, FmtBrktFound)
        sTSales = FmtStr
        FmtStr = TGST : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, FmtBrktFound)
        sTGST = FmtStr
        FmtStr = TCost : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, FmtBrktFound)
        sTCost = FmtStr
        FmtStr = TProfit : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
        sTProfit = FmtStr

        ' The margin percentage is worked out as on the detail lines.
        PcV = 0
        If CalculatePCSales Then
            If TProfit <> 0 And TSales <> 0 Then PcV = TProfit / TSales
        Else
            If TProfit <> 0 And TCost <> 0 Then PcV = TProfit / TCost
        End If
        Roundup(PcV, 2)
        PcV = PcV * 100
        If PcV < 0 Then N = 1 Else N = 2
        FmtStr = Mid(Str(PcV), N)
        FmtDecimals = -1 : FmtLen = 4
        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
        sTPercent = FmtStr
        If PcV <> 0 Then sTPercent = sTPercent & " %"

        FmtStr = TUnits
        If DecimalsForQty = 0 Then FmtDecimals = -1 Else FmtDecimals = DecimalsForQty
        FmtLen = 6
        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
        sTUnits = FmtStr

        If TSales <> 0 And TUnits <> 0 Then AmtX = TSales / TUnits Else AmtX = 0.0
        Roundup(AmtX, 2)
        FmtStr = AmtX
        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
        sTRate = FmtStr

        AmtX = 0.0
        If DeductionFormat Then
            If TSales <> 0 And TUnits <> 0 Then AmtX = (TSales - TCost) / TUnits
        Else
            If TCost <> 0 And TUnits <> 0 Then AmtX = TCost / TUnits
        End If
        Roundup(AmtX, 2)
        FmtStr = AmtX
        PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, Currsn, FmtBrktFound)
        sTAvCost = FmtStr

        sTUnitsPd = ""
        If IncludeUnitSales Then
            If UnitSalePeriod = "M" Then
                NbrPds = DateDiff(DateInterval.Month, CDate(sFromDate), CDate(sToDate)) + 1
            Else
                NbrPds = DateDiff(DateInterval.Weekday, CDate(sFromDate), CDate(sToDate)) + 1
            End If
            FmtStr = CDec(TUnits / NbrPds)
            If DecimalsForQty = 0 Then FmtDecimals = -1 Else FmtDecimals = DecimalsForQty
            FmtLen = 6
            PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            sTUnitsPd = FmtStr
        End If

        XLWS.Cells(XLRow, sLabelCol).Value = sLabel
        If DeductionFormat Then
            ITP_SetTotalCell(SalesCol, sTSales)
            ITP_SetTotalCell(CostCol, sTCost)
            ITP_SetTotalCell(ProfitCol, sTProfit)
            ITP_SetTotalCell(QtyCol, sTUnits)
            ITP_SetTotalCell(AvCostCol, sTAvCost)
        Else
            If InclQty Then ITP_SetTotalCell(QtyCol, sTUnits)
            If InclPrice Then ITP_SetTotalCell(RateCol, sTRate)
            If NoCostCols = 0 Or InclSales Then ITP_SetTotalCell(SalesCol, sTSales)
            If RptNo = "ITSITM" And NoCostCols And InclSales And IncludeGSTCol Then ITP_SetTotalCell(GSTCol, sTGST)
            If NoCostCols = 0 Then
                ITP_SetTotalCell(CostCol, sTCost)
                ITP_SetTotalCell(ProfitCol, sTProfit)
                ITP_SetTotalCell(PCentCol, sTPercent)
                ITP_SetTotalCell(QtyCol, sTUnits)
                ITP_SetTotalCell(AvCostCol, sTAvCost)
            End If
        End If
        If IncludeUnitSales Then ITP_SetTotalCell(UnitSalesCol, sTUnitsPd)
        XLWS.Range(XLWS.Cells(XLRow, sLabelCol), XLWS.Cells(XLRow, sLastCol)).Font.Bold = True

        XLRow = XLRow + 1
        TotLines = TotLines + 1
        SomethingPrinted = -1
        ' DrawExcelDoubleLine rules the row just written, and shades it for "FC" and "GT".
        If DoubleLine Then DrawExcelDoubleLine("A", sLastCol)

        DoubleLine = 0
        NoUnderline = 0
        sSummaryType = ""
        sCrtCurr = ""
    End Sub

    Private Sub ITP_SetTotalCell(ByVal sCol As String, ByVal sValue As String)
        If sCol <> "" Then XLWS.Cells(XLRow, sCol).Value = sValue
    End Sub

End Module
