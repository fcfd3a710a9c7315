' Builds the column layout and heading rows of an Excel worksheet report, either the inventory
' availability layout or a shorter order form layout. DoNewPage decides whether a page break and a
' fresh report heading are needed. It hands the title block to ReportHeading, then sets column
' widths and number formats and writes two bold heading rows closed by a bottom border.
' OrderFormPageHdgs writes a single heading row instead. Both methods work through shared module
' state: XLWS is the target sheet and XLRow is the next row to write, which each method moves past
' its headings so data rows follow directly.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Partial Module ReportINVS

    ''' <summary>
    ''' TotLines is reset to zero before anything else, so the line count restarts even when the
    ''' method exits early.
    ''' </summary>
    Private Sub DoNewPage(ByRef TotLines As Object, ByRef SelectedItemPrinted As Object)

        TotLines = 0

        HdgText = "Inventory Availability"
        HdgText2 = ""
        MergeCols = "EI"
        ' Once something is already on the sheet, headings are repeated only when NeedHdg is
        ' nonzero; otherwise NewPage is cleared and nothing further is written.
        If SomethingPrinted Then
            If NeedHdg = 0 Then
                NewPage = 0
                Exit Sub
            Else
                ' A page break is inserted above the current row, and PageNbr restarts at zero,
                ' only when NewPageFlag is set.
                If NewPageFlag Then
                    XLWS.HPageBreaks.Add(Before:=XLWS.Cells(XLRow, 14))
                    NeedHdg = True
                    PageNbr = 0
                End If
            End If
        Else
            ' For the first page, earlier breaks are cleared and the sheet is set to print one
            ' page wide with unlimited height; Zoom must be False for Excel to apply the
            ' FitToPages settings.
            XLWS.ResetAllPageBreaks()
            XLWS.PageSetup.FitToPagesTall = False
            XLWS.PageSetup.FitToPagesWide = 1
            XLWS.PageSetup.Zoom = False
        End If
        ' ReportHeading writes the title block and receives XLRow and TotLines by reference, so
        ' both may have moved on return; if printing was cancelled, no column headings are
        ' written.
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        If PrtCancelled Then Exit Sub


        XLCol = 1
        XLWS.PageSetup.FitToPagesTall = False : XLWS.PageSetup.FitToPagesWide = 1 : XLWS.PageSetup.Zoom = False
        XLWS.Columns(ItemCodeCol & ":" & ItemCodeCol).ColumnWidth = 15
        XLWS.Columns(ItemNameCol & ":" & ItemNameCol).ColumnWidth = 20
        If ShowCustomList <> 0 Then
            XLWS.Columns(ShowListCol & ":" & ShowListCol).ColumnWidth = 12
        End If
        ' The widths, formats and Supply through Required columns apply only to the INVAVL report
        ' number; other reports get only the shared columns.
        If RptNo = "INVAVL" Then
            XLWS.Columns(SalesCol & ":" & SalesCol).ColumnWidth = 10
            XLWS.Columns(SalesCol & ":" & SalesCol).NumberFormat = "#,###,##0.00"
            XLWS.Columns(UnitsCol & ":" & sRightCol).Numberformat = "#,###,##"
            XLWS.Columns(UnitsCol & ":" & sRightCol).ColumnWidth = 8
            XLWS.Range(XLWS.Cells(XLRow, UnitsCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
            If ShowAverageCost <> 0 Then
                XLWS.Columns(UnitCostCol & ":" & UnitCostCol).Numberformat = "#,###,###.00"
            End If
            If ShowSupplierItem <> 0 Then
                XLWS.Columns(SupplItemCol & ":" & SupplItemCol).ColumnWidth = 15
                XLWS.Range(XLWS.Cells(XLRow, SupplItemCol), XLWS.Cells(XLRow, SupplItemCol)).HorizontalAlignment = Excel.Constants.xlLeft
            End If
        End If
        ' First row of the two-row heading: each label is split across both rows, for example
        ' Units over Sold and Average over Per Month.
        XLWS.Cells(XLRow, UnitsCol).Value = "Units"
        XLWS.Cells(XLRow, AverageCol).Value = "Average"
        XLWS.Cells(XLRow, OnHandCol).Value = "Quantity"
        ' When EVLELORUserFlag is set and SelectedCatgySub is above zero, on-hand quantity is
        ' shown in two columns headed AKL and CHC instead of one Quantity column.
        If (EVLELORUserFlag And (SelectedCatgySub > 0)) Then
            XLWS.Cells(XLRow, OnHandCol).Value = "AKL"
            XLWS.Cells(XLRow, OnHand2Col).Value = "CHC"
        End If

        If RptNo = "INVAVL" Then
            XLWS.Cells(XLRow, SupplyCol).Value = "Supply"
            ' SeparateOrderCols chooses between separate Sales and Purchase order columns and a
            ' single Net column.
            If SeparateOrderCols Then
                XLWS.Cells(XLRow, SalesOrderCol).Value = "Sales"
                XLWS.Cells(XLRow, PurchOrderCol).Value = "Purchase"
            Else
                XLWS.Cells(XLRow, NetOrderCol).Value = "Net"
            End If
            XLWS.Cells(XLRow, ReOrderCol).Value = "Minimum"
            XLWS.Cells(XLRow, DefaultOrderCol).Value = "Default"
            XLWS.Cells(XLRow, RequiredCol).Value = "Quantity"
            If ShowAverageCost <> 0 Then
                XLWS.Cells(XLRow, UnitCostCol).Value = "Average"
            End If
            If ShowSupplierItem <> 0 Then
                XLWS.Cells(XLRow, SupplItemCol).Value = "Supplier"
                XLWS.Range(XLWS.Cells(XLRow, SupplItemCol), XLWS.Cells(XLRow, SupplItemCol)).HorizontalAlignment = Excel.Constants.xlLeft
            End If
        End If
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLRow = XLRow + 1
        ' Right alignment is set on the second heading row before its labels are written.
        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
        ' ShowItem C, N or B picks code, name or both; any other value leaves both cells empty.
        If ShowItem = "C" Then
            XLWS.Cells(XLRow, ItemCodeCol).Value = "Item Code"
        ElseIf ShowItem = "N" Then
            XLWS.Cells(XLRow, ItemNameCol).Value = "Item Name"
        ElseIf ShowItem = "B" Then
            XLWS.Cells(XLRow, ItemCodeCol).Value = "Item Code"
            XLWS.Cells(XLRow, ItemNameCol).Value = "Item Name"
        End If
        If ShowCustomList Then
            XLWS.Cells(XLRow, ShowListCol).Value = "Item Group"
        End If
        XLWS.Cells(XLRow, SalesCol).Value = "Sales"
        XLWS.Cells(XLRow, UnitsCol).Value = "Sold"
        XLWS.Cells(XLRow, AverageCol).Value = "Per Month"
        XLWS.Cells(XLRow, OnHandCol).Value = "On Hand"
        If (EVLELORUserFlag And (SelectedCatgySub > 0)) Then
            XLWS.Cells(XLRow, OnHand2Col).Value = "On Hand"
        End If
        If RptNo = "INVAVL" Then
            XLWS.Cells(XLRow, SupplyCol).Value = "Months"
            If SeparateOrderCols Then
                XLWS.Cells(XLRow, SalesOrderCol).Value = "Orders"
                XLWS.Cells(XLRow, PurchOrderCol).Value = "Orders"
                XLWS.Cells(XLRow, AvailableCol).Value = "Available"
            Else
                XLWS.Cells(XLRow, NetOrderCol).Value = "On Order"
                ' With the combined Net column, the Available heading is written only when
                ' ShowList is zero; with separate order columns it always appears.
                If ShowList = 0 Then
                    XLWS.Cells(XLRow, AvailableCol).Value = "Available"
                End If
            End If
            XLWS.Cells(XLRow, ReOrderCol).Value = "Level"
            XLWS.Cells(XLRow, DefaultOrderCol).Value = "ReOrder"
            XLWS.Cells(XLRow, RequiredCol).Value = "Required"
            XLWS.Cells(XLRow, RequiredCol).HorizontalAlignment = Excel.Constants.xlCenter
            If ShowAverageCost <> 0 Then
                XLWS.Cells(XLRow, UnitCostCol).Value = "Cost"
            End If
            If ShowSupplierItem <> 0 Then
                XLWS.Cells(XLRow, SupplItemCol).Value = "Item Number"
                XLWS.Range(XLWS.Cells(XLRow, SupplItemCol), XLWS.Cells(XLRow, SupplItemCol)).HorizontalAlignment = Excel.Constants.xlLeft
            End If
        End If
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLRow = XLRow + 1
        ' XLRow has already moved past the second heading row, so the border goes under XLRow - 1,
        ' and the new row, where data begins, is set back to normal weight.
        XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
    End Sub

    ''' <summary>
    ''' Writes a single heading row for the order form at XLRow, with its border under that same
    ''' row, then advances XLRow by one and unbolds the next row; unlike DoNewPage it neither calls
    ''' ReportHeading nor changes page breaks.
    ''' </summary>
    Private Sub OrderFormPageHdgs()

        ' The supplier item column is widened and labelled only when ShowSupplierItem is nonzero.
        If ShowSupplierItem <> 0 Then
            XLWS.Columns(SupplItemCol & ":" & SupplItemCol).ColumnWidth = 20
            XLWS.Cells(XLRow, SupplItemCol).Value = "Supplier Item"
        End If
        XLWS.Columns(ItemCodeCol & ":" & ItemCodeCol).ColumnWidth = 20
        XLWS.Columns(ItemNameCol & ":" & ItemNameCol).ColumnWidth = 25
        XLWS.Columns(QtyCol & ":" & QtyCol).ColumnWidth = 12
        XLWS.Columns(QtyCol & ":" & QtyCol).Numberformat = "#,###,###"

        XLWS.Cells(XLRow, ItemCodeCol).Value = "Our Item Code"
        XLWS.Cells(XLRow, ItemNameCol).Value = "Our Item Name"
        XLWS.Cells(XLRow, QtyCol).Value = "Quantity"
        XLWS.Cells(XLRow, QtyCol).HorizontalAlignment = Excel.Constants.xlCenter
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow += 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
    End Sub

End Module
