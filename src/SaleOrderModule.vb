#Region "Imports"
Imports System.IO
Imports System.Math
Imports System.Reflection
Imports System.Data.Odbc
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Constants
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Report
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
#End Region

Module SaleOrderModule

    ''' <summary>
    ''' These fields live for the whole module and keep their values between runs, which is why
    ''' slastOrder is reset at the start of each run.
    ''' </summary>
    Dim SurplusCol As String, DeficitCol As String
    Dim slastOrder As String
    ''' <summary>
    ''' Builds the sales order status sheet for the selected location. Steps run in this order:
    ''' dates, customers, items, locations and stock, filter options, then open orders, sort, and
    ''' write to Excel. Cancelling any dialog ends the run.
    ''' </summary>
    Public Sub SaleOrderStatus(ByRef RptNo As String)

        NewPage = -1
        NeedHdg = -1
        PageNbr = 0
        TotLines = 0
        TotSimpleSub = 0
        MaxSimpleSub = 0
        SomethingPrinted = 0
        sLastItemCode = ""
        ' An empty value means the first group gets no leading blank line.
        slastOrder = ""

        ' read the date range to be reported - see Options for the financial year start month
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If ExitOkay = 0 Then
                MainWrapup()
                Exit Sub
            End If
            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRangeMth.Dispose()
        Else
            DateRange.ShowDialog()
            If ExitOkay = 0 Then
                MainWrapup()
                Exit Sub
            End If
            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRange.Dispose()
        End If
        If EscapeKeyPressed = True Then Exit Sub
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
        ' Read all customers and set defaults for all price types: this is unqualified (all are read) but only reads them once
        If CustomersHaveBeenReadByID = False Then
            ReadCustomersByID(MaxCustSub, TotCustSub, List1ID, List2ID, List3ID)
            If EscapeKeyPressed = True Or ExitOkay = 0 Then Exit Sub
        End If
        ' no locations are in the Items table - but they have been read by now if performing location analysis and are in their own table DT_Locn
        LongestItemCode = 0
        LongestItemName = 0
        InventoryOnly = False                                       ' we report on all items
        If FullItemsHaveBeenRead = False Then                       'only read the items once
            ReadItemsByID(MaxItemSub, TotItemSub)                       ' read everything
            If EscapeKeyPressed = True Or ExitOkay = 0 Then Exit Sub
        End If
        If TotItemSub = 0 Then
            sTxt = "No Items found in the data file "
            iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
            MainWrapup()
            Exit Sub                                    ' EXIT
        End If
        ' check if the stock by location has been read - it could have been read previously if the report had just run
        If LocationsHaveBeenRead = False Then
            GetLocations(TotLocnSub, MaxLocnSub)
        End If
        If StockByLocationHaveBeenRead = False Then
            ReadStockbyLocation()
        End If
        ' Pick up the Report Heading and any other options lists here - date range, layout option and the head office or branch for a multi-location system
        ' SortbyItem = True and SortbyOrder = False/=True are managed by the check box options in the option screen filters for this report
        FilterSaleOrderStatus.ShowDialog()
        If ExitOkay = False Then Exit Sub
        ' The counters must be zero before the ReDim so every transaction array is cut back to
        ' element 0. ReadSimpleSaleItemOrders then refills them.
        TotSimpleSub = 0
        MaxSimpleSub = 0
        ReDim SmplType(TotSimpleSub)                                        ' clear out  all the transaction arrays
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
        ' Read the unreconciled sale order transactions.
        ReadSimpleSaleItemOrders()                              ' This will drop the time component off the date
        If TotSimpleSub = 0 Then
            sTxt = "No Item Sales found in the date range specified "
            iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
            Exit Sub                                    ' EXIT
        End If
        sX = "ABCDEFGHIJKLMNOP"
        If SortbyOrder = True Then               ' ###########################################################################
            OrderCol = "A"
            NextCol = 2
            DateCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            CustCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            ItemCodeCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            ItemNameCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
        End If
        If SortbyItem = True Then               ' ###########################################################################
            ItemCodeCol = "A"
            NextCol = 2
            ItemNameCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            OrderCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            DateCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
            CustCol = Mid(sX, NextCol, 1)
            NextCol = NextCol + 1
        End If
        QtyCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        AvailableCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        SurplusCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        DeficitCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ' Set up the number of lines depending on the font size - there are two sets pf print lines - one for portrait LPI and one for landscape
        sRightCol = DeficitCol
        If PTLines > 0 Then                            ' PTLines and LSLines are set by DocumentProperties
            PtrtLines = PTLines
            LscpLines = LSLines
        Else
            ' Each point of font size costs three lines. Sizes outside 9 to 12 leave the previous
            ' line counts in place.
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
        RptLines = PtrtLines
        PrnOrient = Excel.XlPageOrientation.xlPortrait          ' 1 for Portrait
        ' Key layout is item code or order fields in positions 1 to 36 (20 + 6 + 10), then a
        ' six-character subscript in 37 to 42, giving a length of 42. Subscripts above 999999 do
        ' not fit.
        SortLen = 37 + 5                                        ' Item code + Date + Ref + Sub
        SortSub = 0
        ReDim SortArray(TotSimpleSub)
        For SimpleSub = 1 To TotSimpleSub                       ' We can sort by item or by order
            LocnSub = SmplLocnSub(SimpleSub)
            ' Only transactions at the selected location enter the sort array, so TotSortSub can
            ' be less than TotSimpleSub, or zero. At zero the output loop never runs.
            If Locn_Code(LocnSub) <> SelectedLocnCode Then Continue For
            sCrtRef = Left(SmplRef(SimpleSub), 10)                ' It is a customer order
            sCrtDate = Left(SmplDate(SimpleSub), 10)             ' check this is YYYYMM
            FlipDateNZ(sCrtDate)
            ItemSub = SmplItemSub(SimpleSub)
            sCrtItemName = Left(ItemName(ItemSub), 20)
            sCrtItemCode = Left(ItemCode(ItemSub), 20)
            sXSub = CStr(SimpleSub)
            SortSub = SortSub + 1
            ' The Mid statement never lengthens a string, so the key is blank-filled first.
            ' Shorter codes and refs stay padded and compare column by column. Item codes sharing
            ' their first 20 characters sort together.
            SortArray(SortSub) = Space(SortLen)                               ' set the Sort array entry to the from value
            If SortbyItem = True Then
                Mid(SortArray(SortSub), 1, 20) = sCrtItemCode
                ' Only the first six characters of the flipped date reach the key. Within one
                ' item, entries are ordered by those six characters, then by the order ref.
                Mid(SortArray(SortSub), 21, 6) = sCrtDate
                Mid(SortArray(SortSub), 27, 10) = sCrtRef
                Mid(SortArray(SortSub), 37, 6) = sXSub     ' SUB into the TXN
            End If
            If SortbyOrder = True Then
                Mid(SortArray(SortSub), 1, 6) = sCrtDate
                Mid(SortArray(SortSub), 7, 10) = sCrtRef
                Mid(SortArray(SortSub), 17, 20) = sCrtItemCode
                Mid(SortArray(SortSub), 37, 6) = sXSub             ' SUB into the TXN
            End If
        Next SimpleSub
        TotSortSub = SortSub
        QSort(SortArray, 1, TotSortSub, sSortOrder)
        ' ################################  OUTPUT FILE HERE ##################################################
        OutputFileType = "EXCEL"
        ' ask for the report output file name
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay = True Then                                        ' this returned output file name is in sCSVFilePath.....  enable the various print sections below
            PrintToPrinter = False
            PrintToFile = True
            ExcelFile = True
            ExcelOutputFile = True
        Else
            Exit Sub                                ' cancel
        End If
        ' we switch between portrait and landscape depending on the number of visible columns needed. It is set in the open sub below
        OpenExcelFile(XLAPP, XLWB, XLWS, "P")                            ' "P" here simply means start in portrait mode - you can switch at will
        XLRow = 1
        ' ################################  OUTPUT LOOP HERE ##################################################
        ExcelFile = True
        ShowPrtDialog = 0
        For SortSub = 1 To TotSortSub                              ' The sort array ends with the original pointer into the transactions
            If SortSub = 1 Then
                With Progress.PBar
                    .Minimum = 0
                    .Maximum = TotSortSub
                End With
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True
            End If
            ' NeedHdg is cleared here, so an overflow page gets a page break at most and no
            ' repeated title or headings.
            If TotLines >= RptLines Then
                NewPage = True
                NeedHdg = False
            End If
            If NeedHdg Or NewPage Then DoNewPage()
            ' Once cancelled, the loop keeps running but writes nothing and stops updating
            ' progress.
            If PrtCancelled Then Continue For
            ' In demo mode, output stops after 30 lines, with one notice row written.
            If RunMode = "Demo" And TotLines > 30 And Not Clearwater Then
                XLRow = XLRow + 1
                XLWS.Cells(XLRow, "A").Value = sCeasePrinting
                PrtCancelled = True
                Continue For
            End If
            ' The last six characters of every sort key hold the transaction subscript, so this
            ' recovers the row in the Smpl arrays after sorting. Any change to the key layout must
            ' keep the subscript in positions 37 to 42.
            SimpleSub = Val(Right(SortArray(SortSub), 6))
            sCrtRef = SmplRef(SimpleSub)
            sCrtDate = SmplDate(SimpleSub)
            CardSub = SmplCardSub(SimpleSub)
            sCrtCustName = DT_CustName(CardSub)
            ItemSub = SmplItemSub(SimpleSub)
            sCrtItemCode = ItemCode(ItemSub)
            sCrtItemName = ItemName(ItemSub)
            QtyV = SmplQty(SimpleSub)
            ItemQtyAvailableV = 0
            ItemQtyOnHandV = 0
            ' This stops at the first row matching both location and item, so it expects one stock
            ' row per item and location.
            For I = 1 To TotLocnArySub                                             ' accumulate the item quantity on hand to save all the processing later on
                If LocnLocnIDent(I) = SelectedLocnCode Then
                    If LocnItemCode(I) = sCrtItemCode Then
                        ItemQtyOnHandV = ItemQtyOnHandV + LocnQtyOnHand(I)
                        Exit For
                    End If
                End If
            Next I
            ' Stock on the item is used only when stock available is chosen and no location code
            ' is selected. Otherwise it is on hand at the location. The Available/On Hand heading
            ' in DoNewPage must test the same condition.
            If UseStockAvailable <> False Then
                If SelectedLocnCode = "" Then
                    TotV = ItemQtyAvailable(ItemSub)
                Else
                    TotV = ItemQtyOnHandV
                End If
            Else
                TotV = ItemQtyOnHandV
            End If
            If SortbyOrder = True Then
                ' Order number, date and customer appear only on the first line of each order.
                If sCrtRef <> slastOrder Then
                    If slastOrder <> "" Then XLRow = XLRow + 1                               ' blank line between orders
                    ' The leading apostrophe makes Excel store the value as text, so refs and
                    ' dates are not converted.
                    XLWS.Cells(XLRow, OrderCol).Value = "'" & sCrtRef
                    XLWS.Cells(XLRow, DateCol).Value = "'" & sCrtDate
                    XLWS.Cells(XLRow, CustCol).Value = sCrtCustName
                End If
                XLWS.Cells(XLRow, ItemCodeCol).Value = "'" & sCrtItemCode
                XLWS.Cells(XLRow, ItemNameCol).Value = sCrtItemName
                XLWS.Cells(XLRow, QtyCol).Value = CStr(QtyV)
                XLWS.Cells(XLRow, AvailableCol).Value = CStr(TotV)
            End If
            If SortbyItem = True Then
                If sCrtItemCode <> sLastItemCode Then
                    If sLastItemCode <> "" Then XLRow = XLRow + 1                            ' blank line between items
                    XLWS.Cells(XLRow, ItemCodeCol).Value = "'" & sCrtItemCode
                    XLWS.Cells(XLRow, ItemNameCol).Value = sCrtItemName
                End If
                XLWS.Cells(XLRow, OrderCol).Value = "'" & sCrtRef
                XLWS.Cells(XLRow, DateCol).Value = "'" & sCrtDate
                XLWS.Cells(XLRow, CustCol).Value = sCrtCustName
                XLWS.Cells(XLRow, QtyCol).Value = CStr(QtyV)
                XLWS.Cells(XLRow, AvailableCol).Value = CStr(TotV)
            End If
            ' Equal quantities fall to the Deficit column as 0. For example, 10 on hand against 4
            ' ordered gives a surplus of 6, and 5 against 8 gives a deficit of -3.
            If TotV > QtyV Then
                XLWS.Cells(XLRow, SurplusCol).Value = CStr(TotV - QtyV)
            Else
                XLWS.Cells(XLRow, DeficitCol).Value = CStr(TotV - QtyV)
            End If
            XLRow = XLRow + 1
            slastOrder = sCrtRef
            sLastItemCode = sCrtItemCode
            SomethingPrinted = True
            With Progress.PBar
                .Value = SortSub
            End With

            ' This keeps the progress form repainting during a long write.
            Application.DoEvents()
        Next SortSub           ' next item
        MainWrapup()
    End Sub
    ''' <summary>
    ''' Starts a page. The title and column headings are written only before anything has been
    ''' printed or when NeedHdg is set.
    ''' </summary>
    Private Sub DoNewPage()
        TotLines = 0
        If SortbyOrder = True Then
            HdgText = "Sales Order Status for "
        Else
            HdgText = "Item Order Status for "
        End If
        sX = Locn_Name(SelectedLocnSub) & " (" & Locn_Code(SelectedLocnSub) & ")"
        HdgText = HdgText & sX
        HdgText2 = ""
        MergeCols = "CF"      ' just set it to the end of the page width - this is where the page no is shown
        If SomethingPrinted <> 0 Then
            ' After an overflow, only NewPage is cleared and no break or heading is written.
            If NeedHdg = 0 Then            ' only one item code so dont repeat page title on new page middle of the report
                NewPage = 0
            Else
                If NewPageFlag <> 0 Then
                    ' The break is placed at the current row.
                    XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))           ' set in options screen
                    NeedHdg = True
                    PageNbr = 0

                End If
            End If
        Else                                   ' Future use - this code probably wont work
            XLWS.ResetAllPageBreaks()
            XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))
            XLWS.PageSetup.FitToPagesTall = False
            XLWS.PageSetup.FitToPagesWide = 1
            XLWS.PageSetup.Zoom = False
        End If
        ' the title and column headings are not repeated in the middle of the report
        If SomethingPrinted = 0 Or NeedHdg <> 0 Then
            ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
            If PrtCancelled = 0 Then
                ' now print the column headings
                XLWS.Columns(DateCol & ":" & DateCol).ColumnWidth = 10
                XLWS.Columns(CustCol & ":" & CustCol).ColumnWidth = 20
                XLWS.Columns(ItemNameCol & ":" & ItemNameCol).ColumnWidth = 20
                ' Headings take two rows, with "Item" above "Number" and "Name".
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
                XLWS.Cells(XLRow, ItemCodeCol).Value = "Item"
                XLWS.Cells(XLRow, ItemNameCol).Value = "Item"
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Excel.Constants.xlRight        ' Excel constant
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
                XLWS.Cells(XLRow, OrderCol).Value = "Order No"
                XLWS.Cells(XLRow, DateCol).Value = "Date"
                XLWS.Cells(XLRow, CustCol).Value = "Customer"
                XLWS.Cells(XLRow, ItemCodeCol).Value = "Number"
                XLWS.Cells(XLRow, ItemNameCol).Value = "Name"
                XLWS.Cells(XLRow, QtyCol).Value = "Ordered"
                If UseStockAvailable <> False Then
                    If SelectedLocnCode = "" Then
                        XLWS.Cells(XLRow, AvailableCol).Value = "Available"
                    Else
                        XLWS.Cells(XLRow, AvailableCol).Value = "On Hand"
                    End If
                Else
                    XLWS.Cells(XLRow, AvailableCol).Value = "On Hand"
                End If
                XLWS.Cells(XLRow, SurplusCol).Value = "Surplus"
                XLWS.Cells(XLRow, DeficitCol).Value = "Deficit"
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
            End If
        End If
        ' freeze the rows above the current row
        sX = "A" & XLRow
        XLWS.Range(sX, sX).Select()
        XLAPP.ActiveWindow.FreezePanes = True
    End Sub

End Module
