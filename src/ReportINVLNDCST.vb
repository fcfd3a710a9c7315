' Builds a landed-cost allocation from MYOB AccountRight data. It reads the purchase bills and
' inventory adjustments in a date range and asks the user for one broker supplier, one of that
' supplier's service bills and one or more item bills. It then spreads the amounts on the service
' bill's landed-cost accounts across the purchased items, by value or by volume. LandedCostReport
' drives the whole run: ReadPurchases and ReadAdjustments fill the parallel Ary* arrays through
' UpdatePurchaseArray, and ReadItemLines and ReadServiceLines add one row per bill line. When
' UpdateMYOB is set, the allocation is posted as one inventory adjustment and the bill memos are
' prefixed with "UPDATED" so later reads skip those bills. Each allocated line is also written to
' an Excel worksheet. All state is shared through module and global variables, so the read
' routines must run before the selection and allocation steps.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports Excel = Microsoft.Office.Interop.Excel
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.Purchase

Module ReportINVLNDCST
    ''' <summary>
    ''' Serves both to page through the existing adjustments in ReadAdjustments and to insert the
    ''' new adjustment at the end of LandedCostReport. As a module-level initializer, it is built
    ''' from APIConfig and APITokens when the module is first used.
    ''' </summary>
    Dim APIService As New MYOB.AccountRight.SDK.Services.Inventory.InventoryAdjustmentService(APIConfig, Nothing, APITokens)
    Dim APICollection As New Collection
    ''' <summary>
    ''' APIRec is the loop variable while adjustments are read. Later SetupAdjHeader replaces it
    ''' with the header of the new adjustment, which receives the line list just before Insert.
    ''' </summary>
    Dim APIRec As New InventoryAdjustment
    Dim APISet As PagedCollection(Of InventoryAdjustment)
    Dim APIItemLink As ItemLink
    Dim APIAccountLink As AccountLink
    Dim APIAdjustmentLineList As List(Of InventoryAdjustmentLine)
    Dim APIAdjustmentLine As InventoryAdjustmentLine

    ''' <summary>
    ''' Written by CheckAccountisLandedCost and read on the line straight after each call.
    ''' </summary>
    Dim AccountIsLandedCost As Boolean
    Dim AnErrorOccurred As Short
    Dim APICategoryLink As New CategoryLink
    Dim APILocationLink As New LocationLink
    ''' <summary>
    ''' Used after a successful posting to fetch the chosen broker service bill again and save its
    ''' memo with the "UPDATED" prefix.
    ''' </summary>
    Dim APISBService As New MYOB.AccountRight.SDK.Services.Purchase.ServiceBillService(APIConfig, Nothing, APITokens)
    Dim APISBRec As New ServiceBill
    Dim APISBSet As PagedCollection(Of ServiceBill)
    Dim APISBSupplierLink As New MYOB.AccountRight.SDK.Contracts.Version2.Contact.SupplierLink
    Dim APISBTaxCodelink As New TaxCodeLink
    Dim APISBTermsPaymentType As TermsPaymentType = Nothing
    ''' <summary>
    ''' These Ary* arrays run in parallel under one subscript, 1 to TotInvSub, with one entry per
    ''' bill line or per adjustment; slot 0 is left unused because TotInvSub is raised before each
    ''' write. ReadPurchases sizes them back to 0 and UpdatePurchaseArray grows them together.
    ''' </summary>
    Dim AryBillUID() As Guid
    Dim ArySupplSub() As Short
    Dim AryDate() As String

    Dim AryPurchNo() As String
    Dim ArySupplInvNo() As String
    Dim AryBalance() As Decimal
    Dim AryJnlMemo() As String
    ''' <summary>
    ''' Holds the SDK BillType text of the source bill, "Item" or "Service", and is empty for
    ''' adjustment rows.
    ''' </summary>
    Dim AryBillType() As String

    ''' <summary>
    ''' Holds the class given in ReadPurchases or ReadAdjustments: "PURCHASE" for item bills,
    ''' "BROKER" for service bills that qualify, "INVADJ" for adjustments.
    ''' </summary>
    Dim AryInvoiceType() As String
    Dim AryForeignCode() As String
    ''' <summary>
    ''' AryTotal holds the bill header's TotalAmount, copied onto every line row of that bill, while
    ''' AryAmount holds the tax-exclusive amount of the single line.
    ''' </summary>
    Dim AryTotal() As Decimal
    Dim AryTotalForeign() As Decimal
    Dim AryBeenAdjusted() As Boolean

    ''' <summary>
    ''' Written only by ProcessInvoices, which links an import bill row to the broker row that names
    ''' its supplier invoice number.
    ''' </summary>
    Dim AryHasBroker() As Boolean
    Dim AryBrokerSub() As Short
    Dim AryBrokerForImportSupplInvNo() As String
    Dim ArySelected() As Short
    Dim AryFreightTaxCode() As String
    Dim AryRowversion() As String

    ''' <summary>
    ''' Marks every row that shares a purchase number with a ticked item bill. It drives the
    ''' grouping by item, the value and volume totals and the memo updates.
    ''' </summary>
    Dim AryInvoiceSelected() As Short
    ''' <summary>
    ''' Scratch array reused to show or update each purchase number only once. It is cleared with
    ''' ReDim before each pass, and a row writes its purchase number at its own subscript.
    ''' </summary>
    Dim PurchPODisplayed() As String
    ''' <summary>
    ''' One flag per supplier subscript, set when the supplier owns at least one service-bill row.
    ''' It limits the broker pick list to those suppliers.
    ''' </summary>
    Dim SupplHasBills() As Short
    Dim BKSub As Short 'Loop Subscript
    Dim BKTranSub As Short 'Loop Subscript
    ''' <summary>
    ''' Running sum of the amounts given to the account and item pairs so far. On the last pair it
    ''' is compared with BrokerTotal so the rounding remainder lands on that line.
    ''' </summary>
    Dim AllocatedSoFar As Decimal
    Dim BillUID As Guid

    Dim AryAcCode() As String
    ''' <summary>
    ''' Kept as text although it is filled from the Short account subscript; CShort turns it back
    ''' into a number when broker rows are grouped by account.
    ''' </summary>
    Dim AryAcSub() As String
    Dim AryItemUID() As String
    Dim AryItemSub() As Short
    Dim AryItemQty() As Decimal

    Dim AryAmount() As Decimal
    Dim AryAmountForeign() As Decimal
    Dim AryCatgyGuid() As Guid
    Dim AryLocnGuid() As Guid
    ''' <summary>
    ''' The per-unit volume that ReadItemLines takes from the item's chosen custom list or field,
    ''' copied onto each item line row.
    ''' </summary>
    Dim AryItemVolume() As Decimal

    Dim BrokerAmt As Decimal

    Dim BrokerTotal As Decimal
    Dim CentsPerVol As Decimal
    Dim DateOfImportInv As String
    Dim DateOfBrokerInv As String
    Dim FoundMatch As Short

    Dim HeaderSet As Short
    Dim ItemsFoundZeroOH As Short
    Dim ItemVolume() As Decimal
    ''' <summary>
    ''' Number of account and item pairs, TotSortSub times TotPurchItemSub. The pair whose
    ''' TimesRound count equals it takes the rounding remainder.
    ''' </summary>
    Dim LastEntrySub As Short
    Dim LinesBuilt As Short
    Dim MadeInvoiceLine As Short
    Dim NbrReady As Short
    Dim PurchaseItemSub As Short
    Dim PurchaseTotal As Decimal

    Dim TotalPurchaseVolume As Decimal
    Dim SelectedBrokerSub As Short
    Dim SelectedBrokerInvoiceSub As Short
    Dim SelectedBrokerPurchaseNo As String
    Dim SelectedImportSupplInvNo As String
    Dim sSelectedSupplInvNo As String

    Dim StartArySub As Short
    Dim SupplSubUsed As Short
    Dim BrokerSubUsed As Short
    Dim TotalType As String
    Dim TotSupplInvSub As Short

    Dim VolumeFound As Short
    Dim ItemVolV As Decimal
    Dim TotItemVolV As Decimal
    Dim TotalVolV As Decimal
    Dim sAdjustmentNbr As String
    Dim sBillType As String

    Dim sCostInvoice As String
    Dim sLastItemNbr As String
    Dim sRowVersion As String
    Dim VolumeCol As String
    Dim CentsCol As String

    Dim BrokerArySub() As Short
    ' this section is for the Broker Array
    Dim BrokerSupplSub() As Short
    Dim BrokerSupplInvNo() As String
    Dim BrokerAmount() As Decimal
    Dim BrokerForImportSN() As String
    Dim BrokerCatgyUID() As Guid
    Dim MaxBrokerSub As Short
    Dim TotBrokerSub As Short
    ''' <summary>
    ''' The PurchItem* arrays hold one entry per distinct item and location among the selected rows,
    ''' with the quantities, tax-exclusive amounts and volumes summed. They grow in steps of 200.
    ''' </summary>
    Dim MaxPurchItemSub As Short
    Dim TotPurchItemSub As Short
    Dim PurchItemSub() As Decimal
    Dim PurchItemCode() As String
    Dim PurchItemLocnUID() As Guid
    Dim PurchItemQty() As Decimal
    Dim PurchItemTotal() As Decimal
    Dim PurchItemVolume() As Decimal

    ' these are for the new tran record that will tell which item and amount in which account
    Dim MaxBKTranSub As Short
    ''' <summary>
    ''' The BrokerTran* arrays hold one entry per landed-cost account on the chosen broker bill. The
    ''' amount is the sum of all of that bill's lines posted to the account, and the arrays grow in
    ''' steps of 300.
    ''' </summary>
    Dim TotBKTranSub As Short
    Dim BrokerTranArySub() As Short
    Dim BrokerTranAcSub() As Short
    Dim BrokerTranLandedCost() As Boolean
    Dim BrokerTranAmount() As Decimal
    Dim BrokerTranSupplInvNo() As String
    Dim BrokerTranCatgyUID() As Guid

    Dim APIItemBillService As New MYOB.AccountRight.SDK.Services.Purchase.ItemBillService(APIConfig, Nothing, APITokens)
    Dim APIItemBillRec As New ItemBill

    ''' <summary>
    ''' Runs the whole flow in order: date range, options dialog, master data reads, the three pick
    ''' lists, grouping, allocation, posting, memo updates and the worksheet summary. Cancelled
    ''' dialogs end through MainWrapup, but several data checks exit straight away without it.
    ''' </summary>
    Sub LandedCostReport(ByRef RptNo As String)
        FoundIncl = False
        HeaderSet = 0
        LinesBuilt = 0
        MadeInvoiceLine = 0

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
        TotOnHandQty = 0
        TotOnHandVal = 0
        TotalVolV = 0

        '   check if the report needs date input
        If Not DatefromKeys Then
            ' DatefromKeys picks which date dialog is shown. Either dialog leaves FromDateX,
            ' ToDateX and the financial year globals that are copied next, and ExitOkay False
            ' means the user cancelled.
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
        If EscapeKeyPressed = True Then Exit Sub

        '   set the date for open databases
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)

        '   get the dates with swapped days and months
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
        '   get today's date
        sTodaysDate = Today()

        '   THIS BIT IS SPECIFIC TO THE REPORT
        FilterLandedCost.ShowDialog()
        ' The flags read later, AllocateValue, AllocateVolume, ShowCosts, AdjustmentCredit and
        ' UpdateMYOB, are not assigned anywhere in this module; this dialog is the step that comes
        ' before their first use.
        If ExitOkay = False Then
            MainWrapup()
            Exit Sub
        End If

        sFirstDigit = "1"
        sLastDigit = ""
        '   get the Account Names
        ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)
        ' Accounts must be loaded first because every bill line and every adjustment line maps its
        ' account code to a subscript with BinarySearch on AcCode.
        If TotAcSub = 0 Then
            sTxt = "No Account details available "
            iMsgR = MsgBox(sTxt, , "Please try again")
            Exit Sub
        End If
        InventoryOnly = True
        ' The item read is skipped when InventoryItemsHaveBeenRead is already true; otherwise
        ' Escape or a cancelled read ends the report here.
        If InventoryItemsHaveBeenRead = False Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed = True Then Exit Sub
            If ExitOkay = False Then Exit Sub
            FullItemsHaveBeenRead = True
        End If
        If TotItemSub = 0 Then
            sTxt = "No Items found in data file "
            iMsgR = MsgBox(sTxt, , "No data for report")
            MainWrapup()
            Exit Sub
        End If
        ' Sized to the item count so that ReadItemLines can store each purchased item's volume by
        ' item subscript; items never seen on a bill line keep zero.
        ReDim ItemVolume(TotItemSub)

        '   read the Suppliers (Brokers are Suppliers too) if they have not been read
        If SuppliersHaveBeenReadByID = False Then
            ' Suppliers must be read before ReadPurchases, which finds each bill's supplier by
            ' BinarySearch on ArySupplUID and drops bills whose supplier is not found.
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
            If EscapeKeyPressed = True Then Exit Sub
        End If
        If TotSupplSub = 0 Then
            sTxt = "No Suppliers found for this report "
            iMsgR = MsgBox(sTxt, , "No Suppliers for report")
            Exit Sub
        End If
        ReDim SupplHasBills(TotSupplSub)

        '   read the Purchases
        ReadPurchases()
        '    read the Inventory Adjustments
        ReadAdjustments()

        If ItemsFoundZeroOH <= 0 Then GoTo Report_INVLNDCST_020
        sTxt = "We have found " & ItemsFoundZeroOH & " Items with No Stock" & vbCrLf
        sTxt = sTxt & "   Costs will be allocated only to Items with Stock on Hand"
        iMsgR = MsgBox(sTxt, , "Some Items have no stock")
Report_INVLNDCST_020:
        ' Service rows come only from bills that ReadPurchases classed BROKER, so this marks the
        ' suppliers that have at least one broker bill in the date range.
        For ArySub = 1 To TotInvSub
            If AryBillType(ArySub) <> "Service" Then GoTo Report_INVLNDCST_050
            SupplSub = ArySupplSub(ArySub)
            SupplHasBills(SupplSub) = True
Report_INVLNDCST_050:
        Next ArySub

        '   display the filter tick box listing Suppliers
        ReDim AryTBItemSelected(TotSupplSub)
        FilterTickBoxes.LstGroup.Items.Clear()

        ' Only suppliers marked above are listed. Each list entry carries the supplier subscript
        ' as its ID, and the tick flags in AryTBItemSelected are read back by that same subscript
        ' below.
        For SupplSub = 1 To TotSupplSub
            If SupplHasBills(SupplSub) = 0 Then GoTo Report_INVLNDCST_060
            FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ArySupplName(SupplSub), SupplSub))
Report_INVLNDCST_060:
        Next SupplSub

        N = FilterTickBoxes.LstGroup.Items.Count
        ' With no candidate supplier, the OkCancel answer is not used and control jumps to the
        ' closing labels, ending the sub without MainWrapup.
        If N = 0 Then
            N = MsgBox("We are unable to find a Supplier (Broker) with a Service Bill within the date range", MsgBoxStyle.OkCancel, "No Supplier")
            GoTo Report_INVLNDCST_380
        End If

        '   allow select only one broker, but give the option to change the supplier name
        FilterTickBoxes.TotTBSub = TotSupplSub
        ' The list built above keeps its entries across the passes of the loop below; only the
        ' tick flags are reset on each pass.
        FilterTickBoxes.CurrentArray = "LCSTSPL"
        FilterTickBoxes.LblHeading.Text = "Select ONE Supplier as Broker"
        ' Every entry starts unticked, so NbrSelected counts only what the user ticks in this
        ' dialog.
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, False)
        Next I
        '   select the Broker
        Do
            ' Cleared on each pass, so a refused pick leaves no tick behind.
            ReDim AryTBItemSelected(TotSupplSub)
            FilterTickBoxes.Showing = True
            FilterTickBoxes.FilterTickBoxes_Load(Nothing, New EventArgs)
            FilterTickBoxes.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            ' The loop repeats until exactly one supplier is ticked and the user answers Yes. No
            ' shows the list again, and Cancel leaves the sub without MainWrapup.
            If NbrSelected > 0 Then GoTo Report_INVLNDCST_110
            N = MsgBox("Please select a Broker", , "No Broker selected")
            GoTo Report_INVLNDCST_170
Report_INVLNDCST_110:
            If NbrSelected = 1 Then GoTo Report_INVLNDCST_150
            N = MsgBox("Please select ONE Broker", , "Two many Brokers selected")
            GoTo Report_INVLNDCST_170
Report_INVLNDCST_150:
            ' The first ticked supplier subscript becomes the broker; with NbrSelected at 1 it is
            ' the only one.
            For SupplSub = 1 To TotSupplSub
                If AryTBItemSelected(SupplSub) = 0 Then GoTo Report_INVLNDCST_160
                SelectedBrokerSub = SupplSub
                Exit For
Report_INVLNDCST_160:
            Next SupplSub
            SupplSub = SelectedBrokerSub
            sCrtSupplName = ArySupplName(SupplSub)
            sTxt = "Confirming - do you want to use " & sCrtSupplName & " as the Broker ?"
            N = MsgBox(sTxt, MsgBoxStyle.YesNoCancel, "Confirming the Broker")
            If N = MsgBoxResult.Cancel Then Exit Sub
            If N = MsgBoxResult.Yes Then Exit Do
Report_INVLNDCST_170:
        Loop
        '   get the Broker supplier invoice (service bill) for the allocation
        ReDim PurchPODisplayed(TotInvSub)
        ReDim AryTBItemSelected(TotInvSub)
        FilterTickBoxWide.LstGroup.Items.Clear()
        iNbr = 0
        ' Lists the chosen broker's BROKER service rows, one entry per purchase number. A bill has
        ' one row per line, so a later row of the same bill finds its number in PurchPODisplayed
        ' and is skipped. For example, bill 00012 with lines at rows 4 and 5 is shown once, with
        ' ID 4.
        For ArySub = 1 To TotInvSub
            If AryInvoiceType(ArySub) <> "BROKER" Then GoTo Report_INVLNDCST_260
            If AryBillType(ArySub) <> "Service" Then GoTo Report_INVLNDCST_260
            '   browse the array to check if this purchase order has been displayed
            For I = 1 To TotInvSub
                If PurchPODisplayed(I) = AryPurchNo(ArySub) Then GoTo Report_INVLNDCST_260
            Next I
            If ArySupplSub(ArySub) <> SelectedBrokerSub Then GoTo Report_INVLNDCST_260
            '   the invoice amount is for the selected Broker
            TotV = AryTotal(ArySub)
            Roundup(TotV, 2)
            FmtStr = Str(TotV)
            PrepareFigs(FmtStr, 2, FmtLen, NbrWdth, vbTrue, "", FmtBrktFound)
            SupplSub = ArySupplSub(ArySub)
            sCrtSupplName = ArySupplName(SupplSub)
            sX = AryDate(ArySub) & "   " & AryPurchNo(ArySub) & "   " & FmtStr & "   " & sCrtSupplName
            FilterTickBoxWide.LstGroup.Items.Add(New CLstItem(sX, ArySub))
            PurchPODisplayed(ArySub) = AryPurchNo(ArySub)
            iNbr += 1
Report_INVLNDCST_260:
        Next ArySub
        If iNbr = 0 Then
            N = MsgBox("We are unable to find any Broker Service Bills within the date range", MsgBoxStyle.OkCancel, "No Item Purchases")
            GoTo Report_INVLNDCST_380
        End If
        '   give the option to select the Broker invoice
        FilterTickBoxWide.TotTBSub = TotSupplSub
        FilterTickBoxWide.CurrentArray = "INVLDC"
        FilterTickBoxWide.LblHeading.Text = "Select ONE Broker Invoice to allocate costs from"
        '   uncheck all items first
        For I = 0 To FilterTickBoxWide.LstGroup.Items.Count - 1
            FilterTickBoxWide.LstGroup.SetItemChecked(I, False)
        Next I
        ' Repeats until exactly one broker bill is ticked; unlike the supplier step, there is no
        ' confirmation question.
        Do
            FilterTickBoxWide.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            If NbrSelected > 0 Then GoTo Report_INVLNDCST_330
            N = MsgBox("Please select a Broker Invoice", , "No Invoices selected")
            GoTo Report_INVLNDCST_320
Report_INVLNDCST_330:
            If NbrSelected = 1 Then
                N = 0
                Exit Do
            End If
            N = MsgBox("Please select ONE Broker Invoice", , "Two many Invoices selected")
Report_INVLNDCST_320:
        Loop
        ' The chosen bill is taken from the list's SelectedIndex. Its ID is the row subscript, and
        ' the purchase number of that row identifies the broker bill's rows in every later step.
        sItem = FilterTickBoxWide.LstGroup.Items(FilterTickBoxWide.LstGroup.SelectedIndex)
        SelectedBrokerInvoiceSub = sItem.ItemID
        SelectedBrokerPurchaseNo = AryPurchNo(SelectedBrokerInvoiceSub)
        ReDim AryTBItemSelected(TotInvSub)
        ReDim PurchPODisplayed(TotInvSub)
        FilterTickBoxWide.LstGroup.Items.Clear()
        iNbr = 0
        ' Same listing as for the broker, here for rows classed PURCHASE from any supplier, with
        ' one entry per purchase number.
        For ArySub = 1 To TotInvSub
            If AryInvoiceType(ArySub) <> "PURCHASE" Then GoTo Report_INVLNDCST_370
            If AryBillType(ArySub) <> "Item" Then GoTo Report_INVLNDCST_370
            '   browse the array to check if this purchase order has been displayed
            For I = 1 To TotInvSub
                If PurchPODisplayed(I) = AryPurchNo(ArySub) Then GoTo Report_INVLNDCST_370
            Next I
            TotV = AryTotal(ArySub)
            Roundup(TotV, 2)
            FmtStr = Str(TotV)
            PrepareFigs(FmtStr, 2, FmtLen, NbrWdth, vbTrue, "", FmtBrktFound)
            SupplSub = ArySupplSub(ArySub)
            sCrtSupplName = ArySupplName(SupplSub)
            sX = AryDate(ArySub) & "   " & AryPurchNo(ArySub) & "   " & FmtStr & "   " & sCrtSupplName
            FilterTickBoxWide.LstGroup.Items.Add(New CLstItem(sX, ArySub))
            PurchPODisplayed(ArySub) = AryPurchNo(ArySub)
            iNbr += 1
Report_INVLNDCST_370:
        Next ArySub
        If iNbr = 0 Then
            N = MsgBox("We are unable to find any Item Bills within the date range", MsgBoxStyle.OkCancel, "No Item Purchases")
            GoTo Report_INVLNDCST_380
        End If
        '   give the option to select the purchase items (invoices) for allocation
        FilterTickBoxWide.TotTBSub = TotSupplSub
        FilterTickBoxWide.CurrentArray = "INVLDC"
        FilterTickBoxWide.LblHeading.Text = "Select your Purchase Invoices to allocate costs to"
        '   uncheck all items first
        For I = 0 To FilterTickBoxWide.LstGroup.Items.Count - 1
            FilterTickBoxWide.LstGroup.SetItemChecked(I, False)
        Next I
        ' At least one ticked item bill is required; any number is accepted.
        Do
            FilterTickBoxWide.ShowDialog()
            If ExitOkay = False Then
                MainWrapup()
                Exit Sub
            End If
            If NbrSelected > 0 Then GoTo Report_INVLNDCST_400
            N = MsgBox("Please select one or more Invoices", , "No Invoices selected")
        Loop
Report_INVLNDCST_400:
        ReDim AryInvoiceSelected(TotInvSub)
        ' Expands each ticked entry to every row with the same purchase number, so all lines of a
        ' chosen bill are included. For example, ticking bill 00034 listed with ID 7 also marks
        ' rows 8 and 9 when they carry 00034.
        For I = 0 To FilterTickBoxWide.LstGroup.Items.Count - 1
            sItem = FilterTickBoxWide.LstGroup.Items.Item(I)
            ArySub = sItem.ItemID
            If AryTBItemSelected(ArySub) = 0 Then GoTo Report_INVLNDCST_420
            AryInvoiceSelected(ArySub) = True
            '   get the purchase number and match to all selected entries that have the same number
            sCrtPurchNo = AryPurchNo(ArySub)
            For J = 1 To TotInvSub
                If AryPurchNo(J) <> sCrtPurchNo Then GoTo Report_INVLNDCST_410
                AryInvoiceSelected(J) = True
Report_INVLNDCST_410:
            Next J
Report_INVLNDCST_420:
        Next I

        '   create an array of the items (by PurchItemSub) for adjusting in Min data base
        MaxPurchItemSub = 0
        TotPurchItemSub = 0
        ReDim PurchItemSub(MaxPurchItemSub)
        ReDim PurchItemCode(MaxPurchItemSub)
        ReDim PurchItemLocnUID(MaxPurchItemSub)
        ReDim PurchItemQty(MaxPurchItemSub)
        ReDim PurchItemTotal(MaxPurchItemSub)
        ReDim PurchItemVolume(MaxPurchItemSub)
        ' Groups the selected rows by item subscript and location UID. Rows of the same item at
        ' the same location add into one entry, so two bills each buying 10 of an item at one
        ' location give a single entry with quantity 20 and the two amounts summed.
        For ArySub = 1 To TotInvSub
            If AryInvoiceSelected(ArySub) = 0 Then GoTo Report_INVLNDCST_510
            ItemSub = AryItemSub(ArySub)
            sCrtItemCode = ItemCode(ItemSub)
            XCrtGuid = AryLocnGuid(ArySub)
            sCrtPurchNo = AryPurchNo(ArySub)
            PurchaseItemSub = 0
            For I = 1 To TotPurchItemSub
                If PurchItemSub(I) <> ItemSub Then GoTo Report_INVLNDCST_440
                If PurchItemLocnUID(I) <> XCrtGuid Then GoTo Report_INVLNDCST_440
                PurchaseItemSub = I
                Exit For
Report_INVLNDCST_440:
            Next I
            If PurchaseItemSub <> 0 Then GoTo Report_INVLNDCST_480
            TotPurchItemSub += 1
            If TotPurchItemSub <= MaxPurchItemSub Then GoTo Report_INVLNDCST_460
            MaxPurchItemSub += 200
            ReDim Preserve PurchItemSub(MaxPurchItemSub)
            ReDim Preserve PurchItemCode(MaxPurchItemSub)
            ReDim Preserve PurchItemLocnUID(MaxPurchItemSub)
            ReDim Preserve PurchItemQty(MaxPurchItemSub)
            ReDim Preserve PurchItemTotal(MaxPurchItemSub)
            ReDim Preserve PurchItemVolume(MaxPurchItemSub)
Report_INVLNDCST_460:
            PurchaseItemSub = TotPurchItemSub
            PurchItemSub(PurchaseItemSub) = ItemSub
            PurchItemCode(PurchaseItemSub) = sCrtItemCode
            PurchItemLocnUID(PurchaseItemSub) = XCrtGuid
Report_INVLNDCST_480:
            PurchItemQty(PurchaseItemSub) += AryItemQty(ArySub)
            PurchItemTotal(PurchaseItemSub) += AryAmount(ArySub)
            PurchItemVolume(PurchaseItemSub) += AryItemVolume(ArySub)
Report_INVLNDCST_510:
        Next ArySub
        ' The broker account entries are rebuilt from empty on every run.
        TotBKTranSub = 0
        MaxBKTranSub = 0
        ReDim BrokerTranArySub(MaxBKTranSub)
        ReDim BrokerTranAcSub(MaxBKTranSub)
        ReDim BrokerTranLandedCost(MaxBKTranSub)
        ReDim BrokerTranAmount(MaxBKTranSub)
        ReDim BrokerTranSupplInvNo(MaxBKTranSub)
        ReDim BrokerTranCatgyUID(MaxBKTranSub)
        TotV = 0
        BKSub = 0
        BrokerTotal = 0
        PurchaseTotal = 0
        TotalPurchaseVolume = 0
        VolumeFound = 0
        Okay = True
        '-------------------------------------------------------------------
        '   TOTAL THE SELECTED PURCHASES AND POPULATE THE BROKER ARRAY
        '-------------------------------------------------------------------
        For ArySub = 1 To TotInvSub
            ' The first half of each pass totals the selected PURCHASE rows. Other rows jump past
            ' it to the broker half, which only BROKER rows of the chosen bill get through.
            If AryInvoiceType(ArySub) <> "PURCHASE" Then GoTo Report_INVLNDCST_650
            ' In value mode, PurchaseTotal sums the tax-exclusive line amounts of the selected
            ' rows. ItemVolV is used here only with ShowCosts, to record in VolumeFound that some
            ' row has a nonzero volume.
            If AllocateValue = False Then GoTo Report_INVLNDCST_590
            If AryInvoiceSelected(ArySub) = 0 Then GoTo Report_INVLNDCST_590
            PurchaseTotal += AryAmount(ArySub)
            SupplSubUsed = ArySupplSub(ArySub)
            TotV = AryTotal(ArySub)
            If ShowCosts = False Then GoTo Report_INVLNDCST_590
            ItemVolV = Val(AryItemVolume(ArySub))
            If ItemVolV = 0 Then
                ItemVolV = 1
            Else
                VolumeFound = True
            End If
Report_INVLNDCST_590:

            ' In volume mode, row volume = per-unit volume × quantity rounded to 2 × items per
            ' buying unit. A zero volume counts as 1 and fewer than 1 item per unit counts as 1.
            ' For example, 2 litres each, 5 cartons, 12 per carton gives 120. The item subscript
            ' is found again by BinarySearch on the item UID.
            If AllocateVolume = False Then GoTo Report_INVLNDCST_640
            If AryInvoiceSelected(ArySub) = 0 Then GoTo Report_INVLNDCST_640
            sCrtItemUID = AryItemUID(ArySub)
            ItemSub = BinarySearch(ItemUID, sCrtItemUID, TotItemSub)
            sX = ItemCode(ItemSub)
            ItemVolV = ItemVolume(ItemSub)
            If ItemVolV = 0 Then
                ItemVolV = 1
            Else
                VolumeFound = True
            End If

            QtyV = AryItemQty(ArySub)
            Roundup(QtyV, 2)
            ItemsperBuyUnit = ItemBuyPerUnit(ItemSub)
            If ItemsperBuyUnit < 1 Then ItemsperBuyUnit = 1
            TotItemVolV = ItemVolV * QtyV * ItemsperBuyUnit
            Roundup(TotItemVolV, 2)
            TotalPurchaseVolume += TotItemVolV

            ' PurchaseTotal is summed in volume mode too, although the amounts in that mode are
            ' shared out by TotalPurchaseVolume instead.
            PurchaseTotal += AryAmount(ArySub)
            SupplSubUsed = ArySupplSub(ArySub)
            TotV = AryTotal(ArySub)
Report_INVLNDCST_640:

            SupplSubUsed = ArySupplSub(ArySub)
Report_INVLNDCST_650:

            '   populate the Broker array
            If AryInvoiceType(ArySub) <> "BROKER" Then GoTo Report_INVLNDCST_810
            ' Only rows of the chosen broker bill take part, matched by purchase number, and only
            ' when CheckAccountisLandedCost does not exclude their account.
            If AryPurchNo(ArySub) <> SelectedBrokerPurchaseNo Then GoTo Report_INVLNDCST_810
            DateOfBrokerInv = AryDate(ArySub)
            CheckAccountisLandedCost(ArySub)
            If AccountIsLandedCost = False Then GoTo Report_INVLNDCST_810
            '   this account has been labelled as a Landed Cost account
            BKTranSub = 0
            ' One BrokerTran entry is kept per account subscript, and later lines to the same
            ' account add to its amount. For example, freight lines of 40 and 60 on one account
            ' give a single entry of 100, and BrokerTotal rises by 100.
            For I = 1 To TotBKTranSub
                If BrokerTranAcSub(I) = AryAcSub(ArySub) Then
                    BKTranSub = I
                    Exit For
                End If
            Next I
            If BKTranSub <> 0 Then GoTo Report_INVLNDCST_790
            TotBKTranSub += 1
            If TotBKTranSub <= MaxBKTranSub Then GoTo Report_INVLNDCST_740
            MaxBKTranSub += 300
            ReDim Preserve BrokerTranArySub(MaxBKTranSub)
            ReDim Preserve BrokerTranAcSub(MaxBKTranSub)
            ReDim Preserve BrokerTranLandedCost(MaxBKTranSub)
            ReDim Preserve BrokerTranAmount(MaxBKTranSub)
            ReDim Preserve BrokerTranSupplInvNo(MaxBKTranSub)
            ReDim Preserve BrokerTranCatgyUID(MaxBKTranSub)
Report_INVLNDCST_740:
            BrokerTranArySub(TotBKTranSub) = ArySub
            BrokerTranAcSub(TotBKTranSub) = CShort(AryAcSub(ArySub))
            BrokerTranLandedCost(TotBKTranSub) = True
            BrokerTranSupplInvNo(TotBKTranSub) = ArySupplInvNo(ArySub)
            BrokerTranCatgyUID(TotBKTranSub) = AryCatgyGuid(ArySub)
            BKTranSub = TotBKTranSub
Report_INVLNDCST_790:
            BrokerTranAmount(BKTranSub) += AryAmount(ArySub)
            BrokerTotal += AryAmount(ArySub)
Report_INVLNDCST_810:
        Next ArySub

        ' Stops when costs are to be shown or volume allocation is chosen but no selected row had
        ' a nonzero volume; this exit also skips MainWrapup.
        If (ShowCosts Or AllocateVolume) And Not VolumeFound Then
            sTxt = "No valid volumes were found." & vbCrLf & AllCommonStuff.CrLf
            sTxt = sTxt & "  Please check the 'Custom List for Volumes' in Preferences"
            iMsgR = MsgBox(sTxt, , "")
            GoTo Report_INVLNDCST_280
        End If

        '   check that we have adjustments to make
        If TotBKTranSub = 0 Then
            ' A zero count means the chosen broker bill had no line on an account that counts as
            ' landed cost.
            iMsgR = MsgBox("No Supplier invoice selected",, "")
            Okay = False
        End If
        ' Without volume on the selected purchases there is nothing to divide the broker amount by
        ' in volume mode, so the run stops here.
        If AllocateVolume And TotalPurchaseVolume = 0 Then
            iMsgR = MsgBox("There is no total volume in the selected purchases",, "")
            Okay = False
        End If
        If Okay = False Then Exit Sub

        '   set up headings
        sX = "ABCDEFGHIJKL"
        ' The extra columns start at the fifth letter: E quantity, F volume, G percent and H cost
        ' per volume. Without ShowCosts, a memo column goes in E instead.
        NextCol = 5
        If ShowCosts Then
            QtyCol = Mid(sX, NextCol, 1)
            NextCol += 1
            VolumeCol = Mid(sX, NextCol, 1)
            NextCol += 1
            PercentCol = Mid(sX, NextCol, 1)
            NextCol += 1
            CentsCol = Mid(sX, NextCol, 1)
            NextCol += 1

        Else

            MemoCol = "E"
        End If
        sRightCol = PercentCol

        If BodyFont = 0 Then BodyFont = 9
        ' Page lengths from PTLines and LSLines take priority; the 66 and 48 defaults apply only
        ' when those are not set and BodyFont is 9.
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
        '   sort the array into account names
        ReDim SortArray(TotBKTranSub)
        ' Each sort key is 30 characters: the account name cut to 25 in positions 1–25 and the
        ' BrokerTran subscript in 26–30, so the subscript can be read back with Right after QSort.
        ' For example, subscript 3 for "Freight Inwards" gives the name padded to 25, then "3" and
        ' four spaces, and Val reads 3.
        SortSub = 0
        SortLen = 30
        For BKTranSub = 1 To TotBKTranSub
            AcSub = BrokerTranAcSub(BKTranSub)
            sCrtAcName = Microsoft.VisualBasic.Left(AcName(AcSub), 25)
            SortSub += 1
            sXSub = LTrim(Str(BKTranSub))
            SortArray(SortSub) = Space(SortLen)
            Mid(SortArray(SortSub), 1, 25) = sCrtAcName
            Mid(SortArray(SortSub), 26, 5) = sXSub
        Next BKTranSub
        TotSortSub = SortSub
        QSort(SortArray, 1, TotSortSub, sSortOrder)

        '   print the titles and headings for the report
        If PrintToFile Then

            '   set up and test the existence of the Excel Output file
            OutputFileType = "EXCEL"
            ' Output goes to an Excel file; if no file name is chosen the sub exits. OpenExcelFile
            ' provides XLAPP, XLWB and XLWS, which every row below writes through.
            GetOutputFileName(ExitOkay, OutputFileType)
            If ExitOkay Then
                PrintToPrinter = 0
                PrintToFile = -1
                ExcelFile = -1
                ExcelOutputFile = True
            Else
                Exit Sub
            End If
            '   print the Heading to the Excel file
            OpenExcelFile(XLAPP, XLWB, XLWS, "P")
            XLRow = 1
            ExcelFile = -1
            ShowPrtDialog = False
        End If
        ' One line list serves the whole run, so all allocated lines go into a single adjustment.
        APIAdjustmentLineList = New List(Of InventoryAdjustmentLine)
        TimesRound = 0
        TotLines = 0
        AllocatedSoFar = 0
        ' For example, 2 accounts and 3 items give 6 pairs. TimesRound counts every pair,
        ' including skipped ones, so the sixth pair is the one checked for the remainder.
        LastEntrySub = TotSortSub * TotPurchItemSub


        '***************************************************
        '*   THIS FOLLOWING MAJOR SECTION PREPARES THE API RECORDS
        '*   AND SUBMITS THEM TO MYOB FOR THE INVENTORY ADJUSTMENTS
        '*   WITH LANDED COSTS ALLOCATED PROPORTIONALLY ACCORDING TO
        '*   THE VALUE OR VOLUME OF THE INVENTORY VALUE PURCHASED
        '***************************************************
        For SortSub = 1 To TotSortSub
            ' On the first account only, the progress window opens and DoNewPage writes the report
            ' headings.
            If SortSub <> 1 Then GoTo Report_INVLNDCST_1020
            '   set up the progress bar and print report headings
            Progress.PBar.Minimum = 0
            Progress.PBar.Maximum = TotSortSub
            Progress.Text = "Processing adjustments ..."
            Progress.Show()
            ProgressShowing = True
            DoNewPage()
Report_INVLNDCST_1020:

            ' The BrokerTran subscript is read back from the last five characters of the sorted
            ' key, which keeps the accounts in name order.
            BKTranSub = Val(Microsoft.VisualBasic.Right(SortArray(SortSub), 5))
            AcSub = BrokerTranAcSub(BKTranSub)
            sCrtAcCode = AcCode(AcSub)
            XCrtAcGuid = AcGuid(AcSub)
            sCrtAcName = AcName(AcSub)
            BrokerAmt = BrokerTranAmount(BKTranSub)
            For PurchaseItemSub = 1 To TotPurchItemSub
                ItemSub = PurchItemSub(PurchaseItemSub)
                XCrtGuid = ItemGUID(ItemSub)
                sCrtItemCode = ItemCode(ItemSub)
                TimesRound += 1
                XLocnGuid = PurchItemLocnUID(PurchaseItemSub)
                ' Items with zero quantity on hand or a purchase amount of zero or less get no
                ' line, but the pair still counts in TimesRound.
                If ItemQtyOH(ItemSub) = 0 Then GoTo Report_INVLNDCST_1040
                If PurchItemTotal(PurchaseItemSub) <= 0 Then GoTo Report_INVLNDCST_1040
                If AllocateValue = False Then GoTo Report_INVLNDCST_1570
                ' The value share is AmtV = item amount ÷ PurchaseTotal × account amount, rounded
                ' to 2. For example, item amounts of 300 and 700 with PurchaseTotal 1000 and an
                ' account amount of 200 give 60 and 140, with PercentV 30 and 70.
                TotV = PurchItemTotal(PurchaseItemSub)
                AmtV = (TotV / PurchaseTotal) * BrokerAmt
                Roundup(AmtV, 2)
                PercentV = (TotV / PurchaseTotal) * 100
                Roundup(PercentV, 2)
                If ShowCosts = False Then GoTo Report_INVLNDCST_1570
                ' The ShowCosts columns use the summed per-unit volume from PurchItemVolume ×
                ' quantity × items per unit, then CentsPerVol = AmtV ÷ that volume. For example,
                ' 60 over 120 litres gives 0.5.
                ItemVolV = Val(PurchItemVolume(PurchaseItemSub))
                If ItemVolV = 0 Then ItemVolV = 1
                QtyV = PurchItemQty(PurchaseItemSub)
                Roundup(QtyV, 2)
                ItemsperBuyUnit = ItemBuyPerUnit(ItemSub)
                If ItemsperBuyUnit < 1 Then ItemsperBuyUnit = 1
                TotItemVolV = ItemVolV * QtyV * ItemsperBuyUnit
                Roundup(TotItemVolV, 2)
                CentsPerVol = AmtV / (TotItemVolV)
                Roundup(CentsPerVol, 2)
                TotalVolV += TotItemVolV
Report_INVLNDCST_1570:

                If AllocateVolume = False Then GoTo Report_INVLNDCST_1720
                ' The volume share is AmtV = item volume ÷ TotalPurchaseVolume × account amount.
                ' For example, 120 of 400 litres with an account amount of 200 gives 60, PercentV
                ' 30 and 0.5 per litre.
                ItemVolV = ItemVolume(ItemSub)
                If ItemVolV = 0 Then ItemVolV = 1
                QtyV = PurchItemQty(PurchaseItemSub)
                Roundup(QtyV, 2)
                ItemsperBuyUnit = ItemBuyPerUnit(ItemSub)
                If ItemsperBuyUnit < 1 Then ItemsperBuyUnit = 1
                TotItemVolV = ItemVolV * QtyV * ItemsperBuyUnit
                Roundup(TotItemVolV, 2)
                AmtV = (TotItemVolV / TotalPurchaseVolume) * BrokerAmt
                Roundup(AmtV, 2)
                PercentV = (TotItemVolV / TotalPurchaseVolume) * 100
                Roundup(PercentV, 2)
                TotalVolV = TotalVolV + TotItemVolV
                CentsPerVol = AmtV / (TotItemVolV)
                Roundup(CentsPerVol, 2)
Report_INVLNDCST_1720:
                '
                '       SET LANDED COST TO A CREDIT IF AdjustmentCredit is true
                If AdjustmentCredit Then
                    ' In credit mode the amounts are posted negative and lower the item values
                    ' instead of raising them.
                    AmtV = 0 - AmtV
                End If

                '   check if we are on the last item
                If TimesRound <> LastEntrySub Then GoTo Report_INVLNDCST_1920
                ' On the last pair the target takes the same sign as the amounts. For example, a
                ' BrokerTotal of 200 becomes -200, and it stays flipped until the summary flips it
                ' back.
                If AdjustmentCredit Then
                    BrokerTotal = 0 - BrokerTotal
                End If

                ' Rounding remainder: if the amount given so far plus this line misses the broker
                ' total, the difference goes onto this line. For example, 100 shared by three
                ' equal items gives 33.33 each; the last becomes 33.34, so the sum is 100.00.
                TotV = AllocatedSoFar + AmtV
                If TotV = BrokerTotal Then GoTo Report_INVLNDCST_1920
                DiffV = BrokerTotal - TotV
                AmtV += DiffV
                Roundup(AmtV, 2)
Report_INVLNDCST_1920:
                '   check if the Adjusted amount is  greater than the existing 
                DiffV = ItemValOH(ItemSub) + AmtV
                If DiffV < 0 Then
                    AmtV = 0 - ItemValOH(ItemSub)
                End If
                AllocatedSoFar += AmtV
                ' adjust the Item in the data file
                DateOfImportInv = AryDate(ArySub)
                ' The adjustment header is built once, on the first line that reaches here. It is
                ' dated today, its memo carries a supplier invoice number, the import date and the
                ' broker reference, and its category comes from the current broker entry.
                If HeaderSet Then GoTo Report_INVLNDCST_2050

                sXDate = sTodaysDate
                '   get the Broker reference (can have more than one selected)
                sX = ""
                ' The loop leaves sX holding the last entry's supplier invoice number followed by
                ' the broker bill date.
                For BKSub = 1 To TotBKTranSub
                    sX = BrokerTranSupplInvNo(BKSub) & " " & DateOfBrokerInv
Report_INVLNDCST_2040:
                Next BKSub

                sCrtMemo = "Cargo Manager Adjustment for PCH " & ArySupplInvNo(ArySub) & " " & DateOfImportInv & " LC " & sX
                XCatgyGuid = BrokerTranCatgyUID(BKTranSub)
                SetupAdjHeader()
                HeaderSet = True
Report_INVLNDCST_2050:

                ' In Demo run mode without Lorlaro, once more than ten lines are written each
                ' remaining pair shows the message and is skipped. The adjustment then holds only
                ' the earlier lines.
                If RunMode = "Demo" And TotLines > 10 And Not Lorlaro Then
                    sTxt = "Processing ceased for an unregistered version of Cargo Manager"
                    iMsgR = MsgBox(sTxt, , "Unregistered")
                    GoTo Report_INVLNDCST_1040
                End If

                ' Set up the API Record and send to the MIN / API database

                MakeAPIAdjustmentLine()

                ' print this record to the spreadsheet
                XLWS.Cells(XLRow, "A").Value = "'" & ItemCode(ItemSub)
                ' A worksheet row is written for every pair that reaches here, including zero
                ' amounts that MakeAPIAdjustmentLine leaves out of the posting. The apostrophe put
                ' before item and account codes makes Excel keep them as text.
                XLWS.Cells(XLRow, "B").Value = ItemName(ItemSub)
                FmtStr = AmtV
                PrepareFigs(FmtStr, 2, FmtLen, NbrWdth, vbTrue, "", FmtBrktFound)
                XLWS.Cells(XLRow, "C").Value = FmtStr
                XLWS.Cells(XLRow, "D").Value = "'" & sCrtAcCode
                ' Writes either the memo column or the four cost columns, matching the headings
                ' set up in DoNewPage.
                If ShowCosts Then GoTo Report_INVLNDCST_2160
                XLWS.Cells(XLRow, "E").Value = sCrtAcName
                GoTo Report_INVLNDCST_2170
Report_INVLNDCST_2160:

                XLWS.Cells(XLRow, QtyCol).Value = CStr(QtyV)
                XLWS.Cells(XLRow, VolumeCol).Value = CStr(TotItemVolV)
                XLWS.Cells(XLRow, PercentCol).Value = CStr(PercentV)
                XLWS.Cells(XLRow, CentsCol).Value = CStr(CentsPerVol)
                XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, CentsCol)).HorizontalAlignment = Excel.Constants.xlRight

Report_INVLNDCST_2170:
                XLRow += 1
                SomethingPrinted = True
                TotLines += 1
                iSub = BrokerTranArySub(BKTranSub)
                sCostInvoice = ArySupplInvNo(iSub)
                '*******************************************************
                '*              END OF PARAGRAPH TO SET UP
                '*              API RECORDS TO ADJUST INVENTORY LNDCST
                '*******************************************************

Report_INVLNDCST_1040:
            Next PurchaseItemSub
        Next SortSub

        ' AnErrorOccurred decides whether the memo updates run and which closing text the summary
        ' writes.
        AnErrorOccurred = False
        '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
        ' find out if this Inventory Adjustment should be updated
        '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
        If UpdateMYOB = False Then GoTo Report_INVLNDCST_2290
        '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
        '   UPDATE MYOB FILE
        '$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
        Try
            ' One Insert posts every collected line, with ErrorLevel.WarningsAsErrors. Failures of
            ' the two SDK exception types show the interpreted message and block the memo updates.
            APIRec.Lines = APIAdjustmentLineList
            APIService.Insert(APIDataFile, APIRec, APICredentials, ErrorLevel.WarningsAsErrors)
        Catch ex As MYOB.AccountRight.SDK.ApiCommunicationException
            sX = "An error occurred while posting Landed Costs: " & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            MessageBox.Show(sX, "An Error has occured ")
            Okay = False
            AnErrorOccurred = True
        Catch ex2 As MYOB.AccountRight.SDK.ApiOperationException
            sX = "An error occurred while posting Landed Costs: " & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex2)
            MessageBox.Show(sX, "An Error has occured ")
            Okay = False
            AnErrorOccurred = True
        End Try

Report_INVLNDCST_2290:
        ' Memos are touched only after the adjustment has posted without error.
        If UpdateMYOB = False Then GoTo Report_INVLNDCST_2570
        If AnErrorOccurred Then GoTo Report_INVLNDCST_2570

        BillUID = Nothing
        APISBRec = New ServiceBill
        '   update the memo of the Broker invoice
        BillUID = AryBillUID(SelectedBrokerInvoiceSub)
        sX = AryJnlMemo(SelectedBrokerInvoiceSub)
        Try
            APISBRec = APISBService.Get(APIDataFile, BillUID, APICredentials)
            N = APISBRec.Lines.Count
            For I = 0 To N - 1
                APISBRec.Lines.ElementAtOrDefault(I).UnitCount = Nothing
            Next I
            APISBRec.JournalMemo = "UPDATED " & sX
            Try
                APISBService.Update(APIDataFile, APISBRec, APICredentials, ErrorLevel.WarningsAsErrors)

            Catch ex As Exception

                sX = "An error occurred while updating the Broker Memo: " & vbCrLf
                sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
                MessageBox.Show(sX, "An Error has occured ")
                Okay = False
                AnErrorOccurred = True
            End Try
        Catch ex As Exception

            sX = "An error occurred while updating the Broker Memo: " & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            MessageBox.Show(sX, "An Error has occured ")
            Okay = False
            AnErrorOccurred = True
        End Try

Report_INVLNDCST_2570:
        If UpdateMYOB = False Then GoTo Report_INVLNDCST_3030
        If AnErrorOccurred Then GoTo Report_INVLNDCST_3030
        '   update the memos for the Invoice supplier entries
        ReDim PurchPODisplayed(TotInvSub)

        ' Same update for each selected item bill, once per purchase number, with the prefix
        ' "UPDATED for Landed Costs ". A failure on one bill sets AnErrorOccurred, but the
        ' remaining bills are still tried.
        For ArySub = 1 To TotInvSub
            If AryInvoiceType(ArySub) <> "PURCHASE" Then GoTo Report_INVLNDCST_2990
            If AryInvoiceSelected(ArySub) = 0 Then GoTo Report_INVLNDCST_2990
            '   browse the array to check if this purchase order has been displayed
            sCrtPurchNo = AryPurchNo(ArySub)
            For I = 1 To TotInvSub
                If PurchPODisplayed(I) = AryPurchNo(ArySub) Then GoTo Report_INVLNDCST_2990
            Next I
            APIItemBillRec = New ItemBill
            BillUID = AryBillUID(ArySub)
            sX = AryJnlMemo(ArySub)
            Try
                APIItemBillRec = APIItemBillService.Get(APIDataFile, BillUID, APICredentials)
                N = APIItemBillRec.Lines.Count
                For I = 0 To N - 1
                    APIItemBillRec.Lines.ElementAtOrDefault(I).UnitCount = Nothing
                Next I
                APIItemBillRec.JournalMemo = "UPDATED for Landed Costs " & sX
                Try
                    APIItemBillService.Update(APIDataFile, APIItemBillRec, APICredentials, ErrorLevel.WarningsAsErrors)

                Catch ex3 As Exception

                    sX = "An error occurred while updating the Purchase Invoice: " & vbCrLf
                    sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex3)
                    MessageBox.Show(sX, "An Error has occured ")
                    Okay = False
                    AnErrorOccurred = True
                End Try
            Catch ex As Exception

                sX = "An error occurred while updating the Purchase Invoice: " & vbCrLf
                sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
                MessageBox.Show(sX, "An Error has occured ")
                Okay = False
                AnErrorOccurred = True
            End Try

            PurchPODisplayed(ArySub) = AryPurchNo(ArySub)
Report_INVLNDCST_2990:
        Next ArySub
'------------------------------------------------------------------------
'   Print the list of supplier invoices
Report_INVLNDCST_3030:
        ' The summary runs only when rows were printed. After an error it writes just the
        ' not-updated notice; otherwise it writes the total row, the import bills, the broker bill
        ' and the update status.
        If PrtCancelled = True Then GoTo Report_INVLNDCST_3520

        If SomethingPrinted = False Then GoTo Report_INVLNDCST_3480

        If AnErrorOccurred Then GoTo Report_INVLNDCST_3500
        '   draw total line in Excel worksheet
        XLWS.Range(XLWS.Cells(XLRow - 1, "C"), XLWS.Cells(XLRow - 1, "C")).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        ' BrokerTotal here carries any sign flip made on the last pair, so in credit mode the
        ' total row can show a negative figure.
        FmtStr = BrokerTotal
        PrepareFigs(FmtStr, 2, FmtLen, NbrWdth, vbTrue, "", FmtBrktFound)
        XLWS.Cells(XLRow, "C").Value = FmtStr
        XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, "C")).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlDouble
        XLWS.Range(XLWS.Cells(XLRow, "C"), XLWS.Cells(XLRow, "C")).Interior.Color = RGB(RGBC1, RGBC2, RGBC3)

        '   actually draw the total in the Excel Worksheet
        XLRow += 1
        XLRow += 1


        XLWS.Cells(XLRow, "A").Value = "Import Item Invoices: "
        XLRow += 1
        ReDim PurchPODisplayed(TotInvSub)
        ' Lists each selected import bill once, using the same per-purchase-number check as the
        ' listings above.
        For ArySub = 1 To TotInvSub
            If AryInvoiceType(ArySub) <> "PURCHASE" Then GoTo Report_INVLNDCST_3450
            If AryInvoiceSelected(ArySub) = 0 Then GoTo Report_INVLNDCST_3450
            '   browse the array to check if this purchase order has been displayed
            sCrtPurchNo = AryPurchNo(ArySub)
            For I = 1 To TotInvSub
                If PurchPODisplayed(I) = AryPurchNo(ArySub) Then GoTo Report_INVLNDCST_3450
            Next I
            SupplSub = ArySupplSub(ArySub)
            sCrtSupplName = ArySupplName(SupplSub)
            sXDate = AryDate(ArySub)
            XLWS.Cells(XLRow, "A").Value = "   " & sCrtSupplName & "  " & sCrtPurchNo & "  " & sXDate
            XLRow += 1
            PurchPODisplayed(ArySub) = AryPurchNo(ArySub)
Report_INVLNDCST_3450:
        Next ArySub

        XLWS.Cells(XLRow, "A").Value = "Supplier Invoice for Costs: "
        XLRow += 1
        SupplSub = ArySupplSub(SelectedBrokerInvoiceSub)
        sCrtSupplName = ArySupplName(SupplSub)
        SelectedBrokerPurchaseNo = AryPurchNo(SelectedBrokerInvoiceSub)
        XLWS.Cells(XLRow, "A").Value = "   " & sCrtSupplName & "  " & SelectedBrokerPurchaseNo & "  " & DateOfBrokerInv
        ' Flips the credit sign back so the broker bill line shows the positive total.
        If AdjustmentCredit Then
            BrokerTotal = 0 - BrokerTotal
        End If

        FmtStr = BrokerTotal
        PrepareFigs(FmtStr, 2, FmtLen, NbrWdth, vbTrue, "", FmtBrktFound)
        XLWS.Cells(XLRow, "C").Value = FmtStr
        XLRow += 1
        If UpdateMYOB = False Then GoTo Report_INVLNDCST_3490
        XLRow += 1
        sX = "Your MYOB file has been UPDATED with the Inventory Adjustment"
        GoTo Report_INVLNDCST_3510
Report_INVLNDCST_3490:
        XLRow += 1
        sX = "Your MYOB file has NOT been updated."
Report_INVLNDCST_3510:
        XLWS.Cells(XLRow, "A").Value = sX
        XLRow += 1

        ' The message appears only when UpdateMYOB is set; it tells the user that the changed
        ' memos block a second adjustment for the same bills.
        If UpdateMYOB = False Then GoTo Report_INVLNDCST_3520
        sTxt = "Your MYOB file has been UPDATED" & vbCrLf & vbCrLf
        sTxt = sTxt & "  The Memo of the Broker and Import invoices have been UPDATED." & vbCrLf
        sTxt = sTxt & "  This prevents a further adjustment for those invoices."
        iMsgR = MsgBox(sTxt, , "Journal Memo Updated")
        GoTo Report_INVLNDCST_3520

Report_INVLNDCST_3480:
        sTxt = "No output to print for Report "
        iMsgR = MsgBox(sTxt, , "No data for report")
        GoTo Report_INVLNDCST_3520
Report_INVLNDCST_3500:
        XLRow += 1
        sX = "An error has occurred - Your MYOB file has not been updated."
        XLWS.Cells(XLRow, "A").Value = sX
        XLRow += 1
Report_INVLNDCST_3520:

        MainWrapup()
        Exit Sub

' Reached from the early exits for no broker, no bills or no volume, which end the sub without
' MainWrapup.
Report_INVLNDCST_380:
Report_INVLNDCST_280:
    End Sub

    ''' <summary>
    ''' Treats the line's account as landed cost unless its description holds "LANDED COST"
    ''' followed, one character later, by "NO". For example, "Landed Cost: No" finds the phrase at 1
    ''' and reads positions 13–14 as "No", giving False; a description without the phrase stays
    ''' True.
    ''' </summary>
    Private Sub CheckAccountisLandedCost(ByRef ArySub As Short)
        'Check the entry account is labelled as Landed Cost
        sCrtAcCode = AryAcCode(ArySub)
        AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
        AccountIsLandedCost = True
        sX = AcDescr(AcSub)
        N = InStr(UCase(sX), "LANDED COST")
        If N = 0 Then Exit Sub
        sX1 = UCase(Mid(sX, N + 12, 2))
        If sX1 = "NO" Then AccountIsLandedCost = False
    End Sub
    ''' <summary>
    ''' Replaces APIRec with a fresh adjustment dated sXDate with memo sCrtMemo. A category link to
    ''' XCatgyGuid is set only when CategoryTracking is "RQ".
    ''' </summary>
    Private Sub SetupAdjHeader()
        APIRec = New InventoryAdjustment
        APIRec.Date = sXDate
        APIRec.Memo = sCrtMemo
        If CategoryTracking = "RQ" Then
            APICategoryLink = New CategoryLink
            APICategoryLink.UID = XCatgyGuid
            APIRec.Category = APICategoryLink
        End If
        sAdjustmentNbr = APIRec.InventoryJournalNumber
    End Sub
    ''' <summary>
    ''' Builds a value-only line with quantity 0, unit cost 0 and Amount AmtV, linked to item
    ''' XCrtGuid, account XCrtAcGuid and location XLocnGuid, with the account name as its memo.
    ''' RecNbr counts every call, but a zero amount is not added to the list.
    ''' </summary>
    Private Sub MakeAPIAdjustmentLine()
        RecNbr += 1
        Dim oUnitCost As New Decimal
        Dim oAmount As New Decimal
        oUnitCost = 0
        oAmount = 0
        APIAdjustmentLine = New InventoryAdjustmentLine
        APIAdjustmentLine.Quantity = 0
        APIAdjustmentLine.UnitCost = 0
        APIAdjustmentLine.Amount = AmtV
        APIItemLink = New ItemLink
        APIItemLink.UID = XCrtGuid
        APIAdjustmentLine.Item = APIItemLink
        APIAccountLink = New AccountLink
        APIAccountLink.UID = XCrtAcGuid
        APIAdjustmentLine.Account = APIAccountLink
        APILocationLink = New LocationLink
        APILocationLink.UID = XLocnGuid
        APIAdjustmentLine.Location = APILocationLink
        APIAdjustmentLine.Memo = sCrtAcName

        ' add the line to the records to be added to MYOB
        If AmtV = 0 Then Exit Sub
        APIAdjustmentLineList.Add(APIAdjustmentLine)

        LinesBuilt += 1
        MadeInvoiceLine = True
    End Sub

    ''' <summary>
    ''' Writes the heading rows and the column header row to the worksheet and sets the page layout.
    ''' The title names the allocation mode, and the sheet fits one page wide.
    ''' </summary>
    Private Sub DoNewPage()
        TotLines = 0

        HdgText = "Inventory Landed Costs"
        If AllocateVolume Then
            HdgText = HdgText & " - By Volume"
        Else
            HdgText = HdgText & " - By Value"
        End If
        HdgText2 = ""
        sRightCol = "D"
        MergeCols = "BD"
        '   reset the page breaks before anything is printed
        If Not SomethingPrinted Then XLWS.ResetAllPageBreaks()
        '   insert a vertical page break
        N = Asc(sRightCol) - 64 + 1
        ' The vertical break goes before the column after sRightCol: Asc("D") - 64 + 1 = 5, that
        ' is column E.
        XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False
        '   print the report heading if the routine requires a new heading to be done
        If SomethingPrinted Then
            ' Once rows exist, a new heading is written only when NeedHdg is set; NewPageFlag also
            ' adds a horizontal break at the current row.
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

        ' ReportHeading writes the title rows and moves XLRow on; if it reports the print as
        ' cancelled, no column headings are written.
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        If PrtCancelled Then Exit Sub
        '   set up the column widths
        XLWS.Cells(XLRow, "A").ColumnWidth = 15
        XLWS.Cells(XLRow, "B").ColumnWidth = 25
        XLWS.Cells(XLRow, "C").ColumnWidth = 12
        XLWS.Cells(XLRow, "D").ColumnWidth = 10
        If ShowCosts Then
            XLWS.Cells(XLRow, QtyCol).ColumnWidth = 10
            XLWS.Cells(XLRow, VolumeCol).ColumnWidth = 10
            XLWS.Cells(XLRow, PercentCol).ColumnWidth = 10
            XLWS.Cells(XLRow, CentsCol).ColumnWidth = 10
        Else
            XLWS.Cells(XLRow, "E").ColumnWidth = 20
        End If

        '   set the Amount column to number format and right aligned
        XLWS.Cells(XLRow, "C").HorizontalAlignment = Excel.Constants.xlRight
        XLWS.Cells(XLRow, "C").NumberFormat = "#,##0.00"

        '   set up the heading line and its format
        XLWS.Cells(XLRow, "A").Value = "Item Code"
        XLWS.Cells(XLRow, "B").Value = "Item Description"
        XLWS.Cells(XLRow, "C").Value = "Amount"
        XLWS.Cells(XLRow, "D").Value = "Account"

        If ShowCosts Then
            XLWS.Cells(XLRow, QtyCol).Value = "Quantity"
            XLWS.Cells(XLRow, VolumeCol).Value = "Litres"
            XLWS.Cells(XLRow, PercentCol).Value = "Percent"
            XLWS.Cells(XLRow, CentsCol).Value = "Cost per Litre"
            XLWS.Range(XLWS.Cells(XLRow, QtyCol), XLWS.Cells(XLRow, CentsCol)).HorizontalAlignment = Excel.Constants.xlRight
            XLWS.Range(XLWS.Cells(XLRow, PercentCol), XLWS.Cells(XLRow, CentsCol)).NumberFormat = "#,##0.00"

        Else
            XLWS.Cells(XLRow, "E").Value = "Memo"
        End If
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow += 1
        ' Freezing panes at the first data row keeps the heading rows in view while scrolling.
        sX = "A" & XLRow
        XLWS.Range(sX, sX).Select()
        XLAPP.ActiveWindow.FreezePanes = True
    End Sub

    ''' <summary>
    ''' Takes a supplier invoice reference from sTxt: the text after "FOR ", or else after "RE "
    ''' (one character further on when the text also holds "RE:"). The loop copies sX1 into sX2 one
    ''' character at a time, so for example "FREIGHT FOR INV123" ends with sX2 = "INV123". Rows with
    ''' that supplier invoice number are then flagged as adjusted or as linked to a broker.
    ''' </summary>
    Private Sub ProcessInvoices()
        sX1 = ""
        sX2 = ""
        '   Look for a supplier invoice reference from the Memo
        N = InStr(sTxt, "FOR ")
        If N > 0 Then sX1 = Mid(sTxt, N + 4)
        If sX1 <> "" Then GoTo ProcessInvoices2
        N = InStr(sTxt, "RE ")
        If N > 0 Then
            If sTxt.Contains("RE:") Then
                sX1 = Mid(sTxt, N + 4)
            Else
                sX1 = Mid(sTxt, N + 3)
            End If
        End If
