' Turns customer and supplier payments read through the accounting SDK into transaction lines,
' passing all data through module-level fields shared with the rest of NewTableTrans. Each payment
' reader fetches every page for the report's date window into a Collection, then fills the shared
' fields for each payment and calls UpdateInvoiceLine. On cash basis, outside the RAWDATA report,
' customer payments instead walk the invoices each payment was applied to. The applied share
' becomes PerCentPaid, and ReadSalesInvoice fetches that invoice and hands it to the reader for
' its layout. ReadPurchaseInvoice does the same for bills. A failed fetch clears Okay and leaves a
' message in sX.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports CargoManager.AllCommonStuff

Partial Module NewTableTrans
    ''' <summary>
    ''' Reads the period's customer payments and writes lines either per payment (accrual or
    ''' RAWDATA) or per applied invoice (cash basis).
    ''' </summary>
    Private Sub ReadCustomerPayments()
        Dim customerPaymentservice = New Sale.CustomerPaymentService(APIConfig, Nothing, APITokens)
        Dim CustomerPaymentsRange As PagedCollection(Of Sale.CustomerPayment)
        Dim CustomerPaymentList = New Collection
        Dim CustomerPayment = New Sale.CustomerPayment
        ' The lower bound is inclusive and the upper bound exclusive, so the window runs from
        ' sAPIFromDate up to, but not including, sAPIToDatePlusOne.
        sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
        Try
            CustomerPaymentsRange = customerPaymentservice.GetRange(APIDataFile, sX, APICredentials)
            For Each CustomerPayment In CustomerPaymentsRange.Items
                CustomerPaymentList.Add(CustomerPayment)
            Next
            ' GetRange returns one page at a time; the loop follows NextPageLink.Query until it
            ' runs out, so the list holds every matching payment.
            While CustomerPaymentsRange.NextPageLink IsNot Nothing
                CustomerPaymentsRange = customerPaymentservice.GetRange(APIDataFile, CustomerPaymentsRange.NextPageLink.Query, APICredentials)
                For Each CustomerPayment In CustomerPaymentsRange.Items
                    CustomerPaymentList.Add(CustomerPayment)
                Next
            End While
            Progress.Text = "Reading Customer Payments"
        Catch ex As Exception
            sX = "No transactions found"
            Okay = False
            Exit Sub
        End Try

        For Each CustomerPayment In CustomerPaymentList
            sXSrc = "CR"
            sXTypeID = "CP"
            sCardUID = CustomerPayment.Customer.UID.ToString
            sXRef = CustomerPayment.ReceiptNumber
            ' Keeps the first ten characters of the date's string form, which is meant to be the
            ' date part without the time.
            sXDate = Left(CustomerPayment.Date, 10)
            sCashDate = sXDate
            sXDescr = CustomerPayment.Memo
            sXMemo = sXDescr
            XTaxRMthd = "S"
            GSTAccount = 0
            ' Clearing LastSourceUID before XSourceUID is set lets the linked-account line below
            ' be written once for this payment.
            LastSourceUID = ""
            XSourceUID = CustomerPayment.UID.ToString
            sCrtAcCode = CustomerPayment.Account.DisplayID.ToString
            XAmtReceived = CustomerPayment.AmountReceived
            XTrnAmt = CustomerPayment.AmountReceived
            XAmt = XTrnAmt
            XGSTAmt = 0
            XGSTCopy = 0
            sCrtItemUID = ""
            TotalApplied = 0
            sCreditDebit = ""
            ' On accrual, or for RAWDATA, the first UpdateInvoiceLine writes the payment against
            ' its own account. The second writes a "C" line for the same amount against the linked
            ' receivables account.
            If Not CashBasis Or RptNo = "RAWDATA" Then
                UpdateInvoiceLine()
                If XSourceUID <> LastSourceUID Then
                    ' Linked account codes are loaded lazily, on first need, so CompanyInfo is
                    ' filled before LinkedReceivablesAcCode is read.
                    If Not LinkedAccountsRead Then
                        ReadLinkedAccounts()
                    End If
                    sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode
                    XTrnAmt = CustomerPayment.AmountReceived
                    XGSTAmt = 0
                    sCrtJobCode = ""
                    sCreditDebit = "C"
                    UpdateInvoiceLine()
                    LastSourceUID = XSourceUID
                End If
            End If
            If CashBasis And RptNo <> "RAWDATA" Then
                ' Resizing clears the per-tax totals, so each payment starts from zero.
                ReDim TranTaxAmt(TotLinkedTaxSub)
                For LineNbr = 0 To CustomerPayment.Invoices.Count - 1
                    ' Skipping zero receipts also prevents the division by XAmtReceived below.
                    If CustomerPayment.AmountReceived = 0 Then Continue For
                    XLineID = CustomerPayment.Invoices(LineNbr).RowID
                    TrnTotal = CustomerPayment.AmountReceived
                    TrnInclAmt = TrnTotal
                    ' Both values start from the same total and get the same rounding, so XGSTAmt
                    ' comes out as zero here.
                    TrnExclAmt = TrnTotal
                    Roundup(TrnInclAmt, 2)
                    Roundup(TrnExclAmt, 2)
                    XGSTAmt = TrnInclAmt - TrnExclAmt
                    XGSTCopy = XGSTAmt
                    XTrnAmt = TrnExclAmt
                    XSourceUID = CustomerPayment.Invoices(LineNbr).UID.ToString
                    XAmtApplied = CustomerPayment.Invoices(LineNbr).AmountApplied
                    ' The invoice's share of the receipt. For example, 200 applied out of 500
                    ' received gives 0.4.
                    PerCentPaid = XAmtApplied / XAmtReceived
                    ' Marks the invoice readers' work as coming from a customer payment; it is
                    ' cleared once all payments are done.
                    FromCustPayment = True
                    ReadSalesInvoice(XSourceUID)
                Next
            End If
        Next
        FromCustPayment = False
    End Sub

    ''' <summary>
    ''' Fetches the sale invoice with the given UID, scales its total by PerCentPaid, and dispatches
    ''' to the reader for its invoice type.
    ''' </summary>
    Private Sub ReadSalesInvoice(ByRef XSourceUID As String)
        Dim SaleServiceService = New Sale.InvoiceService(APIConfig, Nothing, APITokens)
        Dim SaleServiceRange As PagedCollection(Of Sale.Invoice)
        Dim SaleServiceList = New Collection
        Dim SaleServiceItem = New Sale.Invoice
        ' Filters on the single UID, so normally only one invoice comes back, though the paging
        ' loop is kept.
        sX = "?$filter=UID eq guid'" & XSourceUID & "'"
        Try
            SaleServiceRange = SaleServiceService.GetRange(APIDataFile, sX, APICredentials)
            For Each SaleServiceItem In SaleServiceRange.Items
                SaleServiceList.Add(SaleServiceItem)
            Next
            While SaleServiceRange.NextPageLink IsNot Nothing
                SaleServiceRange = SaleServiceService.GetRange(APIDataFile, SaleServiceRange.NextPageLink.Query, APICredentials)
                For Each SaleServiceItem In SaleServiceRange.Items
                    SaleServiceList.Add(SaleServiceItem)
                Next
            End While
        Catch ex As Exception
            sX = "No Sales Invoices found"
            ' Unlike the payment readers, a failure here is shown to the user as well as clearing
            ' Okay.
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each SaleServiceItem In SaleServiceList
            sX = SaleServiceItem.Number
            sSaleUID = SaleServiceItem.UID.ToString
            TotalAmount = SaleServiceItem.TotalAmount
            ' Continuing the example, a 1000 invoice at PerCentPaid 0.4 gives TotalToApply = 400.
            TotalToApply = CDec(TotalAmount * PerCentPaid)
            ' The SDK's invoice type name maps to a one-letter code: Service S, Item I,
            ' Professional P, TimeBilling T, Miscellaneous M.
            If SaleServiceItem.InvoiceType.ToString() = "Service" Then sXInvTypeID = "S"
            If SaleServiceItem.InvoiceType.ToString() = "Item" Then sXInvTypeID = "I"
            If SaleServiceItem.InvoiceType.ToString() = "Professional" Then sXInvTypeID = "P"
            If SaleServiceItem.InvoiceType.ToString() = "TimeBilling" Then sXInvTypeID = "T"
            If SaleServiceItem.InvoiceType.ToString() = "Miscellaneous" Then sXInvTypeID = "M"
            ' The type-specific reader receives the same UID and works from the shared fields set
            ' above.
            If sXInvTypeID = "S" Then
                ReadSaleServiceInvoices(XSourceUID)
            End If
            If sXInvTypeID = "I" Then
                ReadSaleItemInvoices(XSourceUID)
            End If
            If sXInvTypeID = "P" Then
                ReadSaleProfessionalInvoices(XSourceUID)
            End If
            If sXInvTypeID = "T" Then
                ReadSaleTimeBillingInvoices(XSourceUID)
            End If
            If sXInvTypeID = "M" Then
                ReadSaleMiscellaneousInvoices(XSourceUID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads supplier payments for the period. Every payment gets a line against its own account
    ''' and a debit against linked payables, whatever the basis.
    ''' </summary>
    Private Sub ReadSupplierPayments()
        Dim SupplierPaymentservice = New Purchase.SupplierPaymentService(APIConfig, Nothing, APITokens)
        Dim SupplierPaymentsRange As PagedCollection(Of Purchase.SupplierPayment)
        Dim SupplierPaymentList = New Collection
        Dim SupplierPayment = New Purchase.SupplierPayment
        ' Uses "gt" against the day before the start date, which also includes the whole of the
        ' start date, with the same exclusive upper bound as customer payments.
        sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
        Try
            SupplierPaymentsRange = SupplierPaymentservice.GetRange(APIDataFile, sX, APICredentials)
            For Each SupplierPayment In SupplierPaymentsRange.Items
                SupplierPaymentList.Add(SupplierPayment)
            Next
            While SupplierPaymentsRange.NextPageLink IsNot Nothing
                SupplierPaymentsRange = SupplierPaymentservice.GetRange(APIDataFile, SupplierPaymentsRange.NextPageLink.Query, APICredentials)
                For Each SupplierPayment In SupplierPaymentsRange.Items
                    SupplierPaymentList.Add(SupplierPayment)
                Next
            End While
            Progress.Text = "Reading Supplier Payments"
        Catch ex As Exception
            sX = "No Supplier payments found"
            Okay = False
            Exit Sub
        End Try

        For Each SupplierPayment In SupplierPaymentList
            sXSrc = "SP"
            sXTypeID = "SP"
            sCardUID = SupplierPayment.Supplier.UID.ToString
            sXRef = SupplierPayment.PaymentNumber
            sXDate = Left(SupplierPayment.Date, 10)
            sCashDate = sXDate
            sXDescr = SupplierPayment.Memo
            sXMemo = sXDescr
            XTaxRMthd = "P"
            GSTAccount = 0
            LastSourceUID = ""
            XSourceUID = SupplierPayment.UID.ToString
            sCrtAcCode = SupplierPayment.Account.DisplayID.ToString
            XAmountpaid = SupplierPayment.AmountPaid
            XTrnAmt = SupplierPayment.AmountPaid
            XAmt = XTrnAmt
            XGSTAmt = 0
            XGSTCopy = 0
            sCrtItemUID = ""
            ' Both the payment-account line and the linked payables line are written with "C".
            sCreditDebit = "C"
            UpdateInvoiceLine()
            If XSourceUID <> LastSourceUID Then
                If Not LinkedAccountsRead Then
                    ReadLinkedAccounts()
                End If
                ' Supplies the linked payables code to the second line, for the full amount paid
                ' with no GST.
                sCrtAcCode = CompanyInfo.LinkedPayablesAcCode
                XTrnAmt = SupplierPayment.AmountPaid
                XGSTAmt = 0
                sCrtJobCode = ""
                sCreditDebit = "C"
                UpdateInvoiceLine()
                LastSourceUID = XSourceUID
            End If
            If False And CashBasis Then
                ReDim TranTaxAmt(TotLinkedTaxSub)
                For LineNbr = 0 To SupplierPayment.Lines.Count - 1
                    If SupplierPayment.AmountPaid = 0 Then Continue For
                    XLineID = SupplierPayment.Lines(LineNbr).RowID
                    TrnTotal = SupplierPayment.AmountPaid
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnTotal
                    Roundup(TrnInclAmt, 2)
                    Roundup(TrnExclAmt, 2)
                    XGSTAmt = TrnInclAmt - TrnExclAmt
                    XGSTCopy = XGSTAmt
                    XTrnAmt = TrnExclAmt
                    XSourceUID = SupplierPayment.Lines(LineNbr).Purchase.UID.ToString
                    XAmtApplied = SupplierPayment.Lines(LineNbr).AmountApplied
                    ' A supplier line's share of the payment, computed the same way as PerCentPaid
                    ' for customers.
                    PerCentPaid = XAmtApplied / XAmountpaid
                    FromSupplPayment = True
                    ReadPurchaseInvoice(XSourceUID)
                Next
            End If
        Next
        ' Cleared after all payments so later reads are not treated as coming from a supplier
        ' payment.
        FromSupplPayment = False
    End Sub

    ''' <summary>
    ''' Fetches the bill with the given UID and dispatches to the purchase reader for its bill type.
    ''' </summary>
    Private Sub ReadPurchaseInvoice(ByRef XSourceUID As String)
        Dim BillService = New Purchase.BillService(APIConfig, Nothing, APITokens)
        Dim BillRange As PagedCollection(Of Purchase.Bill)
        Dim BillList = New Collection
        Dim BillItem = New Purchase.Bill
        sX = "?$filter=UID eq guid'" & XSourceUID & "'"
        Try
            BillRange = BillService.GetRange(APIDataFile, sX, APICredentials)
            For Each BillItem In BillRange.Items
                BillList.Add(BillItem)
            Next
            While BillRange.NextPageLink IsNot Nothing
                BillRange = BillService.GetRange(APIDataFile, BillRange.NextPageLink.Query, APICredentials)
                For Each BillItem In BillRange.Items
                    BillList.Add(BillItem)
                Next
            End While
        Catch ex As Exception
            ' Any exception while paging shows this message, clears Okay and returns without
            ' dispatching.
            sX = "No Purchases found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each BillItem In BillList
            ' Maps bill types to the same one-letter codes as sales; bills have no TimeBilling
            ' type.
            If BillItem.BillType.ToString() = "Service" Then sXInvTypeID = "S"
            If BillItem.BillType.ToString() = "Item" Then sXInvTypeID = "I"
            If BillItem.BillType.ToString() = "Professional" Then sXInvTypeID = "P"
            If BillItem.BillType.ToString() = "Miscellaneous" Then sXInvTypeID = "M"
            If sXInvTypeID = "S" Then
                ReadPurchServiceInvoices(XSourceUID)
            End If
            If sXInvTypeID = "I" Then
                ReadPurchItemInvoices(XSourceUID)
            End If
            If sXInvTypeID = "P" Then
                ReadPurchProfessionalInvoices(XSourceUID)
            End If
            If sXInvTypeID = "M" Then
                ReadPurchMiscellaneousInvoices(XSourceUID)
            End If
        Next
    End Sub
End Module
