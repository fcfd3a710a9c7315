' Reads item purchase orders for a date range from the AccountRight API and turns each qualifying
' order line into an ex-tax posting through DT_UpdatePurchaseArrays. It also holds helpers for
' checking a sale invoice's payment date, keeping a table of currency codes and looking up an
' item's accounts. Each API read follows NextPageLink until it is Nothing and gathers every page
' before any processing starts. The code relies on shared module state: sAPIFromDate,
' sAPIToDatePlusOne, the supplier and job tables and the item arrays must be ready, and results
' and the Okay flag are left in module globals.
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale

Partial Module CommonRoutines
    ''' <summary>
    ''' Hold the last payment date and the caller's paid date after FlipDateNZ, for the comparison
    ''' in ReadSaleType.
    ''' </summary>
    Private sDatePaid As String
    Private sLastPaid As String
    Public Sub ReadAPI_Item_Purchase_Orders()
        ' Counters are zeroed and DT_ResetPurchArrays is called before the read, so a failed read
        ' leaves nothing from a previous run.
        TotPurchSub = 0
        MaxPurchSub = 0
        DT_ResetPurchArrays()
        Dim _PurchService As New Purchase.ItemPurchaseOrderService(APIConfig, Nothing, APITokens)
        'READ TRANSACTIONS ONE PAGE AT A TIME
        Dim DataFile As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of Purchase.ItemPurchaseOrder)
        Dim PurchaseInvoices As New Collection
        Dim OnePurchaseInvoice As New Purchase.ItemPurchaseOrder
        Try
            ' The upper bound uses lt, so it must be one day past the last wanted date for that
            ' whole day to be included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            DataFile = _PurchService.GetRange(APIDataFile, sX, APICredentials)
            For Each OnePurchaseInvoice In DataFile.Items
                PurchaseInvoices.Add(OnePurchaseInvoice)
            Next
            ' Later pages are fetched with the query from NextPageLink, which already carries the
            ' filter.
            Do While Not DataFile.NextPageLink Is Nothing
                DataFile = _PurchService.GetRange(APIDataFile, DataFile.NextPageLink.Query, APICredentials)
                For Each OnePurchaseInvoice In DataFile.Items
                    PurchaseInvoices.Add(OnePurchaseInvoice)
                Next
            Loop
        Catch ex As Exception
            ' A failure on any page discards everything gathered so far, reports no transactions
            ' and clears Okay.
            sX = "No transactions found"
            iMsgR = MsgBox(sX)
            Okay = False
            Return
        End Try
        ReadingDBase.Close()    'CLOSE THE READING DATABASE FORM
        For Each OnePurchaseInvoice In PurchaseInvoices
            sJournalType = "Purchase"
            sCrtRef = OnePurchaseInvoice.Number
            sCrtUID = OnePurchaseInvoice.UID.ToString
            XCardUID = OnePurchaseInvoice.Supplier.UID.ToString
            ' Supplier index comes from a binary search over ArySupplUID, which must be sorted by
            ' UID for matches to be found.
            XCardSub = BinarySearch(ArySupplUID, XCardUID, TotSupplSub)
            sXDate = Left(OnePurchaseInvoice.Date, 10)
            sCrtInvNo = OnePurchaseInvoice.Number
            Try
                ' A missing freight tax code throws on .Code, and the catch treats the freight as
                ' untaxed at rate 0.
                sCrtTaxCode = OnePurchaseInvoice.FreightTaxCode.Code 'GET TAX RATE FROM TAX CODE
                GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try
            TotV = OnePurchaseInvoice.Freight.Value
            ' For example, tax-inclusive freight of 115 at rate 15 gives 115 / 115 * 100 = 100
            ' exclusive, and exclusive freight of 100 gives 100 * 115 / 100 = 115 inclusive.
            If OnePurchaseInvoice.IsTaxInclusive Then
                FreightInclAmt = OnePurchaseInvoice.Freight.Value
                FreightExclAmt = TotV / (100 + XTaxRate) * 100
            Else
                FreightInclAmt = TotV * (100 + XTaxRate) / 100
                FreightExclAmt = OnePurchaseInvoice.Freight.Value
            End If
            Roundup(FreightInclAmt, 2)
            Roundup(FreightExclAmt, 2)
            XFreight = FreightExclAmt
            Try
                ' Orders without a foreign currency throw on these properties and fall back to an
                ' empty code and zero amounts.
                ForeignCode = OnePurchaseInvoice.ForeignCurrency.Code
                ForeignBalanceDue = OnePurchaseInvoice.BalanceDueAmountForeign.Value
                ForeignTotal = OnePurchaseInvoice.TotalAmountForeign.Value
                ForeignFreight = OnePurchaseInvoice.FreightForeign.Value
                ForeignTax = OnePurchaseInvoice.TotalTaxForeign.Value
            Catch ex As Exception
                ForeignCode = ""
                ForeignBalanceDue = 0
                ForeignTotal = 0
                ForeignFreight = 0
                ForeignTax = 0
            End Try
            For LineNbr = 0 To OnePurchaseInvoice.Lines.Count - 1
                ' Unless IncludeClosedInvoices is nonzero, every line of an order whose status is
                ' not Open is skipped, and the check is repeated for each line.
                If OnePurchaseInvoice.Status.ToString <> ("Open") And
                   IncludeClosedInvoices = 0 Then Continue For
                ' Only lines whose type name starts with T go on to be posted.
                If Left(OnePurchaseInvoice.Lines(LineNbr).Type.ToString, 1) <> "T" Then Continue For
                Try
                    sCrtItemUID = OnePurchaseInvoice.Lines(LineNbr).Item.UID.ToString
                Catch ex As Exception
                    sCrtItemUID = ""
                End Try
                GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                ' Copies the shared ItemSub as it stands after the account lookup.
                XItemSub = ItemSub
                XQty = OnePurchaseInvoice.Lines(LineNbr).BillQuantity
                XPrice = OnePurchaseInvoice.Lines(LineNbr).UnitPrice
                XDiscount = OnePurchaseInvoice.Lines(LineNbr).DiscountPercent
                Try
                    ' A line with no job throws here, and JobSub stays 0 when the job is missing
                    ' or no entry in JobCode(1..TotJobSub) matches the upper-cased number in this
                    ' linear scan.
                    sCrtJobCode = UCase(OnePurchaseInvoice.Lines(LineNbr).Job.Number)
                    JobSub = 0
                    For I = 1 To TotJobSub
                        If sCrtJobCode = JobCode(I) Then
                            JobSub = I
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    sCrtJobCode = ""
                    JobSub = 0
                End Try
                sCrtDescr = OnePurchaseInvoice.Lines(LineNbr).Description
                Try
                    sCrtTaxCode = OnePurchaseInvoice.Lines(LineNbr).TaxCode.Code 'GET TAX RATE FROM TAX CODE
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                TrnTotal = OnePurchaseInvoice.Lines(LineNbr).Total
                ' On tax-inclusive orders the unit price is also made ex-tax, so 23 at rate 15
                ' becomes 20, and price and amounts share the same basis.
                If OnePurchaseInvoice.IsTaxInclusive Then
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
                    ForeignUnitPrice = OnePurchaseInvoice.Lines(LineNbr).UnitPriceForeign.Value
                    ForeignDiscount = OnePurchaseInvoice.Lines(LineNbr).DiscountPercent
                    ForeignLineTotal = OnePurchaseInvoice.Lines(LineNbr).TotalForeign.Value
                Catch ex As Exception
                    ForeignUnitPrice = 0
                    ForeignDiscount = 0
                    ForeignLineTotal = 0
                End Try
                ForeignLineTotal = ForeignLineTotal
                ' Foreign amounts use the line's local tax rate, so a foreign total of 115
                ' inclusive at 15 gives 100 exclusive and a ForeignGST of 15.
                If OnePurchaseInvoice.IsTaxInclusive Then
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
                ' Only lines with an expense account code are posted, always at the ex-tax amount,
                ' and a zero or negative amount is flagged as a credit.
                If Not sExpenseAcCode = "" Then
                    sCrtAcCode = sExpenseAcCode
                    XAmount = TrnExclAmt
                    If XAmount > 0 Then IsCreditValue = False Else IsCreditValue = True
                    XSourceUID = OnePurchaseInvoice.UID.ToString
                    sXDate = Left(OnePurchaseInvoice.Date, 10)
                    sXMemo = OnePurchaseInvoice.JournalMemo
                    sXDescr = OnePurchaseInvoice.Lines(LineNbr).Description
                    DT_UpdatePurchaseArrays()
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Fetches the sale invoice with the given UID and, for a closed invoice with nothing owing,
    ''' compares its last payment date with sXDatePaid.
    ''' </summary>
    Private Sub ReadSaleType(ByRef XSourceUID As String)
        Dim DataFile As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of Sale.Invoice)
        Dim _SaleService As New Sale.InvoiceService(APIConfig, Nothing, APITokens)
        Dim SalesInvoices As New Collection
        Dim OneSalesInvoice As New Sale.Invoice
        'READ TRANSACTIONS ONE PAGE AT A TIME
        Try
            sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            DataFile = _SaleService.GetRange(APIDataFile, sX, APICredentials)
            For Each OneSalesInvoice In DataFile.Items
                SalesInvoices.Add(OneSalesInvoice)
            Next
            Do While Not DataFile.NextPageLink Is Nothing
                DataFile = _SaleService.GetRange(APIDataFile, DataFile.NextPageLink.Query, APICredentials)
                For Each OneSalesInvoice In DataFile.Items
                    SalesInvoices.Add(OneSalesInvoice)
                Next
            Loop
        Catch ex As Exception
            sX = "No transactions found"
            ' On a failed read Okay is cleared and the sub returns without showing a message.
            Okay = False
            Return
        End Try
        For Each OneSalesInvoice In SalesInvoices
            ' Invoices are skipped unless they are Closed and have a zero balance due.
            If Not OneSalesInvoice.Status.ToString = "Closed" Or
                OneSalesInvoice.BalanceDueAmount <> 0 Then Continue For
            sLastPaid = Left(OneSalesInvoice.LastPaymentDate.Value, 10)
            FlipDateNZ(sLastPaid)
            sDatePaid = sXDatePaid
            FlipDateNZ(sDatePaid)
            ' Both dates are compared as strings after FlipDateNZ, and an invoice is skipped when
            ' sXDatePaid falls before its last payment date.
            If sDatePaid < sLastPaid Then Continue For
            If OneSalesInvoice.InvoiceType.ToString = "Service" Then
            End If
            If OneSalesInvoice.InvoiceType.ToString = "Item" Then
            End If
        Next
    End Sub
    ''' <summary>
    ''' Records ForeignCode, or sCrtForeignCode when ForeignCode is empty, in the first blank slot
    ''' of CurrencyCodeFound(1..30) unless it is already there.
    ''' </summary>
    Public Sub UpdatePurchaseCurrencyCodeArray() 'Update purchase currency code array
        If ForeignCode = "" Then ForeignCode = sCrtForeignCode
        For I = 1 To 30
            ' An empty code also stops at the first blank slot because it matches it, so a blank
            ' is never stored, and when all 30 slots hold other codes nothing is added.
            If (CurrencyCodeFound(I) = ForeignCode) Then Exit For
            If CurrencyCodeFound(I) = "" Then
                CurrencyCodeFound(I) = ForeignCode
                Exit For
            End If
        Next
        ' ForeignPurchFound is set to -1 and ForeignCode is cleared, so the next order starts with
        ' no foreign code.
        ForeignPurchFound = -1
        ForeignCode = ""
    End Sub
    ''' <summary>
    ''' Returns the item's account codes through the ByRef arguments and sets the shared item
    ''' number, name and Y/N flags, loading the item list on first use.
    ''' </summary>
    Public Sub GetItemAccount(ByRef sCrtItemUID As String, ByRef sIncomeAcCode As String, ByRef sExpenseAcCode As String, ByRef sInventoryAcCode As String)
        If FullItemsHaveBeenRead = False Then
            ' The single load runs without a progress bar and for all items, not inventory only.
            NoProgressBar = True
            InventoryOnly = False
            If FullItemsHaveBeenRead = False Then
                ReadItemsByID(MaxItemSub, TotItemSub)
                ' If the read fails or is cancelled, the sub exits with the ByRef account codes
                ' left unchanged.
                If Okay = False Or EscapeKeyPressed Or ExitOkay = False Then Exit Sub
            End If
        End If
        ' ItemUID must be sorted for the binary search, and a result above 0 is the 1-based index
        ' of the match.
        ItemSub = BinarySearch(ItemUID, sCrtItemUID, TotItemSub)
        If ItemSub > 0 Then
            sXItemNbr = ItemCode(ItemSub)
            sXItemName = ItemName(ItemSub)
            sInventoryAcCode = ItemInvAcCode(ItemSub)
            sIncomeAcCode = ItemIncAcCode(ItemSub)
            ' The expense account is the cost-of-sales account, falling back to the item's expense
            ' account when that is blank.
            sExpenseAcCode = ItemCOSAcCode(ItemSub)
            If sExpenseAcCode = "" Then sExpenseAcCode = ItemExpAcCode(ItemSub)
            If ItemBuy(ItemSub) = "Y" Then sXBought = "Y" Else sXBought = "N"
            If ItemSell(ItemSub) = "Y" Then sXSold = "Y" Else sXSold = "N"
            If ItemInventory(ItemSub) = "Y" Then sXInventory = "Y" Else sXInventory = "N"
        Else    'ITEM CODE HAS NOT BEEN FOUND
            ' For an unknown item every output is cleared, so nothing from the previous item
            ' carries over.
            sXItemNbr = ""
            sXItemName = ""
            sInventoryAcCode = ""
            sIncomeAcCode = ""
            sExpenseAcCode = ""
            sXBought = "N"
            sXSold = "N"
            sXInventory = "N"
        End If
    End Sub
End Module
