' Turns a supplier's Excel order sheet into one MYOB AccountRight item purchase order, and can
' also write an Excel report of the rows. ReadPurchaseOrderFile finds the code, quantity and price
' columns from the sheet's headings and fills the parallel XL arrays. CreatePurchaseOrders then
' matches each row to the inventory arrays loaded elsewhere. It sorts matched rows ahead of
' unmatched ones and writes each row to the report. When MYOB is to be updated and every row
' matched with a positive quantity, SetupHeader builds the header once, InsertPurchaseOrder
' appends one line per row to a shared list, and a single Insert call sends the whole order.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Services.Purchase


''' <summary>
''' All working state lives in module-level fields, so values persist between calls.
''' CreatePurchaseOrders resets its counters at the start of each run.
''' </summary>
Module ToolPurchOrders

    ''' <summary>
    ''' Built once when the module is first used, from APIConfig and APITokens. The same service
    ''' instance is reused by every run.
    ''' </summary>
    Dim APIService As New ItemPurchaseOrderService(APIConfig, , APITokens)
    Dim APICollection As New Collection
    Dim APISet As PagedCollection(Of ItemPurchaseOrder)
    Dim APIRec As New ItemPurchaseOrder
    Dim APISupplierLink As New Contact.SupplierLink
    Dim APIItemLink As Inventory.ItemLink
    Dim APILocationLink As Inventory.LocationLink
    Dim APITaxCodeLink As GeneralLedger.TaxCodeLink
    Dim APICatgyLink As GeneralLedger.CategoryLink
    Dim APICurrencyLink As GeneralLedger.CurrencyLink
    ''' <summary>
    ''' Holds the order lines between SetupHeader and the final Insert. A new list is created only
    ''' in the update branch of CreatePurchaseOrders, and the list is converted to an array for
    ''' APIRec.Lines.
    ''' </summary>
    Dim APIOrderLineList As List(Of ItemPurchaseOrderLine)
    Dim APIOrderLine As ItemPurchaseOrderLine


    ''' <summary>
    ''' Parallel arrays indexed by sheet row number from 1 to TotOrderSub; slot 0 is not filled.
    ''' XLItemSub holds the matching inventory subscript, or 0 when no item matched.
    ''' </summary>
    Dim XLBarCode() As String
    Dim XLQuantity() As Decimal
    Dim XLPrice() As Decimal
    Dim XLNote() As String
    Dim XLItemSub() As Integer
    ''' <summary>
    ''' Discounted_Percent is the price multiplier for the current line, for example 0.85 for a 15%
    ''' discount. Discounted_Price is the unit price after that multiplier.
    ''' </summary>
    Dim Discounted_Percent As Decimal
    Dim Discounted_Price As Decimal

    ''' <summary>
    ''' Set to -1 when at least one row sorts as found (AA) or as unmatched (ZZ). Any ZZ row stops
    ''' the purchase order from being built.
    ''' </summary>
    Dim FoundAA As Short
    Dim FoundZZ As Short
    Dim GSTInclusiveSetting As Boolean

    ''' <summary>
    ''' Counts matched rows by the item's ItemSellIsIncl flag. The larger count decides whether the
    ''' order header is tax inclusive.
    ''' </summary>
    Dim NbrItemsIncl As Short
    Dim NbrItemsExcl As Short

    Dim PO_Comment As String
    Dim PO_Date As String
    Dim PO_Number As String
    Dim PO_SupplInvNbr As String

    ''' <summary>
    ''' Report column letters, assigned in sequence on each run.
    ''' </summary>
    Dim DiscountCol As String
    Dim OrderRows As Short
    Dim NoteCol As String

    Dim sBarCode As String
    ''' <summary>
    ''' Status prefix of the previous report row. A change starts a new group heading.
    ''' </summary>
    Dim sLastStatus As String
    Dim LineDiscount As Decimal
    ''' <summary>
    ''' The selected supplier's volume discount percentage. LineDiscount is the per-line copy, which
    ''' is set to 0 for some items.
    ''' </summary>
    Dim SupplDiscount As Decimal


    ''' <summary>
    ''' Drives a whole run. It returns early, without touching MYOB, if a dialog is cancelled, the
    ''' file yields no rows, no items are loaded, or any row's code matches no item.
    ''' </summary>
    Public Sub CreatePurchaseOrders(ByRef RptNo As String)

        FoundAA = 0
        FoundZZ = 0
        NbrItemsIncl = 0
        NbrItemsExcl = 0
        NewPage = 0
        NeedHdg = -1
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = 0
        PageNbr = 0
        SomethingPrinted = 0
        sLastStatus = ""
        sLastSupplName = ""
        LinesBuilt = 0

        ' ExitOkay is read after the dialog closes to decide whether to go on. StepFlag 1 is the
        ' first of the two dialog steps.
        If Not ComingFromCSL Then
            StepFlag = 1
            FilterPurchOrders.ShowDialog()
            If Not ExitOkay Then
                Exit Sub
            End If
        End If

        ' FileOkay becomes true only if at least one data row was stored.
        ReadPurchaseOrderFile()
        If Not FileOkay Then Exit Sub

        ' Supplier arrays are loaded once and then reused by later runs. BinarySearch below looks
        ' up suppliers by UID in ArySupplUID.
        If Not SuppliersHaveBeenReadByID Then
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
            If EscapeKeyPressed Or Not ExitOkay Then
                Exit Sub
            End If
        End If

        GetLocations(TotLocnSub, MaxLocnSub)
        ReadCategoriesByID(TotCatgySub, MaxCatgySub)

        ' Both flags are set before ReadItemsByID, which runs only when the full item list isn't
        ' already loaded.
        InventoryOnly = True
        ActiveOnly = True

        If Not FullItemsHaveBeenRead Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed Or Not ExitOkay Then
                Exit Sub
            End If
        End If

        ' With no items loaded, the run cleans up through MainWrapup and stops.
        If TotItemSub = 0 Then
            sTxt = "No Items found in data file "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup()
            Exit Sub
        End If

        ' First pass matches the item code in any case, or the barcode field that BarCodeFieldNbr
        ' picks, as the passes below do. A single miss stops the whole run.
        Dim J As Integer = 0
        For OrderSub = 1 To TotOrderSub
            sCrtItemCode = XLBarCode(OrderSub)
            N = 0
            For ItemSub = 1 To TotItemSub
                If UCase(ItemCode(ItemSub)) = UCase(sCrtItemCode) Or (BarCodeFieldNbr = 1 And ItemField1(ItemSub) = sCrtItemCode) Or _
                    (BarCodeFieldNbr = 2 And ItemField2(ItemSub) = sCrtItemCode) Or (BarCodeFieldNbr = 3 And ItemField3(ItemSub) = sCrtItemCode) Then
                    N = ItemSub
                    Exit For
                End If
            Next
            If N = 0 Then
                sTxt = "The Item " & sCrtItemCode & " in your Excel file is not in Inventory"
                iMsgR = MsgBox(sTxt, , "Item is not Inventory")
                ' J counts misses, so every missing code gets its own message before the summary.
                J = J + 1
            End If
        Next
        If J > 0 Then
            sTxt = "Some Items not found in Inventory - unable to continue"
            iMsgR = MsgBox(sTxt, , "Item is not Inventory")
            Exit Sub
        End If

        ' When a barcode field is configured, each row is matched against that field alone,
        ' case-sensitively. A match sets XLItemSub and counts toward the tax-inclusive tally.
        If BarCodeFieldNbr > 0 Then
            For OrderSub = 1 To TotOrderSub
                sBarCode = XLBarCode(OrderSub)
                ItemSub = 0
                For I = 1 To TotItemSub
                    If BarCodeFieldNbr = 1 And ItemField1(I) = sBarCode Then
                        ItemSub = I
                        Exit For
                    End If
                    If BarCodeFieldNbr = 2 And ItemField2(I) = sBarCode Then
                        ItemSub = I
                        Exit For
                    End If
                    If BarCodeFieldNbr = 3 And ItemField3(I) = sBarCode Then
                        ItemSub = I
                        Exit For
                    End If
                Next

                If ItemSub > 0 Then
                    XLItemSub(OrderSub) = ItemSub
                    If ItemSellIsIncl(ItemSub) = "Y" Then
                        NbrItemsIncl = NbrItemsIncl + 1
                    Else
                        NbrItemsExcl = NbrItemsExcl + 1
                    End If
                End If
            Next
        End If

        ' Each row is then matched on item code, ignoring case. A hit here replaces any barcode
        ' match in XLItemSub, is counted in the tally, and has its supplier checked.
        For OrderSub = 1 To TotOrderSub
            sCrtItemCode = UCase(XLBarCode(OrderSub))
            ItemSub = 0
            For I = 1 To TotItemSub
                If UCase(ItemCode(I)) = sCrtItemCode Then
                    ItemSub = I
                    Exit For
                End If
            Next
            If ItemSub > 0 Then
                XLItemSub(OrderSub) = ItemSub
                If ItemSellIsIncl(ItemSub) = "Y" Then
                    NbrItemsIncl = NbrItemsIncl + 1
                Else
                    NbrItemsExcl = NbrItemsExcl + 1
                End If
                sCrtUID = ItemSupplierUID(ItemSub)
                ' SupplSub is 0 when the item's supplier UID is not in the list, and that row's
                ' supplier is then skipped. The first supplier name found becomes the reference.
                ' Every later row with a different name shows the warning, but the run continues.
                SupplSub = BinarySearch(ArySupplUID, sCrtUID, TotSupplSub)
                If SupplSub > 0 Then
                    sCrtSupplName = ArySupplName(SupplSub)
                    If sLastSupplName = "" Then
                        sLastSupplName = sCrtSupplName
                    Else
                        If sLastSupplName <> sCrtSupplName Then
                            MsgBox("Warning: Some Suppliers in MYOB Items are not the same.")
                        End If
                    End If
                End If
            End If
        Next

        ' A row counts as not found when it has no item or a zero quantity. These are the rows
        ' that sort as ZZ below.
        ItemsNotFound = 0
        For OrderSub = 1 To TotOrderSub
            If XLItemSub(OrderSub) = 0 Or XLQuantity(OrderSub) = 0 Then
                ItemsNotFound = ItemsNotFound + 1
            End If
        Next

        ' The second dialog step. If it is cancelled (ExitOkay false), nothing is reported or
        ' sent.
        StepFlag = 2
        FilterPurchOrders.ShowDialog()
        If Not ExitOkay Then
            Exit Sub
        End If

        ' Confirmation is asked only when MYOB is to be updated. Answering No ends the run.
        If UpdateMYOB Then
            sTxt = "Please confirm - do you want to create a PURCHASE Order?" & vbCrLf
            N = MsgBox(sTxt, MsgBoxStyle.YesNo, "Creating a PURCHASE Order")
            If N = vbNo Then
                Exit Sub
            End If
        End If

        ' Letters are taken in order from sX, so the columns are A barcode, B item code, C name, D
        ' quantity, E price, F discount, G total and H notes.
        sX = "ABCDEFGHIJKL"
        NextCol = 1
        DateCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ItemCodeCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        ItemNameCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        QtyCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        PriceCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        DiscountCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        TotalCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        NoteCol = Mid(sX, NextCol, 1)
        NextCol = NextCol + 1
        sRightCol = NoteCol

        ' The font defaults to 9. PTLines above 0 sets the page line counts. Otherwise font 9
        ' gives 66 portrait and 48 landscape lines, and other fonts keep the existing values.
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
        PrnOrient = XlPageOrientation.xlPortrait
        FoundAA = 0
        FoundZZ = 0

        ' One 20-character sort key per sheet row. A matched row with a positive quantity gets AA
        ' plus its item code; any other row gets ZZ plus the raw sheet code. In an ascending sort,
        ' all found rows therefore come first, ordered by code.
        ReDim SortArray(TotOrderSub)
        SortLen = 20
        SortSub = 0
        TotSortSub = 0

        For OrderSub = 1 To TotOrderSub
            ItemSub = XLItemSub(OrderSub)
            If XLItemSub(OrderSub) > 0 And XLQuantity(OrderSub) > 0 Then
                sX = "AA" & Left(ItemCode(ItemSub), 18)
                FoundAA = -1
            Else
                sX = "ZZ" & XLBarCode(OrderSub)
                FoundZZ = -1
            End If
            sXSub = LTrim(Str(OrderSub))
            SortSub = SortSub + 1
            ' Padding with spaces lets Mid write positions 16 to 20. For example, row 7 becomes
            ' the key text, then "7" at position 16 followed by spaces.
            SortArray(SortSub) = Space(SortLen)
            Mid(SortArray(SortSub), 1, 15) = sX
            ' Only the first 15 characters of status and code go in the key, and so decide the
            ' order; the row number follows from position 16.
            Mid(SortArray(SortSub), 16, 5) = sXSub
        Next

        TotSortSub = SortSub
        ' The count is zero only when the sheet supplied no rows.
        If TotSortSub = 0 Then
            N = MsgBox("Unable to find any entries in the Order file")
            Exit Sub
        End If

        If UpdateMYOB And FoundZZ Then
        End If

        QSort(SortArray, 1, TotSortSub, sSortOrder)
        ' The report goes to an Excel file that the user names. Cancelling the name dialog ends
        ' the run before anything is sent to MYOB.
        If ReportRequired Then
            OutputFileType = "EXCEL"
            GetOutputFileName(ExitOkay, OutputFileType)
            If ExitOkay Then
                PrintToPrinter = 0
                PrintToFile = True
                ExcelFile = True
                ExcelOutputFile = True
            Else
                Exit Sub
            End If

            OpenExcelFile(XLAPP, XLWB, XLWS, "P")
            XLRow = 1
            ExcelFile = True
            ShowPrtDialog = False
        End If

        ' The header is built only when updating, with at least one found row and no unmatched
        ' row. If any row is unmatched, no lines are built and the "problems" message is shown
        ' instead.
        If UpdateMYOB And FoundAA And Not FoundZZ Then
            APIOrderLineList = New List(Of ItemPurchaseOrderLine)

            ' Header details come from the supplier at SelectedCardSub, not from the item
            ' suppliers checked earlier.
            sCrtCustName = ArySupplName(SelectedCardSub)
            sCrtIdent = ArySupplDisplayID(SelectedCardSub)
            XCrtGuid = ArySupplGUID(SelectedCardSub)
            XCurrencyGuid = ArySupplCurrencyGUID(SelectedCardSub)
            ' For AU or NZ users, a supplier with no currency code counts as local. SetupHeader
            ' then leaves out the foreign currency link.
            CurrencyIsLocal = False
            If UserCountry = "AU" And ArySupplCurrencyCode(SelectedCardSub) = "" Then CurrencyIsLocal = True
            If UserCountry = "NZ" And ArySupplCurrencyCode(SelectedCardSub) = "" Then CurrencyIsLocal = True
            sShipAddress = CompanyAddress

            PO_Date = sOrderDate
            PO_Number = sOrderPONbr
            PO_SupplInvNbr = sSupplOrdNbr
            PO_Comment = sOrderComment
            ' For example, 3 inclusive rows against 2 exclusive rows gives a tax-inclusive order.
            ' A tie gives exclusive.
            GSTInclusiveSetting = False
            If NbrItemsIncl > NbrItemsExcl Then
                GSTInclusiveSetting = True
            End If

            If SelectedCatgySub > 0 Then
                XCrtCatgyGUID = CatgyGUID(SelectedCatgySub)
            End If

            SetupHeader()
            ReadingDBase.Msg.Text = "Creating a new Purchase Order ..."
            ReadingDBase.Show()
        End If

        ' Every line starts from this supplier discount, rounded to 2 places.
        SupplDiscount = ArySupplVolumeDisc(SelectedCardSub)
        Roundup(SupplDiscount, 2)

        RecCount = 0
        For SortSub = 1 To TotSortSub
            ' The sheet row number is read back from the last 5 characters of the key. For
            ' example, "7    " gives 7.
            OrderSub = Val(Right(SortArray(SortSub), 5))
            sBarCode = XLBarCode(OrderSub)
            XQty = XLQuantity(OrderSub)
            ItemSub = XLItemSub(OrderSub)
            ' The first two characters, AA or ZZ, select the report group.
            sCrtStatus = Microsoft.VisualBasic.Left(SortArray(SortSub), 2)
            If ItemSub = 0 Then
                If XLNote(OrderSub) = "" Then
                    XLNote(OrderSub) = "ICNF"
                End If
            End If

            ' The multiplier defaults to 1, meaning no discount. Items whose ItemList2Text
            ' contains "9930" get no discount. A discount above 0 and below 100 becomes a
            ' multiplier: 15 gives (100 - 15) / 100 = 0.85. A discount of 100 or more is treated
            ' as none.
            Discounted_Percent = 1
            LineDiscount = SupplDiscount

            If ItemSub > 0 Then
                If ItemList2Text(ItemSub).Contains("9930") Then
                    LineDiscount = 0
                End If
            End If

            If LineDiscount > 0 Then
                If LineDiscount < 100 Then
                    Discounted_Percent = (100 - LineDiscount) / 100
                    Roundup(Discounted_Percent, 2)
                Else
                    LineDiscount = 0
                    Discounted_Percent = 1
                End If
            End If

            If ItemSub = 0 Then
                If XLNote(OrderSub) = "" Then
                    XLNote(OrderSub) = "ICNF"
                End If
            Else
                sCrtItemCode = ItemCode(ItemSub)
                ' UseFormPrice takes the price from the sheet; otherwise the item's buy price is
                ' used. Worked example: price 10.00 with a 15% discount gives 8.50, and a quantity
                ' of 4 gives a total of 34.00.
                If UseFormPrice Then
                    XPrice = XLPrice(OrderSub)
                Else
                    XPrice = ItemBuyPrice(ItemSub)
                End If
                Roundup(XPrice, 2)

                Discounted_Price = XPrice * Discounted_Percent
                Roundup(Discounted_Price, 2)

                XTotalAmount = XQty * Discounted_Price
                Roundup(XTotalAmount, 2)
            End If

            If ReportRequired Then
                ' NeedHdg is set to -1 at the start of the run, so the first report row writes the
                ' page heading.
                If NeedHdg Or NewPage Then
                    DoNewPage()
                End If

                ' Once printing is cancelled, the rest of the loop body is skipped for each
                ' remaining row, including the MYOB step.
                If PrtCancelled Then
                    Continue For
                End If

                ' In Demo run mode, without Lorlaro, output stops once the sheet passes row 30. A
                ' notice is written and the loop exits, so later rows build no order lines either.
                If RunMode = "Demo" And XLRow > 30 And Not Lorlaro Then
                    XLRow = XLRow + 1
                    XLWS.Cells(XLRow, "A").Value = sCeasePrinting
                    PrtCancelled = True
                    Exit For
                End If

                ' A blank row separates the second group from the first. Bold is switched off
                ' again for the detail rows.
                If sCrtStatus <> sLastStatus Then
                    If sLastStatus <> "" Then
                        XLRow = XLRow + 1
                    End If
                    XLWS.Cells(XLRow, "A").Font.Bold = True
                    If sCrtStatus = "AA" Then
                        XLWS.Cells(XLRow, "A").Value = "Items Found"
                    Else
                        XLWS.Cells(XLRow, "A").Value = "Items not Found"
                    End If
                    XLRow = XLRow + 1
                    XLWS.Cells(XLRow, "A").Font.Bold = False
                    sLastStatus = sCrtStatus
                End If

                XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, QtyCol)).NumberFormat = "#,##0"
                XLWS.Range(XLWS.Cells(XLRow, PriceCol), XLWS.Cells(XLRow, PriceCol)).NumberFormat = "$###,##0.00"
                XLWS.Range(XLWS.Cells(XLRow, TotalCol), XLWS.Cells(XLRow, TotalCol)).NumberFormat = "$###,##0.00"

                If ItemSub > 0 Then
                    ' The leading apostrophe makes Excel store the barcode as text, so leading
                    ' zeros are kept.
                    XLWS.Cells(XLRow, DateCol).Value = "'" & sBarCode
                    XLWS.Cells(XLRow, ItemCodeCol).Value = ItemCode(ItemSub)
                    XLWS.Cells(XLRow, ItemNameCol).Value = ItemName(ItemSub)
                    XLWS.Cells(XLRow, QtyCol).Value = XQty
                    XLWS.Cells(XLRow, PriceCol).Value = XPrice
                    ' The discount is written as text, for example "15%".
                    XLWS.Cells(XLRow, DiscountCol).Value = LineDiscount & "%"
                    XLWS.Cells(XLRow, TotalCol).Value = XTotalAmount
                Else
                    XLWS.Cells(XLRow, DateCol).Value = "'" & sBarCode
                    XLWS.Cells(XLRow, QtyCol).Value = XQty
                End If

                ' The ICNF marker is expanded into readable text. Other notes, such as an invalid
                ' quantity, are shown as stored.
                sX = XLNote(OrderSub)
                If XLNote(OrderSub) = "ICNF" Then
                    sX = "Item Code not found"
                End If
                If sX <> "" Then
                    XLWS.Cells(XLRow, NoteCol).Value = sX
                End If

                XLRow = XLRow + 1
                SomethingPrinted = True
            End If

            ' Each found row becomes one order line, and only when no row is unmatched. The item
            ' GUID comes from the first item whose code matches exactly. The location comes from
            ' LocnSub when any locations were loaded, otherwise it is Nothing. The tax GUID comes
            ' from the first linked GST code equal to the item's buy tax code.
            If UpdateMYOB And Not FoundZZ And ItemSub > 0 Then
                sCrtItemCode = ItemCode(ItemSub)
                For I = 1 To TotItemSub
                    If ItemCode(I) = sCrtItemCode Then
                        XItemGuid = ItemGUID(I)
                        Exit For
                    End If
                Next
                XLocnGuid = Nothing
                If TotLocnSub > 0 Then
                    XLocnGuid = Locn_GUID(LocnSub)
                End If

                sX = ItemBuyTaxCode(ItemSub)
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sX Then
                        XTaxCodeGUID = LinkedGSTCodeGUID(I)
                        Exit For
                    End If
                Next

                ' InsertPurchaseOrder reads ItemSub, XQty, XPrice, Discounted_Price, LineDiscount
                ' and the GUID fields set just above in this iteration.
                InsertPurchaseOrder()
                RecCount = RecCount + 1
            End If
        Next

        If UpdateMYOB Then
            If RecCount > 0 Then

                AnErrorOccurred = False

                ' All lines go in one Insert call. The two caught MYOB exception types are shown
                ' to the user and set AnErrorOccurred; any other exception is not caught here.
                Try
                    APIRec.Lines = APIOrderLineList.ToArray()
                    APIService.Insert(APIDataFile, APIRec, APICredentials)
                Catch MYOBException As ApiCommunicationException
                    MessageBox.Show(SelreliaExceptionInterpreter.InterpretMYOBException(MYOBException), "An Error has occured ")
                    AnErrorOccurred = True
                Catch MYOBException As ApiOperationException
                    MsgBox("Operation:  " & MYOBException.Message)
                    AnErrorOccurred = True
                End Try

                If Not AnErrorOccurred Then
                    sX = " Item"
                    ' The noun is pluralised from the line count, for example "3 Items" but "1
                    ' Item".
                    If LinesBuilt > 1 Then
                        sX = sX & "s"
                    End If
                    sTxt = "A new Purchase Order has been added into MYOB " & vbCrLf & vbCrLf
                    sTxt = sTxt & "  The Purchase Order is for " & LinesBuilt & sX
                    iMsgR = MsgBox(sTxt, , "New Purchase Order")
                End If

                ' Order date, PO number and comment are cleared after any send attempt, whether it
                ' succeeded or not, so the next run doesn't reuse them.
                sOrderDate = ""
                sOrderPONbr = ""
                sOrderComment = ""
            Else
                ' Reached when no line was built, for example because a row was unmatched or had a
                ' zero quantity.
                sTxt = "Some problems found with Items in the Order file "
                iMsgR = MsgBox(sTxt, , "New Sale Order")
            End If

            ReadingDBase.Close()
        End If

        ' The footer says UPDATED only when lines were sent and neither caught exception occurred.
        If ReportRequired Then
            XLRow = XLRow + 1
            sX = "Your MYOB file is NOT updated"
            If UpdateMYOB And RecCount > 0 And Not AnErrorOccurred Then
                sX = "Your MYOB file has been UPDATED"
            End If
            XLWS.Cells(XLRow, "A").Value = "The Report Result is: " & sX
            XLRow = XLRow + 2
            XLWS.Cells(XLRow, "A").Value = "Supplier Order file : " & PurchImportFile
            XLRow = XLRow + 1

            MainWrapup()
        End If

    End Sub


    ''' <summary>
    ''' Builds a fresh header in APIRec from the fields CreatePurchaseOrders set just before. It
    ''' must run before the first InsertPurchaseOrder call, because the final Insert sends APIRec
    ''' together with the line list. A category link is added only when a category is selected, and
    ''' a currency link only when currencies are loaded and the supplier is not local. The status is
    ''' Open.
    ''' </summary>
    Private Sub SetupHeader()

        APIRec = New ItemPurchaseOrder
        APISupplierLink = New Contact.SupplierLink

        APISupplierLink.UID = XCrtGuid
        APISupplierLink.DisplayID = sCrtIdent

        APIRec.Supplier = APISupplierLink
        APIRec.ShipToAddress = sShipAddress
        APIRec.Number = PO_Number
        APIRec.SupplierInvoiceNumber = PO_SupplInvNbr
        APIRec.Date = PO_Date
        APIRec.Comment = PO_Comment
        APIRec.IsTaxInclusive = GSTInclusiveSetting

        If SelectedCatgySub > 0 Then
            APICatgyLink = New GeneralLedger.CategoryLink
            APICatgyLink.UID = XCrtCatgyGUID
            APIRec.Category = APICatgyLink
        Else
            APIRec.Category = Nothing
        End If
        APIRec.Status = PurchaseOrderStatus.Open

        If TotCurrencySub > 0 And CurrencyIsLocal = False Then
            APICurrencyLink = New GeneralLedger.CurrencyLink
            APICurrencyLink.UID = XCurrencyGuid
            APIRec.ForeignCurrency = APICurrencyLink
        Else
            APIRec.ForeignCurrency = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Appends one line for the current loop row to APIOrderLineList. TotV repeats the report
    ''' total: 4 × 8.50 = 34.00. The foreign unit price is set equal to the local price. LinesBuilt
    ''' feeds the final message.
    ''' </summary>
    Private Sub InsertPurchaseOrder()

        RecNbr = RecNbr + 1

        XQty = XQty
        XPrice = XPrice
        TotV = XQty * Discounted_Price
        Roundup(TotV, 2)

        APIOrderLine = New ItemPurchaseOrderLine

        APIItemLink = New Inventory.ItemLink
        APIItemLink.UID = XItemGuid
        APIItemLink.Number = ItemCode(ItemSub)
        APIOrderLine.Item = APIItemLink

        APIOrderLine.Description = ItemName(ItemSub)
        APIOrderLine.BillQuantity = XQty
        APIOrderLine.UnitPrice = XPrice
        APIOrderLine.UnitPriceForeign = XPrice

        APILocationLink = New Inventory.LocationLink
        APILocationLink.UID = XLocnGuid
        APIOrderLine.Location = APILocationLink

        APITaxCodeLink = New GeneralLedger.TaxCodeLink
        APITaxCodeLink.UID = XTaxCodeGUID
        APIOrderLine.TaxCode = APITaxCodeLink

        ' The line carries the undiscounted unit price, the discount percentage and the discounted
        ' total, as the report shows them.
        APIOrderLine.DiscountPercent = LineDiscount
        APIOrderLine.Total = TotV
        APIOrderLineList.Add(APIOrderLine)

        LinesBuilt = LinesBuilt + 1

    End Sub


    ''' <summary>
    ''' Writes the page heading and the column titles on the next report row. The page setup (a
    ''' break at column P, one page wide, any number of pages tall) is applied only before anything
    ''' has been printed. ReportHeading advances XLRow and can set PrtCancelled, which stops the
    ''' rest of this routine.
    ''' </summary>
    Private Sub DoNewPage()

        TotLines = 0
        If SelectedCardSub > 0 Then
            HdgText = "Purchase Order for: " & ArySupplName(SelectedCardSub)
        Else
            HdgText = "Purchase Order Preview"
        End If

        MergeCols = "CE"

        If Not SomethingPrinted Then
            XLWS.ResetAllPageBreaks()
            XLWS.VPageBreaks.Add(XLWS.Cells(1, "P"))
            XLWS.PageSetup.FitToPagesTall = False
            XLWS.PageSetup.FitToPagesWide = 1
            XLWS.PageSetup.Zoom = False
        End If

        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)

        If PrtCancelled Then
            Exit Sub
        End If

        XLCol = 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True

        XLWS.Cells(XLRow, DateCol).Value = "Barcode"
        XLWS.Cells(XLRow, ItemCodeCol).Value = "Item"
        XLWS.Cells(XLRow, ItemNameCol).Value = "Description"
        XLWS.Cells(XLRow, QtyCol).Value = "Quantity"
        XLWS.Cells(XLRow, PriceCol).Value = "Price"
        XLWS.Cells(XLRow, DiscountCol).Value = "Discount"
        XLWS.Cells(XLRow, TotalCol).Value = "Total"
        XLWS.Cells(XLRow, NoteCol).Value = "Notes"

        ' The first range also covers column B, but the next line sets B to 15.
        XLWS.Range(XLWS.Cells(XLRow, DateCol), XLWS.Cells(XLRow, ItemCodeCol)).ColumnWidth = 14
        XLWS.Range(XLWS.Cells(XLRow, ItemCodeCol), XLWS.Cells(XLRow, ItemCodeCol)).ColumnWidth = 15
        XLWS.Range(XLWS.Cells(XLRow, ItemNameCol), XLWS.Cells(XLRow, ItemNameCol)).ColumnWidth = 25
        XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, TotalCol)).ColumnWidth = 9
        XLWS.Range(XLWS.Cells(XLRow, NoteCol), XLWS.Cells(XLRow, NoteCol)).ColumnWidth = 20
        XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, TotalCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight

        sRightCol = NoteCol

        XLWS.Range(XLWS.Cells(XLRow, 1), XLWS.Cells(XLRow, sRightCol)).Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
        XLRow = XLRow + 1
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False

        ' Freezing panes at the first detail row keeps the title rows visible while scrolling.
        sX = "A" & XLRow
        XLWS.Range(sX, sX).Select()
        XLAPP.ActiveWindow.FreezePanes = True

    End Sub


    ''' <summary>
    ''' Opens the sheet through Excel interop and scans rows until a heading row is recognised.
    ''' After that, every row with a code and a positive quantity is stored in the XL arrays. If no
    ''' heading row is found within the first 30 rows, scanning stops and the format message is
    ''' shown.
    ''' </summary>
    Private Sub ReadPurchaseOrderFile()

        Dim sColName(12) As String
        Dim NbrCols As Short
        Dim C1 As Short
        Dim C2 As Short
        Dim C3 As Short
        Dim MaxCol As Short = 20

        MaxOrderSub = 0
        TotOrderSub = 0

        ReDim XLBarCode(MaxOrderSub)
        ReDim XLQuantity(MaxOrderSub)
        ReDim XLPrice(MaxOrderSub)
        ReDim XLNote(MaxOrderSub)
        ReDim XLItemSub(MaxOrderSub)
        ReDim ExcelField(MaxCol)

        FileOkay = 0
        OrderRows = 0

        sCrtCustName = ""
        If My.Computer.FileSystem.FileExists(PurchImportPath & PurchImportFile) Then
            N = 0
        Else
            sTxt = "The Supplier Order file " & PurchImportFile & " does not exist." & vbCrLf
            sTxt = sTxt & " " & vbCrLf
            iMsgR = MsgBox(sTxt, , "File not found")
            Exit Sub
        End If

        Try
            XLAPP = New Microsoft.Office.Interop.Excel.Application
            XLWB = XLAPP.Workbooks.Open(PurchImportPath & PurchImportFile)
            XLWS = XLWB.Worksheets(1)
        Catch ex As Exception
            sTxt = "Sidekick is unable to open the Supplier Order file " & PurchImportFile & vbCrLf
            iMsgR = MsgBox(sTxt, , "Invalid file format")
            Exit Sub
        End Try

        Try
            ' LastRow is the sheet's last used cell row. It falls back to 1000 rows if that lookup
            ' fails.
            LastRow = XLWS.Cells.SpecialCells(XlCellType.xlCellTypeLastCell).Row
        Catch ex As Exception
            LastRow = 1000
        End Try

        Started = False
        SheetStarted = False

        Progress.PBar.Minimum = 0
        Progress.PBar.Maximum = LastRow
        Progress.Text = "Reading the Purchase Order file ... "
        Progress.Show()
        ProgressShowing = True

        ' Each row's first 20 cells are read into ExcelField, with trailing spaces trimmed, before
        ' the row is tested.
        For RowNbr = 1 To LastRow
            RowFields = 0
            For ColNbr = 1 To MaxCol
                ExcelField(ColNbr) = XLWS.Cells(RowNbr, ColNbr).Value
                ExcelField(ColNbr) = RTrim(ExcelField(ColNbr))
            Next

            If Started Then
                ' A row is kept when its code cell is filled and Val of the quantity is above 0.
                ' The arrays grow 100 slots at a time. For example, "5 boxes" passes Val as 5 but
                ' fails IsNumeric, so it is stored with quantity 0 and a note.
                If ExcelField(C1) <> "" And Val(ExcelField(C2)) > 0 Then
                    TotOrderSub = TotOrderSub + 1
                    If TotOrderSub > MaxOrderSub Then
                        MaxOrderSub = MaxOrderSub + 100
                        ReDim Preserve XLBarCode(MaxOrderSub)
                        ReDim Preserve XLQuantity(MaxOrderSub)
                        ReDim Preserve XLPrice(MaxOrderSub)
                        ReDim Preserve XLNote(MaxOrderSub)
                        ReDim Preserve XLItemSub(MaxOrderSub)
                    End If
                    XLBarCode(TotOrderSub) = ExcelField(C1)
                    sX = ExcelField(C2)
                    If IsNumeric(sX) Then
                        XLQuantity(TotOrderSub) = ExcelField(C2)
                    Else
                        XLQuantity(TotOrderSub) = 0
                        XLNote(TotOrderSub) = "Invalid Quantity on Order Form"
                    End If
                    TotV = Val(ExcelField(C3))
                    Roundup(TotV, 2)
                    XLPrice(TotOrderSub) = TotV
                    FileOkay = True
                    OrderRows = OrderRows + 1
                End If

            Else
                ' Heading detection takes the code column as the first heading (columns 1 to 19)
                ' containing BARCODE, PRODUCT CODE, ITEM CODE or SAP. The price column is the
                ' first containing PRICE. The price column is optional, but code and quantity are
                ' both needed.
                N1 = 0
                N2 = 0
                N3 = 0
                NbrCols = 0
                Pricefound = 0
                ReDim sColName(12)
                For I = 1 To MaxCol - 1
                    If UCase(ExcelField(I)).Contains("BARCODE") Then
                        N1 = I
                        Exit For
                    End If
                    If UCase(ExcelField(I)).Contains("PRODUCT CODE") Then
                        N1 = I
                        Exit For
                    End If
                    If UCase(ExcelField(I)).Contains("ITEM CODE") Then
                        N1 = I
                        Exit For
                    End If
                    If UCase(ExcelField(I)).Contains("SAP") Then
                        N1 = I
                        Exit For
                    End If
                Next

                N = 0
                For I = 1 To MaxCol
                    If NbrCols < 12 Then
                        NbrCols = NbrCols + 1
                        sColName(NbrCols) = UCase(ExcelField(I))
                    End If

                    If UCase(ExcelField(I)).Contains("QUANTITY") Then
                        N2 = I
                        Exit For
                    End If
                    If UCase(ExcelField(I)).Contains("QTY") Then
                        N2 = I
                        Exit For
                    End If
                    '  Cope with a Supplier using REQUIRED as heading
                    If UCase(ExcelField(I)).Contains("REQUIRED") Then
                        N = 0
                        For K = 1 To NbrCols
                            If sColName(K) = "SALES" Then
                                N = N + 1
                            End If
                            If sColName(K) = "SOLD" Then
                                N = N + 1
                            End If
                            If sColName(K) = "AVAILABLE" Then
                                N = N + 1
                            End If
                        Next
                        If N >= 3 Then
                            N2 = I
                            Exit For
                        End If
                    End If

                Next

                For I = 1 To MaxCol - 1
                    If UCase(ExcelField(I)).Contains("PRICE") Then
                        N3 = I
                        Exit For
                    End If
                Next

                If N1 > 0 And N2 > 0 Then
                    C1 = N1
                    C2 = N2
                    Started = True
                    If N3 > 0 Then
                        C3 = N3
                        Pricefound = True
                    End If
                End If

                If RowNbr >= 30 Then
                    Exit For
                End If
            End If

            Progress.PBar.Value = RowNbr
            ' DoEvents lets the progress bar repaint during the scan.
            System.Windows.Forms.Application.DoEvents()
        Next

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        If FileOkay Then
            sTxt = ""
        Else
            sTxt = "Invalid format for Sales Order file." & vbCrLf
            sTxt = sTxt & vbCrLf & "Column headings required: "
            sTxt = sTxt & vbCrLf & "'Product Code'...'Qty'... "
            sTxt = sTxt & " " & vbCrLf
            sX = "External file for Sales Orders"
        End If

        If sTxt <> "" Then
            iMsgR = MsgBox(sTxt, , sX)
        End If

        ' Closes the workbook, quits the Excel instance started above, and passes each object to
        ' ReleaseExcelObject.
        ReleaseExcelObject(XLWS)
        XLWB.Close()
        ReleaseExcelObject(XLWB)
        XLWB = Nothing
        XLAPP.Quit()
        ReleaseExcelObject(XLAPP)
        XLAPP = Nothing

    End Sub

End Module
