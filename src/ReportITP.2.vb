' Builds the heading row, column widths, number formats and page breaks of an Excel worksheet
' report, in a customer-with-item layout when RptNo is "ITSCIT" and an item-with-customer layout
' otherwise. DoNewPage builds the heading text, sets page breaks and fit-to-width, calls
' ReportHeading, writes column captions on row XLRow, then moves XLRow down and underlines the
' captions with DrawExcelLine. DrawExcelLine and DrawExcelDoubleLine both border row XLRow - 1, so
' callers advance XLRow before drawing. The module's column-letter fields must hold letters before
' DoNewPage runs. GetCustListText turns CustGroupID into a group name.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Module ReportITP
    Private AdjSales As Short
    Private CustGroupID As Integer
    Private DeductionFormat As Short
    Private InvoiceTotalsOnly As Short
    Private UnitSalePeriod As String
    ''' <summary>
    ''' sColB ends up holding the last caption column DoNewPage wrote, so the underline under the
    ''' heading reaches that column.
    ''' </summary>
    Private sColA As String, sColB As String, sCrtGroup As String, sDeductionName As String, sSummaryType As String, sXCustHdg As String
    Private sXIdentName As String
    ''' <summary>
    ''' Column letters such as "A", used as Excel column keys. ItemCodeCol and ItemNameCol may hold
    ''' the same letter, which is why they are compared before both captions are written.
    ''' </summary>
    Private CustNameCol As String, CostCol, GroupCol As String, ItemCodeCol As String, ItemNameCol As String, ProfitCol As String, PCentCol As String
    Private GSTCol As String, AvCostCol As String, UnitSalesCol As String, StatusCol As String


    ''' <summary>
    ''' Resets the line count, sets the heading text and page layout, and writes one caption row. On
    ''' a later page, if NeedHdg is 0, it clears NewPage and returns before writing anything.
    ''' </summary>
    Private Sub DoNewPage()
        TotLines = 0
        If RptNo = "ITSCIT" Then
            If Not ReportByCustGroup Then
                sXCustHdg = "Customer"
            Else
                sXCustHdg = GroupDefinitionCustomer
            End If
            ' With ReportByCustGroup off this gives "Sales by Customer (With Item)". With it on,
            ' the customer group definition takes the place of "Customer".
            HdgText = "Sales by " & sXCustHdg & " (With Item)"
            If ReportByItemGroup Then HdgText = HdgText & " (By " & GroupDefinitionItem & ")"
        Else
            HdgText = "Sales by Item (With Customer)"
            If GroupTotalsOnly Then HdgText = HdgText & " (By " & GroupDefinitionItem & ")"
        End If

        ' The second heading line is only filled when a group change forces a new page. It is then
        ' the group definition label followed by the current group in sCrtGroup.
        HdgText2 = ""
        If NewPageFlag Then
            If RptNo = "ITSCIT" Then
                If FilterByCustGroup Or ReportByCustGroup Then HdgText2 = GroupDefinitionCustomer & ": "
            Else
                If FilterByItemGroup Or ReportByItemGroup Then HdgText2 = GroupDefinitionItem & ": "
            End If
            HdgText2 = HdgText2 & sCrtGroup
        End If

        ' MergeCols is passed on to ReportHeading. It is "DF" normally and "BD" when cost columns
        ' are left out.
        MergeCols = "DF"
        If NoCostCols Then MergeCols = "BD"
        ' Clears earlier breaks only before anything is printed, so horizontal breaks added for
        ' earlier groups are kept.
        If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
        ' sRightCol is read as a single letter. For example, "H" gives 72 - 64 + 1 = 9, so the
        ' vertical break falls just right of the last report column.
        N = Asc(sRightCol) - 64 + 1
        XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))

        ' Setting FitToPagesTall to False with one page wide scales the sheet to the report's
        ' width and lets it run over as many pages as it needs.
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1 'fit to one page wide?
        XLWS.PageSetup.Zoom = False


        If SomethingPrinted Then
            'see if page already printed - if so exit and no more data to print
            If NeedHdg = 0 Then NewPage = 0 : Exit Sub

            ' A group change starts a fresh printed page. The horizontal break at XLRow puts the
            ' new heading on top of it, and PageNbr restarts at 0.
            If NewPageFlag Then
                N = Asc(sRightCol) - 64 + 1
                XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))
                XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))
                NeedHdg = True
                PageNbr = 0
            End If

        End If

        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        ' A print-dialog cancel inside ReportHeading stops the heading here, so no caption row is
        ' written.
        If PrtCancelled Then Exit Sub
        AdjSales = 0
        If InclQty Then AdjSales = 2

        If RptNo = "ITSCIT" Then
            If InclDate = 0 And InclInvNo = 0 Then
                XLWS.Columns("A:C").ColumnWidth = 20
            Else
                XLWS.Columns("A:C").ColumnWidth = 15
                XLWS.Columns("D:E").ColumnWidth = 20
            End If
            ' The group column only appears when customer groups filter or drive the report.
            If FilterByCustGroup Or ReportByCustGroup Then XLWS.Columns(GroupCol & ":" & GroupCol).ColumnWidth = 15

            If Not ReportByItemGroup Then XLWS.Columns(ItemCodeCol & ":" & ItemCodeCol).ColumnWidth = 12
            If SalesCol <> "" And sRightCol <> "" Then
                XLWS.Columns(SalesCol & ":" & sRightCol).ColumnWidth = 12
            End If

            ' When grouping by customer group on a new page, the first caption reads "Item"
            ' instead of the customer heading.
            If ReportByCustGroup And NewPageFlag Then
                sX = "Item"
            Else
                sX = sXCustHdg
            End If
            If InclDate = 0 And InclInvNo = 0 Then XLWS.Cells(XLRow, CustNameCol) = sX
            If InclDate Then XLWS.Cells(XLRow, DateCol) = "Date" : XLWS.Columns(DateCol & ":" & DateCol).ColumnWidth = 10 'HPC-163 expanding columns 22 Jan 2024
            If InclInvNo Then XLWS.Cells(XLRow, InvNoCol) = "Invoice" : XLWS.Columns(InvNoCol & ":" & InvNoCol).ColumnWidth = 10
            If InvoiceTotalsOnly = 0 Then
                If ItemCodeCol <> ItemNameCol Then XLWS.Cells(XLRow, ItemCodeCol) = "Item"
                If Not ReportByItemGroup Then XLWS.Cells(XLRow, ItemNameCol) = "Description"
            End If
            If SalesCol <> "" And sRightCol <> "" Then
                XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
                XLWS.Columns(SalesCol & ":" & sRightCol).NumberFormat = "###,###.00"
            End If

            If PCentCol <> "" Then XLWS.Columns(PCentCol & ":" & PCentCol).NumberFormat = "###%"
        End If


        If RptNo = "ITSITM" Then
            If GroupTotalsOnly Then
                XLWS.Cells(XLRow, GroupCol) = "Item Group"
                XLWS.Columns("A:A").ColumnWidth = 20
                XLWS.Columns(SalesCol & ":" & sRightCol).ColumnWidth = 12
            Else
                XLWS.Columns("A:A").ColumnWidth = 15
                XLWS.Columns("B:C").ColumnWidth = 20
                XLWS.Columns(SalesCol & ":" & sRightCol).ColumnWidth = 12
                If ReportByItemGroup And NewPageFlag Then
                    sX = "Customer"
                Else
                    sX = "Item"
                End If
                XLWS.Cells(XLRow, ItemCodeCol) = sX
                If ItemCodeCol <> ItemNameCol Then XLWS.Cells(XLRow, ItemNameCol) = "Description"
                ' With item grouping, this overwrites the "Customer" caption set just above, so
                ' the item captions always show.
                If ReportByItemGroup Then XLWS.Cells(XLRow, ItemCodeCol) = "Item" : XLWS.Cells(XLRow, ItemNameCol) = "Description"
            End If
            If NoCostCols Then
                If InclDate Then XLWS.Cells(XLRow, DateCol) = "Date" : XLWS.Columns(DateCol & ":" & DateCol).ColumnWidth = 10 'HPC-163 expanding columns 22 Jan 2024
                If InclInvNo Then
                    XLWS.Columns(InvNoCol & ":" & InvNoCol).ColumnWidth = 10
                    XLWS.Cells(XLRow, InvNoCol) = "Invoice"
                End If
                ' The customer column only gets a caption and width when date or invoice detail
                ' lines are shown.
                If InclDate Or InclInvNo Then
                    XLWS.Cells(XLRow, CustNameCol) = "Customer"
                    XLWS.Columns(CustNameCol & ":" & CustNameCol).ColumnWidth = 25
                End If
            End If

            If SalesCol <> "" And sRightCol <> "" Then
                XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
            End If

        End If


        If NoCostCols Then
            If InclQty Then
                XLWS.Cells(XLRow, QtyCol) = "Quantity"
                XLWS.Columns(QtyCol & ":" & QtyCol).ColumnWidth = 10
                XLWS.Columns(QtyCol & ":" & QtyCol).HorizontalAlignment = Excel.Constants.xlRight
            End If
            If InclPrice Then
                XLWS.Cells(XLRow, RateCol) = "Price"
                XLWS.Columns(RateCol & ":" & RateCol).ColumnWidth = 10
                XLWS.Columns(RateCol & ":" & RateCol).HorizontalAlignment = Excel.Constants.xlRight
                XLWS.Columns(RateCol & ":" & RateCol).NumberFormat = "###,###.00"
            End If
        End If

        ' Sales is captioned whenever cost columns are shown, and also when they are hidden but
        ' InclSales is set.
        If NoCostCols = 0 Or InclSales Then
            XLWS.Cells(XLRow, SalesCol) = "Sales"
            sColB = SalesCol
            XLWS.Columns(SalesCol & ":" & SalesCol).NumberFormat = "###,###,###.00"
        End If

        ' The GST-inclusive column is only offered in the item report without cost columns. When
        ' present, it becomes the underline's right end.
        If RptNo = "ITSITM" And NoCostCols And InclSales And IncludeGSTCol Then
            XLWS.Cells(XLRow, GSTCol) = "GST Inclusive"
            sColB = GSTCol
            XLWS.Columns(GSTCol & ":" & GSTCol).NumberFormat = "###,###,###.00"
        End If

        ' The deduction layout reuses the cost, profit and average-cost columns for a deduction
        ' amount, net sales and average net sale. It also skips the unit-sales column.
        If DeductionFormat Then
            XLWS.Cells(XLRow, CostCol) = sDeductionName
            XLWS.Cells(XLRow, ProfitCol) = "Net Sales"
            XLWS.Cells(XLRow, QtyCol) = "Units"
            XLWS.Cells(XLRow, AvCostCol) = "Av Net Sale"
            sColB = AvCostCol
            XLWS.Columns(CostCol & ":" & AvCostCol).NumberFormat = "###,###,###.00"
        Else
            If NoCostCols = 0 Then
                XLWS.Cells(XLRow, CostCol) = "Cost of Sales"
                XLWS.Cells(XLRow, ProfitCol) = "Margin $"
                XLWS.Cells(XLRow, PCentCol) = "Margin %"
                XLWS.Cells(XLRow, QtyCol) = "Units"
                ' Last cost takes priority over standard cost. Average cost is the fallback
                ' caption.
                If UseLastCost Then
                    sX = "Last Cost"
                ElseIf UseStandardCost Then
                    sX = "Std Cost"
                Else
                    sX = "Av Cost"
                End If
                XLWS.Cells(XLRow, AvCostCol) = sX
                sColB = AvCostCol
                XLWS.Columns(CostCol & ":" & ProfitCol).NumberFormat = "###,###,###.00"
                XLWS.Columns(AvCostCol & ":" & AvCostCol).NumberFormat = "###,###,###.00"
            End If

            If IncludeUnitSales Then
                sX = "Units/"
                ' Any period code other than "M" is captioned as weekly.
                If UnitSalePeriod = "M" Then
                    sX = sX & "Month"
                Else
                    sX = sX & "Week"
                End If
                XLWS.Cells(XLRow, UnitSalesCol) = sX
                sColB = UnitSalesCol
                XLWS.Columns(UnitSalesCol & ":" & UnitSalesCol).NumberFormat = "###,###"
            End If
        End If

        If IncludeOrders Then
            XLWS.Cells(XLRow, StatusCol) = "Status"
            XLWS.Range(XLWS.Cells(XLRow, StatusCol), XLWS.Cells(XLRow, StatusCol)).HorizontalAlignment = Excel.Constants.xlLeft
            sColB = StatusCol
        End If


        ' XLRow moves past the caption row first, because DrawExcelLine borders row XLRow - 1.
        XLRow = XLRow + 1
        DrawExcelLine("A", sColB)
        ' Exit Sub keeps normal flow from falling into the handler below.
        Exit Sub

