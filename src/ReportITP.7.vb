' Downloads every item sales order in the selected date range through the AccountRight SDK, then
' filters and breaks each kept order into per-line invoice data for the item sales reports.
' ITP_GetSalesOrders first gathers all pages into one Collection, and only then walks it with a
' progress bar. For each order it checks the customer, the report selection, the status and the
' dates, then calls PrepareSalesDetails, passes each order line to Dt_UpdateInvceArrays, and
' finishes with ITP_UpdateSalesInfo. State is shared through module-level and global variables,
' which are overwritten on every order.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale

Partial Module ReportITP
    ''' <summary>
    ''' Public, and set from each kept order before PrepareSalesDetails runs, so it holds that
    ''' order's tax total while the order is processed.
    ''' </summary>
    Public TotalTax As Decimal
    ''' <summary>
    ''' Follows the Short-as-Boolean convention: -1 when the current order's amounts include tax, 0
    ''' otherwise.
    ''' </summary>
    Dim LineisTaxInclusive As Short
    ''' <summary>
    ''' Overwritten with the order total for each order that gets past the customer, selection and
    ''' status checks.
    ''' </summary>
    Dim TotalAmount As Decimal
    ''' <summary>
    ''' Does work only when TargetTable is "ORD". Of its parameters, only ItemTotalsOnly is read
    ''' here, and only for the ITSITM report. Okay is left False if the download fails.
    ''' </summary>
    Public Sub ITP_GetSalesOrders(ByRef SelectByIdent As Short, ByRef InvoiceTotalsOnly As Short, ByRef ItemTotalsOnly As Short, ByRef XCustListNbr As Short, ByRef MergeCustomers As Short, ByRef TotShipSub As Integer)
        Dim iX As MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder
        Dim iCol As Collection
        Dim iXPg As PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder)
        Dim iSv As ItemOrderService
        ' A MaxArySub of 0 means the item arrays have not been set up yet, so they are initialised
        ' before any order is stored.
        If MaxArySub = 0 Then
            InitialiseITMArray()
        End If
        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Item Sales Orders ..."
        ReadingDBase.Show()
        If TargetTable = "ORD" Then
            iSv = New ItemOrderService(APIConfig, Nothing, APITokens)
            iCol = New Collection
            iX = New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder
            Try
                ' The OData filter keeps dates that are on or after the from date and strictly
                ' before the day after the to date. For example, a to date of the 31st becomes
                ' "lt" the 1st of the next month, so orders of the whole last day are included.
                sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
                iXPg = iSv.GetRange(APIDataFile, sX, APICredentials, Nothing)
                For Each iX In iXPg.Items
                    iCol.Add(iX)
                Next
                ' Follows NextPageLink until the service returns none. Each page is appended to
                ' iCol, so every order is in memory before any of them is processed.
                Do While iXPg.NextPageLink IsNot Nothing
                    iXPg = iSv.GetRange(APIDataFile, iXPg.NextPageLink.Query, APICredentials, Nothing)
                    For Each iX In iXPg.Items
                        iCol.Add(iX)
                    Next
                Loop
            Catch myException As Exception
                ' Any failure during the download is reported with its error message, clears Okay,
                ' and ends the routine.
                sX = "Item Sales Orders could not be read: " & myException.Message
                iMsgR = CShort(MsgBox(sX))
                Okay = False
                ReadingDBase.Close()
                Exit Sub
            End Try
            For Each iX In iCol
                ' On the first order the "reading" form gives way to the progress bar, which is
                ' sized to the full collection. EventInterval is kept at 1 or more.
                If RecCount = 0 Then
                    ReadingDBase.Close()
                    With Progress.PBar
                        .Minimum = 0
                        .Maximum = iCol.Count
                    End With
                    Progress.Text = "Reading Item Sales Orders ..."
                    Progress.Show()
                    ProgressShowing = True
                    EventInterval = Int(iXPg.Count / EventItems)
                    If EventInterval < 1 Then EventInterval = 1
                End If
                ' Okay is reset for each order, and any later check may clear it to drop the
                ' order.
                Okay = True
                sCrtDate = iX.Date
                TotSales = iX.TotalAmount
                sSaleUID = iX.UID.ToString
                XCustUID = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).Customer.UID.ToString
                ' A result below 1 means the customer UID was not found in DT_CardUID, and the
                ' order is skipped entirely.
                CustSub = BinarySearch(DT_CardUID, XCustUID, TotCustSub)
                If CustSub < 1 Then
                    GoTo SkipThisOne
                End If
                ' For the ITSCIT report with a selection active, only orders of customers flagged
                ' in DT_SelectedItem are kept.
                If RptNo = "ITSCIT" Then
                    If UseSelectionArray = True Then
                        If DT_SelectedItem(CustSub) = False Then
                            GoTo SkipThisOne
                        End If
                    End If
                End If
                If RptNo = "ITSITM" Then
                    ' With item totals only, customer index 0 is used so lines are not tied to a
                    ' customer.
                    If ItemTotalsOnly <> 0 Then CustSub = 0
                End If
                ' Orders already converted to invoices are skipped by comparing the status enum's
                ' name as a string.
                If iX.Status.ToString = "ConvertedToInvoice" Then GoTo SkipThisOne
                ' For a positive total on ITSITM with closed sales only, the order must be fully
                ' paid and its last payment date must lie in the range. Other positive orders rely
                ' on the date filter of the request. A zero or negative total is rechecked on its
                ' own date instead.
                If TotSales > 0 Then
                    If RptNo = "ITSITM" And ClosedSalesOnlyITP = True Then
                        If CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).BalanceDueAmount <> 0 Then
                            Okay = False
                        Else
                            Try
                                ' The first 10 characters of the last payment date are flipped and
                                ' compared as strings with the flipped range bounds. Any
                                ' exception, such as a missing date, drops the order.
                                sX = Left(CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).LastPaymentDate, 10)
                                FlipDateNZ(sX)
                                If sX < sFlippedFromDate Or sX > sFlippedToDate Then
                                    Okay = False
                                End If
                            Catch myException As Exception
                                Okay = False
                            End Try
                        End If
                    End If
                Else
                    sX = sCrtDate
                    FlipDateNZ(sX)
                    If sX < sFlippedFromDate Or sX > sFlippedToDate Then
                        Okay = False
                    End If
                End If
                If Okay = True Then
                    If (CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).IsTaxInclusive = True) Then
                        LineisTaxInclusive = -1
                    Else
                        LineisTaxInclusive = 0
                    End If
                    sXPONbr = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).CustomerPurchaseOrderNumber
                    sXComment = iX.Comment
                    Try
                        ' An order without a salesperson throws on the UID access and gets an
                        ' empty salesperson UID.
                        XSalespersonUID = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).Salesperson.UID.ToString
                    Catch myException As Exception
                        XSalespersonUID = ""
                    End Try
                    sXDate = iX.Date
                    sXInvNo = iX.Number
                    ' Strips leading zeros, one per pass. The loop runs Len times, enough for an
                    ' all-zero number. For example, "00123" becomes "123" and "000" becomes "".
                    For I = 1 To Len(sXInvNo)
                        If Left(sXInvNo, 1) = "0" Then
                            sXInvNo = Mid(sXInvNo, 2)
                        End If
                    Next I
                    sCrtUID = ""
                    XExchRate = 1
                    If XExchRate = 0 Then XExchRate = 1
                    ' Set before PrepareSalesDetails so that the order's tax total is already
                    ' available when it runs.
                    TotalTax = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).TotalTax
                    Try
                        sXPrmDate = iX.PromisedDate.ToString
                    Catch
                        sXPrmDate = ""
                    End Try
                    Try
                        ' A cast failure or a missing foreign currency leaves the code empty.
                        sCrtForeignCode = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.SupportMulticurrencyEntity).ForeignCurrency.Code
                    Catch myexception As Exception
                        sCrtForeignCode = ""
                    End Try
                    ' The ship-to address is split on CRLF, and each of the first four parts is
                    ' read in its own Try. A two-line address therefore leaves sShipLine3 and
                    ' sShipLine4 empty instead of failing.
                    If UseShippingAddress <> 0 Then
                        ReDim sSplitAddr(7)
                        Try
                            sSplitAddr = Split(iX.ShipToAddress, vbCrLf)
                            sShipCustName = sSplitAddr(0)
                        Catch myException As Exception
                            sSplitAddr(0) = ""
                            sShipCustName = ""
                        End Try
                        Try
                            sShipLine2 = sSplitAddr(1)
                        Catch myException As Exception
                            sShipLine2 = ""
                        End Try
                        Try
                            sShipLine3 = sSplitAddr(2)
                        Catch myException As Exception
                            sShipLine3 = ""
                        End Try
                        Try
                            sShipLine4 = sSplitAddr(3)
                        Catch myException As Exception
                            sShipLine4 = ""
                        End Try
                    End If
                    ' PrepareSalesDetails may clear Okay, in which case none of the order's lines
                    ' are stored.
                    PrepareSalesDetails()
                    If Okay = True Then
                        ' Invoice counters are reset for each order, and the order is recorded as
                        ' type "I" with status "O-O".
                        TotInvceSub = 0
                        MaxInvceSub = 0
                        IncludeNoSP = -1
                        sInvoiceType = "I"
                        sXStatus = "O-O"
                        CanCombineJobs = -1
                        sInvoiceType = "I"
                        ' The lines run from index 0 to Count - 1, so an order with no lines gives
                        ' 0 To -1 and stores nothing.
                        For LineNbr = 0 To CShort(CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines.Count - 1)
                            XQty = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).ShipQuantity
                            Try
                                sxJobNbr = UCase(CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Job.Number)
                            Catch
                                sxJobNbr = ""
                            End Try
                            ' A line with zero total and zero ship quantity is dropped unless
                            ' IncludeZeroLines is set. A zero-total line that has a quantity is
                            ' still kept.
                            If CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Total = 0 Then
                                If XQty = 0 And IncludeZeroLines = False Then
                                    GoTo NextMov
                                End If
                            End If
                            Try
                                sCrtItemUID = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Item.UID.ToString
                            Catch myException As Exception
                                sCrtItemUID = ""
                            End Try
                            ' ItemSub is read right after this lookup. A value below 1 drops the
                            ' line, including lines with no item, whose UID is "".
                            GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                            If ItemSub < 1 Then
                                GoTo NextMov
                            End If
                            If RptNo = "ITSITM" And ItemSub > 0 Then
                                If UseSelectionArray = True Then
                                    If DT_SelectedItem(ItemSub) = False Then
                                        GoTo NextMov
                                    End If
                                End If
                            End If
                            sXItemCode = sXItemNbr
                            sXItemName = sXItemName
                            sXAcCode = sIncomeAcCode
                            sXDescr = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Description
                            XPrice = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).UnitPrice
                            XDiscount = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).DiscountPercent
                            sCrtLocnUID = ""
                            Try
                                sCrtLocnUID = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Location.UID.ToString
                                sXLocnIdent = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Location.Identifier
                                sXLocnName = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Location.Name
                            Catch myException As Exception
                                sCrtLocnUID = ""
                                sXLocnIdent = ""
                                sXLocnName = ""
                            End Try
                            ' For ITSVOL with a chosen location, only lines at that location's UID
                            ' are kept. Lines without a location have an empty UID and so never
                            ' match.
                            If RptNo = "ITSVOL" Then
                                If SelectedLocnSub > 0 Then
                                    If Locn_UID(SelectedLocnSub) <> sCrtLocnUID Then
                                        GoTo NextMov
                                    End If
                                End If
                            End If
                            Try
                                sCrtTaxCode = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).TaxCode.Code
                                ' A line without a tax code throws before the lookup and is
                                ' treated as tax rate 0.
                                GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)
                            Catch myException As Exception
                                sCrtTaxCode = ""
                                XTaxRate = 0
                            End Try
                            TrnTotal = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.OrderWithLines(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrderLine)).Lines(LineNbr).Total
                            ' For a tax-inclusive order, a total of 115 at a rate of 15 gives 115
                            ' / 115 * 100 = 100 excluding tax, and the unit price is converted the
                            ' same way. For a tax-exclusive order, 100 gives 100 * 115 / 100 =
                            ' 115. After rounding to 2 places, XGST is the difference, here 15.
                            If CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).IsTaxInclusive = True Then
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
                            ' An order line carries no cost of sales of its own.
                            XCOS = 0
                            sX = sXItemCode
                            ' Per-line values are passed together with the order-level fields
                            ' gathered above, and CustSub decides which customer the line is filed
                            ' under.
                            Dt_UpdateInvceArrays(sInvoiceType, sCrtStatus, sSaleUID, XExchRate, CustSub, sXDate, sXInvNo, sXPONbr,
                                                sXPrmDate, sXComment, sXMemo, sXSalesPerson, XBalance, sXDescr, XSales, XQty, XCOS,
                                                sxJobNbr, sXAcCode, sCrtLocnUID)
' Target for every dropped line, which moves on to the next line of the same order.
NextMov:
                        Next
                    End If
                    ' Order totals are updated only if neither PrepareSalesDetails nor anything
                    ' later cleared Okay.
                    If Okay = True Then
                        ITP_UpdateSalesInfo()
                    End If
                End If
                ' Reached even by orders dropped by the date or payment checks, but not by orders
                ' that jumped to SkipThisOne.
                sXRef = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).Number
                TotalAmount = CType(iX, MYOB.AccountRight.SDK.Contracts.Version2.Sale.Order).TotalAmount
' Every order, kept or skipped, advances the count and the progress bar.
SkipThisOne:
                RecCount += 1
                Progress.PBar.Value = RecCount
                ' DoEvents keeps the form responsive and lets an Escape press be seen, which stops
                ' the loop after the current order.
                Application.DoEvents()
                If EscapeKeyPressed = True Then
                    Exit For
                End If
            Next
        End If
        ' If no order was walked, the "reading" form was never closed inside the loop, so it is
        ' closed here.
        If RecCount = 0 Then ReadingDBase.Close()
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
    End Sub
End Module
