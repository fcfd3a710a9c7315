' Reads item sale orders through the AccountRight SDK's ItemOrderService, fetching either
' 100-order pages over the date range in sXFromDate to sXToDate or a single sale by sSaleUID when
' SalesBySource is set. All orders are collected first, then processed. Each order is filtered by
' customer selection, salesperson and status. Its freight and item lines are converted between
' tax-inclusive and exclusive amounts using the rate from GetTaxRate. Each qualifying item line
' goes to UpdateSaleLineArray as an "ORDER", through shared module variables set just before the
' call. Customer, salesperson and item lookups use BinarySearch and treat results below 1 as not
' found.
Imports System.Data.OleDb
Imports System.Math
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Filter
Imports MYOB.AccountRight.SDK.Xml
Imports Newtonsoft.Json
Imports MYOB.AccountRight.SDK.Extensions
Imports MYOB.AccountRight.SDK.Model
Imports zxing

Partial Module CommonRoutines

    Sub ReadSalesOrders()
        ReadingDBase.Msg.Text = "Requesting Item Sale Orders ..."
        ReadingDBase.Show()
        RecCount = 0
        Dim itemOrderCollection As PagedCollection(Of Sale.ItemOrder)
        Dim itemOrderService As New Services.Sale.ItemOrderService(APIConfig, Nothing, APITokens)
        Dim ColItemOrders As New Collection
        Dim ItemOrderItem As New Sale.ItemOrder

        ' create a range first
        PageTopV = 100
        ' Skip starts at -100 so the first pass adds 100 and requests $skip=0. Later passes
        ' request 100, 200 and so on until a page comes back empty.
        PageSkipV = -100

        Do
            Try
                If Not SalesBySource Then
                    PageSkipV = PageSkipV + 100
                    sX = "?$filter=Date ge datetime'" & sXFromDate & "' and Date le datetime'" & sXToDate & "'" _
                       & "&$top=" & PageTopV & "&$skip=" & PageSkipV
                Else
                    ' In UID mode the same filter would be sent on every pass, so the loop exits
                    ' after the first successful fetch.
                    sX = "?$filter=UID eq guid'" & sSaleUID & "'"
                End If

                itemOrderCollection = itemOrderService.GetRange(APIDataFile, sX, APICredentials)

                ' An empty page ends paging. In UID mode a UID that matches nothing ends the read
                ' with no orders.
                If itemOrderCollection.Items.Count = 0 Then Exit Do

                For Each ItemOrderItem In itemOrderCollection.Items
                    ColItemOrders.Add(ItemOrderItem)
                Next
                If SalesBySource Then Exit Do

            Catch ex As Exception
                Okay = False
                sX = "Error when reading Item Sales Orders - " & vbNewLine
                sX += InterpretMYOBException(ex)
                ' A timeout lets the user choose to retry. Any other error, or answering No,
                ' closes the reading window and leaves the sub with Okay False.
                If TimeOutError Then
                    sX += "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, MsgBoxStyle.YesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If

                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False : Exit Sub
                Else
                    ' A retry restarts from the first page and discards orders already gathered,
                    ' so pages read before the failure are not added twice.
                    PageTopV = 100
                    PageSkipV = -100
                    TimeOutError = 0
                    ColItemOrders.Clear()
                End If

            End Try

        Loop

        ' The processing loop below closes the reading window on its first pass. When nothing was
        ' collected that loop never runs, so the window is closed here.
        If ColItemOrders.Count = 0 Then ReadingDBase.Close()

        For Each ItemOrderItem In ColItemOrders
            ' On the first order, the reading window is swapped for a progress bar sized to the
            ' number of collected orders.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0 : Progress.PBar.Maximum = ColItemOrders.Count
                Progress.Text = "Reading Item Sales Orders ..."
                Progress.Show()
                ProgressShowing = True
            End If

            sX = ItemOrderItem.Number
            Okay = True

            ' Orders already converted to invoices skip all processing but still advance the
            ' progress count at NextOrder.
            If ItemOrderItem.Status.ToString = "ConvertedToInvoice" Then
            Else
                ' The REORDER report bypasses the customer and salesperson filters.
                If RptNo <> "REORDER" Then
                    sCardUID = ItemOrderItem.Customer.UID.ToString
                    ' When customers are not loaded by ID, CustSub keeps whatever value it already
                    ' held.
                    If CustLoadedByID Then CustSub = BinarySearch(DT_CardUID, sCardUID, TotCustSub)
                    If CustSub > 0 Then
                        ' An empty SelectedCardUID means no single-customer restriction.
                        If SelectedCardUID <> "" And sCardUID <> SelectedCardUID Then Okay = False
                        If UseSelectionArray Then
                            If Not DT_SelectedItem(CustSub) Then Okay = False
                        End If
                    Else
                        Okay = False
                    End If
                    If Not Okay Then GoTo NextOrder

                    ' An order without a salesperson throws here and is caught, leaving the UID
                    ' empty. Such orders are dropped unless IncludeNoSP is set.
                    Try
                        sCrtSalesPersonUID = ItemOrderItem.Salesperson.UID.ToString
                        SPSub = BinarySearch(EmplCardUID, sCrtSalesPersonUID, TotEmplSub)
                        If SPSub > 0 Then
                            sXSalesPerson = EmplName(SPSub)
                        Else
                            sXSalesPerson = ""
                        End If
                    Catch
                        sXSalesPerson = "" : sCrtSalesPersonUID = ""
                    End Try
                    If sCrtSalesPersonUID = "" And Not IncludeNoSP Then Okay = False
                End If
                If Not Okay Then GoTo NextOrder

                sXInvNo = ItemOrderItem.Number : sXDate = CStr(ItemOrderItem.Date) : sSaleUID = ItemOrderItem.UID.ToString
                sXPONbr = ItemOrderItem.CustomerPurchaseOrderNumber
                Try
                    sXPrmDate = CStr(ItemOrderItem.PromisedDate.Value)
                Catch ex As Exception : sXPrmDate = ""
                End Try
                sXComment = ItemOrderItem.Comment : sXMemo = ItemOrderItem.JournalMemo
                sCrtStatus = "OR"
                ' With IncludeClosedInvoices equal to 0, only orders whose status is Open are
                ' kept.
                If ItemOrderItem.Status.ToString <> "Open" And IncludeClosedInvoices = 0 Then GoTo NextOrder

                XTotalLines = ItemOrderItem.TotalAmount - ItemOrderItem.TotalTax
                XTotalTax = ItemOrderItem.TotalTax : XBalance = ItemOrderItem.BalanceDueAmount
                TotV = ItemOrderItem.TotalAmount

                Try
                    sCrtTaxCode = ItemOrderItem.FreightTaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)

                Catch ex As Exception
                    sCrtTaxCode = "" : XTaxRate = 0
                End Try
                ' TotV is reused here to hold the freight amount for the tax conversion below.
                TotV = ItemOrderItem.Freight.Value

                If ItemOrderItem.IsTaxInclusive Then
                    FreightInclAmt = ItemOrderItem.Freight.Value
                    ' With freight of 110 and a rate of 10, an inclusive order gives 110 / 110 *
                    ' 100 = 100 exclusive. An exclusive 100 gives 100 * 110 / 100 = 110 inclusive.
                    FreightExclAmt = (TotV / (100 + XTaxRate) * 100)
                Else
                    FreightInclAmt = (TotV * (100 + XTaxRate) / 100)
                    FreightExclAmt = ItemOrderItem.Freight.Value
                End If
                Roundup(FreightInclAmt, 2) : Roundup(FreightExclAmt, 2)
                XFreight = FreightExclAmt

                For LineNbr = 0 To ItemOrderItem.Lines.Count - 1
                    ' Only lines whose type name begins with "T" are processed; every other line
                    ' type is skipped.
                    If Left(ItemOrderItem.Lines(LineNbr).Type.ToString, 1) <> "T" Then Continue For
                    XQty = ItemOrderItem.Lines(LineNbr).ShipQuantity
                    Try
                        sxJobNbr = UCase(ItemOrderItem.Lines(LineNbr).Job.Number)
                    Catch
                        sxJobNbr = ""
                    End Try

                    ' Zero-total lines are still kept if they have a ship quantity, or when
                    ' IncludeZeroLines is set.
                    If ItemOrderItem.Lines(LineNbr).Total = 0 Then
                        If XQty = 0 And Not IncludeZeroLines Then Continue For
                    End If

                    sCrtItemUID = ItemOrderItem.Lines(LineNbr).Item.UID.ToString
                    ItemSub = BinarySearch(ItemUID, sCrtItemUID, TotItemSub)
                    ' Lines for items not found in the loaded item list are skipped.
                    If ItemSub < 1 Then Continue For

                    sCrtItemCode = ItemCode(ItemSub)
                    sXDescr = ItemOrderItem.Lines(LineNbr).Description

                    ' When suppliers have been selected, lines for items whose supplier is not
                    ' selected are skipped.
                    If SuppliersAreSelected Then
                        sCrtSupplUID = ItemSupplierUID(ItemSub)
                        SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)
                        If Not AryTBSupplierSelected(SupplSub) Then Continue For  'Supplier was not selected
                    End If

                    Try
                        sCrtTaxCode = ItemOrderItem.Lines(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)

                    Catch ex As Exception
                        ' A line without a tax code is treated as tax-free, so its inclusive and
                        ' exclusive amounts are equal.
                        sCrtTaxCode = "" : XTaxRate = 0
                    End Try
                    XPrice = ItemOrderItem.Lines(LineNbr).UnitPrice : XDiscount = ItemOrderItem.Lines(LineNbr).DiscountPercent
                    TrnTotal = ItemOrderItem.Lines(LineNbr).Total

                    If ItemOrderItem.IsTaxInclusive Then
                        TrnInclAmt = TrnTotal
                        TrnExclAmt = (TrnTotal / (100 + XTaxRate) * 100)
                    Else
                        TrnInclAmt = (TrnTotal * (100 + XTaxRate) / 100)
                        TrnExclAmt = TrnTotal
                    End If
                    Roundup(TrnInclAmt, 2) : Roundup(TrnExclAmt, 2)
                    ' For example, an inclusive line total of 55 at 10 percent gives 50 exclusive
                    ' and 5 tax.
                    XGST = TrnInclAmt - TrnExclAmt

                    If ItemOrderItem.IsTaxInclusive Then
                        ' The unit price is made tax-exclusive in the same way, so 22 at 10
                        ' percent becomes 20. The discount percent is passed on unapplied.
                        XPrice = XPrice / (100 + XTaxRate) * 100
                    End If

                    ' No cost of sales is recorded for order lines.
                    XCOS = 0

                    Try
                        sXLocnIdent = ItemOrderItem.Lines(LineNbr).Location.Identifier
                        sXLocnName = ItemOrderItem.Lines(LineNbr).Location.Name
                    Catch ex As Exception
                        sXLocnIdent = ""
                        sXLocnName = ""
                    End Try

                    ' UpdateSaleLineArray takes its data from the shared variables set above in
                    ' this order and line, so they must all be assigned before this call.
                    sTransType = "ORDER" : UpdateSaleLineArray()
                Next
            End If

' Orders skipped by any filter jump here, so the progress bar still advances once per collected
' order.
NextOrder:
            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
        Next

    End Sub

End Module
