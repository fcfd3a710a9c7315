' Builds an Excel report of inward or outward shipping records that the user picks from a list.
' ShippingRecords runs the whole job: it shows the filter and date dialogs, can load items,
' suppliers or customers, and reads purchase orders and bills or sale orders and invoices into the
' shared purchase arrays. It then reads the shipping sheet and offers the shipments whose Date
' Started falls in the range for ticking. Order and bill rows are linked to the shipment above
' them to build totals. The chosen shipments are sorted by fixed-width string keys and written one
' row each (summary) or as a block with an optional order-line table (detail), with DoNewPage
' writing headings and page breaks. The two sale readers page through the accounting API and pass
' each kept line to DT_UpdatePurchaseArrays.
Imports Microsoft.Office.Interop.Excel

Module Module1
    '=======================================================================================================================
    '   Module      :   Report_ShippingRecords
    '   Description :   This module produces reports for SHIPPING (Inward and Outward)
    '=======================================================================================================================
    Dim ShipmentList() As String
    ''' <summary>
    ''' Sort keys for ORDER rows, 35 characters each: shipment number right-aligned in 1-10, order
    ''' number right-aligned in 11-30 and the record subscript in 31-35. Sorting them groups each
    ''' shipment's orders together, ordered by order number.
    ''' </summary>
    Dim SortedOrders() As String
    ''' <summary>
    ''' One flag per shipping record, indexed by record subscript. A ticked record gets True, which
    ''' a Short stores as -1, so Not gives 0 for ticked records and -1 for unticked ones.
    ''' </summary>
    Dim SelectedShipSub() As Short

    Public sLastShipmentNo As String
    ''' <summary>
    ''' Subscript of the latest SHIPMENT row seen while records are scanned in file order; the ORDER
    ''' and BILL rows that follow add their amounts to this row.
    ''' </summary>
    Dim LastShipSub As Short
    ''' <summary>
    ''' Count of distinct shipment numbers held in ShipmentList (1-based); MaxShipListsub is its
    ''' current capacity.
    ''' </summary>
    Dim TotShipListsub As Short
    Dim MaxShipListsub As Short
    Dim Ordersub As Short
    ''' <summary>
    ''' Running total of the order currently being written in the detail table; it is written out
    ''' and reset to zero each time the order number changes.
    ''' </summary>
    Dim OrderSubTotal As Decimal
    Dim TotOrderSortSub As Short
    Dim SelectedShipmentSub As Short
    ''' <summary>
    ''' Copies of the date range the user entered, kept so the range can be restored after the data
    ''' reads.
    ''' </summary>
    Dim sCopyFromDate As String
    Dim sCopytoDate As String
    ''' <summary>
    ''' Bill type used inside a sort key; an empty type becomes NONE, and BILL and INVOICE get an X
    ''' prefix.
    ''' </summary>
    Dim sCrtBillType As String
    Dim sCrtShipFileName As String
    Dim sCrtShipFileDate As String
    ''' <summary>
    ''' Shipment number of the record being written; order rows belonging to any other shipment are
    ''' skipped against it.
    ''' </summary>
    Dim sCrtShipNbr As String
    Dim sLastBillType As String
    ''' <summary>
    ''' Order number of the last purchase line written to the order table. It stays empty until a
    ''' line is written, so no subtotal is emitted ahead of the first order.
    ''' </summary>
    Dim slastOrderNo As String

    '=======================================================================================================================
    '   Module      :   Report_ShippingRecords
    '   Description :   This module produces reports for SHIPPING (Inward and Outward)
    '=======================================================================================================================
    Sub ShippingRecords(ByRef RptNo As String)

        ' Every counter and flag that the shared heading and reading routines use starts from
        ' zero, so a second report in the same session begins with fresh page, line and purchase
        ' counts.
        MaxArySub = 0
        NbrWdth = 11
        NeedHdg = True
        NewPage = 0
        PageNbr = 0
        PrnCopies = 0
        PrnOrient = 1
        PrtCancelled = 0
        ShowPrtDialog = True
        SomethingPrinted = 0
        TotLines = 0
        TotArySub = 0
        TotTaxSub = 0
        TotLines = 0
        TotLocnSub = 0
        TotOnHandQty = 0
        TotOnHandVal = 0
        TotPurchSub = 0
        MaxPurchSub = 0
        DT_ResetPurchArrays()

        ' Cleared so the first bill type and order number compared later start from empty.
        sLastBillType = ""
        slastOrderNo = ""

        ' Each dialog reports through ExitOkay. False means the user backed out, so the report
        ' stops before any data is read.
        FilterShipping.ShowDialog()
        If ExitOkay = False Then
            Exit Sub
        End If
        FilterFileLocation.ShowDialog()
        If ExitOkay = False Then
            Exit Sub
        End If
        ' Set here, so the branch below that reads the single shipping sheet always runs.
        UseOneShipRecord = True

        'Get the required date range
        TitleforDateRange = "Enter the date range for Shipping 'Date Started'"
        ' DatefromKeys picks which date form asks for the range. Both forms leave their results in
        ' FromDateX, ToDateX and the financial-year bounds, which are copied out before the form
        ' is disposed.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If ExitOkay = False Then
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
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If

            sFromDate = FromDateX
            sToDate = ToDateX
            sStartFY = StartFinancialYear
            sEndFY = EndFinancialYear
            DateRange.Dispose()
        End If
        If EscapeKeyPressed = True Then
            Exit Sub
        End If
        ' These copies are put back after the data reads, so the shipment date filter uses exactly
        ' what the user entered even if those reads change the shared date variables.
        sCopyFromDate = sFromDate                               'Save as will be used later
        sCopytoDate = sToDate                                   'Save as will be used later

        ' Derives the API and year-first forms of the range from the entered dates; the sale
        ' readers build their API filters from the shared API date values.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        ' The flipped dates are later compared as plain strings against the yymmdd value built
        ' from each Date Started.
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        sTodaysDate = Today                                     'Get current d/m/y

        'If reporting On Order items, get the inventory items & suppliers
        If IncludeItemsOnOrder <> 0 Then
            ' On-order reporting needs the item list, because the sale readers look up each line's
            ' item through GetItemAccount. The read is skipped when InventoryItemsHaveBeenRead is
            ' already set.
            InventoryOnly = True
            If InventoryItemsHaveBeenRead = False Then
                ReadItemsByID(MaxItemSub, TotItemSub)
                If EscapeKeyPressed = True Or ExitOkay = False Then
                    Exit Sub
                End If
                FullItemsHaveBeenRead = True
            End If

            If TotItemSub = 0 Then
                sTxt = "No Items found in data file "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")                  '<<<PROMPT1F>>>
                Exit Sub

            End If
        End If
        ' Inward on-order reports need the supplier list; with no suppliers there is nothing to
        ' report, so the run stops.
        If ShipDirection = "IN" And IncludeItemsOnOrder <> 0 Then
            If SuppliersHaveBeenReadByID = False Then
                ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)                      'Read Suppliers Names etc
                If EscapeKeyPressed = True Then
                    Exit Sub
                End If
            End If

            If TotSupplSub = 0 Then
                sTxt = "No Suppliers found for this report "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Suppliers for report")               '<<<PROMPT1F>>>
                Exit Sub

            End If
        End If

        ' Inward: purchase orders and then bills are read into the purchase arrays, and
        ' TotPurchSub is checked further down.
        If ShipDirection = "IN" And IncludeItemsOnOrder <> 0 Then
            ReOrder_ReadPurchaseOrders()
        End If
        If ShipDirection = "IN" And IncludeItemsOnOrder <> 0 Then
            ReOrder_ReadPurchaseBills()
        End If
        ' Outward: customers are read first, because the sale readers drop any document whose
        ' customer UID is not found in MainCrdUID.
        If ShipDirection = "OUT" And IncludeItemsOnOrder <> 0 Then
            ReadMainCards(TotMainCrdSub)                   'Read debtors or creditors
            If TotMainCrdSub = 0 Then
                sTxt = "No Customers found for this report "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Customers for report")               '<<<PROMPT1F>>>
                Exit Sub

            End If
        End If

        If ShipDirection = "OUT" And IncludeItemsOnOrder <> 0 Then
            ReadItemSalesOrders()
        End If

        ' Invoices are added to the sale orders only when IncludeInvoices is set.
        If ShipDirection = "OUT" And IncludeItemsOnOrder <> 0 Then
            If IncludeInvoices <> 0 Then
                ReadItemSalesInvoices()
            End If
        End If
        ' Both directions check TotPurchSub, since the sale readers store their lines in the same
        ' purchase arrays that hold purchases.
        If IncludeItemsOnOrder <> 0 Then
            If ShipDirection = "IN" Then   'if reporting on items on order, is there anything there?
                If TotPurchSub = 0 Then
                    sTxt = "No Purchases found in the date range "
                    iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")              '<<<PROMPT1F>>>  
                    Exit Sub
                End If
            End If
            If ShipDirection = "OUT" Then   'if reporting on items on order, is there anything there?
                If TotPurchSub = 0 Then
                    sTxt = "No Sales found in the date range "
                    iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")              '<<<PROMPT1F>>>  
                    Exit Sub
                End If
            End If
        End If

        If UseOneShipRecord <> 0 Then   'If reporting on one Shipping Record
            ' An empty ShippingPath means no alternate location has been given yet, so
            ' FilterFileTerms asks for one before the sheet is read.
            If ShippingPath = "" Then 'If we didnt ask for the alternate location to read the Shipping data from, ask now
                FilterFileTerms.ShowDialog()
                If ExitOkay = False Then
                    Exit Sub
                End If
            End If
            ' Fills the Ship* arrays and TotShipSub, one entry per row, with ShipRecordType
            ' telling SHIPMENT, ORDER and BILL rows apart.
            ReadSingleLineShippingExcel()
        End If
        If TotShipSub = 0 Then
            sTxt = "No Shipping Records found "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Shipping Records")      '<<<PROMPT1F>>>  
            Exit Sub
        End If
        '======================================================================================
        'Present the file details
        '======================================================================================
        TotShipListsub = 0
        ' ShipmentList starts with room for 100 numbers and grows in steps of 100. The other
        ' arrays are sized by TotShipSub because they are indexed by record subscript.
        MaxShipListsub = 100
        ReDim ShipmentList(0 To MaxShipListsub)
        ReDim SelectedShipSub(0 To TotShipSub)
        ReDim AryTBItemSelected(0 To TotShipSub)
        ReDim TickBoxUID(0 To TotShipSub)

        sFromDate = sCopyFromDate                                               'Restore supplied from date
        sToDate = sCopytoDate                                                   'Restore supplied to date
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)


        ' Emptied so entries from an earlier run are not offered again.
        FilterTickBoxes.LstGroup.Items.Clear()

        '=========================================================================================================
        iNbr = 0
        ' Only SHIPMENT rows are listed, and only when Date Started is in range and the shipment
        ' number is not already in ShipmentList. The first in-range row for a number wins.
        For ShipSub = 1 To TotShipSub                                                       'process the file records
            Okay = True
            If ShipRecordType(ShipSub) <> "SHIPMENT" Then
                Continue For
            End If
            'Adjust Date Started to test against the requested dates
            sX = ShipDateStarted(ShipSub)
            ' Date Started is read as dd/mm/yyyy and rebuilt as yymmdd; for example 25/03/2024
            ' becomes 240325. The fixed width makes string comparison order the values the same
            ' way as the dates.
            sX1 = Mid(sX, 9, 2) & Mid(sX, 4, 2) & Mid(sX, 1, 2)
            If (sX1 < sFlippedFromDate Or sX1 > sFlippedToDate) Then
                Okay = False
            Else
                sX1 = ShipShipmentNo(ShipSub)
                ' Linear scan of the numbers listed so far; a match marks this row as a duplicate.
                For I = 1 To TotShipListsub
                    If ShipmentList(I) = sX1 Then
                        Okay = False
                    End If
                Next I
            End If

            If Okay Then
                TotShipListsub += 1
                If TotShipListsub > MaxShipListsub Then
                    MaxShipListsub += 100
                    ReDim Preserve ShipmentList(0 To MaxShipListsub)
                End If
                ' sX1 holds the shipment number at this point, because Okay can still be True only
                ' after the Else branch replaced the flipped date with that number.
                ShipmentList(TotShipListsub) = sX1                      'save shipment nbr
                If UseOneShipRecord <> 0 Then
                    sCrtShipFileName = "No " & ShipShipmentNo(ShipSub) & "  Date Started " & ShipDateStarted(ShipSub)
                    ' Each entry carries its record subscript, which ties a ticked box back to
                    ' AryTBItemSelected and the Ship* arrays.
                    FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sCrtShipFileName, ShipSub))
                End If

                If UseManyShipRecords <> 0 Then
                    sCrtShipFileName = ShipFileName(I)
                    FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sCrtShipFileName, ShipSub))
                End If

                iNbr += 1
            End If
        Next ShipSub


        ' iNbr counts the entries added; zero means no shipment started inside the range.
        If iNbr = 0 Then
            sTxt = "No Shipping Records found with 'Date Started' within the date range"
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Shipping Records")      '<<<PROMPT1F>>>  
            Exit Sub
        End If

        '=========================================================================================================
        FilterTickBoxes.CurrentArray = "SHIPRCD"                            'We know the report features...
        FilterTickBoxes.Text = "Shipping Records"
        FilterTickBoxes.LblHeading.Text = "Select your Records"
        ' Every entry starts ticked, so the user only needs to untick the records to leave out.
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, True)          'Force selection
        Next
        ' TotTBSub tells the dialog how many subscripts its selection array covers. The Load
        ' handler is called directly so the dialog sets itself up from these properties before it
        ' is shown.
        FilterTickBoxes.TotTBSub = TotShipSub
        FilterTickBoxes.CanPreSelect = False
        FilterTickBoxes.Showing = True
        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New EventArgs())                       'force load
        FilterTickBoxes.ShowDialog()
        '=========================================================================================================

        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If
        ' The dialog's choices are copied into SelectedShipSub, because AryTBItemSelected is
        ' shared by other lists.
        For I = 1 To TotShipSub             'Save the selected Shipping items for later
            If AryTBItemSelected(I) <> 0 Then
                SelectedShipSub(I) = True
            End If
        Next

        ' Records are walked in file order, and each ORDER or BILL row belongs to the SHIPMENT row
        ' above it. Every purchase line whose reference equals the row's order number is stamped
        ' with the shipment number and adds its amount to that shipment's ShipTotal; for example,
        ' matching lines of 100 and 50 give the shipment 150.
        For ShipSub = 1 To TotShipSub
            If ShipRecordType(ShipSub) = "SHIPMENT" Then
                sShipNbr = ShipShipmentNo(ShipSub)
                LastShipSub = ShipSub
            End If
            If ShipRecordType(ShipSub) = "ORDER" Or ShipRecordType(ShipSub) = "BILL" Then
                sCrtOrderNo = ShipOrderNo(ShipSub)

                ' A blank order number is skipped, so it cannot match purchase lines that have
                ' blank references.
                If sCrtOrderNo <> "" Then
                    For Purchsub = 1 To TotPurchSub 'Only use the orders in the current stock in record

                        If PurchRef(Purchsub) = sCrtOrderNo Then
                            PurchShipNo(Purchsub) = sShipNbr 'Save ship nbr in the purchase
                            ShipTotal(LastShipSub) += PurchAmt(Purchsub)        'Aggregate the order amount
                            ' The type is kept on the shipment, as the total is, and the type of
                            ' the last matching line wins.
                            ShipFileBillType(LastShipSub) = PurchType(Purchsub)
                        End If
                    Next
                End If
            End If
        Next ShipSub

        ' Only ticked records get a key. Each key is 26 characters of fixed-position fields, with
        ' the record subscript always in the last five.
        ReDim SortArray(0 To TotShipSub)
        SortSub = 0
        SortLen = 26
        For ShipSub = 1 To TotShipSub
            If Not SelectedShipSub(ShipSub) Then
                Continue For
            End If
            ' The shipment number is cut to 10 characters and padded on the left, so numbers of
            ' different lengths sort by value; for example, "7" sorts before "12".
            sShipNbr = Left(ShipShipmentNo(ShipSub), 10)
            Do While Len(sShipNbr) < 10
                sShipNbr = " " & sShipNbr
            Loop
            sXDate = ShipDateStarted(ShipSub)
            FlipDateNZ(sXDate)

            ' An empty type sorts as NONE. The X prefix makes bills and invoices follow NONE and
            ' ORDER in ascending order, whereas INVOICE cut to five characters would be INVOI,
            ' which sorts before ORDER. The five-character field keeps XBILL whole and cuts
            ' XINVOICE to XINVO.
            sCrtBillType = ShipFileBillType(ShipSub)
            If sCrtBillType = "" Then
                sCrtBillType = "NONE"
            End If
            If sCrtBillType = "BILL" Then
                sCrtBillType = "XBILL"
            End If
            If sCrtBillType = "INVOICE" Then
                sCrtBillType = "XINVOICE"
            End If

            SortSub += 1
            ' Mid$ copies only as many characters as the source has, so subscript 12 leaves "12
            ' " in the last five places, and Val reads that back as 12.
            sXSub = LTrim(Str(ShipSub))
            SortArray(SortSub) = Space(SortLen)
            ' Summary with SortbyDate: date in 1-6, type in 7-11, shipment in 12-21, subscript in
            ' 22-26. Otherwise the order is type, shipment, date, subscript.
            If SummaryFormat <> 0 Then
                If SortbyDate = True Then
                    Mid$(SortArray(SortSub), 1, 6) = sXDate
                    Mid$(SortArray(SortSub), 7, 5) = sCrtBillType
                    Mid$(SortArray(SortSub), 12, 10) = sShipNbr
                    Mid$(SortArray(SortSub), 22, 5) = sXSub
                Else
                    Mid$(SortArray(SortSub), 1, 5) = sCrtBillType
                    Mid$(SortArray(SortSub), 6, 10) = sShipNbr
                    Mid$(SortArray(SortSub), 16, 6) = sXDate
                    Mid$(SortArray(SortSub), 22, 5) = sXSub
                End If
            End If

            ' Detail always uses the type-first layout; when both formats are set, this overwrites
            ' the summary key.
            If DetailFormat <> 0 Then
                Mid$(SortArray(SortSub), 1, 5) = sCrtBillType
                Mid$(SortArray(SortSub), 6, 10) = sShipNbr
                Mid$(SortArray(SortSub), 16, 6) = sXDate
                Mid$(SortArray(SortSub), 22, 5) = sXSub
            End If
        Next ShipSub
        '==========================================================================================
        '   Present the selected records
        '==========================================================================================

        TotSortSub = SortSub
        ' Zero here means every shipment was unticked.
        If TotSortSub = 0 Then
            sTxt = "No Shipping Records found with 'Date Started' within the date range"
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Shipping Records")      '<<<PROMPT1F>>>  
            Exit Sub
        End If

        'Sort the array
        QSort(SortArray, 1, TotSortSub, sSortOrder)
        ' The order keys are built only when orders were read and some purchase lines exist, which
        ' is when the detail order table can have rows.
        If IncludeItemsOnOrder <> 0 And TotPurchSub > 0 Then    'if order list, prepare the orders
            ReDim SortedOrders(0 To TotShipSub)
            SortSub = 0
            SortLen = 35
            For ShipSub = 1 To TotShipSub
                If ShipRecordType(ShipSub) = "ORDER" Then
                    sShipNbr = ShipShipmentNo(ShipSub)
                    ' With Or True this test always passes, so every ORDER row gets a key whatever
                    ' shipment was selected; the output loop filters orders by shipment number
                    ' instead.
                    If sShipNbr = ShipmentList(SelectedShipmentSub) Or True Then 'bypass selectshipment check(SaveStockIn resets selection
                        sShipNbr = Left(ShipShipmentNo(ShipSub), 10)
                        Do While Len(sShipNbr) < 10
                            sShipNbr = " " & sShipNbr
                        Loop

                        ' The order number is cut and padded to 20 characters, so keys within one
                        ' shipment sort by order number.
                        sCrtOrderNo = Left(ShipOrderNo(ShipSub), 20)
                        Do While Len(sCrtOrderNo) < 20
                            sCrtOrderNo = " " & sCrtOrderNo
                        Loop
                        SortSub += 1
                        sXSub = LTrim(Str(ShipSub))
                        SortedOrders(SortSub) = Space(SortLen)
                        Mid$(SortedOrders(SortSub), 1, 10) = sShipNbr
                        Mid$(SortedOrders(SortSub), 11, 20) = sCrtOrderNo
                        Mid$(SortedOrders(SortSub), 31, 5) = sXSub
                    End If
                End If
            Next ShipSub
            TotOrderSortSub = SortSub
            QSort(SortedOrders, 1, TotOrderSortSub, sSortOrder)
        End If

        OutputFileType = "EXCEL"
        ' GetOutputFileName reports through ExitOkay; on success, output goes to an Excel file
        ' instead of a printer.
        GetOutputFileName(ExitOkay, OutputFileType)
        If ExitOkay Then
            PrintToPrinter = False
            PrintToFile = True
            ExcelFile = True
            ExcelOutputFile = True
        Else
            Exit Sub
        End If

        'For ExcelOutput, if summary, set LANDSCAPE, else PORTRAIT
        If SummaryFormat <> 0 Then
            ' Landscape suits the 14 summary columns; detail blocks fit in portrait.
            sX = "L"
        Else
            sX = "P"
        End If
        ' Writing starts at row 1, and each writer below moves XLRow on by the rows it used.
        OpenExcelFile(XLAPP, XLWB, XLWS, sX)
        XLRow = 1
        ExcelFile = True
        ShowPrtDialog = False
        For SortSub = 1 To TotSortSub
            ' The progress window is set up on the first pass, once the number of keys is known.
            If SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotSortSub
                Progress.Text = "Processing adjustments ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' With NewPageFlag off, or in summary format, the heading is written once before the
            ' first record. With it on, detail format starts each record with its own heading.
            If SortSub = 1 And (Not NewPageFlag Or SummaryFormat <> 0) Then
                DoNewPage()

            End If

            ' The record subscript is read back from the last five characters of the sorted key.
            ShipSub = Val(Right(SortArray(SortSub), 5))           'Subscript recorded at end of the string
            sShipNbr = ShipShipmentNo(ShipSub)
            sCrtShipNbr = sShipNbr
            sCrtBillType = ShipFileBillType(ShipSub)
            ' In Demo mode, unless Lorlaro is set, output stops once TotLines passes 10.
            If RunMode = "Demo" And TotLines > 10 And Not Lorlaro Then
                sTxt = "Processing ceased for an unregistered version of Sidekick"
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "Unregistered")                      '<<<PROMPT1F>>>
                Exit For
            End If

            'Excel Summary Format
            If SummaryFormat <> 0 Then             'Summary format? .Output summary details. 
                ' A leading apostrophe makes Excel store the value as text, so leading zeros
                ' survive and date-like strings are not turned into dates.
                XLWS.Cells(XLRow, "A").Value = "'" & ShipShipmentNo(ShipSub)
                XLWS.Cells(XLRow, "B").Value = "'" & ShipDateStarted(ShipSub)
                XLWS.Cells(XLRow, "C").Value = ShipStaffName(ShipSub)
                XLWS.Cells(XLRow, "D").Value = ShipSupplier(ShipSub)
                XLWS.Cells(XLRow, "E").Value = ShipStatus(ShipSub)
                XLWS.Cells(XLRow, "F").Value = ShipArrivalPort(ShipSub)
                XLWS.Cells(XLRow, "G").Value = "'" & ShipArrivalDate(ShipSub)
                XLWS.Cells(XLRow, "H").Value = ShipShipCompany(ShipSub)
                XLWS.Cells(XLRow, "I").Value = "'" & ShipConsignNo(ShipSub)
                XLWS.Cells(XLRow, "J").Value = ShipContainerNo(ShipSub)
                XLWS.Cells(XLRow, "K").Value = ShipVesselName(ShipSub)
                XLWS.Cells(XLRow, "L").Value = "'" & ShipVoyageNo(ShipSub)
                XLWS.Cells(XLRow, "M").Value = ShipTotal(ShipSub)
                XLWS.Cells(XLRow, "M").NumberFormat = "$###,##0.00"
                XLWS.Cells(XLRow, "N").Value = ShipFileBillType(ShipSub)
                ' Voyage number, total and type are right-aligned so they line up with their
                ' headings.
                XLWS.Range(XLWS.Cells(XLRow, "L"), XLWS.Cells(XLRow, "N")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                XLRow += 1
            End If

            'Excel Detail Format
            If DetailFormat <> 0 Then      'Detail format? Output full details
                ' With NewPageFlag set, each detail block restarts its page numbering; DoNewPage
                ' adds a horizontal page break and writes a new heading.
                If NewPageFlag <> 0 Then
                    NeedHdg = True
                    PageNbr = 0
                    DoNewPage()
                End If
                ' sRightCol was left by DoNewPage ("I" for detail) and limits the bold range.
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = ShippingTerm & " Record"
                XLWS.Cells(XLRow, "B").Value = "'" & ShipShipmentNo(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Status"
                XLWS.Cells(XLRow, "E").Value = ShipStatus(ShipSub)
                XLRow += 2
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = "Details"
                XLWS.Cells(XLRow, "D").Value = "Receive Details"
                XLRow += 1

                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
                XLWS.Cells(XLRow, "A").Value = "Date Started"
                XLWS.Cells(XLRow, "B").Value = "'" & ShipDateStarted(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Receiving Wharehouse"
                XLWS.Cells(XLRow, "E").Value = ShipReceiveWareHouse(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Staff Name"
                XLWS.Cells(XLRow, "B").Value = ShipStaffName(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Received Date"
                XLWS.Cells(XLRow, "E").Value = ShipReceiveDate(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Supplier"
                XLWS.Cells(XLRow, "B").Value = ShipSupplier(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Inwards No"
                XLWS.Cells(XLRow, "E").Value = ShipInwardsNo(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Departure Port"
                XLWS.Cells(XLRow, "B").Value = ShipDeparturePort(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Serial No"
                XLWS.Cells(XLRow, "E").Value = ""
                XLRow += 1


                XLWS.Cells(XLRow, "A").Value = "Departure Date"
                XLWS.Cells(XLRow, "B").Value = "'" & ShipDepartureDate(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Notes"
                XLWS.Cells(XLRow, "E").Value = ShipNotes(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Arrival Port"
                XLWS.Cells(XLRow, "B").Value = ShipArrivalPort(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Arrival Date"
                XLWS.Cells(XLRow, "B").Value = "'" & ShipArrivalDate(ShipSub)
                XLRow += 1
                XLRow += 1

                ' The carrier caption depends on direction, and it also prefixes the vessel-name
                ' label below.
                If ShipDirection = "IN" Then
                    sX = CarrierIn
                Else
                    sX = CarrierOut
                End If
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = sX
                XLWS.Cells(XLRow, "D").Value = "Values"
                XLRow += 1

                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
                XLWS.Cells(XLRow, "A").Value = sX & " Name"
                XLWS.Cells(XLRow, "B").Value = ShipVesselName(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Value In"
                ' The currency format is set on the cell before the shipment total from the
                ' linking pass is written.
                XLWS.Cells(XLRow, "E").NumberFormat = "$###,##0.00"
                XLWS.Cells(XLRow, "E").Value = ShipTotal(ShipSub)

                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Yoyage No."
                XLWS.Cells(XLRow, "B").Value = ShipVoyageNo(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Value in Euros"
                XLWS.Cells(XLRow, "E").Value = ShipValueInEuros(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Company"
                XLWS.Cells(XLRow, "B").Value = ShipShipCompany(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Invoice Amount"
                XLWS.Cells(XLRow, "E").Value = ShipInvoiceAmount(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Consignment No"
                XLWS.Cells(XLRow, "B").Value = ShipConsignNo(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Invoice Number"
                XLWS.Cells(XLRow, "E").Value = ShipInvoiceNo(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Container No"
                XLWS.Cells(XLRow, "B").Value = ShipContainerNo(ShipSub)
                XLWS.Cells(XLRow, "D").Value = "Last Change"
                XLWS.Cells(XLRow, "E").Value = ShipLastChange(ShipSub)
                XLRow += 1

                XLWS.Cells(XLRow, "A").Value = "Weight Kg"
                XLWS.Cells(XLRow, "B").Value = "'" & ShipWeight(ShipSub)
                XLWS.Cells(XLRow, "D").Value = ""
                XLWS.Cells(XLRow, "E").Value = ""

                XLRow += 1
                If Not IncludeItemsOnOrder Then
                Else

                    XLRow += 1
                    sRightCol = "I"         'was H
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True

                    XLWS.Cells(XLRow, "A").Value = "Date"
                    XLWS.Cells(XLRow, "B").Value = "ID No"
                    XLWS.Cells(XLRow, "C").Value = "Item Number"
                    XLWS.Cells(XLRow, "D").Value = "Description"
                    XLWS.Cells(XLRow, "E").Value = "Location"
                    XLWS.Cells(XLRow, "F").Value = "Quantity"
                    XLWS.Cells(XLRow, "G").Value = "Price"
                    XLWS.Cells(XLRow, "H").Value = "Total"
                    XLWS.Cells(XLRow, "I").Value = "Type"

                    XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "I")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                    XLRow += 1
                    ' XLRow has already moved on, so XLRow - 1 puts the border under the header
                    ' row.
                    XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    TotV = 0
                    OrderSubTotal = 0
                    slastOrderNo = ""
                    For Ordersub = 1 To TotOrderSortSub
                        ShipSub = Val(Right(SortedOrders(Ordersub), 5))           'Subscript recorded at end of the SortedOrders field
                        sShipNbr = ShipShipmentNo(ShipSub)
                        ' SortedOrders holds orders for every shipment, so the current shipment's
                        ' rows are picked out here.
                        If sShipNbr <> sCrtShipNbr Then             'ignore orders not in current shipmentNo
                            Continue For
                        End If
                        sCrtOrderNo = ShipOrderNo(ShipSub)

                        ' When the order number changes, the previous order's subtotal is written
                        ' under a single border in column H, and two rows are skipped.
                        If sCrtOrderNo <> slastOrderNo Then
                            If slastOrderNo <> "" Then      'not one-off
                                XLWS.Range(XLWS.Cells(XLRow - 1, "H"), XLWS.Cells(XLRow - 1, "H")).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                                XLWS.Cells(XLRow, "H").NumberFormat = "###,##0.00"
                                XLWS.Cells(XLRow, "H").Value = CStr(OrderSubTotal)
                                XLRow += 2
                            End If
                            OrderSubTotal = 0
                        End If

                        ' Every purchase line is scanned for this order number, so each order
                        ' costs one pass over the purchase arrays.
                        For Purchsub = 1 To TotPurchSub
                            If PurchRef(Purchsub) <> sCrtOrderNo Then
                                Continue For
                            End If
                            sCrtLocationIdent = PurchLocation(Purchsub)
                            GetLocationName(sCrtLocationIdent, sCrtLocationName)
                            XLWS.Cells(XLRow, "A").Value = "'" & PurchDate(Purchsub)
                            XLWS.Cells(XLRow, "B").Value = "'" & PurchRef(Purchsub)
                            XLWS.Cells(XLRow, "C").Value = "'" & PurchItemCode(Purchsub)
                            XLWS.Cells(XLRow, "D").Value = PurchDescr(Purchsub)
                            XLWS.Cells(XLRow, "E").Value = sCrtLocationName
                            XLWS.Cells(XLRow, "F").Value = CStr(PurchQty(Purchsub))
                            XLWS.Cells(XLRow, "G").Value = CStr(PurchPrice(Purchsub))
                            XLWS.Cells(XLRow, "H").Value = CStr(PurchAmt(Purchsub))
                            XLWS.Cells(XLRow, "I").Value = PurchType(Purchsub)
                            XLWS.Range(XLWS.Cells(XLRow, "G"), XLWS.Cells(XLRow, "H")).NumberFormat = "###,##0.00"
                            XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "I")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                            XLRow += 1
                            ' Each line adds to both the order subtotal and the shipment-wide
                            ' total TotV.
                            OrderSubTotal += PurchAmt(Purchsub)
                            TotV += PurchAmt(Purchsub)
                            ' Set only when a line is written, so an order with no matching
                            ' purchase lines produces no subtotal.
                            slastOrderNo = sCrtOrderNo
                        Next Purchsub
                    Next Ordersub
                    ' The last order has no following change to trigger its subtotal, so it is
                    ' written here.
                    If slastOrderNo <> "" Then
                        XLWS.Range(XLWS.Cells(XLRow - 1, "H"), XLWS.Cells(XLRow - 1, "H")).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                        XLWS.Cells(XLRow, "H").NumberFormat = "###,##0.00"
                        XLWS.Cells(XLRow, "H").Value = CStr(OrderSubTotal)
                        XLRow += 2
                    End If

                    ' The shipment total row has a double bottom border and a fill built from the
                    ' shared RGB values.
                    XLWS.Range(XLWS.Cells(XLRow - 1, "H"), XLWS.Cells(XLRow - 1, "H")).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    XLWS.Cells(XLRow, "D").Value = "Total Orders"
                    XLWS.Cells(XLRow, "H").Value = CStr(TotV)
                    XLWS.Cells(XLRow, "H").NumberFormat = "$###,##0.00"
                    XLWS.Range(XLWS.Cells(XLRow, "H"), XLWS.Cells(XLRow, "H")).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble
                    XLWS.Range(XLWS.Cells(XLRow, "H"), XLWS.Cells(XLRow, "H")).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)
                    XLRow += 2
                End If  'end of On-Order report
            End If

            ' A border under the last row written closes off each detail block.
            If DetailFormat <> 0 Then
                XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
            End If
            SomethingPrinted = True
            ' Remembers the bill type of the record just written.
            sLastBillType = ShipFileBillType(ShipSub)

        Next SortSub

        ' The message appears only when the user did not cancel at the heading and no record was
        ' written.
        If Not PrtCancelled Then
            If SomethingPrinted = 0 Then
                sTxt = "No output to print for Report "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")                      '<<<PROMPT1F>>>
            End If
        End If

        MainWrapup()

    End Sub
    Private Sub DoNewPage()
        ' TotLines restarts at zero for each new page; the demo cap in the main loop reads this
        ' count.
        TotLines = 0
        ' Direction picks the heading text and sets ShippingTerm, which the detail blocks use as
        ' their record caption.
        If ShipDirection = "IN" Then
            HdgText = "Inward " & ShippingTermIn & " Records"
            ShippingTerm = ShippingTermIn
        Else
            HdgText = "Outward " & ShippingTermOut & " Records"
            ShippingTerm = ShippingTermOut
        End If
        HdgText2 = ""

        ' sRightCol and MergeCols give the heading's width. ReportHeading receives MergeCols, and
        ' the sections below replace sRightCol for their own layouts.
        sRightCol = "D"         'was H
        MergeCols = "BD"    'was CL
        ' Old page breaks are cleared only before the first output, so breaks added for earlier
        ' records stay in place.
        If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
        ' Column number just right of sRightCol: Asc("D") is 68, so N = 68 - 64 + 1 = 5, and the
        ' vertical break falls before column E.
        N = Asc(sRightCol) - 64 + 1
        XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))
        ' Pages are fitted one page wide with no limit on height; Zoom must be False for the fit
        ' settings to apply.
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False

        ' After output has started, no heading is written unless NeedHdg asks for one.
        If SomethingPrinted <> 0 Then
            If NeedHdg = 0 Then
                NewPage = False
                Exit Sub
            End If

            ' A horizontal page break at the current row makes each record start a fresh page with
            ' its own heading.
            If NewPageFlag <> 0 Then
                XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))
                NeedHdg = True
                PageNbr = 0
            End If
        End If

        ' ReportHeading writes the heading rows, moves XLRow past them, and can set PrtCancelled,
        ' which ends this call.
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        If PrtCancelled <> 0 Then
            Exit Sub
        End If

        ' Summary format gets a column header row that matches the 14 cells the main loop writes
        ' for each record.
        If SummaryFormat <> 0 Then
            'Special heading for SHIPPING RECORDS
            If ShipDirection = "IN" Then
                sX = CarrierIn
            Else
                sX = CarrierOut
            End If
            sRightCol = "N"
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
            XLWS.Cells(XLRow, "A").Value = ShippingTerm & " Record"
            XLWS.Cells(XLRow, "B").Value = "Date Started"
            XLWS.Cells(XLRow, "C").Value = "Staff Name"
            XLWS.Cells(XLRow, "D").Value = "Supplier"
            XLWS.Cells(XLRow, "E").Value = "Status"
            XLWS.Cells(XLRow, "F").Value = "Arrival Port"
            XLWS.Cells(XLRow, "G").Value = "Arrival Date"
            XLWS.Cells(XLRow, "H").Value = "Shipping Company"
            XLWS.Cells(XLRow, "I").Value = "Consignment No"
            XLWS.Cells(XLRow, "J").Value = "Container No"
            XLWS.Cells(XLRow, "K").Value = sX & " Name"
            XLWS.Cells(XLRow, "L").Value = "Voyage No"
            XLWS.Cells(XLRow, "M").Value = "Total"
            XLWS.Cells(XLRow, "N").Value = "Type"

            ' Widths are set for the first seven columns only; the remaining columns keep their
            ' current widths.
            XLWS.Cells(XLRow, "A").ColumnWidth = 14
            XLWS.Cells(XLRow, "B").ColumnWidth = 10
            XLWS.Cells(XLRow, "C").ColumnWidth = 15
            XLWS.Cells(XLRow, "D").ColumnWidth = 20
            XLWS.Cells(XLRow, "E").ColumnWidth = 15
            XLWS.Cells(XLRow, "F").ColumnWidth = 12
            XLWS.Cells(XLRow, "G").ColumnWidth = 10

            XLWS.Cells(XLRow, "M").NumberFormat = "$###,##0.00"
            XLWS.Range(XLWS.Cells(XLRow, "L"), XLWS.Cells(XLRow, "N")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLRow += 1
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False

        End If

        ' Detail layout sets column widths, right alignment and two-decimal number formats across
        ' columns A to I, matching the order-line table.
        If DetailFormat <> 0 Then
            sRightCol = "I"
            XLWS.Cells(XLRow, "A").ColumnWidth = 15
            XLWS.Cells(XLRow, "B").ColumnWidth = 12
            XLWS.Cells(XLRow, "C").ColumnWidth = 12
            XLWS.Cells(XLRow, "D").ColumnWidth = 22
            XLWS.Range(XLWS.Cells(XLRow, "E"), XLWS.Cells(XLRow, sRightCol)).ColumnWidth = 10
            XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, sRightCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
            XLWS.Range(XLWS.Cells(XLRow, "G"), XLWS.Cells(XLRow, sRightCol)).NumberFormat = "#,##0.00"

        End If

        ' Border under the row above the current one, separating the heading from the records.
        XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
    End Sub
    Sub ReadItemSalesOrders()
        Dim XOrder As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder
        Dim XPagedOrders As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder)
        ' The service is created with the shared API configuration and tokens; the company file
        ' and credentials are passed with each request.
        Dim XOrders As New MYOB.AccountRight.SDK.Services.Sale.ItemOrderService(APIConfig, Nothing, APITokens)
        Dim XItemOrders As New Collection

        ' A reading message stays on screen while the API requests run.
        ReadingDBase.Msg.Text = "Requesting Item Order details ..."
        ReadingDBase.Show()

        Try
            ' The filter is Date from the start date up to, but not including, the day after the
            ' end date, so every time on the last day is included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"

            XPagedOrders = XOrders.GetRange(APIDataFile, sX, APICredentials)
            For Each XOrder In XPagedOrders.Items
                XItemOrders.Add(XOrder, Nothing, Nothing, Nothing)
            Next
            ' Pages are followed through NextPageLink until none is left, and every order is
            ' gathered before any is processed.
            Do While XPagedOrders.NextPageLink IsNot Nothing
                XPagedOrders = XOrders.GetRange(APIDataFile, XPagedOrders.NextPageLink.Query, APICredentials)
                For Each XOrder In XPagedOrders.Items
                    XItemOrders.Add(XOrder, Nothing, Nothing, Nothing)
                Next
            Loop
        Catch ex As Exception
            ' Any failure while fetching ends the read with a message and Okay set to False; no
            ' orders are stored.
            ReadingDBase.Close()
            sX = "No Sale Orders found"
            iMsgR = MsgBox(sX)          '<<<PROMPT1G>>> 
            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        RecCount = 0
        ReadingDBase.Close()
        For Each XOrder In XItemOrders
            ' The progress bar replaces the reading message once the total order count is known.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = XItemOrders.Count
                Progress.Text = "Reading Item Orders ..."
                Progress.Show()
                ProgressShowing = True
            End If
            Okay = True

            ' Orders already turned into invoices are skipped, since those invoices are read
            ' separately when invoices are included.
            If XOrder.Status.ToString = "ConvertedToInvoice" Then      'skip invoiced orders as they will be manually processed
                GoTo SkipOne
            End If
            ' BinarySearch needs MainCrdUID in ascending order with TotMainCrdSub entries; a
            ' result below 1 means the customer is not on file.
            sCardUID = XOrder.Customer.UID.ToString                'Get customer card for this order
            CardSub = 0
            CardSub = BinarySearch(MainCrdUID, sCardUID, TotMainCrdSub)
            If CardSub < 1 Then
                GoTo SkipOne
            End If

            sCrtUID = XOrder.UID.ToString                       'Save to speed things up later
            XSourceUID = XOrder.UID.ToString
            sJournalType = "Sale"
            sCrtRef = XOrder.Number                             'Get Invoice No
            sCrtInvNo = XOrder.Number                             'Get Invoice No
            sXDate = Left(XOrder.Date, 10)                      'Get Invoice Date
            sXMemo = XOrder.JournalMemo                         'Max 155 chars
            sXComment = XOrder.Comment                          'Max 255 chars 
            sXStatus = XOrder.Status.ToString                     'Heading status
            sXPONbr = XOrder.CustomerPurchaseOrderNumber       'Max 20 chars

            ' Orders with the ConvertedToBill status are also skipped.
            If XOrder.Status.ToString = "ConvertedToBill" Then      'ignore items that have been invoiced
                GoTo SkipOne
            End If

            ' Only one currency is handled, so the exchange rate is fixed at 1.
            XExchRate = 1           'No other currency so inital ExchRate is 1
            If XExchRate = 0 Then           'Avoid zero exchange rate errors
                XExchRate = 1
            End If
            TotV = XOrder.TotalAmount
            XTotalLines = XOrder.TotalAmount - XOrder.TotalTax
            XTotalTax = XOrder.TotalTax
            'Now to pick up the details of the sale
            For LineNbr = 0 To XOrder.Lines.Count - 1
                ' Only lines whose type name starts with "T" go on to the item lookup.
                If Left(XOrder.Lines(LineNbr).Type.ToString, 1) <> "T" Then         'N=normal L=group item and T=totalling items are also stock items
                    Continue For
                End If
                Try
                    ' A line with no job makes the Job access throw, and the catch leaves the job
                    ' code empty.
                    sCrtJobCode = UCase(XOrder.Lines(LineNbr).Job.Number)    'Extract the job code
                    JobSub = 0
                    For I = 1 To TotJobSub
                        If sCrtJobCode = JobCode(I) Then
                            JobSub = I
                            Exit For
                        End If
                    Next
                Catch
                    sCrtJobCode = ""
                End Try
                ' For the JBTRN report, lines without a known job are left out.
                If RptNo = "JBTRN" And (sCrtJobCode = "" Or JobSub = 0) Then   'For an Job report only use this job?
                    Continue For
                End If

                Try
                    ' Tax and header lines have no item, so reading the item UID throws and the
                    ' UID is left empty.
                    sCrtItemUID = XOrder.Lines(LineNbr).Item.UID.ToString       'If this is a tax line or a header, there will be no ItemNbr
                Catch ex As Exception
                    sCrtItemUID = ""
                End Try
                ' GetItemAccount sets the shared ItemSub and the item's account codes; an ItemSub
                ' below 1 means the item is not on file.
                GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                If ItemSub < 1 Then
                    Continue For
                End If
                sCrtItemCode = ItemCode(ItemSub)

                XQty = XOrder.Lines(LineNbr).ShipQuantity
                XPrice = XOrder.Lines(LineNbr).UnitPrice
                XDiscount = XOrder.Lines(LineNbr).DiscountPercent
                sXDescr = XOrder.Lines(LineNbr).Description          'This should be the item name
                If sXDescr <> "" Then
                    sXMemo = sXDescr
                End If

                ' Zero-total lines are dropped unless the item code is SHIPNBR.
                If QtyV = 0 And sCrtItemCode <> "SHIPNBR" And XOrder.Lines(LineNbr).Total = 0 Then
                    Continue For
                End If

                Try
                    ' A line without a tax code throws; it is then treated as rate 0.
                    sCrtTaxCode = XOrder.Lines(LineNbr).TaxCode.Code 'Get Tax Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)       'Get the tax rate and control account
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                ' With a 15 rate, a tax-inclusive total of 115 gives 100 excluding tax; a
                ' tax-exclusive total of 100 gives 115 including tax.
                TrnTotal = XOrder.Lines(LineNbr).Total            'T=taxinclusive
                If XOrder.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                ' Both amounts are rounded to 2 decimals before they are stored.
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                ForeignCOS = 0
                ForeignLineTotal = ForeignLineTotal
                If XOrder.IsTaxInclusive Then
                    ForeignInclAmt = ForeignLineTotal
                    ForeignExclAmt = ForeignLineTotal / (100 + XTaxRate) * 100
                    ForeignUnitPrice = ForeignUnitPrice / (100 + XTaxRate) * 100
                Else
                    ForeignInclAmt = ForeignLineTotal * (100 + XTaxRate) / 100
                    ForeignExclAmt = ForeignLineTotal
                End If
                Roundup(ForeignInclAmt, 2)
                Roundup(ForeignExclAmt, 2)
                ForeignGST = ForeignInclAmt - ForeignExclAmt

                'if processing an order for stock, save it
                If sIncomeAcCode <> "" Then        'for a sale
                    sCrtAcCode = sIncomeAcCode
                    XAmount = TrnExclAmt
                    sPurchasetype = "ORDER"
                    DT_UpdatePurchaseArrays()
                End If
            Next
' Skipped orders jump here, so the progress count still advances. DoEvents lets the Escape key
' register, and the loop stops when it is pressed.
SkipOne:
            RecCount += 1
            Progress.PBar.Value = RecCount
            System.Windows.Forms.Application.DoEvents()
            If EscapeKeyPressed Then
                Exit For
            End If
        Next
        ' The progress window is closed only if it was opened, which does not happen when no
        ' orders came back.
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
    End Sub

    Sub ReadItemSalesInvoices()
        ' These shared settings are set before reading: date-ordered sales, invoice status "I",
        ' and the INV target table.
        RecCount = 0
        SalesByDate = True
        SalesBySource = False
        sInvoiceStatus = "I"
        TargetTable = "INV"

        ReadingDBase.Msg.Text = "Requesting Item Invoice details ..."
        ReadingDBase.Show()

        Dim XInvoice As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice
        Dim XPagedInvoices As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice)
        Dim XInvoices As New MYOB.AccountRight.SDK.Services.Sale.ItemInvoiceService(APIConfig, Nothing, APITokens)
        Dim XItemInvoices As New Collection

        Try
            ' Same date filter as for sale orders: from the start date up to, but not including,
            ' the day after the end date.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            XPagedInvoices = XInvoices.GetRange(APIDataFile, sX, APICredentials)
            For Each XInvoice In XPagedInvoices.Items
                XItemInvoices.Add(XInvoice, Nothing, Nothing, Nothing)
            Next
            ' All pages are followed through NextPageLink before any invoice is processed.
            Do While XPagedInvoices.NextPageLink IsNot Nothing
                XPagedInvoices = XInvoices.GetRange(APIDataFile, XPagedInvoices.NextPageLink.Query, APICredentials)
                For Each XInvoice In XPagedInvoices.Items
                    XItemInvoices.Add(XInvoice, Nothing, Nothing, Nothing)
                Next
            Loop
        Catch ex As Exception
            ' Any failure while fetching ends the read with a message and Okay set to False.
            sX = "No Sale Invoices found"
            iMsgR = MsgBox(sX)          '<<<PROMPT1G>>>

            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        RecCount = 0
        For Each XInvoice In XItemInvoices

            ' The reading message is swapped for a progress bar sized to the invoice count.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = XItemInvoices.Count
                Progress.Text = "Reading Item Invoices ..."
                Progress.Show()
                ProgressShowing = True

            End If

            ' Invoices for customers not found by BinarySearch in the sorted MainCrdUID list are
            ' skipped.
            XCardUID = XInvoice.Customer.UID.ToString                'Get customer card for this order
            CardSub = 0
            CardSub = BinarySearch(MainCrdUID, XCardUID, TotMainCrdSub)
            If CardSub < 1 Then
                GoTo SkipOne
            End If

            sCrtUID = XInvoice.UID.ToString                   'Save to speed things up later
            XSourceUID = XInvoice.UID.ToString

            sJournalType = "Sale"
            sCrtRef = XInvoice.Number                             'Get Invoice No
            sCrtInvNo = XInvoice.Number                             'Get Invoice No
            sXDate = Left(XInvoice.Date, 10)                      'Get Invoice Date
            sXMemo = XInvoice.JournalMemo                         'Max 155 chars
            sXComment = XInvoice.Comment                          'Max 255 chars
            sXStatus = XInvoice.Status.ToString

            sXPONbr = XInvoice.CustomerPurchaseOrderNumber       'Max 20 chars

            ' Only one currency is handled, so the exchange rate stays at 1.
            XExchRate = 1           'No other currency so inital ExchRate is 1
            If XExchRate = 0 Then           'Avoid zero exchange rate errors
                XExchRate = 1
            End If
            TotV = XInvoice.TotalAmount
            XTotalLines = XInvoice.TotalAmount - XInvoice.TotalTax
            XTotalTax = XInvoice.TotalTax
            'Now to pick up the details of the sale
            For LineNbr = 0 To XInvoice.Lines.Count - 1
                ' As with orders, only lines whose type name starts with "T" are considered.
                If Left(XInvoice.Lines(LineNbr).Type.ToString, 1) <> "T" Then         'N=normal L=group item and T=totalling item
                    Continue For
                End If
                Try
                    sCrtItemUID = XInvoice.Lines(LineNbr).Item.UID.ToString       'If this is a tax line or a header, there will be no ItemNbr
                Catch ex As Exception
                    sCrtItemUID = ""
                End Try
                ' A line whose item is not found through GetItemAccount (ItemSub below 1) is
                ' skipped.
                GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                If ItemSub < 1 Then
                    Continue For
                End If
                sCrtItemCode = ItemCode(ItemSub)
                sXDate = XInvoice.Date
                'Filter invoices by date selection
                sXFromDate = Mid(sXDate, 7, 4) & Mid(sXDate, 4, 2) & Mid(sXDate, 1, 2)

                XQty = XInvoice.Lines(LineNbr).ShipQuantity
                XPrice = XInvoice.Lines(LineNbr).UnitPrice
                XDiscount = XInvoice.Lines(LineNbr).DiscountPercent
                sXDescr = XInvoice.Lines(LineNbr).Description          'This should be the item name
                If sXDescr <> "" Then
                    sXMemo = sXDescr
                End If
                ' Zero-total lines are dropped unless the item is SHIPNBR.
                If QtyV = 0 And sCrtItemCode <> "SHIPNBR" And XInvoice.Lines(LineNbr).Total = 0 Then
                    Continue For
                End If
                ' A line without a tax code is treated as rate 0.
                Try
                    sCrtTaxCode = XInvoice.Lines(LineNbr).TaxCode.Code    'Get Tax Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)       'Get the tax rate and control account
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                ' For tax-inclusive invoices, the unit price is reduced to its tax-exclusive value
                ' with the same formula as the line total.
                TotV = XInvoice.Lines(LineNbr).UnitPrice            'T=taxinclusive
                TrnTotal = XInvoice.Lines(LineNbr).Total            'T=taxinclusive
                If XInvoice.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnTotal / (100 + XTaxRate) * 100
                    TotV = TotV / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                ' Sales, cost and profit are worked out per line from the tax-exclusive amount and
                ' the line's cost of goods sold.
                TotSales = TrnExclAmt

                TotCost = XInvoice.Lines(LineNbr).CostOfGoodsSold
                TotProfit = TotSales - TotCost
                'if processing an invoice for stock, save it
                If sIncomeAcCode <> "" Then        'for a sale
                    sCrtAcCode = sIncomeAcCode
                    XAmount = TrnExclAmt
                    sPurchasetype = "INVOICE"
                    DT_UpdatePurchaseArrays()
                End If
            Next
' Skipped invoices still advance the progress count.
SkipOne:
            RecCount += 1
            Progress.PBar.Value = RecCount
            ' DoEvents runs only every EventInterval invoices, which keeps the window responsive
            ' without paying its cost on every record.
            If RecCount Mod EventInterval = 0 Then
                System.Windows.Forms.Application.DoEvents()
            End If
        Next
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
    End Sub


End Module