ProcessInvoices2:
        '   if the supplier invoice reference is not found, then exit sub
        If sX1 = "" Then Exit Sub
ProcessInvoices3:
        If Len(sX1) <= 0 Then GoTo ProcessInvoices4
        sX2 = sX2 & Microsoft.VisualBasic.Left(sX1, 1)
        If Len(sX1) <= 1 Then
            sX1 = ""
        Else
            sX1 = Mid(sX1, 2)
        End If
        GoTo ProcessInvoices3
ProcessInvoices4:
        '   will get the supplier invoice for the Broker as the broker's account line
        For iSub = 1 To TotInvSub
            If ArySupplInvNo(iSub) <> sX2 Then GoTo ProcessInvoices5
            ' test if the purchase invoice has been adjusted for landed costs
            If AryInvoiceType(ArySub) <> "INVADJ" Then GoTo ProcessInvoices7
            AryBeenAdjusted(iSub) = True
            GoTo ProcessInvoices5
ProcessInvoices7:
            ' test if the journal is a broker invoice with landed costs
            If AryInvoiceType(ArySub) <> "BROKER" Then GoTo ProcessInvoices5
            AryHasBroker(iSub) = True
            AryBrokerSub(iSub) = ArySub
            AryBrokerForImportSupplInvNo(ArySub) = sX2
