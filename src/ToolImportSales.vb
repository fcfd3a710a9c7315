' Reads a workbook of prior sales, with quantities by customer, item and month, and posts them to
' the company file through the AccountRight SDK as an optional stock adjustment plus one item sale
' invoice per customer. ImportSales drives the run: it loads customers, accounts, items and
' locations, asks for a location, then calls IMPSALE_ReadPriorSalesExcelFile to fill
' ObdelinItemSales(customer, item, month). The reader relies on CheckExcelMonths to map heading
' columns to months and on ExtractExcelMonths and FindMonthName to pull each row's monthly
' figures. ImportSales then asks for a category, a date and an adjustment account, builds records
' with SetupAdjustmentHeader, MakeAPIAdjustmentLine, SetUpHeader and MakeAPIInvoiceLine, and
' inserts them. These helpers take no arguments and pass everything through module fields and
' globals, so each header must be built before its lines, and the location, category and account
' GUIDs must be chosen before either.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports Microsoft.Office.Interop
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Services.Sale

Module ToolImportSales
    ''' <summary>
    ''' Built when the module is first used, from whatever APIConfig and APITokens hold at that
    ''' moment; the same service instance is used for every adjustment insert.
    ''' </summary>
    Dim APIAdjustmentService As New InventoryAdjustmentService(APIConfig, Nothing, APITokens)
    Dim APIAdjustmentCollection As New Collection   'New Items from ADM file
    Dim APIAdjustmentSet As PagedCollection(Of InventoryAdjustment)
    ''' <summary>
    ''' Replaced by SetupAdjustmentHeader each time an adjustment is started; only the Lines list is
    ''' attached later, just before the insert.
    ''' </summary>
    Dim APIAdjustmentRec As New InventoryAdjustment
    ''' <summary>
    ''' A new list is created before each adjustment run; MakeAPIAdjustmentLine appends to it and
    ''' its count matches LinesBuilt.
    ''' </summary>
    Dim APIAdjustmentLineList As List(Of InventoryAdjustmentLine)
    Dim APIAdjustmentLine As InventoryAdjustmentLine
    Dim APIInvService As New ItemInvoiceService(APIConfig, Nothing, APITokens)
    Dim APIInvCollection As New Collection   'New Items from ADM file
    Dim APIInvSet As PagedCollection(Of ItemInvoice)
    ''' <summary>
    ''' SetUpHeader replaces this for each customer that has sales, and it is set to Nothing after
    ''' that customer's insert, so it only holds a record between those two points.
    ''' </summary>
    Dim APIInvRec As New ItemInvoice
    Dim APIInvLineList As List(Of ItemInvoiceLine)
    Dim APIInvThisLine As ItemInvoiceLine
    Dim APIAccountLink As Contracts.Version2.GeneralLedger.AccountLink
    Dim APICardLink As Contracts.Version2.Contact.CardLink
    Dim APICatgyLink As Contracts.Version2.GeneralLedger.CategoryLink
    Dim APIItemLink As Contracts.Version2.Inventory.ItemLink
    Dim APIJobLink As Contracts.Version2.GeneralLedger.JobLink
    ''' <summary>
    ''' Shared by both record types: SetupAdjustmentHeader builds it and each adjustment line reuses
    ''' that same link, while MakeAPIInvoiceLine replaces it with a new link for every invoice line.
    ''' </summary>
    Dim APILocationLink As Contracts.Version2.Inventory.LocationLink
    Dim APITaxCodeLink As Contracts.Version2.GeneralLedger.TaxCodeLink

    ''' <summary>
    ''' Path of the text report that lists unmatched items and customers; it is deleted after a read
    ''' that finds none.
    ''' </summary>
    Dim sTextFileName As String
    ''' <summary>
    ''' SLDate and SLComment are read by SetUpHeader, and SLItem, SLPrice, SLTotal and SLLocation
    ''' are set for each invoice line as it is priced.
    ''' </summary>
    Dim SLSupplier As String
    Dim SLDate As String
    Dim SLNumber As String
    Dim SLItem As String
    Dim SLPrice As String
    Dim SLQty As String
    Dim SLTotal As String
    Dim SLLocation As String
    Dim SLStatus As String
    Dim SLComment As String
    Dim ActiveAccountSub As Int16
    ''' <summary>
    ''' Index of the customer whose invoice is being built; SetUpHeader and the line loop both read
    ''' it.
    ''' </summary>
    Dim ActiveCustSub As Int16
    ''' <summary>
    ''' Index of the chosen location; both line builders use it to fill the location link's
    ''' Identifier.
    ''' </summary>
    Dim ActiveLocnSub As Int16
    ''' <summary>
    ''' Set to True (-1) by the reader for any unmatched item or customer row; ImportSales stops
    ''' before posting anything while it is nonzero.
    ''' </summary>
    Dim MissingItemFound As Int16
    Dim NbrItemsAdjusted As Int16
    ''' <summary>
    ''' Month number of the last month heading found by CheckExcelMonths, scanning left to right.
    ''' The entered sales date must fall in this month, and only this month's quantities are
    ''' invoiced.
    ''' </summary>
    Dim SingleMonthNbr As Int16
    Public Sub ImportSales(ByRef RptNo As String)
        MaxRowSub = 0
        ' Holds quantities indexed as (customer, item, month 1 to 12). It is cut back to a minimal
        ' size here and re-dimensioned once items are known and again by the reader.
        ReDim ObdelinItemSales(0, MaxRowSub, 12)

        ' Customers are read once per session. Escape, or a read that clears ExitOkay, abandons
        ' the import before any file is touched.
        If CustomersHaveBeenReadByID = False Then
            ReadCustomersByID(MaxCustSub, TotCustSub, List1ID, List2ID, List3ID)
            If EscapeKeyPressed = True Then Exit Sub
            If ExitOkay = False Then Exit Sub
        End If
        sFirstDigit = "1"
        sLastDigit = ""
        ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
        ' Items, and the arrays sized from TotItemSub, are set up only on the first run; later
        ' runs reuse the item list already loaded.
        If InventoryItemsHaveBeenRead = False Then
            InventoryOnly = False
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed = True Then Exit Sub
            If ExitOkay = False Then Exit Sub
            FullItemsHaveBeenRead = True
            ReDim AryItemBuyDate(TotItemSub + 1)
            ReDim AryItemBuyPrice(TotItemSub + 1)
            ReDim ObdelinItemSales(TotCustSub + 1, TotItemSub + 1, 12)
        End If
        ' The location picker appears only when there is more than one location; with a single
        ' location it is taken without asking.
        GetLocations(TotLocnSub, MaxLocnSub)
        If TotLocnSub > 1 Then
            FilterTickBoxes.LstGroup.Items.Clear()
            TickBoxEntries = 0
            For LocnSub = 1 To TotLocnSub
                sCrtLocationIdent = Locn_Code(LocnSub)
                sCrtLocationName = Locn_Name(LocnSub)
                sX = sCrtLocationIdent & "  " & sCrtLocationName
                ' Each entry carries its LocnSub so a ticked entry maps back to the same index in
                ' AryTBItemSelected.
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sX, LocnSub))
                TickBoxEntries += 1
            Next
show_locn:
            ' Each showing starts from no marks, so a refused choice does not linger.
            ReDim AryTBItemSelected(TotLocnSub)
            FilterTickBoxes.TotTBSub = TickBoxEntries
            FilterTickBoxes.CurrentArray = "PICKLOCN"
            FilterTickBoxes.Text = "Locations"
            FilterTickBoxes.LblHeading.Text = "Select your Locations"
            FilterTickBoxes.CanPreSelect = True
            FilterTickBoxes.Showing = True
            ' The load handler is called directly so the form runs with the settings just
            ' assigned, and ShowDialog then blocks until the user closes it.
            FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())       'VB6 upgrade
            FilterTickBoxes.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            ' Anything other than exactly one tick shows the message and redisplays the picker, so
            ' this loops until a single location is chosen or the dialog is cancelled.
            If NbrSelected <> 1 Then
                sTxt = "Please select only ONE Location " + ItemCode(ItemSub)
                iMsgR = MsgBox(sTxt, vbOKOnly, "Only one Location")
                '20200712 This would have required the Item to be redisplayed - so needs to be a continous loop until the correct selection has been made
                ItemOkay = False
                GoTo show_locn
            End If
        End If
        For LocnSub = 1 To TotLocnSub
            ' OrElse keeps the single-location case from reading AryTBItemSelected, which is only
            ' sized when the picker was shown; with several locations, the one ticked entry sets
            ' the active location and its GUID.
            If TotLocnSub = 1 OrElse AryTBItemSelected(LocnSub) Then
                ActiveLocnSub = LocnSub
                XLocnGuid = Locn_GUID(LocnSub)
                sCrtLocationIdent = Locn_Code(LocnSub)
            End If
        Next
' Target of the check-only loop, so the filter dialog and the read can be repeated on another file
' without choosing the location again.
xx:
        FilterImportSales.ShowDialog()
        If ExitOkay = False Then Exit Sub
        ' Fills ObdelinItemSales, SalesFound, MissingItemFound and SingleMonthNbr. Everything
        ' below depends on these values.
        IMPSALE_ReadPriorSalesExcelFile()
        If CheckOnly = True Then
            N = MsgBox("Do you want to check another file?", vbYesNo, "")
            If N = vbNo Then Exit Sub
            GoTo xx
        End If
        ' SalesFound is zero only when no item row was read under a matched customer, so there is
        ' nothing to post.
        If SalesFound = 0 Then
            sTxt = "No prior sales found "
            iMsgR = MsgBox(sTxt, vbOKOnly, "No data for report")
            Exit Sub
        End If

        If MissingItemFound <> 0 Then
            sTxt = "Missing Items found "
            iMsgR = MsgBox(sTxt, vbOKOnly, "Missing Items")
            Exit Sub
        End If
        ' The price matrix is loaded once and kept for later runs; the invoice pricing below reads
        ' its break quantities and level prices.
        If ItemPriceMatrixHasBeenRead = False Then ReadItemPriceMatrix()    'We may need it if we add sales
        ReadCategoriesByID(TotCatgySub, MaxCatgySub)

        sTxt = "Please enter a Category "
        ' The reply is upper-cased and then compared exactly with each category code, so
        ' surrounding spaces make the match fail.
        sCategoryCode = UCase(InputBox(sTxt))
        ' With no matching code, CatgySub stays 0 and the import stops with an "Invalid Category"
        ' message.
        CatgySub = 0
        For I = 1 To TotCatgySub
            If CatgyCode(I) = sCategoryCode Then
                CatgySub = I
                XCatgyGuid = CatgyGUID(I)
            End If
        Next I
        If CatgySub = 0 Then
            sTxt = "Category not found " & sCategoryCode
            iMsgR = MsgBox(sTxt, vbOKOnly, "Invalid Category")
            Exit Sub
        End If

datex:
        Okay = False
        Do
            sTxt = "Please enter a Date for the Sales "
            sXYear = UCase(InputBox(sTxt))
            If sXYear = "" Then Exit Sub
            ' The date is read as dd/mm/yyyy by position. For example, "15/03/2023" gives MM = 3
            ' and YY = 2023. The prompt repeats until the month equals SingleMonthNbr, or is left blank.
            MM = Val(Mid(sXYear, 4, 2))
            YY = Val(Mid(sXYear, 7, 4))
            If MM = SingleMonthNbr Then Okay = True
        Loop Until Okay = True

        'Select the Adjustment Account 
        FilterTickBoxes.LstGroup.Items.Clear()
        ' Only accounts of type "D" whose code starts with "5" are offered. For example, "5-1200"
        ' is listed and "4-1000" is not.
        TickBoxEntries = 0
        For AcSub = 1 To TotAcSub
            sCrtAcName = AcCode(AcSub) & "  " & AcName(AcSub)
            sX = Left(AcCode(AcSub), 1)
            If AcType(AcSub) = "D" And sX = "5" Then
                FilterTickBoxes.LstGroup.Items.Add(New CLstItem(sCrtAcName, AcSub))
                TickBoxEntries += 1
            End If
        Next
show_acct5:
        ' The selection array is re-sized, and so cleared, on every showing, so a rejected choice
        ' does not carry over when the picker loops.
        ReDim AryTBItemSelected(TotAcSub)
        FilterTickBoxes.TotTBSub = TickBoxEntries
        FilterTickBoxes.CurrentArray = "IMPSALE"
        FilterTickBoxes.Text = "Accounts"
        FilterTickBoxes.LblHeading.Text = "Select your Adjustment Account"
        FilterTickBoxes.CanPreSelect = True
        FilterTickBoxes.Showing = True
        FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())       'VB6 upgrade
        FilterTickBoxes.ShowDialog()
        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If
        If NbrSelected <> 1 Then
            sTxt = "Please select only ONE Account " + ItemCode(ItemSub)
            iMsgR = MsgBox(sTxt, vbOKOnly, "Only one Account")
            '20200712 This would have required the Item to be redisplayed - so needs to be a continous loop until the correct selection has been made
            ItemOkay = False
            GoTo show_acct5
        End If
        ' The one ticked account supplies the code and GUID that MakeAPIAdjustmentLine puts on
        ' every adjustment line.
        For I = 1 To TotAcSub
            If AryTBItemSelected(I) Then
                ActiveAccountSub = I
                sCrtAcCode = AcCode(I)
                XCrtAcGuid = AcGuid(I)
            End If
        Next

        ' The stock adjustment is made only when the chosen location's code is "01". For other
        ' locations the import goes straight to the sales question.
        If sCrtLocationIdent = "01" Then
            sXDate = "02/04/2019"
            sCrtMemo = "SOH for Imported Sales - W" & sCrtLocationIdent
            ' The header must be built first: it creates the location link that every adjustment
            ' line reuses, and it takes the category GUID chosen above.
            SetupAdjustmentHeader()
            NbrItemsAdjusted = 0
            LinesBuilt = 0
            RecCount = 0
            APIAdjustmentLineList = New List(Of InventoryAdjustmentLine)
            ' For each item, every customer's twelve months are summed into TotV, but an item with
            ' under 1000 on hand has TotV replaced by 1000 before its line is made. For example,
            ' 250 on hand gives a line of 1000 units, and 1500 on hand gives no line.
            For ItemSub = 1 To TotItemSub
                ' The progress window is opened on the first pass only, because RecCount is zero
                ' just then.
                If RecCount = 0 Then
                    Progress.PBar.Minimum = 1
                    Progress.PBar.Maximum = TotItemSub
                    Progress.Text = "Creating Inventory Adjustments for SOH"
                    Progress.Show()
                    ProgressShowing = True
                End If
                sX = ItemCode(ItemSub)
                QtyV = ItemQtyOH(ItemSub)
                TotV = 0
                For CustSub = 1 To TotCustSub
                    For MM = 1 To 12
                        TotV += ObdelinItemSales(CustSub, ItemSub, MM)
                    Next
                Next
                If QtyV < 1000 Then
                    TotV = 1000    'To be reset to zero after adjustment
                    MakeAPIAdjustmentLine()
                    NbrItemsAdjusted += 1
                Else
                End If
                RecCount += 1
                Progress.PBar.Value = RecCount
                ' DoEvents lets the progress bar repaint and the form respond during the long
                ' loop.
                System.Windows.Forms.Application.DoEvents()
            Next
            If ProgressShowing = True Then
                Progress.Hide()
                Progress.Close()
                ProgressShowing = False
            End If
            ' All the lines go up in a single insert. If it fails, the import stops here, so no
            ' invoices are created on top of a failed adjustment.
            If LinesBuilt > 0 Then
                AnErrorOccurred = 0
                Try
                    APIAdjustmentRec.Lines = APIAdjustmentLineList
                    APIAdjustmentService.Insert(APIDataFile, APIAdjustmentRec, APICredentials)
                Catch ex As ApiCommunicationException
                    MessageBox.Show(SelreliaExceptionInterpreter.InterpretMYOBException(ex), "An Error has occured ")
                    AnErrorOccurred = True
                Catch ex As ApiOperationException
                    MsgBox("Operation:  " + ex.Message)
                    AnErrorOccurred = True
                End Try
                ' AnErrorOccurred is either 0 or True (-1), so zero means the insert raised
                ' neither of the SDK exceptions caught above.
                If AnErrorOccurred = 0 Then
                    sTxt = "Stock has been added for " & NbrItemsAdjusted & " Items"
                    iMsgR = MsgBox(sTxt, vbOKOnly, "Stock Updated")
                Else
                    sTxt = "An error has occurred"
                    iMsgR = MsgBox(sTxt, vbOKOnly, "Stock Not Updated")
                    Exit Sub
                End If
            End If
        End If

        'Now Add Sales Invoices for the selected month
        sTxt = "Do you want to add sales?"
        N = MsgBox(sTxt, vbYesNo, "Update sales")
        If N = vbNo Then Exit Sub

        ' Records a failed insert for any customer; AnErrorOccurred alone reflects only the
        ' customer processed last.
        Dim AnyInvFailed As Boolean = False
        RecCount = 0
        For CustSub = 1 To TotCustSub
            'Need to check if there are any sales in the month - if not do NOT create prior sales
            If RecCount = 0 Then
                Progress.PBar.Minimum = 1
                Progress.PBar.Maximum = TotCustSub
                Progress.Text = "Creating Prior Sales Invoices"
                Progress.Show()
                ProgressShowing = True
            End If
            ' Sums this customer's quantities for the selected month across all items. A zero
            ' total, including quantities that cancel, such as 3 and -3, skips the customer, so no
            ' empty invoice is created.
            TotV = 0
            For ItemSub = 1 To TotItemSub
                TotV += ObdelinItemSales(CustSub, ItemSub, SingleMonthNbr)
            Next
            If TotV = 0 Then
            Else
                SLDate = sXYear
                ' The header takes the comment, so it is set before the header is built.
                SLComment = "Inserted Prior Sale"
                ' Taken again from the entered date; the date loop has already forced it to equal
                ' SingleMonthNbr, so only that month's column of the array is used.
                MM = Val(Mid(sXYear, 4, 2))

                ActiveCustSub = CustSub

                sCrtIdent = DT_CustDisplayID(CustSub)
                ' SetUpHeader reads ActiveCustSub, SLDate, SLComment and XCatgyGuid, so all of
                ' them must be set before this call.
                SetUpHeader()
                APIInvLineList = New List(Of ItemInvoiceLine)
                LinesBuilt = 0
                For ItemSub = 1 To TotItemSub
                    If ObdelinItemSales(ActiveCustSub, ItemSub, MM) <> 0 Then
                        SLItem = ItemCode(ItemSub)
                        ' The stored quantity becomes a Double by way of its string form before it
                        ' is used for pricing and as the ship quantity.
                        XQty = CDbl(CStr(ObdelinItemSales(CustSub, ItemSub, MM)))
                        '***********20180507 pricing will no longer come from the Bills file *******************
                        sCrtPriceLevel = "Last"   'We know if the customer isAutoDiscount
                        If sCrtPriceLevel.Contains("RRP") = True Then PriceLevel = 1
                        If sCrtPriceLevel.Contains("NI") = True Then PriceLevel = 2
                        If sCrtPriceLevel.Contains("SI") = True Then PriceLevel = 3
                        If sCrtPriceLevel.Contains("Last") = True Then PriceLevel = 4
                        If sCrtPriceLevel.Contains("Previous") = True Then PriceLevel = 5
                        If sCrtPriceLevel.Contains("Subaru") = True Then PriceLevel = 6

                        If sCrtPriceLevel <> "" Then    'We use the Price level built into the NI fieds
                            'Extract Price from the appropriate qty field
                            N = 0
                            ' Picks the highest quantity break that the quantity exceeds. A break
                            ' above 1 counts only when its threshold is positive. For example,
                            ' with thresholds 0, 10 and 50 for breaks 1 to 3 and a quantity of 20,
                            ' breaks 5 and 4 are skipped, 20 is not over 50, and 20 is over 10, so
                            ' N = 2. A quantity of 5 falls to break 1, and a quantity of 0 or
                            ' below leaves N = 0.
                            For I = 5 To 1 Step -1
                                AmtV = ItemPriceQtyOver(I, ItemSub)
                                If AmtV > 0 Or I = 1 Then
                                    If XQty > AmtV Then
                                        N = I
                                        Exit For
                                    End If
                                End If
                            Next

                            If N > 0 Then
                                ' "Last" contains none of the capital letters A to F, so the
                                ' letter tests never match for it, and PriceLevel 4 selects the D
                                ' price for break N.
                                If sCrtPriceLevel.Contains("A") = True Or PriceLevel = 1 Then
                                    XPrice = ItemPriceLevelA(N, ItemSub)
                                End If
                                If sCrtPriceLevel.Contains("B") = True Or PriceLevel = 2 Then
                                    XPrice = ItemPriceLevelB(N, ItemSub)
                                End If
                                If sCrtPriceLevel.Contains("C") = True Or PriceLevel = 3 Then
                                    XPrice = ItemPriceLevelC(N, ItemSub)
                                End If
                                If sCrtPriceLevel.Contains("D") = True Or PriceLevel = 4 Then
                                    XPrice = ItemPriceLevelD(N, ItemSub)
                                End If
                                If sCrtPriceLevel.Contains("E") = True Or PriceLevel = 5 Then
                                    XPrice = ItemPriceLevelE(N, ItemSub)
                                End If
                                If sCrtPriceLevel.Contains("F") = True Or PriceLevel = 6 Then
                                    XPrice = ItemPriceLevelF(N, ItemSub)
                                End If
                            Else
                                ' When no break applies, the item's plain selling price is used.
                                XPrice = ItemSellPrice(ItemSub)
                            End If
                        End If

                        ' The price is then set to zero, so each invoice line carries a zero unit
                        ' price and total whatever was looked up above.
                        XPrice = 0
                        XTotalAmount = XQty * XPrice
                        SLPrice = CStr(XPrice)
                        SLTotal = CStr(XTotalAmount)
                        SLLocation = sCrtLocationIdent

                        ' The tax GUID comes from the linked tax code whose code equals "N-T". If
                        ' none matches, XTaxCodeGUID keeps whatever value it already held.
                        sTaxCode = "N-T"
                        For I = 1 To TotLinkedTaxSub
                            If LinkedGSTCode(I) = sTaxCode Then XTaxCodeGUID = LinkedGSTCodeGUID(I)
                        Next

                        If XQty <> 0 Then MakeAPIInvoiceLine()
                    End If
                Next
                ' Each customer gets its own insert. An error is reported and recorded in
                ' AnyInvFailed, and the loop moves on to the next customer instead of stopping.
                If LinesBuilt > 0 Then
                    AnErrorOccurred = 0
                    Try
                        ' The SDK record takes the lines as an array, so the list built by
                        ' MakeAPIInvoiceLine is copied into one.
                        APIInvRec.Lines = APIInvLineList.ToArray
                        APIInvService.Insert(APIDataFile, APIInvRec, APICredentials)
                    Catch ex As ApiCommunicationException
                        MessageBox.Show(SelreliaExceptionInterpreter.InterpretMYOBException(ex), "An Error has occured ")
                        N = MsgBox("Processing Customer: " & DT_CustName(CustSub))
                        AnErrorOccurred = True
                    Catch ex As ApiOperationException
                        MsgBox("Operation:  " + ex.Message)
                        AnErrorOccurred = True
                    End Try
                    If AnErrorOccurred <> 0 Then AnyInvFailed = True
                End If
                ' Cleared so nothing from this customer's record is carried to the next;
                ' SetUpHeader creates a new record each time.
                APIInvRec = Nothing
            End If
            RecCount += 1
            Progress.PBar.Value = RecCount
            System.Windows.Forms.Application.DoEvents()
        Next

        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
        ' LinesBuilt and AnErrorOccurred are reset for each customer with sales; AnyInvFailed
        ' records a failed insert for any customer.
        If LinesBuilt > 0 And AnErrorOccurred = 0 And Not AnyInvFailed Then
            sTxt = "Sales have successfully been added "
            iMsgR = MsgBox(sTxt, vbOKOnly, "Stock Updated")
        Else
            sTxt = "NO Sales added - problem found"
            iMsgR = MsgBox(sTxt, vbOKOnly, "Stock Updated")
        End If
        FileClose(1)
        MainWrapup()
    End Sub
    ''' <summary>
    ''' Builds a new invoice record for ActiveCustSub, linking the customer by GUID and display ID
    ''' and the category by XCatgyGuid, marked tax-inclusive with Open status. SLDate is a string,
    ''' so it reaches the Date property through Visual Basic's implicit conversion, which follows
    ''' the current culture's date format.
    ''' </summary>
    Private Sub SetUpHeader()
        APIInvRec = New ItemInvoice
        APICardLink = New Contracts.Version2.Contact.CardLink
        APICardLink.UID = DT_CardGUID(ActiveCustSub)
        APICardLink.DisplayID = DT_CustDisplayID(ActiveCustSub)
        APIInvRec.Customer = APICardLink
        APIInvRec.Date = SLDate
        APIInvRec.IsTaxInclusive = True
        APIInvRec.Comment = SLComment
        APIInvRec.Status = SaleStatus.Open
        APICatgyLink = New Contracts.Version2.GeneralLedger.CategoryLink
        APICatgyLink.UID = XCatgyGuid
        APIInvRec.Category = APICatgyLink
    End Sub
    ''' <summary>
    ''' Builds one invoice line from the current ItemSub, XQty, XPrice, location and tax GUID, all
    ''' set by the caller beforehand. It adds the line and counts it in LinesBuilt only for a
    ''' nonzero quantity.
    ''' </summary>
    Private Sub MakeAPIInvoiceLine()
        RecNbr += 1
        Dim D = 0.0#
        Dim DE = 0.0#
        Dim DIV As Decimal = 0

        APIInvThisLine = New ItemInvoiceLine
        APIItemLink = New Contracts.Version2.Inventory.ItemLink
        sX = ItemName(ItemSub)
        APIItemLink.UID = ItemGUID(ItemSub)
        APIItemLink.Number = ItemCode(ItemSub)
        APIInvThisLine.Item = APIItemLink
        APIInvThisLine.ShipQuantity = XQty
        DE = 0
        APIInvThisLine.UnitPrice = XPrice
        ' The line total is recomputed from quantity times price and passed through Roundup with 2
        ' before it is stored, rather than taken from SLTotal.
        AmtV = CDec(XQty * XPrice)
        Roundup(AmtV, 2)
        APIInvThisLine.Total = AmtV
        ' A new location link is made for each line and replaces the module field, so the link
        ' SetupAdjustmentHeader built is gone once invoices start. The adjustment is always
        ' inserted before this point.
        APILocationLink = New Contracts.Version2.Inventory.LocationLink()
        APILocationLink.UID = XLocnGuid
        APILocationLink.Identifier = Locn_Code(ActiveLocnSub)
        APIInvThisLine.Location = APILocationLink
        APIInvThisLine.Description = ItemName(ItemSub)

        APITaxCodeLink = New Contracts.Version2.GeneralLedger.TaxCodeLink
        APITaxCodeLink.UID = XTaxCodeGUID
        APIInvThisLine.TaxCode = APITaxCodeLink
        If XQty <> 0 Then
            APIInvLineList.Add(APIInvThisLine)
            LinesBuilt += 1
        End If
    End Sub
    ''' <summary>
    ''' Starts a new adjustment with the fixed date, the memo and the chosen category. The location
    ''' link it builds is held in APILocationLink, where MakeAPIAdjustmentLine picks it up for each
    ''' line.
    ''' </summary>
    Private Sub SetupAdjustmentHeader()
        APIAdjustmentRec = New InventoryAdjustment
        APIAdjustmentRec.Date = sXDate
        APILocationLink = New Contracts.Version2.Inventory.LocationLink()
        APILocationLink.UID = XLocnGuid
        APILocationLink.Identifier = Locn_Code(ActiveLocnSub)
        APIAdjustmentRec.Memo = sCrtMemo
        APICatgyLink = New Contracts.Version2.GeneralLedger.CategoryLink
        APICatgyLink.UID = XCatgyGuid
        APIAdjustmentRec.Category = APICatgyLink
    End Sub
    ''' <summary>
    ''' Builds one adjustment line for ItemSub with quantity TotV, zero unit cost and zero amount,
    ''' posted against the account chosen in ImportSales. A zero TotV adds nothing and is not
    ''' counted.
    ''' </summary>
    Private Sub MakeAPIAdjustmentLine()
        RecNbr += 1
        Dim DIV As Decimal = 0
        Dim PR As Decimal = 0

        APIAdjustmentLine = New Contracts.Version2.Inventory.InventoryAdjustmentLine
        APIAdjustmentLine.Quantity = TotV
        APIAdjustmentLine.UnitCost = 0
        APIAdjustmentLine.Amount = 0
        APIItemLink = New Contracts.Version2.Inventory.ItemLink
        APIItemLink.UID = ItemGUID(ItemSub)
        APIAdjustmentLine.Item = APIItemLink
        APIAccountLink = New Contracts.Version2.GeneralLedger.AccountLink
        APIAccountLink.DisplayID = sCrtAcCode
        APIAccountLink.UID = XCrtAcGuid
        APIAdjustmentLine.Account = APIAccountLink
        ' The location link is built with the header.
        APIAdjustmentLine.Location = APILocationLink
        APIAdjustmentLine.Memo = ""
        If TotV <> 0 Then
            APIAdjustmentLineList.Add(APIAdjustmentLine)
            LinesBuilt += 1
        End If
    End Sub
    ''' <summary>
    ''' Fills ObdelinItemSales from one worksheet of the prior sales workbook. It writes a report of
    ''' unmatched rows as it goes, and leaves SalesFound, MissingItemFound and SingleMonthNbr for
    ''' ImportSales to act on.
    ''' </summary>
    Public Sub IMPSALE_ReadPriorSalesExcelFile()
        NbrExcelFields = 25
        LastBgtCol = NbrExcelFields
        ReDim ColumnIsMonth(NbrExcelFields)
        ReDim ColumnMthName(NbrExcelFields)
        ReDim ColumnMonth(NbrExcelFields)
        ReDim ExcelField(NbrExcelFields)

        MaxRowSub = TotItemSub
        Erase ObdelinItemSales
        ' Sized by customer, item and 25 columns, although only month indexes 1 to 12 are written;
        ' Erase first drops every figure from an earlier read.
        ReDim ObdelinItemSales(MaxCustSub, MaxRowSub, NbrExcelFields)

        MissingItemFound = 0
        SalesFound = 0
        FirstBgtCol = 0
        FileOkay = 0
        LastRow = 0
        SalesFound = 0
        YearValue = 0

        sFromYM = Left(sStartYMD, 6)
        sToYM = Left(sEndYMD, 6)

        N = InStr(PriorSalesFile, ".")
        ' The report name is the sales file name up to its first dot. For example, "Sales.xlsx"
        ' gives "Missing Items Sales " followed by SelectedMth and ".txt", in the same folder as
        ' the workbook.
        sX = Left(PriorSalesFile, N - 1)
        sX1 = "Missing Items " & sX & " " & SelectedMth & ".txt"
        sTextFileName = PriorSalesPath & sX1                'New file is written to the same directory as the Sales file

        ' Channel 1 is opened for output, so an earlier report of the same name is overwritten.
        ' Every exit path below passes through the close at Close_File.
        FileOpen(1, sTextFileName, OpenMode.Output)
        '20220402 - start processing
        PrintLine(1, "Missing Items")
        PrintLine(1, "")
        ' A missing workbook skips the Excel cleanup, because no Excel objects exist yet, and
        ' jumps straight to closing the report.
        If My.Computer.FileSystem.FileExists(PriorSalesPath & PriorSalesFile) Then
            N = 0
        Else
            sTxt = "The Sales file " & PriorSalesFile & " does not exist." & vbCrLf
            sTxt = sTxt & " " & vbCrLf
            iMsgR = MsgBox(sTxt, vbOKOnly, "File not found")
            FileError = 1
            GoTo Close_file                                                         'Premature exit from the Sub, so the file mustbe closed
        End If

        ' From here on, any runtime error shows its description, and Resume Next carries on with
        ' the statement after the one that failed, so reading continues past bad cells.
        On Error GoTo local_error
        XLAPP = New Microsoft.Office.Interop.Excel.Application        'XLAPP is new instance of EXCEL
        XLWB = XLAPP.Workbooks.Open(PriorSalesPath & PriorSalesFile)
        RecCount = 0
        Dim BgtRowSub As Int16
        Dim MaxBgtRowSub As Int16 = XLWB.Worksheets.Count
        SheetStarted = 0
        '20200427 code to overcome the periodic report failure on the last day of the previous month
        N = SelectedMM - 3
        If N < 1 Then N += 12
        SheetNbr = N
        Progress.Text = "Reading Sales figures ... Sheet " & SheetNbr
        XLWS = XLWB.Worksheets.Item(SheetNbr)
        ' The last used cell gives the row limit for the loop and a column count, which is capped
        ' at 25 for the heading scan.
        LastRow = XLWS.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Row
        LastBgtCol = XLWS.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Column
        If LastBgtCol > 25 Then LastBgtCol = 25                                     '20180329 to overcome preponderance of empty columns

        BgtRowSub = -1
        Started = 0
        SheetStarted = 0
        SheetName = XLWB.Worksheets.Item(SheetNbr).Name
        sXItemCode = ""
        CustSub = 0
        ' Rows are taken in order. Until a heading row with month names is found, each row is
        ' tested as a heading; after that, each row is an item row, a customer row or an unmatched
        ' row.
        For RowNbr = 1 To LastRow
            RowFields = 0
            If RowNbr = 1 Then
                Progress.PBar.Minimum = 1
                Progress.PBar.Maximum = LastRow
                Progress.Text = "Reading Sales figures ... "
                Progress.Show()
                ProgressShowing = True
                BgtRowSub = 0
            End If
            ' Only the first 25 columns of each row are read.
            For ColNbr = 1 To NbrExcelFields
                ' Only the first 25 columns of each row are read, trimmed on the right.
                ExcelField(ColNbr) = XLWS.Cells(RowNbr, ColNbr).Value
                ExcelField(ColNbr) = RTrim(ExcelField(ColNbr))
            Next
            ' A "LAST ROW" marker in the item column ends reading before the sheet's last used
            ' row; it is not read as an item.
            If UCase(LTrim(ExcelField(ItemNbrFld))) = "LAST ROW" Then
                Exit For
            End If
            ' Data rows are handled only after the heading has been found; the heading row itself
            ' is not handled here because SheetStarted is still zero while it is read.
            If SheetStarted <> 0 Then
                If LTrim(ExcelField(ItemNbrFld)) <> "" Then
                    sX1 = UCase(ExcelField(ItemNbrFld))
                    If sX1 <> "" Then
                        ItemSub = 0
                        For I = 1 To TotItemSub
                            ' Codes are matched exactly after upper-casing the cell, so the item
                            ' codes held in ItemCode must already be upper case to match.
                            If ItemCode(I) = sX1 Then
                                ItemSub = I
                                Exit For
                            End If
                        Next
                        sX2 = ""
                        If ItemSub < 1 Then 'NOT on file - Find Customers
                            ' A row whose item cell contains "CUSTOMER:" names a customer in the
                            ' next column. For example, "Customer:" next to "C001" makes the item
                            ' rows that follow belong to the customer with display ID C001.
                            If sX1.Contains("CUSTOMER:") Then
                                sX2 = UCase(ExcelField(ItemNbrFld + 1))     'Points to the code
                            End If
                            If sX2 <> "" Then
                                CustSub = 0
                                For I = 1 To TotCustSub
                                    If DT_CustDisplayID(I) = sX2 Then
                                        CustSub = I
                                        Exit For
                                    End If
                                Next
                                ' A known customer becomes the current CustSub. An unknown one is
                                ' written to the report with column 3 and flagged, and because
                                ' CustSub is now zero, its item rows are ignored.
                                If CustSub > 0 Then
                                Else
                                    PrintLine(1, "Customer = " & sX2 & " " & ExcelField(3))
                                    MissingItemFound = True
                                End If
                            Else
                                ' A row that is neither a known item nor a customer row is written
                                ' to the report with column 3 and flagged as missing.
                                PrintLine(1, "Item = " & sX1 & " " & ExcelField(3))
                                MissingItemFound = True
                            End If
                        Else                                            'ItemSub is known in which case extract the year, month and the amount
                            sXItemCode = ItemCode(ItemSub)
                            ' Item rows that come before any customer row, or under an unknown
                            ' customer, are skipped.
                            If CustSub > 0 Then
                                ' After this call, SalesUnits(1 to 12) holds the row's figure for
                                ' each month, and TotV holds their sum.
                                ExtractExcelMonths(TotV)
                                ' Only months that have a heading column are copied, so months
                                ' with no column keep their earlier value. SalesFound rises once
                                ' for each of the 25 columns, so it counts item rows read rather
                                ' than nonzero sales, and any one item row makes it positive.
                                For I = 1 To NbrExcelFields
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 1 Then ObdelinItemSales(CustSub, ItemSub, 1) = SalesUnits(1)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 2 Then ObdelinItemSales(CustSub, ItemSub, 2) = SalesUnits(2)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 3 Then ObdelinItemSales(CustSub, ItemSub, 3) = SalesUnits(3)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 4 Then ObdelinItemSales(CustSub, ItemSub, 4) = SalesUnits(4)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 5 Then ObdelinItemSales(CustSub, ItemSub, 5) = SalesUnits(5)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 6 Then ObdelinItemSales(CustSub, ItemSub, 6) = SalesUnits(6)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 7 Then ObdelinItemSales(CustSub, ItemSub, 7) = SalesUnits(7)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 8 Then ObdelinItemSales(CustSub, ItemSub, 8) = SalesUnits(8)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 9 Then ObdelinItemSales(CustSub, ItemSub, 9) = SalesUnits(9)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 10 Then ObdelinItemSales(CustSub, ItemSub, 10) = SalesUnits(10)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 11 Then ObdelinItemSales(CustSub, ItemSub, 11) = SalesUnits(11)
                                    If ColumnIsMonth(I) And ColumnMonth(I) = 12 Then ObdelinItemSales(CustSub, ItemSub, 12) = SalesUnits(12)

                                    SalesFound += 1
                                Next
                            End If
                        End If
                    End If
                End If
            End If
            ' The first row must hold "ITEM" in one of its first three columns. A row without it,
            ' read before the heading is found, ends the read altogether. For example, a heading
            ' of "Item Code" in column 2 gives ItemNbrFld 2 and FirstMonthCol 6.
            If SheetStarted = 0 Then    'We may not have the heading yet
                I = 0
                For N = 1 To 3
                    If UCase(ExcelField(N)).Contains("ITEM") Then
                        I = N
                        Exit For
                    End If
                Next
                If I > 0 Then 'The item field must be in Position 2 or 3
                    ItemNbrFld = I
                    FirstMonthCol = I + 4
                    sX = ExcelField(FirstMonthCol)
                Else
                    Exit For
                End If
                ' The heading counts only if at least one month name is found. Otherwise the next
                ' row is tested as a heading again.
                CheckExcelMonths()
                If RowFields >= 1 Then
                    Started = -1
                    SheetStarted = -1
                    If DebugMode = "ON" Then
                        sX = "Code Column = " & ItemNbrFld
                        N = MsgBox(sX, vbInformation, "Debug")
                    End If
                End If
            End If
            RecCount += 1
            Progress.PBar.Value = RecCount
            System.Windows.Forms.Application.DoEvents()
        Next
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
        sTxt = ""
        '20200427 and a message is displayed
        FileOkay = 0
        If SalesFound > 0 Then
            FileOkay = -1
        Else
            If Started <> 0 Then
                sTxt = "No matching Items found in the Sales file" & vbCrLf
            Else
                sTxt = "Invalid format for Prior Sales file." & vbCrLf
                sTxt = sTxt & vbCrLf & "Column headings required: "
                sTxt = sTxt & vbCrLf & "'Item Code' ..'Apr'..'May'..'Jun' ..etc"
                sTxt = sTxt & " " & vbCrLf
            End If
        End If
        If sTxt <> "" Then
            sX = "External file for Prior Sales"
            iMsgR = MsgBox(sTxt, vbOKOnly, sX)
        End If
' The worksheet, the workbook and Excel itself are closed and released in that order, so no Excel
' process is left running after the import.
Close_Excel_file:
        ReleaseExcelObject(XLWS)
        XLWB.Close()
        ReleaseExcelObject(XLWB)
        XLWB = Nothing
        XLAPP.Quit()
        ReleaseExcelObject(XLAPP)
        XLAPP = Nothing
' Reached after a normal read and also directly when the workbook is missing. An empty report,
' meaning no missing items, is deleted.
Close_File:
        FileClose(1)
        If MissingItemFound Then
            sTxt = "Missing Item Found"
            iMsgR = MsgBox(sTxt, vbOKOnly, sHdg)
        Else
            sTxt = "All good!"
            iMsgR = MsgBox(sTxt, vbOKOnly, sHdg)
            Kill(sTextFileName)
        End If
        Exit Sub
' Any runtime error after On Error lands here, and Resume Next returns to the statement after the
' one that failed.
local_error:
        sHdg = "Error Message"
        sTxt = "An error has occurred - " & Err.Description
        iMsgR = MsgBox(sTxt, vbOKOnly, sHdg)
        Resume Next
    End Sub
    ''' <summary>
    ''' Scans the heading cells up to LastBgtCol. A cell containing a month's three-letter name is
    ''' flagged as that month's column with its number, whether it reads "Apr", "April" or "Apr-23".
    ''' FirstBgtCol keeps the first month column, RowFields counts the matches, and SingleMonthNbr
    ''' ends as the month of the rightmost match. For example, headings Jan, Feb and Mar leave
    ''' SingleMonthNbr at 3.
    ''' </summary>
    Sub CheckExcelMonths()
        RowFields = 0
        For ColNbr = 1 To LastBgtCol
            sX = RTrim(ExcelField(ColNbr))
            If UCase(sX).Contains("APR") Or UCase(sX).Contains("APRIL") Then
                ColumnMthName(ColNbr) = "APR"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 4
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("MAY") Or UCase(sX).Contains("MAY") Then
                ColumnMthName(ColNbr) = "MAY"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 5
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("JUN") Or UCase(sX).Contains("JUNE") Then
                ColumnMthName(ColNbr) = "JUN"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 6
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("JUL") Or UCase(sX).Contains("JULY") Then
                ColumnMthName(ColNbr) = "JUL"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 7
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("AUG") Or UCase(sX).Contains("AUGUST") Then
                ColumnMthName(ColNbr) = "AUG"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 8
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("SEP") Or UCase(sX).Contains("SEPTEMBER") Then
                ColumnMthName(ColNbr) = "SEP"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 9
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("OCT") Or UCase(sX).Contains("OCTOBER") Then
                ColumnMthName(ColNbr) = "OCT"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 10
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("NOV") Or UCase(sX).Contains("NOVEMBER") Then
                ColumnMthName(ColNbr) = "NOV"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 11
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("DEC") Or UCase(sX).Contains("DECEMBER") Then
                ColumnMthName(ColNbr) = "DEC"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 12
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("JAN") Or UCase(sX).Contains("JANUARY") Then
                ColumnMthName(ColNbr) = "JAN"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 1
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("FEB") Or UCase(sX).Contains("FEBRUARY") Then
                ColumnMthName(ColNbr) = "FEB"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 2
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
            If UCase(sX).Contains("MAR") Or UCase(sX).Contains("MARCH") Then
                ColumnMthName(ColNbr) = "MAR"
                ColumnIsMonth(ColNbr) = True
                ColumnMonth(ColNbr) = 3
                SingleMonthNbr = ColumnMonth(ColNbr)
                If FirstBgtCol = 0 Then FirstBgtCol = ColNbr
                RowFields += 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills SalesUnits(1 to 12) one month at a time through FindMonthName, then replaces TotV with
    ''' their sum. The reader passes the module's own TotV by reference, and FindMonthName writes
    ''' that same TotV, so each read of TotV here picks up the value just found. For example, Jan 5
    ''' and Mar 2 with no other figures give SalesUnits(1) = 5, SalesUnits(3) = 2 and a total of 7.
    ''' </summary>
    Public Sub ExtractExcelMonths(ByRef TotV As Decimal)
        ReDim SalesUnits(NbrExcelFields)
        sX = "JAN"
        FindMonthName(sX)
        SalesUnits(1) = TotV
        sX = "FEB"
        FindMonthName(sX)
        SalesUnits(2) = TotV
        sX = "MAR"
        FindMonthName(sX)
        SalesUnits(3) = TotV
        sX = "APR"
        FindMonthName(sX)
        SalesUnits(4) = TotV
        sX = "MAY"
        FindMonthName(sX)
        SalesUnits(5) = TotV
        sX = "JUN"
        FindMonthName(sX)
        SalesUnits(6) = TotV
        sX = "JUL"
        FindMonthName(sX)
        SalesUnits(7) = TotV
        sX = "AUG"
        FindMonthName(sX)
        SalesUnits(8) = TotV
        sX = "SEP"
        FindMonthName(sX)
        SalesUnits(9) = TotV
        sX = "OCT"
        FindMonthName(sX)
        SalesUnits(10) = TotV
        sX = "NOV"
        FindMonthName(sX)
        SalesUnits(11) = TotV
        sX = "DEC"
        FindMonthName(sX)
        SalesUnits(12) = TotV

        TotV = 0
        For I = 1 To 12
            TotV += SalesUnits(I)
        Next
    End Sub
    ''' <summary>
    ''' Sets TotV to the first column whose month name matches sX, or to 0 when there is none. Val
    ''' takes the leading number of the cell text, so "12.5" gives 12.5, and blank or text-only
    ''' cells give 0. A figure is taken only while YearValue is 0, which the reader sets before each
    ''' read.
    ''' </summary>
    Private Sub FindMonthName(ByRef sX As String)
        TotV = 0
        For ColNbr = 1 To LastBgtCol
            If ColumnMthName(ColNbr) = sX Then
                If YearValue = 0 Then
                    If ColumnIsMonth(ColNbr) Then
                        TotV = Val(ExcelField(ColNbr))
                        Exit For
                    End If
                End If
            End If
        Next
    End Sub

End Module
