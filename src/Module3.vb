' Builds an Excel report that lists inventory items against shipping records, in the IN or OUT
' direction held in ShipDirection. ShippingItems collects the filters and date range through
' dialogs and loads items and transaction lines into shared arrays. It reads the shipping workbook
' and links each transaction line to a shipment: it looks up the line's ORDER record, then the
' SHIPMENT record with the same shipment number. After the user ticks items, it builds a
' fixed-width key per item or per shipment order, sorts the keys with QSort and writes rows to the
' worksheet. DoNewPage places its headings by the column letter fields, so those fields must be
' assigned before it is first called.
Imports Microsoft.Office.Interop

Module Module3
    ''' <summary>
    ''' Indexed by item subscript from 1 to TotItemSub. It holds -1 once any transaction line for
    ''' the item matched an ORDER shipping record, and 0 otherwise. Only 0 and -1 may be stored,
    ''' because the code tests it both with &lt;&gt; 0 and with bitwise Not, and only those two
    ''' values make the two tests exact opposites.
    ''' </summary>
    Private ItemOrdered() As Short
    ''' <summary>
    ''' Worksheet column letters for each report field, assigned in ShippingItems from the layout
    ''' mode and read by DoNewPage. In shipment mode OrderNoCol, OrderDateCol, QtyCol and
    ''' InvoicedCol are not reassigned.
    ''' </summary>
    Private ShipNoCol As String
    Private CompanyCol As String
    Private ConsignmentNoCol As String
    Private OrderNoCol As String
    Private OrderDateCol As String
    Private ArriveDateCol As String
    Private ArrivePortCol As String
    Private ReceivedDateCol As String
    Private QtyCol As String
    Private InvoicedCol As String
''' <summary>
''' RptNo is not read in this routine. Every early Exit Sub leaves whatever arrays and flags were
''' loaded up to that point.
''' </summary>
Public Sub ShippingItems(ByRef RptNo As String)

    ' Resets the report counters and flags that the heading and output routines share, so totals
    ' and page state from an earlier report do not carry into this one.
    MaxArySub = 0
    NbrWdth = 11
    NeedHdg = True
    NewPage = False
    PageNbr = 0
    PrnCopies = 0
    PrnOrient = 1
    PrtCancelled = False
    ShowPrtDialog = True
    SomethingPrinted = False
    TotLines = 0
    TotArySub = 0
    TotTaxSub = 0
    TotLines = 0
    TotLocnSub = 0
    TotOnHandQty = 0
    TotOnHandVal = 0
    TotPurchSub = 0
    MaxPurchSub = 0
    sLastItemCode = ""
    sLastShipNbr = ""

    ' Each dialog reports its outcome through the shared ExitOkay flag, so the flag must be tested
    ' right after each ShowDialog.
    FilterShipItems.ShowDialog()
    If ExitOkay = False Then
        Exit Sub
    End If

    FilterFileLocation.ShowDialog()
    If ExitOkay = False Then
        Exit Sub
    End If
    ' As in ShippingRecords, the workbook chosen above is read as one shipping record file.
    UseOneShipRecord = True

    ' Set True here, so every block below that depends on it always runs in this report.
    IncludeItemsOnOrder = True

    TitleforDateRange = "Enter the date range for Shipping 'Date Started'"

    ' Both date dialogs return the range through the same shared fields, so the code after this If
    ' does not depend on which dialog was shown.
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
    ' Derives the other date forms, including the flipped forms, from the chosen range, for the
    ' readers that follow.
    SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
    GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
    sTodaysDate = Today()

    'read items here
    If ShipDirection = "IN" Then
        If SuppliersHaveBeenReadByID = False Then
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
            If EscapeKeyPressed = True Then
                Exit Sub
            End If
        End If
        ' Suppliers may have been loaded by an earlier report. The count is checked even when no
        ' read was done here.
        If TotSupplSub = 0 Then
            sTxt = "No Suppliers found for this report "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Suppliers for report")
            Exit Sub
        End If
    End If

    InventoryOnly = True
    ' Items are read only once per session while InventoryItemsHaveBeenRead is false. TotItemSub
    ' sizes ItemOrdered and the tick-box arrays below.
    If InventoryItemsHaveBeenRead = False Then
        ReadItemsByID(MaxItemSub, TotItemSub)
        If EscapeKeyPressed = True Or ExitOkay = False Then
            Exit Sub
        End If
        FullItemsHaveBeenRead = True
    End If
    If TotItemSub = 0 Then
        sTxt = "No Items found in data file "
        iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
        Exit Sub
    End If
    ' ReDim clears every element to 0, so each item starts as not ordered.
    ReDim ItemOrdered(TotItemSub)

    If ShipDirection = "IN" Then
        'read purchases here
        ReOrder_ReadPurchaseOrders()

        ' This check stops early only in detail format. The unconditional TotPurchSub check
        ' further down covers both formats.
        If TotPurchSub = 0 And DetailFormat Then
            sTxt = "No Purchases found in the date range "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            Exit Sub
        End If
    End If

    If ShipDirection = "IN" Then
        'read prior purchases here
        ReOrder_ReadPurchaseBills()
    End If
    If ShipDirection = "OUT" And IncludeItemsOnOrder Then
        ReadMainCards(TotMainCrdSub)
        If TotMainCrdSub = 0 Then
            sTxt = "No Customers found for this report "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Customers for report")
            Exit Sub
        End If
    End If
    If ShipDirection = "OUT" Then
        ReadItemSalesOrders()
    End If
    If ShipDirection = "OUT" Then
        ReadItemSalesInvoices()
    End If
    If ShipDirection = "IN" Then
        If TotPurchSub = 0 Then
            sTxt = "No Purchases found in the date range "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            Exit Sub
        End If
    End If
    ' The OUT direction also tests TotPurchSub, because the shipment linking and row output below
    ' read only the Purch arrays.
    If ShipDirection = "OUT" Then
        If TotPurchSub = 0 Then
            sTxt = "No Sales found in the date range "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            Exit Sub
        End If
    End If
    ' UseOneShipRecord is True at this point, so the shipping workbook is always read. The terms
    ' dialog is shown only when no ShippingPath is known yet.
    If UseOneShipRecord <> 0 Then
        If ShippingPath = "" Then
            FilterFileTerms.ShowDialog()
            If ExitOkay = False Then
                Exit Sub
            End If
        End If
        ReadSingleLineShippingExcel()
    End If

    'try to get the shipment record details for each order
    For Purchsub = 1 To TotPurchSub
        ' For each transaction line, finds the ORDER shipping records that carry its order number.
        ' The shipment number on each such record then leads to the SHIPMENT details.
        sCrtOrderNo = PurchRef(Purchsub)
        ItemSub = PurchItemSub(Purchsub)
        sCrtItemCode = ItemCode(ItemSub)
        For I = 1 To TotShipSub
            If ShipRecordType(I) = "ORDER" And ShipOrderNo(I) = sCrtOrderNo Then
                sShipNbr = ShipShipmentNo(I)
                ' Every SHIPMENT record with the matching number is copied onto the line, so if
                ' there are several, the last one wins. If none exists, the line keeps empty
                ' shipment fields.
                For ShipSub = 1 To TotShipSub
                    If ShipRecordType(ShipSub) = "SHIPMENT" And ShipShipmentNo(ShipSub) = sShipNbr Then
                        PurchShipNo(Purchsub) = ShipShipmentNo(ShipSub)
                        PurchCompany(Purchsub) = ShipShipCompany(ShipSub)
                        PurchVessel(Purchsub) = ShipVesselName(ShipSub)
                        PurchArrivalPort(Purchsub) = ShipArrivalPort(ShipSub)
                        PurchArrivalDate(Purchsub) = ShipArrivalDate(ShipSub)
                        PurchConsignNo(Purchsub) = ShipConsignNo(ShipSub)
                    End If
                Next
                ' The item is marked as ordered once any ORDER record matches, even if no SHIPMENT
                ' record was found.
                ItemSub = PurchItemSub(Purchsub)
                ItemOrdered(ItemSub) = -1
            End If
        Next
    Next

    ' These arrays are sized to TotItemSub, with one entry per item subscript. AryTBItemSelected
    ' is read below with nonzero meaning the item was ticked.
    ReDim AryTBItemSelected(TotItemSub)
    ReDim TickBoxUID(TotItemSub)

    ' Each list entry carries its ItemSub, so the ticked entries can be mapped back to item
    ' subscripts whatever order the list shows.
    FilterTickBoxes.LstGroup.Items.Clear()
    For ItemSub = 1 To TotItemSub
        sCrtItemCode = ItemCode(ItemSub)
        sCrtItemDescr = ItemName(ItemSub)
        sX = sCrtItemCode & "  " & sCrtItemDescr
        FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sX, ItemSub))
    Next

    'do filter for items to select
Again1:

    FilterTickBoxes.CurrentArray = "SHIPITEM"
    FilterTickBoxes.Text = "Inventory Items"
    FilterTickBoxes.LblHeading.Text = "Select your Items"

    ' All boxes are ticked again on every pass, including a return to Again1 after an empty
    ' selection.
    For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
        FilterTickBoxes.LstGroup.SetItemChecked(I, True)
    Next
    FilterTickBoxes.TotTBSub = TotItemSub
    FilterTickBoxes.CanPreSelect = False
    FilterTickBoxes.Showing = True

    ' The form's load handler is called directly before ShowDialog, so its setup runs with the
    ' CurrentArray and TotTBSub values set just above.
    FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())

    FilterTickBoxes.ShowDialog()
    If ExitOkay = False Then
        MainWrapup()
        Exit Sub
    End If

    ' With nothing ticked, the dialog is shown again rather than leaving the routine.
    If NbrSelected = 0 Then
        sTxt = "Please select some Items"
        iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Items selected")
        GoTo Again1
    End If

    'establish the printed column positions
    sX = "ABCDEFGHIJKL"
    ' Column letters are taken in order from sX. Item mode uses A to J, with ShipNoCol at A and
    ' InvoicedCol at J, so sRightCol is J. Shipment mode uses A to F, so sRightCol is F.
    NextCol = 1

    If SortbyItem = True Then
        ShipNoCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        CompanyCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ConsignmentNoCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        OrderNoCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        OrderDateCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ArriveDateCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ArrivePortCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ReceivedDateCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        QtyCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        InvoicedCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        sRightCol = InvoicedCol
    End If

    If SortbyItem = False Then
        ShipNoCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        CompanyCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ConsignmentNoCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ArriveDateCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ArrivePortCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ReceivedDateCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        sRightCol = ReceivedDateCol
    End If


    ' With no font chosen, the font is 9. Saved PTLines page lengths override the defaults.
    ' Otherwise 66 portrait and 48 landscape lines apply only when the font is 9.
    If BodyFont = 0 Then
        BodyFont = 9
    End If
    If PTLines > 0 Then
        PtrtLines = PTLines
        LscpLines = LSLines
    Else
        If BodyFont = 9 Then
            PtrtLines = 66
            LscpLines = 48
        End If
    End If

    RptLines = PtrtLines
    PrnOrient = 1

    If IncludeItemsOnOrder Then
        If SortbyItem = True Then
            ' Item key, 26 characters: position 1 is a group flag, positions 2 to 21 the item code
            ' cut to 20 characters, and positions 22 to 26 the item subscript. For example,
            ' ordered item WIDGET at subscript 7 gives "1WIDGET", padded, then "7" at position 22.
            ReDim SortArray(TotItemSub)
            SortSub = 0
            SortLen = 26
            For ItemSub = 1 To TotItemSub
                If AryTBItemSelected(ItemSub) <> 0 Then
                    Okay = True
                    sCrtItemCode = Left(ItemCode(ItemSub), 20)

                    ' Ordered items get group 1. Unordered items get group 2, and only when
                    ' ShowNoShipments is set; otherwise they are dropped.
                    If ItemOrdered(ItemSub) <> 0 Then
                        sX = "1"
                    End If
                    If Not ItemOrdered(ItemSub) Then
                        If ShowNoShipments <> 0 Then
                            sX = "2"
                        Else
                            Okay = False
                        End If
                    End If
                    'check if the item was ordered
                    If Okay = True Then
                        SortSub = SortSub + 1
                        ' Str puts a leading space before a positive number, which LTrim removes.
                        ' A Mid assignment writes only as many characters as fit, so subscripts
                        ' must stay within 5 digits.
                        sXSub = LTrim(Str(ItemSub))
                        SortArray(SortSub) = Space(SortLen)
                        Mid(SortArray(SortSub), 1, 1) = sX
                        Mid(SortArray(SortSub), 2, 20) = sCrtItemCode
                        Mid(SortArray(SortSub), 22, 5) = sXSub
                    End If

                End If
            Next
        End If
        If SortbyItem = False Then
            ' Shipment key, 30 characters: shipment number cut to 10 characters, order number cut
            ' to 15, then the subscript of the ORDER record at positions 26 to 30. Keys sort by
            ' shipment and then by order.
            ReDim SortArray(TotShipSub)
            SortSub = 0
            SortLen = 30
            For ShipSub = 1 To TotShipSub
                If ShipRecordType(ShipSub) = "ORDER" Then
                    sShipNbr = Left(ShipShipmentNo(ShipSub), 10)
                    ' The order number is cut to 15 characters before it is compared with
                    ' PurchRef, so a longer reference only matches a PurchRef equal to its first
                    ' 15 characters.
                    sCrtOrderNo = Left(ShipOrderNo(ShipSub), 15)
                    Okay = False
                    For Purchsub = 1 To TotPurchSub
                        ' An ORDER record is kept only if at least one transaction line with its
                        ' order number belongs to a ticked item.
                        If PurchRef(Purchsub) = sCrtOrderNo Then
                            ItemSub = PurchItemSub(Purchsub)
                            If AryTBItemSelected(ItemSub) <> 0 Then
                                Okay = True
                                Exit For
                            End If
                        End If
                    Next
                    'check if the item was ordered
                    If Okay = True Then
                        SortSub = SortSub + 1
                        sXSub = LTrim(Str(ShipSub))
                        SortArray(SortSub) = Space(SortLen)
                        Mid(SortArray(SortSub), 1, 10) = sShipNbr
                        Mid(SortArray(SortSub), 11, 15) = sCrtOrderNo
                        Mid(SortArray(SortSub), 26, 5) = sXSub
                    End If
                End If
            Next
        End If

        TotSortSub = SortSub

        If TotSortSub = 0 Then
            sTxt = "No Items found  "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Items Found")
            Exit Sub
        End If

    End If

    ' 1S is a Short literal for the first subscript. Only entries 1 to TotSortSub are sorted; the
    ' rest of SortArray is left out.
    QSort(SortArray, 1S, TotSortSub, sSortOrder)

    OutputFileType = "EXCEL"
    GetOutputFileName(ExitOkay, OutputFileType)
    If ExitOkay = True Then
        PrintToPrinter = False
        PrintToFile = True
        ExcelFile = True
        ExcelOutputFile = True
    Else
        Exit Sub
    End If

    ' Output always goes to a new Excel workbook, and rows are tracked in XLRow from the top of
    ' the sheet.
    OpenExcelFile(XLAPP, XLWB, XLWS, "L")
    XLRow = 1

    ExcelFile = True
    ShowPrtDialog = False
    'write out the array items        
    For SortSub = 1 To TotSortSub

        ' The progress bar is set up on the first key, once TotSortSub is known.
        If SortSub = 1 Then
            With Progress.PBar
                .Minimum = 0
                .Maximum = TotSortSub
            End With
            Progress.Text = "Processing adjustments ..."
            Progress.Show()
            ProgressShowing = True
        End If

        ' The page setup, heading and column titles are written before the first data row.
        ' DoNewPage is not called when NewPageFlag is set.
        If SortSub = 1 And Not NewPageFlag Then
            DoNewPage()
        End If

        ' In Demo run mode, output stops once TotLines passes 10 unless Lorlaro is set. Rows
        ' already written stay in the sheet.
        If RunMode = "Demo" And TotLines > 10 And Not Lorlaro Then
            sTxt = "Processing ceased for an unregistered version of Sidekick"
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "Unregistered")
            Exit For
        End If

        If SortbyItem = True Then
            ' The item subscript and group flag are read back from the fixed positions of the key.
            ' Val ignores the trailing padding, so "7    " gives 7.
            ItemSub = Val(Right(SortArray(SortSub), 5))
            sX = Left(SortArray(SortSub), 1)
            ' Group 2 items, which have no shipments, each get a blank row above them. Group 1
            ' items get a blank row only when the code changes from a previous item.
            If sX = "2" Then
                XLRow = XLRow + 1
                'next line
            End If
            sCrtItemCode = ItemCode(ItemSub)
            sCrtItemName = ItemName(ItemSub)
            If sCrtItemCode <> sLastItemCode Then
                If sLastItemCode <> "" And sX = "1" Then
                    XLRow = XLRow + 1
                End If
            End If
            ' Ordered items get a bold code and name row. With the extra row step below, a blank
            ' row then sits between that row and its shipment lines.
            If ItemOrdered(ItemSub) <> 0 Then
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "B")).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = sCrtItemCode
                XLWS.Cells(XLRow, "B").Value = sCrtItemName
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "B")).Font.Bold = False
            End If

            ' Unordered items take a single row, and Continue For skips the bookkeeping at the end
            ' of the loop. If only such rows are written, SomethingPrinted stays False and the
            ' no-output message appears.
            If Not ItemOrdered(ItemSub) Then
                XLWS.Cells(XLRow, "A").Value = sCrtItemCode
                XLWS.Cells(XLRow, "B").Value = sCrtItemName
                XLWS.Cells(XLRow, "D").Value = "No Shipments found"
                XLRow = XLRow + 1
                Continue For
            End If
            XLRow = XLRow + 1
            For Purchsub = 1 To TotPurchSub
                ' Only lines for this item code that were linked to a shipment are listed.
                If PurchItemCode(Purchsub) = sCrtItemCode And
                PurchShipNo(Purchsub) <> "" Then
                    XLWS.Cells(XLRow, ShipNoCol).Value = "Shipment No " & PurchShipNo(Purchsub)
                    ' The leading apostrophe makes Excel store the value as text as typed, keeping
                    ' leading zeros and stopping dates or numbers from being converted.
                    XLWS.Cells(XLRow, CompanyCol).Value = "'" & PurchCompany(Purchsub)
                    XLWS.Cells(XLRow, ConsignmentNoCol).Value = "'" & PurchConsignNo(Purchsub)
                    XLWS.Cells(XLRow, OrderNoCol).Value = "'" & PurchRef(Purchsub)
                    XLWS.Cells(XLRow, OrderDateCol).Value = "'" & PurchDate(Purchsub)
                    XLWS.Cells(XLRow, ArriveDateCol).Value = PurchArrivalDate(Purchsub)
                    XLWS.Cells(XLRow, ArrivePortCol).Value = PurchArrivalPort(Purchsub)
                    XLWS.Cells(XLRow, ReceivedDateCol).Value = ""
                    ' A line of type ORDER puts its quantity in the On Order column. Every other
                    ' type puts it in the Inventory column.
                    If PurchType(Purchsub) = "ORDER" Then
                        XLWS.Cells(XLRow, QtyCol).Value = CStr(PurchQty(Purchsub))
                    Else
                        XLWS.Cells(XLRow, InvoicedCol).Value = CStr(PurchQty(Purchsub))
                    End If
                    XLRow = XLRow + 1
                End If
            Next
        End If
        If SortbyItem = False Then
            ' OrderSub is the subscript of the ORDER shipping record, and RTrim strips the key
            ' padding from the order number.
            OrderSub = Val(Right(SortArray(SortSub), 5))
            sShipNbr = ShipShipmentNo(OrderSub)
            sCrtOrderNo = RTrim(Mid(SortArray(SortSub), 11, 15))

            ' Finds the first SHIPMENT record for the shipment. If none exists, ShipSub stays 0,
            ' and the header reads element 0 of the Ship arrays.
            ShipSub = 0
            For I = 1 To TotShipSub
                If ShipRecordType(I) = "SHIPMENT" And ShipShipmentNo(I) = sShipNbr Then
                    ShipSub = I
                    Exit For
                End If
            Next

            ' A new shipment starts a new block. After the first block, the blank row below the
            ' previous block gets a bottom border, and one more blank row follows before the new
            ' header.
            If sShipNbr <> sLastShipNbr Then
                If sLastShipNbr <> "" Then
                    XLRow = XLRow + 1
                    XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                    XLRow = XLRow + 1
                End If
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "B")).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = "Shipment " & sShipNbr
                XLWS.Cells(XLRow, CompanyCol).Value = ShipShipCompany(ShipSub)
                XLWS.Cells(XLRow, ConsignmentNoCol).Value = ShipConsignNo(ShipSub)
                XLWS.Cells(XLRow, ArriveDateCol).Value = ShipArrivalDate(ShipSub)
                XLWS.Cells(XLRow, ArrivePortCol).Value = ShipArrivalPort(ShipSub)
                XLWS.Cells(XLRow, ReceivedDateCol).Value = ""
                'next line
                XLRow = XLRow + 2
                ' The shipment header is followed by one blank row and then a bold title row over
                ' the fixed columns A to I. These columns are not the letter fields, since the
                ' detail rows use their own layout.
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "B")).Font.Bold = False
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "I")).Font.Bold = True
                XLWS.Cells(XLRow, "A").Value = "Date"
                XLWS.Cells(XLRow, "B").Value = "Order No"
                XLWS.Cells(XLRow, "C").Value = "Item Number"
                XLWS.Cells(XLRow, "D").Value = "Description"
                XLWS.Cells(XLRow, "E").Value = "Location"
                XLWS.Cells(XLRow, "F").Value = "Quantity"
                XLWS.Cells(XLRow, "G").Value = "Price"
                XLWS.Cells(XLRow, "H").Value = "Total"
                XLWS.Cells(XLRow, "I").Value = "Type"
                XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "I")).ColumnWidth = 11
                XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "I")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                'next line
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "I")).Font.Bold = False
            End If


            ' Once sLastOrderNo is non-empty, each order is preceded by a blank row, including the
            ' first order under a new shipment header.
            If sCrtOrderNo <> "" Then
                If sLastOrderNo <> "" Then
                    'next line
                    XLRow = XLRow + 1
                End If
            End If
            ' Lists every transaction line of this order whose item was ticked. Lines for unticked
            ' items on the same order are left out.
            For Purchsub = 1 To TotPurchSub
                If PurchRef(Purchsub) = sCrtOrderNo Then
                    ItemSub = PurchItemSub(Purchsub)
                    If AryTBItemSelected(ItemSub) <> 0 Then
                        sCrtLocationIdent = PurchLocation(Purchsub)
                        ' Looks up the location name from the line's location identifier, for
                        ' column E.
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
                        ' The currency format applies to the price and total cells of this row
                        ' only.
                        XLWS.Range(XLWS.Cells(XLRow, "G"), XLWS.Cells(XLRow, "H")).NumberFormat = "###,##0.00"
                        XLWS.Range(XLWS.Cells(XLRow, "F"), XLWS.Cells(XLRow, "I")).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                        XLRow = XLRow + 1
                    End If
                End If
            Next

        End If

        ' These values decide the blank rows and block breaks for the next key, so they must be
        ' updated after each key is written.
        SomethingPrinted = True
        sLastItemCode = sCrtItemCode
        sLastShipNbr = sShipNbr
        sLastOrderNo = sCrtOrderNo

    Next
    If Not PrtCancelled Then
        If SomethingPrinted Then
            ' In shipment mode the last block is closed with the same bottom border that separates
            ' earlier blocks.
            If SortbyItem = False Then
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            End If
        Else
            sTxt = "No output to print for Report "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
        End If
    End If
    MainWrapup()
    Exit Sub

End Sub

''' <summary>
''' Writes the page setup, report heading and column titles at XLRow and leaves XLRow on the first
''' data row. It reads the column letter fields and sRightCol, so they must be assigned before the
''' first call.
''' </summary>
Private Sub DoNewPage()

    ' Resets the line count for the new page; it is also passed to ReportHeading.
    TotLines = 0

    If ShipDirection = "IN" Then
        HdgText = "Inward Item Status"
        ShippingTerm = ShippingTermIn
    Else
        HdgText = "Outward Item Status"
        ShippingTerm = ShippingTermOut
    End If

    HdgText2 = ""
    MergeCols = "CF"

    ' Page breaks are cleared only before any data is written, so breaks added later in the same
    ' report are kept.
    If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
    ' Turns the rightmost letter into the column just past it. For example, "J" gives 74 - 64 + 1
    ' = 11, column K. This works only because sRightCol is a single uppercase letter.
    N = Asc(sRightCol) - 64 + 1
    XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))
    ' Zoom must be False for the FitToPages settings to take effect. The sheet then prints one
    ' page wide and as many pages tall as needed.
    XLWS.PageSetup.FitToPagesTall = False
    XLWS.PageSetup.FitToPagesWide = 1
    XLWS.PageSetup.Zoom = False

    ' After data has been written, the routine returns without a heading unless NeedHdg is set.
    ' With NewPageFlag set, a page break is added and the page count restarts.
    If SomethingPrinted Then
        If NeedHdg = False Then
            NewPage = False
            Exit Sub
        End If
        If NewPageFlag Then
            XLWS.HPageBreaks.Add(XLWS.Cells(XLRow, 14))
            NeedHdg = True
            PageNbr = 0
        End If
    End If

    ' ReportHeading writes the heading rows and reports a cancelled print through PrtCancelled. In
    ' that case no column titles are written.
    ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
    If PrtCancelled Then
        Exit Sub
    End If
    If ShipDirection = "IN" Then
        sX = CarrierIn
    Else
        sX = CarrierOut
    End If

    ' The column titles match the data layout chosen in ShippingItems, so each mode writes only
    ' the columns it assigned.
    If SortbyItem = True Then

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, ShipNoCol).Value = "Shipment No."
        XLWS.Cells(XLRow, CompanyCol).Value = "Company"
        XLWS.Cells(XLRow, ConsignmentNoCol).Value = "Consignment"
        XLWS.Cells(XLRow, OrderNoCol).Value = "Order No"
        XLWS.Cells(XLRow, OrderDateCol).Value = "Order Date"
        XLWS.Cells(XLRow, ArriveDateCol).Value = "Arrival Date"
        XLWS.Cells(XLRow, ArrivePortCol).Value = "Arrival Port"
        XLWS.Cells(XLRow, ReceivedDateCol).Value = "Received"
        XLWS.Cells(XLRow, QtyCol).Value = "On Order"
        XLWS.Cells(XLRow, InvoicedCol).Value = "Inventory"

        ' Setting ColumnWidth on one cell sets the width of its whole column.
        XLWS.Cells(XLRow, ShipNoCol).ColumnWidth = 14
        XLWS.Cells(XLRow, CompanyCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ConsignmentNoCol).ColumnWidth = 14
        XLWS.Cells(XLRow, OrderNoCol).ColumnWidth = 14
        XLWS.Cells(XLRow, OrderDateCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ArriveDateCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ArrivePortCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ReceivedDateCol).ColumnWidth = 14
        XLWS.Cells(XLRow, QtyCol).ColumnWidth = 10
        XLWS.Cells(XLRow, InvoicedCol).ColumnWidth = 10
        XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, QtyCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
        'next line
        XLRow = XLRow + 1
    End If

    If SortbyItem = False Then
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, ShipNoCol).Value = "Shipment No."
        XLWS.Cells(XLRow, CompanyCol).Value = "Company"
        XLWS.Cells(XLRow, ConsignmentNoCol).Value = "Consignment"
        XLWS.Cells(XLRow, ArriveDateCol).Value = "Arrival Date"
        XLWS.Cells(XLRow, ArrivePortCol).Value = "Arrival Port"
        XLWS.Cells(XLRow, ReceivedDateCol).Value = "Received"

        XLWS.Cells(XLRow, ShipNoCol).ColumnWidth = 14
        XLWS.Cells(XLRow, CompanyCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ConsignmentNoCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ArriveDateCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ArrivePortCol).ColumnWidth = 14
        XLWS.Cells(XLRow, ReceivedDateCol).ColumnWidth = 11
        'next line
        XLRow = XLRow + 1
    End If

    ' The row after the titles is left unbold, and the title row, now at XLRow - 1, gets a bottom
    ' border.
    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False
    XLWS.Range(XLWS.Cells(XLRow - 1, "A"), XLWS.Cells(XLRow - 1, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
    Exit Sub

End Sub

End Module