ProcessInvoices5:
        Next iSub

    End Sub

    ''' <summary>
    ''' Rebuilds the purchase rows: fetches every bill in the date range, page by page, into a
    ''' collection, then classifies each bill and reads its lines. A fetch error shows a message,
    ''' sets Okay False and returns with no rows.
    ''' </summary>
    Private Sub ReadPurchases()
        TotInvSub = 0
        MaxInvSub = 0
        ReDim AryBillUID(MaxInvSub)
        ReDim ArySupplSub(MaxInvSub)
        ReDim AryDate(MaxInvSub)
        ReDim AryPurchNo(MaxInvSub)
        ReDim ArySupplInvNo(MaxInvSub)
        ReDim AryBalance(MaxInvSub)
        ReDim AryJnlMemo(MaxInvSub)
        ReDim AryBillType(MaxInvSub)
        ReDim AryInvoiceType(MaxInvSub)
        ReDim AryForeignCode(MaxInvSub)
        ReDim AryTotal(MaxInvSub)
        ReDim AryTotalForeign(MaxInvSub)
        ReDim AryBeenAdjusted(MaxInvSub)
        ReDim AryHasBroker(MaxInvSub)
        ReDim AryBrokerSub(MaxInvSub)
        ReDim AryBrokerForImportSupplInvNo(MaxInvSub) ' If not set, then this is not a broker invoice
        ReDim ArySelected(MaxInvSub)
        ReDim AryFreightTaxCode(MaxInvSub)
        ReDim AryRowversion(MaxInvSub)
        ReDim AryAcCode(MaxInvSub)
        ReDim AryAcSub(MaxInvSub)
        ReDim AryItemUID(MaxInvSub)
        ReDim AryItemSub(MaxInvSub)
        ReDim AryItemQty(MaxInvSub)
        ReDim AryAmount(MaxInvSub)
        ReDim AryAmountForeign(MaxInvSub)
        ReDim AryCatgyGuid(MaxInvSub)
        ReDim AryLocnGuid(MaxInvSub)
        ForeignPurchFound = False

        '----------------------------------------------------------------------------------------------------
        '           Read the open data base to find the Purchases
        '----------------------------------------------------------------------------------------------------
        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Purchase Invoice details ..."
        ReadingDBase.Show()
        Dim sStartDate As String = ""
        Dim Response As PagedCollection(Of Bill)
        Dim PurchaseApi As BillService = New BillService(APIConfig, Nothing, APITokens)
        Dim ApiCollection As New Collection
        Dim APIPurchase As New Bill

        Try
            ' The filter includes the whole last day: dates from sAPIFromDate and before
            ' sAPIToDatePlusOne.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Response = PurchaseApi.GetRange(APIDataFile, sX, APICredentials)

            'request the initial response until the next page reached is an empty page
            For Each APIPurchase In Response.Items
                ApiCollection.Add(APIPurchase)
            Next
            While Not Response.NextPageLink Is Nothing

                ' Follows NextPageLink until the service returns no further page, so all matching
                ' bills are collected before any is processed.
                Response = PurchaseApi.GetRange(APIDataFile, Response.NextPageLink.Query, APICredentials, Nothing)

                For Each APIPurchase In Response.Items
                    ApiCollection.Add(APIPurchase)
                Next

            End While

        Catch ex As Exception
            sX = "Error while reading Purchase Bills: " & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            MessageBox.Show(sX, "An Error has occured ")
            Okay = False
            ReadingDBase.Close()
            Exit Sub
        End Try
        RecCount = 0
        ReadingDBase.Close()
        For Each APIPurchase In ApiCollection

            ' The progress bar is set up on the first record only; after that RecCount is nonzero
            ' and the set-up is skipped.
            If RecCount Then GoTo Report_PURCH_2050

            ReadingDBase.Close()
            '   set up the Progress bar if this is the first read
            Progress.PBar.Minimum = 0
            Progress.PBar.Maximum = ApiCollection.Count
            Progress.Text = "Reading " & "Purchase Invoices"
            Progress.Show()
            ProgressShowing = True
            EventInterval = Int(Response.Count / EventItems)
            If EventInterval < 1 Then EventInterval = 1

Report_PURCH_2050:'    PROCESS THE RECORD IN THE BUFFER

            sJournalMemo = APIPurchase.JournalMemo.ToString()
            sX = UCase(sJournalMemo)
            ' Bills whose memo already contains UPDATED, as written after an earlier posting, are
            ' skipped entirely.
            If sX.Contains("UPDATED") Then
            Else
                XSourceUID = APIPurchase.UID.ToString()
                XSupplierUID = APIPurchase.Supplier.UID.ToString()


                SupplSub = BinarySearch(ArySupplUID, XSupplierUID, TotSupplSub)
                ' Bills from a supplier missing in ArySupplUID are dropped.
                If SupplSub < 1 Then GoTo Report_PURCH_2480
                sCrtInvNo = APIPurchase.Number
                sCrtSupplInvNo = APIPurchase.SupplierInvoiceNumber
                sXDate = Microsoft.VisualBasic.Left(CStr(APIPurchase.Date), 10)

                sX = sXDate
                FlipDateNZ(sX)
                ' Bills whose flipped date sorts after the flipped end date are dropped.
                If sX > sFlippedToDate Then GoTo Report_PURCH_2480
                sXStatus = APIPurchase.Status.ToString()
                sBillType = APIPurchase.BillType.ToString()
                XTotalAmount = APIPurchase.TotalAmount
                XBalance = APIPurchase.BalanceDueAmount

                ' Local-currency bills have no foreign values, so reading them throws and the
                ' catch falls back to zero amounts and an empty currency code.
                Try
                    ForeignTotalAmount = APIPurchase.TotalAmountForeign.Value
                    XBalanceForeign = APIPurchase.BalanceDueAmountForeign.Value
                    sCrtForeignCode = APIPurchase.ForeignCurrency.Code
                Catch

                    ForeignTotalAmount = 0
                    XBalanceForeign = 0
                    sCrtForeignCode = ""
                End Try


                ' Local-currency service bills whose memo mentions broker, customs, landed cost or
                ' freight become BROKER; item bills become PURCHASE; every other bill is dropped.
                ' Foreign service bills never become BROKER.
                sInvoiceType = ""
                If sCrtForeignCode <> "" Then GoTo Report_PURCH_2180
                If sBillType <> "Service" Then GoTo Report_PURCH_2180
                sX = UCase(sJournalMemo)
                If sX.Contains("BROKER") Or sX.Contains("CUSTOMS") Or sX.Contains("LANDED COST") Or sX.Contains("FREIGHT") Then sInvoiceType = "BROKER"
                If sX.Contains("UPDATED") Then
                    sInvoiceType = ""
                    GoTo Report_PURCH_2480
                End If

Report_PURCH_2180:
                If sBillType = "Item" Then sInvoiceType = "PURCHASE"
                If sInvoiceType = "" Then GoTo Report_PURCH_2480
                sCrtItemCode = ""
                ' The lines are read with a second request per bill. Each line kept adds one row
                ' through UpdatePurchaseArray, using the header values set above.
                If sBillType = "Item" Then ReadItemLines()
                If sBillType = "Service" Then ReadServiceLines()
                ' Foreign-currency bills also pass through UpdatePurchaseCurrencyCodeArray.
                If sCrtForeignCode = "" Then GoTo Report_PURCH_2480
                UpdatePurchaseCurrencyCodeArray()
Report_PURCH_2480:
            End If
            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
        Next

        ReadingDBase.Close()
        If ProgressShowing Then
            Progress.Close()
            ProgressShowing = False
        End If
        If EscapeKeyPressed Then Exit Sub
        ' ConvertToLocal becomes True when ForeignPurchFound is still False after the read.
        If ForeignPurchFound = False Then ConvertToLocal = True

    End Sub
    ''' <summary>
    ''' Fetches the item bill by its UID and adds one row per usable line: type text starting with
    ''' "T", a known item with stock on hand and a matching account. A fetch error sets Okay False
    ''' and returns without a message.
    ''' </summary>
    Private Sub ReadItemLines()

        Dim ItemBillService As New MYOB.AccountRight.SDK.Services.Purchase.ItemBillService(APIConfig, Nothing, APITokens)
        Dim ApiCollection As New Collection
        Dim APIItemBill As New ItemBill

        Try
            sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            Dim Response As PagedCollection(Of ItemBill) = ItemBillService.GetRange(APIDataFile, sX, APICredentials, Nothing)

            ' request the initial response until the next page reached is an empty page
            For Each APIItemBill In Response.Items
                ApiCollection.Add(APIItemBill)
            Next

            While Not Response.NextPageLink Is Nothing

                Response = ItemBillService.GetRange(APIDataFile, Response.NextPageLink.Query, APICredentials, Nothing)

                For Each APIItemBill In Response.Items
                    ApiCollection.Add(APIItemBill)

                Next

            End While

        Catch ex3 As Exception
            Okay = False
            Exit Sub
        End Try

        ReadingDBase.Close()


        For Each APIItemBill In ApiCollection
            BillUID = APIItemBill.UID

            Try
                If APIItemBill.Lines.Count = 0 Then Continue For
            Catch
                Continue For
            End Try
            For LineNbr = 0 To APIItemBill.Lines.Count - 1
                If Microsoft.VisualBasic.Left(APIItemBill.Lines.ElementAtOrDefault(LineNbr).Type.ToString(), 1) <> "T" Then Continue For
                Try
                    sCrtItemUID = APIItemBill.Lines.ElementAtOrDefault(LineNbr).Item.UID.ToString
                Catch
                    sCrtItemUID = ""
                End Try
                ' The lines below rely on ItemSub, sXItemNbr and sXInventory as this call leaves
                ' them; lines with no item subscript are dropped.
                GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                If ItemSub < 1 Then Continue For
                sCrtItemCode = sXItemNbr
                If ItemQtyOH(ItemSub) = 0 Then Continue For

                ' Inventoried items ("Y") use their inventory account and others their expense
                ' account; a line whose account is not found is dropped.
                If sXInventory = "Y" Then
                    sCrtAcCode = sInventoryAcCode
                    AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                    sCrtAcName = AcName(AcSub)
                Else
                    sCrtAcCode = sExpenseAcCode
                    AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                    sCrtAcName = AcName(AcSub)
                End If
                If AcSub < 1 Then Continue For
                QtyV = APIItemBill.Lines.ElementAtOrDefault(LineNbr).BillQuantity
                'determine which field is used for the volume information
                If VolumeListNbr = 0 Then VolumeListNbr = 1
                If VolumeListNbr = 1 Then VolumeV = Val(ItemList1Text(ItemSub))
                If VolumeListNbr = 2 Then VolumeV = Val(ItemList2Text(ItemSub))
                If VolumeListNbr = 3 Then VolumeV = Val(ItemList3Text(ItemSub))
                If VolumeListNbr = 4 Then VolumeV = Val(ItemField1(ItemSub))
                If VolumeListNbr = 5 Then VolumeV = Val(ItemField2(ItemSub))
                If VolumeListNbr = 6 Then VolumeV = Val(ItemField3(ItemSub))
                ' Stored by item subscript; a later line for the same item writes it again from
                ' the same item data.
                ItemVolume(ItemSub) = VolumeV
                XLocnGuid = APIItemBill.Lines.ElementAtOrDefault(LineNbr).Location.UID

                Try
                    sCrtTaxCode = APIItemBill.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)
                Catch
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                TrnTotal = APIItemBill.Lines.ElementAtOrDefault(LineNbr).Total

                ' Stores the tax-exclusive amount either way: for an inclusive bill, 115 at a rate
                ' of 15 gives 115 ÷ 115 × 100 = 100; for an exclusive bill, the inclusive figure
                ' is the total × (100 + rate) ÷ 100.
                If APIItemBill.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                    XPrice = XPrice / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                Roundup(XPrice, 2)

                ForeignCOS = 0

                Try
                    ForeignLineTotal = APIItemBill.Lines.ElementAtOrDefault(LineNbr).TotalForeign.Value
                Catch
                    ForeignLineTotal = 0
                End Try

                ' Same split for the foreign-currency line total, which stays zero for
                ' local-currency bills.
                If APIItemBill.IsTaxInclusive Then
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

                UpdatePurchaseArray()
            Next
        Next

    End Sub
    ''' <summary>
    ''' Fetches the service bill by its UID and adds a row for each nonzero line whose type text
    ''' starts with "T" and whose account is found. These rows carry no item and zero quantity, and
    ''' the bill's category UID is stored on each one.
    ''' </summary>
    Private Sub ReadServiceLines()
        Dim Response As PagedCollection(Of ServiceBill)
        Dim ServiceBillApi As ServiceBillService = New ServiceBillService(APIConfig, Nothing, APITokens)
        Dim ApiCollection As New Collection
        Dim APIServiceBill As New ServiceBill
        Try
            sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            Response = ServiceBillApi.GetRange(APIDataFile, sX, APICredentials, Nothing)

            ' request the initial response until the next page reached is an empty page
            For Each APIServiceBill In Response.Items
                ApiCollection.Add(APIServiceBill)
            Next
            While Not Response.NextPageLink Is Nothing

                Response = ServiceBillApi.GetRange(APIDataFile, Response.NextPageLink.Query, APICredentials, Nothing)

                For Each APIServiceBill In Response.Items
                    ApiCollection.Add(APIServiceBill)

                Next

            End While

        Catch ex3 As Exception
            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        For Each APIServiceBill In ApiCollection
            Try
                If APIServiceBill.Lines.Count = 0 Then Continue For
            Catch ex3 As Exception
                Continue For
            End Try

            BillUID = APIServiceBill.UID
            sRowVersion = APIServiceBill.RowVersion
            sCrtItemCode = ""
            sCrtItemUID = ""
            QtyV = 0
            ' The freight tax code is only a starting value; each line replaces it with its own
            ' tax code, or with empty text when the line has none.
            sCrtTaxCode = APIServiceBill.FreightTaxCode.Code
            Try
                XCatgyGuid = APIServiceBill.Category.UID
            Catch
                XCatgyGuid = Nothing
            End Try

            XLocnGuid = Nothing
            sCrtVolume = ""
            Try
                '       look for all journal lines
                For LineNbr = 0 To APIServiceBill.Lines.Count - 1

                    If APIServiceBill.Lines.ElementAtOrDefault(LineNbr).Total = 0 Then Continue For
                    If Microsoft.VisualBasic.Left(APIServiceBill.Lines.ElementAtOrDefault(LineNbr).Type.ToString(), 1) <> "T" Then Continue For
                    ItemSub = 0
                    Try
                        ' Any exception in the account lookup skips the line. An exception
                        ' anywhere else in the line loop ends that bill's lines silently.
                        sCrtAcCode = APIServiceBill.Lines.ElementAtOrDefault(LineNbr).Account.DisplayID
                        AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                        sCrtAcName = AcName(AcSub)
                    Catch
                        Continue For
                    End Try

                    Try
                        sCrtTaxCode = APIServiceBill.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)
                    Catch
                        sCrtTaxCode = ""
                        XTaxRate = 0
                    End Try

                    TrnTotal = APIServiceBill.Lines.ElementAtOrDefault(LineNbr).Total

                    If APIServiceBill.IsTaxInclusive Then
                        TrnInclAmt = TrnTotal
                        TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                    Else
                        TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                        TrnExclAmt = TrnTotal
                    End If
                    Roundup(TrnInclAmt, 2)
                    Roundup(TrnExclAmt, 2)

                    ForeignCOS = 0

                    Try
                        ForeignLineTotal = APIServiceBill.Lines.ElementAtOrDefault(LineNbr).TotalForeign.Value
                    Catch
                        ForeignLineTotal = 0
                    End Try

                    If APIServiceBill.IsTaxInclusive Then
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

                    UpdatePurchaseArray()

                Next LineNbr

            Catch
            End Try

        Next
    End Sub


    ''' <summary>
    ''' Appends one row from the current global values and grows every parallel array by 500 at
    ''' once. The first call always grows from 0 to 500, which also gives AryItemVolume its first
    ''' size; for example, the 501st row raises the size to 1000.
    ''' </summary>
    Private Sub UpdatePurchaseArray()
        '   update the arrays from the data file record

        TotInvSub = TotInvSub + 1
        If TotInvSub <= MaxInvSub Then GoTo UpdatePurchaseArray2
        MaxInvSub = MaxInvSub + 500
        ReDim Preserve AryBillUID(MaxInvSub)
        ReDim Preserve ArySupplSub(MaxInvSub)
        ReDim Preserve AryDate(MaxInvSub)
        ReDim Preserve AryPurchNo(MaxInvSub)
        ReDim Preserve ArySupplInvNo(MaxInvSub)
        ReDim Preserve AryBalance(MaxInvSub)
        ReDim Preserve AryJnlMemo(MaxInvSub)
        ReDim Preserve AryBillType(MaxInvSub)
        ReDim Preserve AryInvoiceType(MaxInvSub)
        ReDim Preserve AryForeignCode(MaxInvSub)
        ReDim Preserve AryTotal(MaxInvSub)
        ReDim Preserve AryTotalForeign(MaxInvSub)
        ReDim Preserve AryBeenAdjusted(MaxInvSub)
        ReDim Preserve AryHasBroker(MaxInvSub)
        ReDim Preserve AryBrokerSub(MaxInvSub)
        ReDim Preserve AryBrokerForImportSupplInvNo(MaxInvSub) ' If not set, then this is not a broker invoice
        ReDim Preserve ArySelected(MaxInvSub)
        ReDim Preserve AryFreightTaxCode(MaxInvSub)
        ReDim Preserve AryRowversion(MaxInvSub)
        ReDim Preserve AryAcCode(MaxInvSub)
        ReDim Preserve AryAcSub(MaxInvSub)
        ReDim Preserve AryItemUID(MaxInvSub)
        ReDim Preserve AryItemSub(MaxInvSub)
        ReDim Preserve AryItemQty(MaxInvSub)
        ReDim Preserve AryAmount(MaxInvSub)
        ReDim Preserve AryAmountForeign(MaxInvSub)
        ReDim Preserve AryCatgyGuid(MaxInvSub)
        ReDim Preserve AryLocnGuid(MaxInvSub)
        ReDim Preserve AryItemVolume(MaxInvSub)

