' Pages through item sales invoices from the AccountRight API for the report's date range, 50 at a
' time, into a collection, then walks each invoice and its lines to feed the report arrays.
' Invoices are kept or dropped by customer, report selection and date or payment rules. Lines are
' kept or dropped by item, location and zero amounts, and each kept line has its tax-inclusive and
' tax-exclusive amounts and cost of sales worked out before being passed to Dt_UpdateInvceArrays.
' Results move through module-level state rather than return values: Okay marks whether the
' current invoice is accepted, ItemSub is read after GLD_GetItemAccount, and EscapeKeyPressed
' stops both the fetch and the walk.
Imports System.Drawing.Printing
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Banking
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Services.GeneralLedger

Partial Module ReportITP

    ''' <summary>
    ''' Of the parameters, only ItemTotalsOnly is read here, and only for the ITSITM report.
    ''' </summary>
    Public Sub ITP_GetSalesInvoices(ByRef SelectByIdent As Short, ByRef InvoiceTotalsOnly As Short, ByRef ItemTotalsOnly As Short, ByRef XCustListNbr As Short, ByRef MergeCustomers As Short, ByRef TotShipSub As Integer)

        ' The ITSVOL report takes its item list from the current selection.
        If RptNo = "ITSVOL" Then XItemListNbr = SelectedList
        ' The item array is initialised only when MaxArySub is still 0, so later calls reuse it.
        If MaxArySub = 0 Then InitialiseITMArray()
        ReadingDBase.Msg.Text = "Requesting Item Sales Invoices ..."
        ReadingDBase.Show()

        Dim InvoiceSv As New ItemInvoiceService(APIConfig, Nothing, APITokens)
        Dim ItemInvoiceCollection As New Collection
        Dim InvoiceDetailsX As New ItemInvoice

        ' PageSkipV starts at -50 so that the first pass through Gets adds 50 and asks for skip 0;
        ' later passes request skip 50, 100 and so on, each with top 50.
        PageTopV = 50
        PageSkipV = -50
Gets:

        Try

            PageSkipV = PageSkipV + 50
            ' The filter uses "ge" on the from-date and "lt" on the day after the to-date, so
            ' invoices dated anywhere on the last day are included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'" & "&$top=" & PageTopV & "&$skip=" & PageSkipV
            Dim TheseGLRecs = InvoiceSv.GetRange(APIDataFile, sX, APICredentials, vbNullString)
            ' An empty page means every record has been read, which ends the paging loop.
            If TheseGLRecs.Items.Count = 0 Then GoTo Got
            For Each InvoiceDetailsX In TheseGLRecs.Items
                ItemInvoiceCollection.Add(InvoiceDetailsX, vbNullString, Nothing, Nothing)
            Next

        Catch ex As Exception
            ' If the user answers Yes to a timeout, paging restarts from skip 0. The collection is
            ' cleared first so invoices fetched before the failure are not added twice.
            Okay = False
            sX = "Error when reading Service Sales: " & vbCrLf
            sX = sX & InterpretMYOBException(ex)
            If TimeOutError Then
                sX = sX & "  Do you wish to continue? "
                iMsgR = MsgBox(sX, MsgBoxStyle.YesNo, "An Error has occured")
                If iMsgR = vbNo Then EscapeKeyPressed = True
            Else
                MessageBox.Show(sX, "An Error has occured ")
                EscapeKeyPressed = True
            End If
            If EscapeKeyPressed Then
                ReadingDBase.Close()
                Okay = False
                Exit Sub
            Else
                PageTopV = 50
                PageSkipV = -50
                TimeOutError = False
                ItemInvoiceCollection.Clear()
            End If
        End Try
        GoTo Gets

Got:

        ' RecCount drives both the progress bar and the one-time setup on the first invoice.
        RecCount = 0
        ReadingDBase.Close()

        For Each InvoiceDetailsX In ItemInvoiceCollection

            ' The progress window opens only when the first invoice is reached, so an empty
            ' collection shows no progress window.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = ItemInvoiceCollection.Count
                Progress.Text = "Reading Item Sales Invoices ..."
                Progress.Show()
                ProgressShowing = True
            End If

            Okay = True
            sCrtDate = Left(InvoiceDetailsX.Date, 10)
            TotSales = InvoiceDetailsX.TotalAmount
            sSaleUID = InvoiceDetailsX.UID.ToString

            XCustUID = InvoiceDetailsX.Customer.UID.ToString
            ' A customer UID not found in DT_CardUID gives a result below 1. That invoice is
            ' skipped but still counted for progress.
            CustSub = BinarySearch(DT_CardUID, XCustUID, TotCustSub)
            If CustSub < 1 Then GoTo nextx

            If RptNo = "ITSCIT" AndAlso UseSelectionArray AndAlso Not DT_SelectedItem(CustSub) Then GoTo nextx
            ' For ITSITM item totals, CustSub becomes 0, so lines are stored without a customer
            ' and DT_CustName(0) is read later.
            If RptNo = "ITSITM" AndAlso ItemTotalsOnly Then CustSub = 0
            sXRef = InvoiceDetailsX.Number

            ' A missing salesperson makes the property access throw, and both a throw and a failed
            ' search fall back to index 0.
            Try
                XCrtUID = InvoiceDetailsX.Salesperson.UID.ToString
                SalesPersonSub = BinarySearch(EmplCardUID, XCrtUID, TotEmplSub)
                If SalesPersonSub < 0 Then SalesPersonSub = 0
            Catch ex As Exception
                SalesPersonSub = 0
            End Try

            ' For a positive total, a date check applies only to ITSITM closed-sales runs. In
            ' those runs an unpaid balance excludes the invoice, and otherwise the last payment
            ' date must fall within the flipped range. For a zero or negative total, the invoice
            ' date itself is checked.
            If TotSales > 0 Then
                If RptNo = "ITSITM" And ClosedSalesOnlyITP Then
                    If InvoiceDetailsX.BalanceDueAmount Then
                        Okay = False
                    Else
                        Try
                            ' A null LastPaymentDate makes .Value throw, which excludes the
                            ' invoice.
                            sX = Left(InvoiceDetailsX.LastPaymentDate.Value, 10)
                            FlipDateNZ(sX)
                            If sX < sFlippedFromDate Or sX > sFlippedToDate Then Okay = False
                        Catch ex As Exception
                            Okay = False
                        End Try
                    End If
                End If
            Else
                sX = sCrtDate
                FlipDateNZ(sX)
                If sX < sFlippedFromDate Or sX > sFlippedToDate Then Okay = False
            End If

            If Okay Then

                If InvoiceDetailsX.IsTaxInclusive Then
                    LineisTaxInclusive = True
                Else
                    LineisTaxInclusive = False
                End If

                sXPONbr = InvoiceDetailsX.CustomerPurchaseOrderNumber
                sXComment = InvoiceDetailsX.Comment

                Try
                    XSalespersonUID = InvoiceDetailsX.Salesperson.UID.ToString
                Catch ex As Exception
                    XSalespersonUID = ""
                End Try

                sXDate = Left(InvoiceDetailsX.Date, 10)
                sXInvNo = InvoiceDetailsX.Number
                ' Each pass strips one leading zero, and there are as many passes as characters,
                ' so "00123" becomes "123" and "000" becomes an empty string.
                For I = 1 To Len(sXInvNo)
                    If Left(sXInvNo, 1) = "0" Then sXInvNo = Mid(sXInvNo, 2)
                Next
                sCrtUID = ""
                ' The exchange rate is fixed at 1 here, so local and foreign values are stored
                ' without conversion.
                XExchRate = 1
                If XExchRate = 0 Then XExchRate = 1
                TotalTax = InvoiceDetailsX.TotalTax

                Try
                    sXPrmDate = InvoiceDetailsX.PromisedDate.ToString
                Catch ex As Exception
                    sXPrmDate = ""
                End Try

                Try
                    sCrtForeignCode = InvoiceDetailsX.ForeignCurrency.Code
                Catch ex As Exception
                    sCrtForeignCode = ""
                End Try

                ' The shipping address is split on CRLF. Split replaces the ReDim array, so an
                ' address with fewer lines makes the later indexes throw, and those lines fall
                ' back to empty strings.
                If (RptNo = "ITSCIT" Or RptNo = "ITSITM" Or RptNo = "SCSHIP") And UseShippingAddress Then

                    ReDim sSplitAddr(7)
                    Try
                        sSplitAddr = Split(InvoiceDetailsX.ShipToAddress, vbCrLf)
                        sShipCustName = sSplitAddr(0)
                    Catch ex As Exception
                        sSplitAddr(0) = ""
                        sShipCustName = ""
                    End Try

                    Try
                        sShipLine2 = sSplitAddr(1)
                    Catch ex As Exception
                        sShipLine2 = ""
                    End Try

                    Try
                        sShipLine3 = sSplitAddr(2)
                    Catch ex As Exception
                        sShipLine3 = ""
                    End Try

                    Try
                        sShipLine4 = sSplitAddr(3)
                    Catch ex As Exception
                        sShipLine4 = ""
                    End Try

                End If

                Try
                    sCategoryCode = InvoiceDetailsX.Category.DisplayID
                Catch ex As Exception
                    sCategoryCode = ""
                End Try

                Try
                    sShippingMethod = InvoiceDetailsX.ShippingMethod
                Catch ex As Exception
                    sShippingMethod = ""
                End Try

                ' Okay is tested again after PrepareSalesDetails, so that call decides whether
                ' this invoice's lines are processed.
                PrepareSalesDetails()

                If Okay Then

                    ' The invoice counters and flags are reset for each invoice before its lines
                    ' are added.
                    TotInvceSub = 0
                    MaxInvceSub = 0
                    IncludeNoSP = True
                    sInvoiceType = "I"
                    sXStatus = "I"
                    CanCombineJobs = True
                    sInvoiceType = "I"

                    For LineNbr = 0 To InvoiceDetailsX.Lines.Count - 1

                        XQty = InvoiceDetailsX.Lines(LineNbr).ShipQuantity

                        Try
                            sxJobNbr = UCase(InvoiceDetailsX.Lines(LineNbr).Job.Number)
                        Catch ex As Exception
                            sxJobNbr = ""
                        End Try

                        ' A line with a zero total and zero ship quantity is skipped unless
                        ' IncludeZeroLines is set; a zero total with a quantity is kept.
                        If InvoiceDetailsX.Lines(LineNbr).Total = 0 Then
                            If XQty = 0 And Not IncludeZeroLines Then
                                Continue For
                            End If
                        End If

                        Try
                            sCrtItemUID = InvoiceDetailsX.Lines(LineNbr).Item.UID.ToString
                        Catch ex As Exception
                            sCrtItemUID = ""
                        End Try

                        ' ItemSub, sXItemNbr and sXItemName are read as left by this lookup. An
                        ' item UID that does not resolve to ItemSub of 1 or more drops the line.
                        GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)

                        If ItemSub < 1 Then Continue For

                        If RptNo = "ITSITM" And ItemSub > 0 Then
                            If UseSelectionArray Then If Not DT_SelectedItem(ItemSub) Then Continue For
                        End If

                        sXItemCode = sXItemNbr
                        sXItemName = sXItemName        ' getting it from GetItemAccount
                        sXAcCode = sIncomeAcCode
                        sXDescr = InvoiceDetailsX.Lines(LineNbr).Description
                        XPrice = InvoiceDetailsX.Lines(LineNbr).UnitPrice
                        XDiscount = InvoiceDetailsX.Lines(LineNbr).DiscountPercent
                        sCrtLocnUID = ""

                        Try
                            sCrtLocnUID = InvoiceDetailsX.Lines(LineNbr).Location.UID.ToString
                            sXLocnIdent = InvoiceDetailsX.Lines(LineNbr).Location.Identifier
                            sXLocnName = InvoiceDetailsX.Lines(LineNbr).Location.Name
                        Catch ex As Exception
                            sCrtLocnUID = ""
                            sXLocnIdent = ""
                            sXLocnName = ""
                        End Try

                        ' With a location selected, the ITSVOL report keeps only lines from that
                        ' location's UID; lines with no location have an empty UID and are
                        ' dropped.
                        If RptNo = "ITSVOL" AndAlso SelectedLocnSub > 0 Then
                            If Locn_UID(SelectedLocnSub) <> sCrtLocnUID Then Continue For
                        End If

                        ' A line with no tax code gets a rate of 0, which makes the inclusive and
                        ' exclusive amounts equal.
                        Try
                            sCrtTaxCode = InvoiceDetailsX.Lines(LineNbr).TaxCode.Code
                            GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)
                        Catch ex As Exception
                            sCrtTaxCode = ""
                            XTaxRate = 0
                        End Try

                        TrnTotal = InvoiceDetailsX.Lines(LineNbr).Total

                        ' Example at a 15% rate: an inclusive total of 115 gives 115 / 115 * 100 =
                        ' 100 exclusive and 15 GST; an exclusive total of 100 gives 115 inclusive.
                        ' The unit price is also brought back to its exclusive value.
                        If InvoiceDetailsX.IsTaxInclusive Then
                            TrnInclAmt = TrnTotal
                            TrnExclAmt = TrnTotal / (100 + XTaxRate) * 100
                            XPrice = XPrice / (100 + XTaxRate) * 100
                        Else
                            TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                            TrnExclAmt = TrnTotal
                        End If

                        Roundup(TrnInclAmt, 2)

                        Roundup(TrnExclAmt, 2)

                        XGST = TrnInclAmt - TrnExclAmt

                        ' In the SALINV report with linked purchases, inventoried items get a cost
                        ' of 0 here; all other reports take the line's cost of goods sold.
                        If RptNo = "SALINV" And LinkPurchases Then
                            If ItemInventory(ItemSub) = "Y" Then XCOS = 0
                        Else
                            XCOS = InvoiceDetailsX.Lines(LineNbr).CostOfGoodsSold
                        End If

                        ' For the company matched by name or serial number, labour items add ship
                        ' quantity times HourlyRate to the cost, for example 3 × 40 = 120.
                        If Left(UCase(ReportCompany), 9) = "ALSAVIK" Or (CompanySerialNumber = "647243218130") Then
                            If UCase(sXItemCode) = "LAB" Or UCase(sXItemCode) = "LAB-0" Or UCase(sXItemCode) = "LAB-PS" Then
                                XCOS = XCOS + ((XQty) * HourlyRate)
                            End If
                        End If

                        ' An item whose second field holds a percentage has its cost reduced by
                        ' it. For example, "20%" gives Val = 20 and a factor of 0.8, so a cost of
                        ' 50 becomes 40.
                        If ItemField2(ItemSub).Contains("%") Then
                            AmtV = Val(ItemField2(ItemSub))
                            If AmtV > 0 And AmtV < 100 Then
                                TotV1 = (100 - AmtV) / 100
                            End If
                            XCOS = XCOS * TotV1
                        End If

                        Roundup(XCOS, 2)

                        ForeignCOS = InvoiceDetailsX.Lines(LineNbr).CostOfGoodsSold

                        ' A null foreign price or total makes .Value throw, which sets all three
                        ' foreign figures to 0.
                        Try
                            ForeignUnitPrice = InvoiceDetailsX.Lines(LineNbr).UnitPriceForeign.Value
                            ForeignDiscount = InvoiceDetailsX.Lines(LineNbr).DiscountPercent
                            ForeignLineTotal = InvoiceDetailsX.Lines(LineNbr).TotalForeign.Value
                        Catch ex As Exception
                            ForeignUnitPrice = 0
                            ForeignDiscount = 0
                            ForeignLineTotal = 0
                        End Try

                        ForeignLineTotal = ForeignLineTotal

                        ' Foreign amounts follow the same inclusive/exclusive derivation as the
                        ' local amounts, using the same tax rate.
                        If InvoiceDetailsX.IsTaxInclusive Then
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

                        sX = sXItemCode
                        ' One call is made for each line that passes every filter.
                        Dt_UpdateInvceArrays(sInvoiceType, sCrtStatus, sSaleUID, XExchRate, CustSub,
                                             sXDate, sXInvNo, sXPONbr, sXPrmDate, sXComment, sXMemo, sXSalesPerson,
                            XBalance, sXDescr, XSales, XQty, XCOS, sxJobNbr, sXAcCode, sCrtLocnUID)

                    Next
                End If

                ' The customer name is looked up, and ITP_UpdateSalesInfo runs once for each
                ' accepted invoice after all its lines.
                sXCustName = DT_CustName(CustSub)
                If Okay Then ITP_UpdateSalesInfo()
            End If

            TotalAmount = InvoiceDetailsX.TotalAmount

' Skipped invoices jump here so the progress count still advances for them.
nextx:
            RecCount = RecCount + 1

            Progress.PBar.Value = RecCount
            ' DoEvents keeps the window responsive and lets an Escape keypress set the flag that
            ' ends the loop early.
            System.Windows.Forms.Application.DoEvents()
            If EscapeKeyPressed Then Exit For

        Next

        ' The progress window is closed only if it was opened, which depends on at least one
        ' invoice having been reached.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

End Module
