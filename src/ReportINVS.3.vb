' Gathers purchase data, looks up supplier names and grows the per-item arrays shared across the
' report module, then writes a totals row to the Excel worksheet. Supplier lookups return a
' subscript through a ByRef argument and also store the resolved name in the supplier-name array.
' PrintSTSummary formats numbers through the shared FmtStr variable with PrepareFigs and writes at
' the shared XLRow, which it moves past the rows it writes. A summary type of "GT" marks a grand
' total, which gets a fill colour, a double rule and a footer describing the sort and selection.
Option Strict Off
Option Explicit On

Imports System.Math
Imports Excel = Microsoft.Office.Interop.Excel
Partial Module ReportINVS

    ''' <summary>
    ''' Loads the purchase data in a fixed order: items, services, professional, then miscellaneous.
    ''' </summary>
    Private Sub Get_API_Purchases()

        INDP_API_PurchaseItem()
        INDP_API_PurchaseService()

        INDP_API_PurchaseProfessional()

        INDP_API_PurchaseMiscellaneous()

    End Sub
    ''' <summary>
    ''' The lookup result comes back through SupplSub, and the caller reads the name from
    ''' ArySupplName(SupplSub) instead of a return value.
    ''' </summary>
    Private Sub GetSupplierName(ByRef XSupplUID As String, ByRef ArySub As Int16, ByRef SupplSub As Int16, ByRef TotSupplSub As Int16, ByRef MaxSupplSub As Int16, ByRef SupplNameLen As Int16, ByRef ArySupplName() As String)
        Dim sName As String = ""
        ' Only a result above zero counts as a found supplier, so subscript 0 is never used for a
        ' real supplier.
        SupplSub = BinarySearch(ArySupplUID, XSupplUID, TotSupplSub)
        If SupplSub > 0 Then ' No Of Supplier
            sName = ArySupplName(SupplSub)
            ' A supplier that is found but has a blank name gets the same placeholder text as a
            ' missing one.
            If sName = "" Then
                sName = "No Supplier allocated"
            End If
        Else
            ' Every miss is sent to subscript 0, which acts as the shared "no supplier" slot.
            SupplSub = 0 ' for no supplier
            sName = "No Supplier allocated"
        End If
        ' Storing the name back means slot 0 holds the placeholder after any miss, and blank names
        ' are replaced in the array itself.
        ArySupplName(SupplSub) = sName
        Exit Sub

    End Sub

    ''' <summary>
    ''' Raises the limit by 200 and resizes every per-item array to that bound while keeping
    ''' existing entries, so all arrays stay indexable by the same item subscript; for example, a
    ''' limit of 200 becomes 400. Any new per-item array has to be added here as well.
    ''' </summary>
    Private Sub IncreaseArrays()
        INVSMaxItemSub = INVSMaxItemSub + 200
        ReDim Preserve AryItemUID(INVSMaxItemSub)
        ReDim Preserve AryItemSub(INVSMaxItemSub)

        ReDim Preserve AryItemCode(INVSMaxItemSub)
        ReDim Preserve AryItemName(INVSMaxItemSub)
        ReDim Preserve AryBuySellInv(INVSMaxItemSub)
        ReDim Preserve AryItemSupplierUID(INVSMaxItemSub)
        ReDim Preserve AryInvType(INVSMaxItemSub)
        ReDim Preserve AryQtyOnHand(INVSMaxItemSub)
        ReDim Preserve AryValOnHand(INVSMaxItemSub)
        ReDim Preserve AryAvCost(INVSMaxItemSub)
        ReDim Preserve AryAvStockValue(INVSMaxItemSub)
        ReDim Preserve AryLastUnitCost(INVSMaxItemSub)
        ReDim Preserve AryMonthlyQty(INVSMaxItemSub)
        ReDim Preserve ArySupply(INVSMaxItemSub)
        ReDim Preserve AryMinimumLevel(INVSMaxItemSub)
        ReDim Preserve AryDefaultOrder(INVSMaxItemSub)
        ReDim Preserve AryList1ID(INVSMaxItemSub)
        ReDim Preserve AryList2ID(INVSMaxItemSub)
        ReDim Preserve AryList3ID(INVSMaxItemSub)
        ReDim Preserve ArySelectGroup(INVSMaxItemSub)
        ReDim Preserve ArySortGroup(INVSMaxItemSub)
        ReDim Preserve AryShowGroup(INVSMaxItemSub)
        ReDim Preserve ArySupplSub(INVSMaxItemSub)
        ReDim Preserve ArySupplItemNo(INVSMaxItemSub)
        ReDim Preserve AryBuyUnitQty(INVSMaxItemSub)
        ReDim Preserve ArySellUnitQty(INVSMaxItemSub)
        ReDim Preserve AryLastPurchDate(INVSMaxItemSub)
        ReDim Preserve AryRequired(INVSMaxItemSub)
        ReDim Preserve ArySalesValue(INVSMaxItemSub)
        ReDim Preserve ArySalesQty(INVSMaxItemSub)
        ReDim Preserve ArySalesOrderQty(INVSMaxItemSub)
        ReDim Preserve AryPurchaseOrderQty(INVSMaxItemSub)
        ReDim Preserve AryCatgyFound(INVSMaxItemSub)

    End Sub
    
    ''' <summary>
    ''' Writes one total row at XLRow.
    ''' </summary>
    Private Sub PrintSTSummary(ByRef TotalSales As Object,
                               ByRef TotalCost As Object,
                               ByRef TotalUnits As Object,
                               ByRef TotalOnHand As Object,
                               ByRef TotalSOHValue As Object,
                               ByRef sTotHdg As Object,
                               ByRef sSumType As Object,
                               ByRef TotLines As Object)
        Dim sTurn As Double
        Dim sSales As String = ""
        Dim sCost As String = ""
        Dim sMarg As String = ""
        Dim sUnits As String = ""
        Dim sOnHand As String = ""
        Dim sOnHand2 As String = ""
        Dim sSOH As String = ""
        Dim sTRN As String = ""

        ' PrepareFigs formats the value set in FmtStr, and the formatted text is read back from
        ' FmtStr, so each figure must be copied out before the next one is set.
        FmtStr = TotalSales : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
        AddDollar(FmtStr)
        sSales = FmtStr

        ' Units are only right-justified to six characters and are not passed through PrepareFigs.
        FmtStr = TotalUnits : sUnits = RJustSpace(FmtStr, 6)

        ' When DecimalsForQty is zero, FmtDecimals is set to -1 for quantities; otherwise the
        ' configured decimals are used, with a width of 8.
        FmtStr = TotalOnHand : If DecimalsForQty = 0 Then FmtDecimals = -1 Else FmtDecimals = DecimalsForQty
        FmtLen = 8 : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
        sOnHand = FmtStr
        ' The monthly average is units divided by NbrMthsPd, rounded to 0 places; for example, 125
        ' units over 12 months is 10.42 before rounding. The cell stays blank when no units were
        ' sold.
        If TotalUnits > 0 Then
            TotV = TotalUnits / NbrMthsPd : Roundup(TotV, 0)
            FmtStr = TotV : If DecimalsForQty = 0 Then FmtDecimals = -1 Else FmtDecimals = DecimalsForQty
            FmtLen = 8 : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            sOnHand2 = FmtStr
        Else
            sOnHand2 = ""
        End If

        If IncludeStockTurn Then
            FmtStr = TotalCost : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            AddDollar(FmtStr)
            sCost = FmtStr

            FmtStr = TotalSales - TotalCost : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            AddDollar(FmtStr)
            sMarg = FmtStr

            FmtStr = TotalSOHValue : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            AddDollar(FmtStr)
            sSOH = FmtStr

            ' Stock turn is sales, or cost when UseSales is off, divided by stock value. For
            ' example, a cost of 12000 against a stock value of 4000 gives 3.0. The result is 0
            ' unless both values are positive.
            If UseSales Then TotV = TotalSales Else TotV = TotalCost
            If TotV > 0 And TotalSOHValue > 0 Then sTurn = TotV / TotalSOHValue Else sTurn = 0
            FmtStr = sTurn : FmtDecimals = 1 : FmtLen = 8 : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
            sTRN = FmtStr
        End If

        ' sX collects the sort wording for the footer, and the first flag that is set wins. Item
        ' sort combined with turnover reads "Turnover", while turnover sort alone reads "Units
        ' sold" on INVAVL.
        sX = ""
        If SortbyAvailable Then
            sX &= "Availability"
        ElseIf SortbyItem Then
            If Not SortByTurnover Then
                sX &= "Item"
            ElseIf SortByTurnover Then
                sX &= "Turnover"
            End If
        ElseIf SortBySupplier Then
            sX &= "Supplier"
        ElseIf SortByGroup Then
            sX &= "Item Group"
        ElseIf SortByTurnover Then
            If RptNo = "INVAVL" Then
                sX &= "Units sold"
            Else
                sX &= "Stock Turn"
            End If
        End If
        ' For group or supplier sorts, a grand total skips one row to leave a gap after the last
        ' subtotal.
        If sSumType = "GT" Then
            If SortByGroup Or SortBySupplier Then XLRow += 1
        End If
        ' Draws a rule under the row above to separate the figures from the total, from SalesCol
        ' to sRightCol.
        XLWS.Range(XLWS.Cells(XLRow - 1, SalesCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        If sSumType = "GT" Then
            XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
        End If
        XLWS.Cells(XLRow, SalesCol).Value = sSales
        XLWS.Cells(XLRow, UnitsCol).Value = sUnits
        XLWS.Cells(XLRow, AverageCol).Value = sOnHand2
        XLWS.Cells(XLRow, OnHandCol).Value = sOnHand
        ' The second on-hand column is filled only for that user flag when a category is selected,
        ' using the module-level TotalOnHand2.
        If EVLELORUserFlag And SelectedCatgySub > 0 Then
            XLWS.Cells(XLRow, OnHand2Col).Value = CStr(TotalOnHand2)
        End If

        If IncludeStockTurn Then
            If ShowCurrentStock Then
                XLWS.Cells(XLRow, SOHCol).Value = sSOH
            End If
            XLWS.Cells(XLRow, TurnCol).Value = sTRN
        End If


        ' After this increment, XLRow - 1 refers to the total row just written, which gets a
        ' double underline for grand totals and a single one otherwise.
        XLRow += 1
        If sSumType = "GT" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, SalesCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
        Else
            XLWS.Range(XLWS.Cells(XLRow - 1, SalesCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        End If
        ' The footer is written only for a grand total that does not start a new page, and each
        ' footer line advances XLRow.
        If sSumType = "GT" And Not NewPageFlag Then
            XLRow += 1
            sX = "Sorted by " & sX
            If RptNo = "INVST" Then
                sX &= ", Stock Turn calculation uses "
                If UseSales Then sX &= "sales" Else sX &= "COS"
                XLWS.Cells(XLRow, "A").Value = sX
                XLRow += 1
            Else
                ' Only one selection description is added: the first flag that is set in this
                ' chain.
                If IncludeSales Then
                    sX &= ", Shows all Sales and Orders"
                ElseIf ShowBelowReOrder Then
                    sX &= ", Shows Items Below ReOrder Level"
                ElseIf ShowNegativeonly Then
                    sX &= ", Shows Negative Stock only"
                Else
                    sX &= ", Shows Sales Orders only"
                End If
                If IncludeBuiltItems Then sX &= ", Includes Built Items"
                sX = sX & ", " & SelectedListName & " = " & SelectedListText
                If PartialSelection Then sX &= ", Partial Item Selection"
                If SelectedCatgySub > 0 Then
                    sX &= ", for Category = " & CatgyName(SelectedCatgySub)
                End If
                XLWS.Cells(XLRow, "A").Value = sX
                XLRow += 1
            End If
            ' On INVAVL with forecast months set, an extra line states that the required quantity
            ' includes the forecast sales.
            If RptNo = "INVAVL" And StockSaleMonths > 0 Then
                sMM = StockSaleMonths & " Months" : sTxt = "The Quantity required includes forecast sale units for the next " & sMM
                XLWS.Cells(XLRow, "A").Value = sTxt
                XLRow += 1
            End If
        End If
    End Sub

End Module