UpdatePurchaseArray2:
        AryBillUID(TotInvSub) = BillUID
        ArySupplSub(TotInvSub) = SupplSub
        AryDate(TotInvSub) = sXDate
        AryPurchNo(TotInvSub) = sCrtInvNo
        ArySupplInvNo(TotInvSub) = sCrtSupplInvNo
        AryBalance(TotInvSub) = XBalance
        AryJnlMemo(TotInvSub) = sJournalMemo
        AryBillType(TotInvSub) = sBillType
        AryInvoiceType(TotInvSub) = sInvoiceType
        AryForeignCode(TotInvSub) = sCrtForeignCode
        AryTotal(TotInvSub) = XTotalAmount
        AryTotalForeign(TotInvSub) = ForeignTotalAmount
        AryAcCode(TotInvSub) = sCrtAcCode
        AryAcSub(TotInvSub) = AcSub
        AryItemUID(TotInvSub) = sCrtItemUID
        AryItemSub(TotInvSub) = ItemSub
        AryItemQty(TotInvSub) = QtyV
        AryAmount(TotInvSub) = TrnExclAmt
        AryAmountForeign(TotInvSub) = ForeignExclAmt
        AryCatgyGuid(TotInvSub) = XCatgyGuid
        AryLocnGuid(TotInvSub) = XLocnGuid
        AryFreightTaxCode(MaxInvSub) = sCrtTaxCode
        AryRowversion(TotInvSub) = sRowVersion
        AryItemVolume(TotInvSub) = VolumeV

    End Sub

    ''' <summary>
    ''' Adds one INVADJ row per adjustment in the date range, keeping its date, journal number (as
    ''' the purchase number) and memo, with zero amounts and no supplier. The pick lists only show
    ''' PURCHASE and BROKER rows, so these rows are never offered for selection.
    ''' </summary>
    Private Sub ReadAdjustments()

        RecCount = 0


        ReadingDBase.Msg.Text = "Requesting Inventory Adjustment details ..."
        ReadingDBase.Show()

        Try
            sX = "?$filter=Date ge datetime'" + sAPIFromDate + "' and Date lt datetime'" + sAPIToDatePlusOne + "'"
            ' Uses the same date filter and paging as ReadPurchases, so the whole last day is
            ' included.
            APISet = APIService.GetRange(APIDataFile, sX, APICredentials)

            'request the initial response until the next page reached is an empty page
            For Each APIRec In APISet.Items
                APICollection.Add(APIRec)
            Next
            While Not APISet.NextPageLink Is Nothing

                APISet = APIService.GetRange(APIDataFile, APISet.NextPageLink.Query, APICredentials)

                For Each APIRec In APISet.Items
                    APICollection.Add(APIRec)
                Next

            End While

        Catch ex As Exception
            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        For Each APIRec In APICollection

            ' As in ReadPurchases, the progress window is set up only for the first record.
            If RecCount Then GoTo ReadAdjust_020
            ReadingDBase.Close()
            '   set up the Progress bar if this is the first read
            Progress.PBar.Minimum = 0
            Progress.PBar.Maximum = APICollection.Count
            Progress.Text = "Reading " & "Inventory Adjustments"
            Progress.Show()
            ProgressShowing = True
ReadAdjust_020:
            '   load the data into the arrays
            sXDate = Microsoft.VisualBasic.Left(APIRec.Date, 10)
            sCrtInvNo = APIRec.InventoryJournalNumber
            sJournalMemo = APIRec.Memo
            '   label the Invoice Type
            sBillType = ""
            sInvoiceType = "INVADJ"
            SupplSub = 0
            XBalance = 0
            sCrtForeignCode = ""
            XTotalAmount = 0
            ForeignTotalAmount = 0
            sCrtAcCode = ""
            sCrtItemUID = ""
            QtyV = 0
            TrnExclAmt = 0
            ForeignExclAmt = 0

            UpdatePurchaseArray()

            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()

        Next APIRec
        ReadingDBase.Close()
        If ProgressShowing Then
            Progress.Close()
            ProgressShowing = False
        End If
        If EscapeKeyPressed Then GoTo ReadAdjust_350

ReadAdjust_350:

    End Sub
End Module