Err_Handler:
        ' Error 94 (invalid use of Null) is skipped silently. Any other error is shown in a
        ' message box, and the step after it still runs.
        If Err.Number = 94 Then Resume Next
        sHdg = "Error Message"
        sTxt = "An error has occurred - " & Err.Description
        iMsgR = MsgBox(sTxt, , sHdg)
        Resume Next

    End Sub

    ''' <summary>
    ''' The parameters share names with the module fields sColA and sColB. Inside the body they
    ''' refer to the values passed in.
    ''' </summary>
    Private Sub DrawExcelLine(ByRef sColA As String, ByRef sColB As String)
        With XLWS.Range(XLWS.Cells(XLRow - 1, sColA), XLWS.Cells(XLRow - 1, sColB)).Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
        End With
    End Sub
    ''' <summary>
    ''' Draws a double underline on the row just finished. It also shades the row for summary types
    ''' "FC" and "GT", using the colour parts in RGBC1 to RGBC3.
    ''' </summary>
    Private Sub DrawExcelDoubleLine(ByRef sColA As String, ByRef sColB As String)
        With XLWS.Range(XLWS.Cells(XLRow - 1, sColA), XLWS.Cells(XLRow - 1, sColB)).Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlDouble
        End With
        'the GT line causes problems with the accountant  GST inclusive
        'solution get rid of line for totals with xceload
        If sSummaryType = "FC" Or sSummaryType = "GT" Then
            XLWS.Range(XLWS.Cells(XLRow - 1, sColA), XLWS.Cells(XLRow - 1, sColB)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
        End If

    End Sub

    ''' <summary>
    ''' Looks up the customer group name for CustGroupID among the custom list entries of type
    ''' sListType, scanning indexes 1 to TotListSub. The first match wins and is cut to GroupNameLen
    ''' characters. When CustGroupID is zero or negative, or nothing matches, the text becomes " No
    ''' Group specified", keeping its leading space. sXIdentName is only cleared here.
    ''' </summary>
    Private Sub GetCustListText()
        sXGroup = ""
        sXIdentName = ""
        If CustGroupID > 0 Then
            For I = 1 To TotListSub
                If (CustomListID(I) = CustGroupID) And (CustomListType(I) = sListType) Then
                    sXGroup = Left(CustomListText(I), GroupNameLen)
                    Exit For
                End If
            Next
            If sXGroup = "" Then
                sXGroup = " No Group specified"
            End If
        Else
            sXGroup = " No Group specified"
        End If
    End Sub

End Module
