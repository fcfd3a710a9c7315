' Builds a landscape Excel sheet of sales per customer for a chosen date range, with salesperson,
' rebate, commission and budget columns. SaleCustSPReport drives the whole run. It asks for dates
' and filters, loads customers, employees, categories and items, and totals each customer's sales
' by calendar month. It then sorts the customers that pass the filters by name and walks them in
' that order, calling FindBudgetFigures to read budget entries from each customer's notes.
' PrintDetails writes a customer's row when the next name arrives and once more after the loop,
' and DoNewPage writes the heading rows. All methods share state through module fields and
' program-wide variables, so the order of calls matters.
Imports Microsoft.Office.Interop

Module SaleByCustSPModule
    '================================================
    '  Sales by Customer
    '================================================

    Dim CustBudgetDone() As Short
    ''' <summary>
    ''' Sales value per calendar month and customer subscript. The loops here use rows 1 to 12, and
    ''' the year isn't kept, so the same month from two different years lands in one cell.
    ''' </summary>
    Dim CustMonthAmount(,) As Decimal
    ''' <summary>
    ''' Cost of sales, laid out the same way as CustMonthAmount.
    ''' </summary>
    Dim CustMonthCos(,) As Decimal
    ''' <summary>
    ''' Grand totals across all written customers, used only for the final total row.
    ''' </summary>
    Dim GTSales, GTCos, GTRebate, GTCommission, GTNetSales As Decimal
    ''' <summary>
    ''' The budget grand totals are sums of FindBudgetFigures' per-customer results. The GP ones are
    ''' sums of percentages that are averaged over BudgetsFound at the end.
    ''' </summary>
    Dim GTBudgetMthVal, GTBudgetMthGP, GTSalesYtd, GTCosYtd, GTSalesYtdGP As Decimal
    Dim GTBudgetYtdVal, GTBudgetYtdGP As Decimal
    ''' <summary>
    ''' MonthsHit counts in-range budget months with a positive amount for the current customer.
    ''' BudgetsFound counts budget entries for the report's month across all customers and is the
    ''' divisor for the grand-total GP averages.
    ''' </summary>
    Dim AdjustedSales As Decimal, MonthsHit, BudgetsFound As Short, NetSales As Decimal
    ''' <summary>
    ''' Start month and two-digit year of the financial year, cut from the flipped start date.
    ''' </summary>
    Dim StartMM, StartYY As Short
    ''' <summary>
    ''' Excel column letters, assigned in sequence in SaleCustSPReport, so inserting a column there
    ''' shifts every column after it.
    ''' </summary>
    Dim CommRateCol, CommValueCol, IndustryCol, TerritoryCol, RebateGLCol, AdjGPValueCol As String
    Dim AdjGPPCCol, NetSalesCol, RebateCol, RebateValueCol, BudgetMthValCol, BudgetMthGPCol As String
    Dim SalesYtdValCol, SalesYtdGPCol, BudgetYtdValCol, BudgetYtdGPCol, BudgetYtdVarCol As String

    Public Sub SaleCustSPReport(ByRef RptNo As String)

        ' Must start at zero because FindBudgetFigures only adds to it, and it divides the
        ' grand-total budget GP figures.
        BudgetsFound = 0

        NbrWdth = 11
        NewPage = 0
        NeedHdg = True
        NoMore = 0
        PageNbr = 0
        PrtCancelled = 0
        PageNbr = 0
        PrintToPrinter = 0
        ' Output always goes to an Excel file rather than the printer; these flags are set again
        ' once the file name is chosen.
        PrintToFile = True
        ExcelFile = True
        ExcelOutputFile = True
        RptItemCodeLen = 15
        RptItemNameLen = 25
        ShowPrtDialog = True

        ' reset report accumulators
        SomethingPrinted = 0
        TotLines = 0
        TotalSales = 0
        TotalCost = 0
        TotalSalesYtd = 0
        TotalCostYtd = 0
        sLastCardName = ""
        sLastCurrencyCode = ""
        sLastItemCode = ""
        GTSales = 0
        GTCos = 0
        GTRebate = 0
        GTCommission = 0
        GTNetSales = 0
        GTBudgetMthVal = 0
        GTBudgetMthGP = 0
        GTSalesYtd = 0
        GTCosYtd = 0
        GTSalesYtdGP = 0
        GTBudgetYtdVal = 0
        GTBudgetYtdGP = 0

        ' get the date range
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If Not ExitOkay Then
                MainWrapup()
                Return
            End If
            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRangeMth.Dispose()
        Else
            DateRange.ShowDialog()
            If Not ExitOkay Then
                MainWrapup()
                Return
            End If
            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRange.Dispose()
        End If
        If EscapeKeyPressed Then Exit Sub

        ' The later steps read sAPIFromDate, sAPIToDate and ReportDate after this call.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)

        ' flip the dates for comparing with the Notes
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ' which month shows the current budget figure ... used for headings
        sCrtMonth = Mid(sAPIToDate, 6, 2) ' gives 'mm' from 'yyyy-mm-dd'

        ' Read all customers
        If Not CustomersHaveBeenReadByID Then
            ' Skipped when the customers are already loaded. The DT_Cust arrays and TotCustSub set
            ' the size of everything below.
            ReadCustomersByID(MaxCustSub, TotCustSub, List1ID, List2ID, List3ID)
            If EscapeKeyPressed Or Not ExitOkay Then Exit Sub
        End If
        ' ReDim without Preserve clears these arrays, so each run starts with zero per-customer
        ' totals and no budget flags set.
        ReDim CustBudgetDone(TotCustSub)
        ReDim CustMonthAmount(12, TotCustSub) ' sales value for all customers (zero base index)
        ReDim CustMonthCos(12, TotCustSub) ' cost of sales for all customers (zero base index)
        ReDim TotCustSales(TotCustSub)

        ' read employee file into arrays 
        ReadEmployeeCardsByID(EmplCardUID, EmplFirstName, EmplLastName, EmplName, TotEmplSub, MaxEmplSub)

        ' item categories
        ReadCategoriesByID(TotCatgySub, MaxCatgySub)

        ' get extra options
        FilterCustSP.ShowDialog()
        If Not ExitOkay Then Exit Sub

        ' get the two months to go in the title
        sX = Mid(ReportDate, 15)
        ' sX keeps ReportDate from position 15 with its first two characters replaced by "01". In
        ' monthly mode that text is put in front of ReportDate from position 11 to form the title
        ' range.
        sX = "01" & Mid(sX, 3)
        If SalesAreMonthly Then ReportDate = sX & Mid(ReportDate, 11)

        InventoryOnly = False

        ActiveOnly = False ' don't exclude no-longer-available items on the database from the report

        If Not FullItemsHaveBeenRead Then
            ' Items are loaded only once. A failed or cancelled load ends the report.
            ReadItemsByID(MaxItemSub, TotItemSub)
            If Not Okay Or EscapeKeyPressed Or Not ExitOkay Then Exit Sub
        End If

        ' get all item sales

        TotSimpleSub = 0
        ' The parallel Smpl arrays are cut back to one element and the counters zeroed, so the two
        ' sale readers start from an empty list and fill subscripts from 1.
        MaxSimpleSub = 0
        ReDim SmplType(TotSimpleSub)
        ReDim SmplItemSub(TotSimpleSub)
        ReDim SmplJobSub(TotSimpleSub)
        ReDim SmplLocnSub(TotSimpleSub)
        ReDim SmplAcSub(TotSimpleSub)
        ReDim SmplCardSub(TotSimpleSub)
        ReDim SmplCatgyCode(TotSimpleSub)
        ReDim SmplSrc(TotSimpleSub)
        ReDim SmplDate(TotSimpleSub)
        ReDim SmplRef(TotSimpleSub)
        ReDim SmplQty(TotSimpleSub)
        ReDim SmplPrice(TotSimpleSub)
        ReDim SmplCos(TotSimpleSub)
        ReDim SmplMemo(TotSimpleSub)
        ReDim SmplAmount(TotSimpleSub)
        ReDim SmplSupplInv(TotSimpleSub)
        ReDim SmplStatus(TotSimpleSub)

        sX = sAPIFromDate
        ReadSimpleItemSales()
        ReadSimpleSaleServiceInvoice()

        ' The report stops here, before any file is opened, when neither reader added a row.
        If TotSimpleSub = 0 Then
            sTxt = "No Item Sales were found in the date range."
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Sales found")
            Exit Sub
        End If

        ' read all items and check that RRP value does equal total sales
        TotalSales = 0
        ' Each sale is added to its customer's total and to that customer's month cell for both
        ' value and cost. The month is characters 4 and 5 of the sale date text.
        For SimpleSub = 1 To TotSimpleSub
            sXDate = SmplDate(SimpleSub)
            sXRef = SmplRef(SimpleSub)
            sMM = Mid(sXDate, 4, 2)
            MM = Val(sMM)

            CardSub = SmplCardSub(SimpleSub)

            TotCustSales(CardSub) += SmplAmount(SimpleSub)
            CustMonthAmount(MM, CardSub) += SmplAmount(SimpleSub)
            CustMonthCos(MM, CardSub) += SmplCos(SimpleSub)

            ' This TotalSales is only a check figure shown to the user; it is cleared again before
            ' customer rows are built.
            TotalSales += SmplAmount(SimpleSub)
        Next SimpleSub

        sTxt = "Total Sales = " & TotalSales & vbNewLine & vbNewLine
        sTxt += "  This should match the total from the MYOB report 'Sales [Customer Summary]'" & vbNewLine
        sTxt += "  Do you want to print the report?"
        N = MsgBox(sTxt, MsgBoxStyle.YesNo, "Sales Total")
        ' Answering No ends the report without writing a file.
        If N = MsgBoxResult.No Then Exit Sub

        ' reset totals for the next read
        TotalSales = 0
        TotalCost = 0
        TotalSalesYtd = 0
        TotalCostYtd = 0

        ' Establish heading and column numbers
        sX = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
        NextCol = 1
        CustIDCol = Mid(sX, NextCol, 1)
        NextCol += 1
        CustNameCol = Mid(sX, NextCol, 1)
        NextCol += 1
        IdentifierCol = Mid(sX, NextCol, 1)
        NextCol += 1
        TerritoryCol = Mid(sX, NextCol, 1)
        NextCol += 1
        IndustryCol = Mid(sX, NextCol, 1)
        NextCol += 1
        RebateGLCol = Mid(sX, NextCol, 1)
        NextCol += 1
        RebateCol = Mid(sX, NextCol, 1)
        NextCol += 1
        SalesPersonCol = Mid(sX, NextCol, 1)
        NextCol += 1
        SalesCol = Mid(sX, NextCol, 1)
        NextCol += 1
        COSCol = Mid(sX, NextCol, 1)
        NextCol += 1
        ProfitCol = Mid(sX, NextCol, 1)
        NextCol += 1
        ProfitPCCol = Mid(sX, NextCol, 1)
        NextCol += 1

        RebateValueCol = Mid(sX, NextCol, 1)
        NextCol += 1
        NetSalesCol = Mid(sX, NextCol, 1)
        NextCol += 1
        AdjGPValueCol = Mid(sX, NextCol, 1)
        NextCol += 1
        AdjGPPCCol = Mid(sX, NextCol, 1)
        NextCol += 1
        CommRateCol = Mid(sX, NextCol, 1)
        NextCol += 1
        CommValueCol = Mid(sX, NextCol, 1)
        NextCol += 1
        ' These four columns exist only in monthly mode. Every write to their letter variables is
        ' guarded by SalesAreMonthly.
        If SalesAreMonthly Then
            BudgetMthValCol = Mid(sX, NextCol, 1)
            NextCol += 1
            BudgetMthGPCol = Mid(sX, NextCol, 1)
            NextCol += 1
            SalesYtdValCol = Mid(sX, NextCol, 1)
            NextCol += 1
            SalesYtdGPCol = Mid(sX, NextCol, 1)
            NextCol += 1
        End If
        BudgetYtdValCol = Mid(sX, NextCol, 1)
        NextCol += 1
        BudgetYtdGPCol = Mid(sX, NextCol, 1)
        NextCol += 1
        BudgetYtdVarCol = Mid(sX, NextCol, 1)
        NextCol += 1

        ' sRightCol marks the last column for the borders, widths, fills and autofilter range.
        sRightCol = BudgetYtdVarCol

        If BodyFont = 0 Then BodyFont = 9 ' 9 is the default for Arial font

        ' Saved line counts take priority. Otherwise the count drops by 3 lines for each font step
        ' from 9 to 12, and other sizes leave PtrtLines and LscpLines unchanged.
        If PTLines > 0 Then
            PtrtLines = PTLines
            LscpLines = LSLines
        Else
            ' Set lines per page for 9-pt (default) 
            If BodyFont = 9 Then
                PtrtLines = 66
                LscpLines = 48
            End If
            If BodyFont = 10 Then
                PtrtLines = 63
                LscpLines = 45
            End If
            If BodyFont = 11 Then
                PtrtLines = 60
                LscpLines = 42
            End If
            If BodyFont = 12 Then
                PtrtLines = 57
                LscpLines = 39
            End If
        End If
        ' RptLines is the row count at which the main loop asks DoNewPage for a new page.
        RptLines = PtrtLines

        PrnOrient = 2 ' force landscape

        ' establish sort array size

        N = TotSimpleSub
        ' At least one slot per customer, since each customer is added to the sort array at most
        ' once.
        If TotCustSub > TotSimpleSub Then N = TotCustSub
        ReDim SortArray(N) ' to sort the Item displayed IDs

        SortSub = 0
        TotSortSub = SortSub

        ' save the output criteria into the sort array
        For CustSub = 1 To TotCustSub

            ' Customers with no sales in the range are dropped only when ExcludeZeroSales is set;
            ' otherwise they get a row of zeros.
            If TotCustSales(CustSub) = 0 And ExcludeZeroSales Then Continue For

            sCrtCustName = UCase(Left(DT_CustName(CustSub), 25))
            sCrtSPersonName = DT_CustSalesPerson(CustSub)

            ' EmplSub becomes the employee whose "First Last" name equals the customer's
            ' salesperson text, and the last match wins. The customer is kept only if that
            ' subscript equals SelectedSPSub, so a salesperson with no matching employee (EmplSub
            ' 0) is dropped.
            If SelectedSPSub > 0 Then
                EmplSub = 0
                For I = 1 To TotEmplSub
                    sX = EmplFirstName(I) & Space(1) & EmplLastName(I)
                    If sX = sCrtSPersonName Then
                        EmplSub = I
                    End If
                Next
                If EmplSub <> SelectedSPSub Then Continue For ' they are not the one required
            End If

            ' SelectedList picks which of the three custom lists must carry SelectedListID. Any
            ' other value filters nothing.
            If SelectedList > 0 Then
                If SelectedList = 1 Then
                    If DT_CustList1ID(CustSub) <> SelectedListID Then Continue For
                ElseIf SelectedList = 2 Then
                    If DT_CustList2ID(CustSub) <> SelectedListID Then Continue For
                ElseIf SelectedList = 3 Then
                    If DT_CustList3ID(CustSub) <> SelectedListID Then Continue For
                End If
            End If

            SortSub += 1
            sXSub = CustSub
            ' Each key is 30 characters: the upper-cased name cut to 25, then the customer
            ' subscript from position 26. For subscript 42 the key ends in "42" followed by three
            ' spaces, and Val on the last five characters gives 42 back.
            SortArray(SortSub) = Space(30)
            Mid(SortArray(SortSub), 1, 25) = sCrtCustName
            Mid(SortArray(SortSub), 26, 5) = sXSub
        Next

        TotSortSub = SortSub
        If TotSortSub = 0 Then
            ' no items to print
            sTxt = "No Customers were found with the selected criteria."
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Sales found")
            Exit Sub
        End If

        ' sort the array
        QSort(SortArray, 1, TotSortSub, sSortOrder)

        OutputFileType = "EXCEL"
        ' The user picks the output file. Cancelling ends the report before the workbook is
        ' opened.
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay Then
            PrintToPrinter = 0
            PrintToFile = True
            ExcelFile = True
            ExcelOutputFile = True
        Else
            Exit Sub
        End If

        OpenExcelFile(XLAPP, XLWB, XLWS, "L")
        ' Writing starts at row 1. The heading rows come from DoNewPage on the first pass, while
        ' NeedHdg is still True.
        XLRow = 1
        ExcelFile = -1
        ShowPrtDialog = 0

        TotLines = 0

        For SortSub = 1 To TotSortSub

            ' The progress bar is created on the first customer and advanced once per customer
            ' further down.
            If SortSub = 1 And PrintToFile Then
                ' setup progress bar values
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' Recovers the customer subscript from the key's last five characters.
            CustSub = Val(Right(SortArray(SortSub), 5))

            ' In demo mode output stops after more than 30 rows unless Lorlaro is set. The cancel
            ' path then skips the grand totals.
            If RunMode = "Demo" And TotLines > 30 And Not Lorlaro Then
                ' force stop the report
                XLWS.Cells(XLRow, "A").Value = sCeasePrinting
                XLRow += 1
                PrtCancelled = True
                Exit For
            End If

            ' With NeedHdg False and SomethingPrinted already set, DoNewPage only zeroes TotLines
            ' and clears NewPage.
            If TotLines >= RptLines Then
                NewPage = True
                NeedHdg = False
            End If

            If NeedHdg Or NewPage Then
                DoNewPage()
            End If
            ' A cancel from the heading routine stops the rows, and the grand totals are then
            ' skipped.
            If PrtCancelled Then Exit For

            sCrtCustName = DT_CustName(CustSub)
            sCrtDisplayID = DT_CustDisplayID(CustSub)
            sCrtIdentifiers = DT_CustIdents(CustSub)
            sCrtSPersonName = DT_CustSalesPerson(CustSub)

            ' A row is written only when the name changes, so PrintDetails always writes the
            ' previous customer from the sLast fields and the totals built for it. Two customers
            ' with exactly the same name share one row under the first one's ID, with their sales
            ' added together.
            If sCrtCustName <> sLastCardName Then
                If sLastCardName <> "" Then
                    PrintDetails()
                End If
                ' and load new values
                TotalSales = 0
                TotalCost = 0
                TotalSalesYtd = 0
                TotalCostYtd = 0
                sLastCardName = sCrtCustName
                sLastDisplayID = sCrtDisplayID
                sLastSPersonName = sCrtSPersonName
                sLastIdentifiers = sCrtIdentifiers

                LastCustSub = CustSub

                ' The commission rate is read from EmplField2 of the employee whose full name
                ' matches the salesperson text. The last match wins, and no match leaves 0, which
                ' leaves the commission cells empty.
                CommissionRate = 0
                For I = 1 To TotEmplSub
                    sX = EmplFirstName(I) & Space(1) & EmplLastName(I)
                    If sX = sCrtSPersonName Then
                        CommissionRate = Val(EmplField2(I))
                    End If
                Next

                ' read the 3 Custom lists and get the Names
                sList1Text = "" : sList2Text = "" : sList3Text = ""
                N = DT_CustList1ID(CustSub)

                For I = 1 To TotListSub
                    If CustomListNbr(I) = 1 Then
                        If CustomListID(I) = N Then sList1Text = CustomListText(I)
                    End If
                Next I

                N = DT_CustList2ID(CustSub)

                For I = 1 To TotListSub
                    If CustomListNbr(I) = 2 Then
                        If CustomListID(I) = N Then sList2Text = CustomListText(I)
                    End If
                Next I

                N = DT_CustList3ID(CustSub)

                For I = 1 To TotListSub
                    If CustomListNbr(I) = 3 Then
                        If CustomListID(I) = N Then sList3Text = CustomListText(I)
                    End If
                Next I


                ' the % Rebate is carried in List3 (for expediency), but we need it as a value
                RebateRate = Val(sList3Text)

                ' RebateGLCode is in DT_CustField2
                RebateGLCode = DT_CustField2(CustSub)

            End If

            ' Budgets are parsed once per customer subscript. sCrtNotes is the working copy that
            ' FindBudgetFigures cuts down as it reads.
            If Not CustBudgetDone(CustSub) Then
                sCrtNotes = DT_CustNotes(CustSub)
                ' find actual and budget figures
                FindBudgetFigures()
            End If

            ' get the total sales and cost values for the period (both monthly and year-to-date)
            For I = 1 To 12
                ' In monthly mode only the row whose two-digit number equals sCrtMonth counts
                ' toward the period; for example, a to-date in month 03 uses row 3. Every row
                ' feeds the year-to-date totals. In period mode both totals take every row.
                XSales = CustMonthAmount(I, CustSub)
                XCOS = CustMonthCos(I, CustSub)
                AmtV = XSales - XCOS
                ' A month with zero sales is skipped even if it carries cost.
                If XSales Then
                    sX = Val(I)
                    If Len(sX) = 1 Then sX = "0" & sX

                    If SalesAreMonthly Then
                        If sX = sCrtMonth Then
                            TotalSales += XSales
                            TotalCost += XCOS
                            GTSales += XSales
                            GTCos += XCOS
                        End If
                    Else ' Sales are Year-to-date
                        TotalSales += XSales
                        TotalCost += XCOS
                        GTSales += XSales
                        GTCos += XCOS
                    End If

                    TotalSalesYtd += XSales
                    TotalCostYtd += XCOS
                    GTSalesYtd += XSales
                    GTCosYtd += XCOS
                End If
            Next

            ' update Grand totals from the sums which were done in FindBudgetFigures()
            If Not CustBudgetDone(CustSub) Then
                ' The customer's budget figures join the grand totals only once, guarded by the
                ' same flag that stopped a second parse.
                GTBudgetMthVal += BudgetMthVal
                GTBudgetMthGP += BudgetMthGP
                GTBudgetYtdVal += BudgetYtdVal
                GTBudgetYtdGP += BudgetYtdGP
                CustBudgetDone(CustSub) = True
            End If

            ' SomethingPrinted and TotLines also steer DoNewPage's behaviour on the next pass.
            SomethingPrinted = True
            TotLines += 1

            If PrintToFile And OutputFileType = "EXCEL" Then
                Progress.PBar.Value = SortSub
                ' DoEvents lets the progress form repaint during the loop.
                Application.DoEvents()
            End If

        Next SortSub

        ' A cancelled run closes without the last customer row or the totals.
        If PrtCancelled Then
            MainWrapup()
            Exit Sub
        End If

        ' Writes the final customer's row; the loop only writes a row when a new name appears, so
        ' the last customer needs this call.
        If sLastCardName <> "" Then
            PrintDetails()
        End If

        ' setup grand total at the bottom of the listing
        XLWS.Range(XLWS.Cells(XLRow - 1, SalesCol), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLWS.Cells(XLRow, SalesCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, COSCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, ProfitCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, RebateValueCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, NetSalesCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, AdjGPPCCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, CommValueCol).NumberFormat = "$###,##0.00"
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).NumberFormat = "$###,##0.00"
            XLWS.Cells(XLRow, SalesYtdValCol).NumberFormat = "$###,##0.00"
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).NumberFormat = "$###,##0.00"
        XLWS.Cells(XLRow, SalesCol).Value = CStr(GTSales)
        XLWS.Cells(XLRow, COSCol).Value = CStr(GTCos)
        XLWS.Cells(XLRow, ProfitCol).Value = CStr(GTSales - GTCos)
        ' The total GP% is written only when total sales are positive; otherwise the cell is
        ' blank.
        If GTSales > 0 Then
            TotV = (GTSales - GTCos) / GTSales * 100
            FmtStr = TotV
            PreparePercent(FmtStr)
        Else
            FmtStr = ""
        End If
        XLWS.Cells(XLRow, ProfitPCCol).Value = FmtStr
        ' Rebates are shown as negative amounts, the same way as on the customer rows.
        XLWS.Cells(XLRow, RebateValueCol).Value = CStr(0 - GTRebate)

        NetSales = GTSales - GTRebate
        If NetSales <> 0 Then
            ' Adjusted GP% on the total row uses sales less rebates. For example, sales 10,000,
            ' rebates 500 and cost 6,000 give (9,500 - 6,000) / 9,500 = 36.84%.
            TotV1 = ((NetSales - GTCos) / NetSales) * 100
        Else
            TotV1 = 0
        End If
        XLWS.Cells(XLRow, NetSalesCol).Value = CStr(NetSales)
        FmtStr = TotV1
        PreparePercent(FmtStr)
        XLWS.Cells(XLRow, AdjGPPCCol).Value = FmtStr

        XLWS.Cells(XLRow, CommValueCol).Value = CStr(GTCommission)
        If BudgetsFound Then
            ' The summed budget GP percentages become an average. For example, two customers at
            ' 25% and 35% give 30%. If no budgets were found, the sums are written as they are.
            GTBudgetMthGP /= BudgetsFound
            GTBudgetYtdGP /= BudgetsFound
        End If
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).Value = CStr(GTBudgetMthVal)
            XLWS.Cells(XLRow, BudgetMthGPCol).Value = GTBudgetMthGP & "%"
            XLWS.Cells(XLRow, SalesYtdValCol).Value = CStr(GTSalesYtd)
            ' The year-to-date GP% is written only when year-to-date sales are nonzero.
            If GTSalesYtd Then
                TotV = ((GTSalesYtd - GTCosYtd) / GTSalesYtd) * 100
                FmtStr = TotV
                PreparePercent(FmtStr)
                XLWS.Cells(XLRow, SalesYtdGPCol).Value = FmtStr
            End If
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).Value = CStr(GTBudgetYtdVal)
        XLWS.Cells(XLRow, BudgetYtdGPCol).Value = GTBudgetYtdGP & "%"

        ' The variance is actual year-to-date sales less the year-to-date budget, so a positive
        ' figure means ahead of budget.
        TotV = GTSalesYtd - GTBudgetYtdVal
        XLWS.Cells(XLRow, BudgetYtdVarCol).Value = CStr(TotV)

        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
        ' The total row's fill colour comes from the program-wide RGBC values.
        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)

        XLRow += 2

        ' put out all the report criteria at the bottom of the report
        If SelectedCatgyCode <> "" Or SelectedList > 0 Or SelectedSPSub > 0 Then
            ' The "Notes:" label appears only if a filter is active, and each active filter then
            ' gets its own line.
            sTxt = "Notes: "
            XLWS.Cells(XLRow, "A").Value = sTxt
            XLRow += 1
        End If

        If SelectedCatgyCode <> "" Then
            sTxt = "   The report includes entries where Category = " & SelectedCatgyCode
            XLWS.Cells(XLRow, "A").Value = sTxt
            XLRow += 1
        End If

        If SelectedList > 0 Then
            sTxt = "   The report includes Customers where " & SelectedListName & " = " & SelectedListText
            XLWS.Cells(XLRow, "A").Value = sTxt
            XLRow += 1
        End If

        If SelectedSPSub > 0 Then
            ' The name comes from the last customer written. Under this filter that name matches
            ' the selected employee's full name.
            sTxt = "   The report includes Customers where Salesperson = " & sLastSPersonName
            XLWS.Cells(XLRow, "A").Value = sTxt
            XLRow += 1
        End If

        MainWrapup()

    End Sub

    ''' <summary>
    ''' Writes one row for the customer held in the sLast fields and module totals, then adds its
    ''' rebate and commission to the grand totals, so it must run once per customer row. For
    ''' example, sales 1,000, cost 600, rebate 5% and commission 3% give a rebate of -50, net sales
    ''' of 950, adjusted GP of 350, adjusted GP% of 36.84 and commission of 28.50.
    ''' </summary>
    Private Sub PrintDetails()

        ' Number formats are set on the row's cells before their values are written.
        XLWS.Cells(XLRow, SalesCol).NumberFormat = "#,##0.00"
        XLWS.Cells(XLRow, COSCol).NumberFormat = "#,##0.00"
        XLWS.Cells(XLRow, RebateValueCol).NumberFormat = "#,##0.00"
        XLWS.Cells(XLRow, CommValueCol).NumberFormat = "#,##0.00"
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).NumberFormat = "#,##0.00"
            XLWS.Cells(XLRow, SalesYtdValCol).NumberFormat = "#,##0.00"
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).NumberFormat = "#,##0.00"
        XLWS.Cells(XLRow, CustIDCol).Value = sLastDisplayID
        XLWS.Cells(XLRow, CustNameCol).Value = sLastCardName
        XLWS.Cells(XLRow, IdentifierCol).Value = sLastIdentifiers
        ' An empty list text or GL code leaves its cell blank.
        If sList1Text <> "" Then XLWS.Cells(XLRow, TerritoryCol).Value = sList1Text
        If sList2Text <> "" Then XLWS.Cells(XLRow, IndustryCol).Value = sList2Text
        If RebateGLCode <> "" Then XLWS.Cells(XLRow, RebateGLCol).Value = RebateGLCode
        XLWS.Cells(XLRow, SalesPersonCol).Value = sLastSPersonName
        XLWS.Cells(XLRow, SalesCol).Value = CStr(TotalSales)
        XLWS.Cells(XLRow, COSCol).Value = CStr(TotalCost)
        XLWS.Cells(XLRow, ProfitCol).Value = CStr(TotalSales - TotalCost)

        ' GP% is shown only when both sales and cost are positive, so sales with no cost show 0
        ' rather than 100.
        If TotalSales > 0 And TotalCost > 0 Then
            TotV = ((TotalSales - TotalCost) / TotalSales) * 100
        Else
            TotV = 0
        End If
        FmtStr = TotV
        PreparePercent(FmtStr)
        XLWS.Cells(XLRow, ProfitPCCol).Value = FmtStr

        ' print the Rebate%
        If RebateRate > 0 Then
            FmtStr = RebateRate
            PreparePercent(FmtStr)
            XLWS.Cells(XLRow, RebateCol).Value = FmtStr
            RebateValue = TotalSales * (RebateRate / 100)
        Else
            RebateValue = 0
        End If
        XLWS.Cells(XLRow, RebateValueCol).Value = CStr(0 - RebateValue)

        ' calculate the Net Sales = Sales - Rebate
        NetSales = TotalSales - RebateValue
        ' Net and adjusted sales go through Roundup with 2 before they are written, and commission
        ' is based on the net figure.
        Roundup(NetSales, 2)
        XLWS.Cells(XLRow, NetSalesCol).Value = CStr(NetSales)

        ' calculate the Adjusted Sales = NetSales - cost
        AdjustedSales = NetSales - TotalCost
        Roundup(AdjustedSales, 2)
        XLWS.Cells(XLRow, AdjGPValueCol).Value = CStr(AdjustedSales)

        If CommissionRate > 0 Then
            CommissionValue = (NetSales * CommissionRate) / 100
            Roundup(CommissionValue, 2)
        Else
            CommissionValue = 0
        End If

        ' Adjusted GP% is adjusted sales over net sales; zero net sales give 0.
        If NetSales <> 0 Then
            TotV1 = (AdjustedSales / NetSales) * 100
        Else
            TotV1 = 0
        End If
        FmtStr = TotV1
        PreparePercent(FmtStr)
        XLWS.Cells(XLRow, AdjGPPCCol).Value = FmtStr

        ' print the Commission% and value
        If CommissionRate > 0 Then
            FmtStr = CommissionRate
            PreparePercent(FmtStr)
            XLWS.Cells(XLRow, CommRateCol).Value = FmtStr
            XLWS.Cells(XLRow, CommValueCol).Value = CStr(CommissionValue)
        End If

        ' print the Budget and Budget Variance figures
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).Value = CStr(BudgetMthVal)
            XLWS.Cells(XLRow, BudgetMthGPCol).Value = BudgetMthGP & "%"
            XLWS.Cells(XLRow, SalesYtdValCol).Value = CStr(TotalSalesYtd)
            If TotalSalesYtd > 0 And TotalCostYtd > 0 Then
                TotV = ((TotalSalesYtd - TotalCostYtd) / TotalSalesYtd) * 100
            Else
                TotV = 0
            End If
            FmtStr = TotV
            PreparePercent(FmtStr)
            XLWS.Cells(XLRow, SalesYtdGPCol).Value = FmtStr
        End If

        ' BudgetYtdGP is an average when NbrMthsPd exceeds 1 and budget months were hit; otherwise
        ' it is the plain sum of the in-range percentages.
        XLWS.Cells(XLRow, BudgetYtdValCol).Value = CStr(BudgetYtdVal)
        XLWS.Cells(XLRow, BudgetYtdGPCol).Value = BudgetYtdGP & "%"

        TotV = TotalSalesYtd - BudgetYtdVal
        XLWS.Cells(XLRow, BudgetYtdVarCol).Value = CStr(TotV)

        XLRow += 1

        ' total grand total values
        GTRebate += RebateValue
        GTCommission += CommissionValue
        GTNetSales += TotV2

    End Sub
    ''' <summary>
    ''' Reads the customer's notes as entries of a three-letter month, a comma, an amount, a comma
    ''' and a two-character GP percent, for example "Jul,5000,25 Aug,6000,30". Spaces and line
    ''' breaks are stripped first. Entries whose year and month fall in the report range add to the
    ''' year-to-date budget, and the entry for the report's end month also sets the monthly budget.
    ''' The results go to BudgetMthVal, BudgetMthGP, BudgetYtdVal and BudgetYtdGP.
    ''' </summary>
    Private Sub FindBudgetFigures()
        ' find the figures for the current month and year-to-month from the Customer notes

        BudgetMthVal = 0
        BudgetMthGP = 0
        BudgetYtdVal = 0
        BudgetYtdGP = 0
        MonthsHit = 0

        ' Empty notes leave all four budget figures at zero.
        If sCrtNotes = "" Then Exit Sub

        ' Flipped dates start with a two-digit year and then a two-digit month, so characters 3
        ' and 4 are the month and the first four are YYMM.
        sX = Mid(sFlippedToDate, 3, 2)
        ThisMM = Val(sX)

        ' convert the year-start to digits
        sMM = Mid(sFlippedStartFinYear, 3, 2)
        sYY = Mid(sFlippedStartFinYear, 1, 2)
        StartMM = Val(sMM)
        StartYY = Val(sYY)

        MM = StartMM
        YY = StartYY

        ' assume 2 digit year

        sFromYYMM = Left(sFlippedFromDate, 4)
        sX2 = Mid(sFlippedToDate, 3, 2)
        sToYYMM = Left(sFlippedToDate, 4)

        ' get rid of unwanted whitespace characters in Notes selection
        sCrtNotes = Replace(sCrtNotes, vbNewLine, "")
        sCrtNotes = Replace(sCrtNotes, " ", "")

        ' set these up for pre-looping through Notes
        MM = StartMM
        YY = StartYY
        MM -= 1
        If MM = 0 Then
            MM = 12
            YY -= 1
        End If

        ' The notes section contains forecast figures for month and year-to-date
        Do While True
            ' For "Jul,5000,25Aug,6000,30" the first comma is at position 4, so the entry starts
            ' at 1 with "Jul", month 7. The amount is 5000 and the GP text is "25". Dropping two
            ' characters leaves "Aug,6000,30" for the next pass. The loop ends when no comma is
            ' left, when fewer than three characters come before the comma, or when two or fewer
            ' characters remain.
            N = InStr(sCrtNotes, ",")
            If N = 0 Then Exit Do ' no more Notes to look at
            J = N - 3
            If J < 1 Then
                Exit Do ' no full NOTE found
            End If
            ' The month name is taken as the three characters before the comma, and any text
            ' before it is discarded.
            sCrtNotes = Mid(sCrtNotes, J)
            sX = Mid(sCrtNotes, 1, 3)
            MthNbr = 0
            For M = 1 To 12
                ' The month names are matched regardless of case.
                If UCase(sX) = "APR" Then
                    K = 4
                    Exit For
                End If
                If UCase(sX) = "MAY" Then
                    K = 5
                    Exit For
                End If
                If UCase(sX) = "JUN" Then
                    K = 6
                    Exit For
                End If
                If UCase(sX) = "JUL" Then
                    K = 7
                    Exit For
                End If
                If UCase(sX) = "AUG" Then
                    K = 8
                    Exit For
                End If
                If UCase(sX) = "SEP" Then
                    K = 9
                    Exit For
                End If
                If UCase(sX) = "OCT" Then
                    K = 10
                    Exit For
                End If
                If UCase(sX) = "NOV" Then
                    K = 11
                    Exit For
                End If
                If UCase(sX) = "DEC" Then
                    K = 12
                    Exit For
                End If
                If UCase(sX) = "JAN" Then
                    K = 1
                    Exit For
                End If
                If UCase(sX) = "FEB" Then
                    K = 2
                    Exit For
                End If
                If UCase(sX) = "MAR" Then
                    K = 3
                    Exit For
                End If
            Next
            MthNbr = K

            N = InStr(sCrtNotes, ",") ' find first comma
            If N = 0 Then Exit Do
            sCrtNotes = Mid(sCrtNotes, N + 1) ' get rid of first part of string
            N = InStr(sCrtNotes, ",") ' find next comma
            If N = 0 Then Exit Do
            ' The amount is the text between the first and second commas, read with Val.
            sX = Left(sCrtNotes, N - 1) ' get the Amount element
            AmtV = Val(sX)
            N = InStr(sCrtNotes, ",") ' find next comma
            If N = 0 Then Exit Do
            sCrtNotes = Mid(sCrtNotes, N + 1) ' get rid of first part of string
            ' Get rest of GP percent
            sX = Mid(sCrtNotes, 1, 1) & Mid(sCrtNotes, 2, 1)
            TotV = Val(sX)

            ' Drop any figure into YTD budget if that month is between From and To dates
            I = 1
            ' establish the YY/MMM of the record
            If MthNbr >= StartMM Then
                YY = StartYY
            Else
                YY = StartYY + 1
            End If
            ' YY is 2 digits at present
            sYY = YY
            sMM = MthNbr ' note that ThisMM was already established for the current month
            If Len(sMM) = 1 Then sMM = "0" & sMM
            sTxt = sYY & sMM
            ' The built YYMM text must fall between the from and to YYMM values inclusive for the
            ' entry to count.
            If sTxt >= sFromYYMM And sTxt <= sToYYMM Then
                ' in range
                BudgetYtdVal += AmtV ' Budget figure
                ' GP percents are summed here and averaged over MonthsHit after the loop when
                ' NbrMthsPd exceeds 1. For example, 25 and 35 over two months give 30.
                BudgetYtdGP += TotV ' GP percent 
                ' The entry for the report's end month sets the monthly figures and counts toward
                ' BudgetsFound. MonthsHit counts in-range entries with a positive amount.
                If MthNbr = ThisMM Then ' budgeted Amount for current report month
                    BudgetMthVal = AmtV
                    BudgetMthGP = TotV
                    BudgetsFound += 1
                End If
                If AmtV > 0 Then MonthsHit += 1
            End If

            If Len(sCrtNotes) > 2 Then
                ' Drops the two GP characters so the next entry starts the string.
                sCrtNotes = Mid(sCrtNotes, 3) ' get rid of first part of string
            Else
                Exit Do
            End If
        Loop

        ' use average GP% figure if more than one month in the span
        If NbrMthsPd > 1 And MonthsHit > 0 Then BudgetYtdGP /= MonthsHit

    End Sub

    ''' <summary>
    ''' Writes the page setup, the report heading and three header rows: period captions, column
    ''' titles, and a "Sort" row carrying the autofilter. It then freezes panes below them, leaving
    ''' XLRow on the first data row. When something has been printed and NeedHdg is False, it only
    ''' zeroes TotLines and clears NewPage.
    ''' </summary>
    Private Sub DoNewPage()
        TotLines = 0
        HdgText = "Sales by Customer (With Salesperson)"
        HdgText2 = ""
        MergeCols = "DH"
        If SomethingPrinted Then
            If NeedHdg = 0 Then
                NewPage = 0
                Exit Sub
            Else
                ' With NewPageFlag set, a horizontal page break goes in at the current row before
                ' the heading is written again.
                If NewPageFlag Then
                    XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))
                    NeedHdg = True
                    PageNbr = 0
                End If
            End If
        End If
        XLCol = 1

        ' Existing page breaks are cleared only before the first output, and a fixed vertical
        ' break is added at row 52, column 14.
        If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 14))

        ' The sheet is scaled to one page wide with no limit on height.
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False
        XLWS.PageSetup.BottomMargin = 1

        ' The rows below start at XLRow as ReportHeading leaves it, and a cancel there stops the
        ' page.
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        If PrtCancelled Then Exit Sub

        XLWS.Range("A" & XLRow, sRightCol & XLRow).Font.Bold = True

        XLWS.Cells(XLRow, CustNameCol).ColumnWidth = 20
        XLWS.Cells(XLRow, TerritoryCol).ColumnWidth = 14
        XLWS.Cells(XLRow, IndustryCol).ColumnWidth = 14
        XLWS.Cells(XLRow, SalesPersonCol).ColumnWidth = 14
        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).ColumnWidth = 11

        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
        ' The period caption is the month name of the to-date, or "Period" outside monthly mode.
        ' The year-to-date caption is "Year to Date" when the from-date month equals the
        ' financial-year start month, otherwise "Period".
        sX = Mid(sFlippedToDate, 3, 2)
        MM = Val(sX)
        sX = Months(MM)
        SelectedMth = sX
        If Not SalesAreMonthly Then sX = "Period"
        sX1 = Mid(sFlippedFromDate, 3, 2)
        sX2 = Mid(sFlippedStartFinYear, 3, 2)
        If sX1 = sX2 Then
            sX3 = "Year to Date"
        Else
            sX3 = "Period"
        End If

        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
        XLWS.Cells(XLRow, SalesCol).Value = sX
        XLWS.Cells(XLRow, COSCol).Value = sX
        XLWS.Cells(XLRow, ProfitCol).Value = sX
        XLWS.Cells(XLRow, ProfitPCCol).Value = sX
        XLWS.Cells(XLRow, RebateValueCol).Value = sX
        XLWS.Cells(XLRow, NetSalesCol).Value = sX
        XLWS.Cells(XLRow, AdjGPValueCol).Value = sX
        XLWS.Cells(XLRow, AdjGPPCCol).Value = sX
        XLWS.Cells(XLRow, CommRateCol).Value = sX
        XLWS.Cells(XLRow, CommValueCol).Value = sX
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).Value = SelectedMth
            XLWS.Cells(XLRow, BudgetMthGPCol).Value = SelectedMth
            XLWS.Cells(XLRow, SalesYtdValCol).Value = sX3
            XLWS.Cells(XLRow, SalesYtdGPCol).Value = sX3
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).Value = sX3
        XLWS.Cells(XLRow, BudgetYtdGPCol).Value = sX3
        XLWS.Cells(XLRow, BudgetYtdVarCol).Value = sX3
        XLRow += 1

        XLWS.Range(XLWS.Cells(XLRow, SalesCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight
        XLWS.Range("A" & XLRow, sRightCol & XLRow).Font.Bold = True

        ' These titles must stay in step with the column letters set in SaleCustSPReport;
        ' NetSalesCol is captioned "Adjusted Sales".
        XLWS.Cells(XLRow, CustIDCol).Value = "Card ID"
        XLWS.Cells(XLRow, CustNameCol).Value = "Customer Name"
        XLWS.Cells(XLRow, IdentifierCol).Value = "Identifier"
        XLWS.Cells(XLRow, TerritoryCol).Value = "Territory"
        XLWS.Cells(XLRow, IndustryCol).Value = "Industry"
        XLWS.Cells(XLRow, RebateGLCol).Value = "Rebate GL"
        XLWS.Cells(XLRow, RebateCol).Value = "Rebate %"
        XLWS.Cells(XLRow, SalesPersonCol).Value = "Salesperson"
        XLWS.Cells(XLRow, SalesCol).Value = "Sales"
        XLWS.Cells(XLRow, COSCol).Value = "COS"
        XLWS.Cells(XLRow, ProfitCol).Value = "GP Value"
        XLWS.Cells(XLRow, ProfitPCCol).Value = "GP %"
        XLWS.Cells(XLRow, RebateValueCol).Value = "Rebate"
        XLWS.Cells(XLRow, NetSalesCol).Value = "Adjusted Sales"
        XLWS.Cells(XLRow, AdjGPValueCol).Value = "Adjusted GP$"
        XLWS.Cells(XLRow, AdjGPPCCol).Value = "Adjusted GP%"
        XLWS.Cells(XLRow, CommRateCol).Value = "Comm Rate"
        XLWS.Cells(XLRow, CommValueCol).Value = "Commission"
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).Value = "Budgeted Sales"
            XLWS.Cells(XLRow, BudgetMthGPCol).Value = "Budgeted GP%"
            XLWS.Cells(XLRow, SalesYtdValCol).Value = "Actual Sales"
            XLWS.Cells(XLRow, SalesYtdGPCol).Value = "Actual GP%"
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).Value = "Budgeted Sales"
        XLWS.Cells(XLRow, BudgetYtdGPCol).Value = "Budgeted GP%"
        XLWS.Cells(XLRow, BudgetYtdVarCol).Value = "Budget Variance"
        XLRow += 1

        ' add another heading for Sort purposes
        XLWS.Cells(XLRow, CustIDCol).Value = "Sort"
        XLWS.Cells(XLRow, CustNameCol).Value = "Sort"
        XLWS.Cells(XLRow, IdentifierCol).Value = "Sort"
        XLWS.Cells(XLRow, TerritoryCol).Value = "Sort"
        XLWS.Cells(XLRow, IndustryCol).Value = "Sort"
        XLWS.Cells(XLRow, RebateGLCol).Value = "Sort"
        XLWS.Cells(XLRow, RebateCol).Value = "Sort"
        XLWS.Cells(XLRow, SalesPersonCol).Value = "Sort"
        XLWS.Cells(XLRow, SalesCol).Value = "Sort"
        XLWS.Cells(XLRow, COSCol).Value = "Sort"
        XLWS.Cells(XLRow, ProfitCol).Value = "Sort"
        XLWS.Cells(XLRow, ProfitPCCol).Value = "Sort"
        XLWS.Cells(XLRow, RebateValueCol).Value = "Sort"
        XLWS.Cells(XLRow, NetSalesCol).Value = "Sort"
        XLWS.Cells(XLRow, AdjGPValueCol).Value = "Sort"
        XLWS.Cells(XLRow, AdjGPPCCol).Value = "Sort"
        XLWS.Cells(XLRow, CommRateCol).Value = "Sort"
        XLWS.Cells(XLRow, CommValueCol).Value = "Sort"
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).Value = "Sort"
            XLWS.Cells(XLRow, BudgetMthGPCol).Value = "Sort"
            XLWS.Cells(XLRow, SalesYtdValCol).Value = "Sort"
            XLWS.Cells(XLRow, SalesYtdGPCol).Value = "Sort"
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).Value = "Sort"
        XLWS.Cells(XLRow, BudgetYtdGPCol).Value = "Sort"
        XLWS.Cells(XLRow, BudgetYtdVarCol).Value = "Sort"

        ' amounts data columns
        XLWS.Cells(XLRow, SalesCol).NumberFormat = "#,##0.00"
        XLWS.Cells(XLRow, COSCol).NumberFormat = "#,##0.00"
        If SalesAreMonthly Then
            XLWS.Cells(XLRow, BudgetMthValCol).NumberFormat = "#,##0.00"
            XLWS.Cells(XLRow, SalesYtdValCol).NumberFormat = "#,##0.00"
        End If
        XLWS.Cells(XLRow, BudgetYtdValCol).NumberFormat = "#,##0.00"
        XLWS.Cells(XLRow, BudgetYtdVarCol).NumberFormat = "#,##0.00"
        XLWS.Range("A" & XLRow, sRightCol & XLRow).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        ' insert autofilter fences along widest columns to trigger autofilter arrows
        XLWS.Range("A" & XLRow, sRightCol & XLRow).AutoFilter(1)

        XLRow += 1
        XLWS.Range("A" & XLRow, sRightCol & XLRow).Font.Bold = False

        ' Freezing at column A of the first data row keeps all header rows visible while
        ' scrolling.
        sX = "A" & XLRow
        XLWS.Range(sX, sX).Select()
        XLAPP.ActiveWindow.FreezePanes = True

    End Sub

End Module
