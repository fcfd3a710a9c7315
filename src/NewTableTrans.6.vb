' Reads AccountRight sale item invoices through the SDK and turns each one into ledger postings.
' Pages are gathered into one collection, then each invoice's lines are summed into module-level
' arrays grouped by account and job: an inventory credit, an income credit with its tax, a cost of
' sales debit, plus a running tax total for each linked tax code. After the lines,
' API_Post_ItemAccounts posts the grouped amounts. Freight, the receivables debit and the tax
' credits follow, each passed to UpdateInvoiceLine or API_PostGST_Account through shared variables
' such as sCrtAcCode, XTrnAmt, XGSTAmt and sCreditDebit. On cash basis every amount is scaled by
' PerCentPaid.
Option Strict Off
Option Explicit On

Imports System.Net.Http
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.VisualBasic.PowerPacks
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase.Returns
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Banking
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Purchase.Returns
Imports MYOB.AccountRight.SDK.Services.Sale
Imports CargoManager.AllCommonStuff
Imports CargoManager.DataTransfer
Imports CargoManager.NewTableTrans
Imports CargoManager.MYOBODBC

Partial Module NewTableTrans

    ''' <summary>
    ''' In accrual mode XSourceUID is overwritten with each invoice's UID, and because it is ByRef
    ''' the caller sees the last invoice's UID after return. In cash mode the caller's value selects
    ''' the single invoice to read.
    ''' </summary>
    Private Sub ReadSaleItemInvoices(ByRef XSourceUID As String)

        Dim SaleItemInvoicePage As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice)

        ' All pages are gathered here before any posting, so the posting loop below works over the
        ' complete result set.
        Dim SaleItemInvoices As New Collection

        Dim ItemInvoiceService = New ItemInvoiceService(APIConfig, Nothing, APITokens)

        Dim ItemInvoice As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice()

        Try
            If Not CashBasis Then 'API is differing behaviour between cash and accrual when reading on transaction date
                ' Strict gt and lt comparisons are used against the two bound dates, so invoices
                ' dated exactly on either bound are left out.
                sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" + sAPIToDatePlusOne + "'"
            Else
                sX = "?$filter=UID eq guid'" + XSourceUID + "'"
            End If
            ' GetRange returns one page. NextPageLink.Query is fed back in until no link remains,
            ' and every page's items are appended in order.
            SaleItemInvoicePage = ItemInvoiceService.GetRange(APIDataFile, sX, APICredentials, Nothing)

            For Each ItemInvoice In SaleItemInvoicePage.Items
                SaleItemInvoices.Add(ItemInvoice)
            Next
            While SaleItemInvoicePage.NextPageLink IsNot Nothing
                SaleItemInvoicePage = ItemInvoiceService.GetRange(APIDataFile, SaleItemInvoicePage.NextPageLink.Query, APICredentials, Nothing)
                For Each ItemInvoice In SaleItemInvoicePage.Items
                    SaleItemInvoices.Add(ItemInvoice)
                Next
            End While

            Progress.Text = "Reading Item Sales"
        Catch ex As Exception
            ' Any failure while reading or paging ends the routine with Okay set False. Invoices
            ' gathered before the failure are not posted.
            sX = "No Item Sale entries found"
            Okay = False
            Return
        End Try
        For Each ItemInvoice In SaleItemInvoices

            'this next bit picks up credits - lines in which inventory, Income and/or COS are hit
            sXSrc = "SJI"
            sCardUID = ItemInvoice.Customer.UID.ToString
            sXRef = ItemInvoice.Number
            ' Only the first ten characters of the date's string form are kept, so the stored date
            ' follows the current culture's date format.
            sXDate = Left(CStr(ItemInvoice.Date), 10)
            TotalAmount = ItemInvoice.TotalAmount
            XTaxRMthd = "S"
            sXStatus = ItemInvoice.Status.ToString
            GSTAccount = 0
            sXTypeID = "SI"
            XTaxRMthd = "S"
            ' Cleared for each invoice so that the receivables and tax block after the freight
            ' runs once per invoice when XSourceUID is non-empty.
            LastSourceUID = ""
            ' On cash basis the posting date is the cash date, and XSourceUID keeps the caller's
            ' value instead of the invoice UID.
            If CashBasis <> 0 Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                XSourceUID = ItemInvoice.UID.ToString
            End If
            sXCatgyCode = ""
            Try
                sXCatgyCode = ItemInvoice.Category.DisplayID
            Catch
                sXCatgyCode = ""
            End Try
            ' With the "C" flag set, invoices without a category are skipped entirely and none of
            ' their lines are posted.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then
                Continue For
            End If
            GotInvValue = False
            GotIncValue = False
            GotCOSValue = False

            TotInvTrnSub = 0
            TotIncTrnSub = 0
            TotCOSTrnSub = 0
            MaxInvTrnSub = 0
            MaxIncTrnSub = 0
            MaxCOSTrnSub = 0

            ' Each invoice starts with one-slot arrays. Slot 0 is never filled because the Tot
            ' counters start at 1 on first use.
            ReDim TranInv_Amt(MaxInvTrnSub)
            ReDim TranInv_ItemUID(MaxInvTrnSub)
            ReDim TranInv_Code(MaxInvTrnSub)
            ReDim TranInv_GSTAmt(MaxInvTrnSub)
            ReDim TranInv_JobCode(MaxIncTrnSub)

            ReDim TranInc_Amt(MaxIncTrnSub)
            ReDim TranInc_ItemUID(MaxIncTrnSub)
            ReDim TranInc_Code(MaxIncTrnSub)
            ReDim TranInc_GSTAmt(MaxIncTrnSub)
            ReDim TranInc_JobCode(MaxIncTrnSub)


            ReDim TranCOS_Amt(MaxCOSTrnSub)
            ReDim TranCOS_ItemUID(MaxCOSTrnSub)
            ReDim TranCOS_Code(MaxCOSTrnSub)
            ReDim TranCOS_GSTAmt(MaxCOSTrnSub)
            ReDim TranCOS_JobCode(MaxCOSTrnSub)
            ' Tax totals are indexed the same way as LinkedGSTCode, from 1 to TotLinkedTaxSub, and
            ' start at zero for each invoice.
            ReDim TranTaxAmt(TotLinkedTaxSub)

            XGSTAmt = 0
            For LineNbr = 0 To ItemInvoice.Lines.Count - 1
                If ItemInvoice.Lines(LineNbr).Total = 0 Then Continue For 'skip zero-valued lines
                XLineID = ItemInvoice.Lines(LineNbr).RowID 'RowID does not change when edited or posted
                Try
                    sCrtTaxCode = ItemInvoice.Lines(LineNbr).TaxCode.Code
                Catch ex As Exception
                    sCrtTaxCode = ""
                End Try
                sCrtItemUID = ItemInvoice.Lines(LineNbr).Item.UID.ToString
                sX = ItemInvoice.Lines(LineNbr).Item.Number
                ' The branches below are chosen by XInventoryAcCode, XIncomeAcCode and
                ' XCostofSalesAcCode as they stand after this call. An empty code skips that
                ' branch for the line.
                NT_Get_ItemAccounts(sCrtItemUID, ItemUID, XInventoryAcCode, XIncomeAcCode, XCostofSalesAcCode, XExpenseAcCode, ItemRecsRead)
                Try
                    sCrtJobCode = UCase(ItemInvoice.Lines(LineNbr).Job.Number)
                Catch
                    sCrtJobCode = ""
                End Try

                sXDescr = ItemInvoice.Lines(LineNbr).Description
                sXMemo = sXDescr
                ItemisCOS = 0
                XTrnAmt = 0
                XGSTAmt = 0
                If XInventoryAcCode <> "" Then
                    ' Inventory is credited with the negated cost of goods sold. A COGS of 30
                    ' gives -30 here and +30 in the cost of sales branch below. On cash basis with
                    ' PerCentPaid 0.4, these become -12 and +12.
                    XExclAmt = -CDec(ItemInvoice.Lines(LineNbr).CostOfGoodsSold)
                    If CashBasis <> 0 Then
                        XExclAmt = CDec(XExclAmt * PerCentPaid)
                    End If

                    XTrnAmt = XExclAmt
                    XGSTAmt = 0
                    K = 0
                    ' Linear search for an existing row with the same account and job. A match
                    ' adds to that row, so two lines hitting one account and job collapse into a
                    ' single posting.
                    For I = 1 To TotInvTrnSub
                        If TranInv_Code(I) = XInventoryAcCode And TranInv_JobCode(I) = sCrtJobCode Then
                            TranInv_Amt(I) = TranInv_Amt(I) + XTrnAmt
                            TranInv_GSTAmt(I) = TranInv_GSTAmt(I) + XGSTAmt
                            K = I
                            Exit For
                        End If
                        If TranInv_Code(I) = "" Then
                            Exit For
                        End If
                    Next
                    If K = 0 Then
                        TotInvTrnSub = TotInvTrnSub + 1
                        ' Capacity grows in steps of 20, and Preserve keeps the rows already
                        ' collected.
                        If TotInvTrnSub > MaxInvTrnSub Then
                            MaxInvTrnSub = MaxInvTrnSub + 20
                            ReDim Preserve TranInv_Code(MaxInvTrnSub)
                            ReDim Preserve TranInv_ItemUID(MaxInvTrnSub)
                            ReDim Preserve TranInv_Amt(MaxInvTrnSub)
                            ReDim Preserve TranInv_GSTAmt(MaxInvTrnSub)
                            ReDim Preserve TranInv_JobCode(MaxInvTrnSub)
                        End If
                        TranInv_Code(TotInvTrnSub) = XInventoryAcCode
                        TranInv_ItemUID(TotInvTrnSub) = sCrtItemUID
                        TranInv_Amt(TotInvTrnSub) = XTrnAmt
                        TranInv_GSTAmt(TotInvTrnSub) = XGSTAmt
                        TranInv_JobCode(TotInvTrnSub) = sCrtJobCode
                    End If
                    XInvAmt = XInvAmt + XTrnAmt '(parent)
                    GotInvValue = True
                Else
                    XAmt = 0
                    XTrnAmt = 0
                End If

                If XIncomeAcCode <> "" Then
                    Try
                        sCrtTaxCode = ItemInvoice.Lines(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch
                        sCrtTaxCode = ""
                        XTaxRate = 0
                    End Try
                    TrnTotal = ItemInvoice.Lines(LineNbr).Total
                    If CashBasis <> 0 Then
                        TrnTotal = CDec(TrnTotal * PerCentPaid)
                    End If
                    sCrtLD = Left(XIncomeAcCode, 1)
                    ' Income lines on accounts whose code starts with 1, 5, 6 or 9 are negated
                    ' before the tax split. For example, a total of 110 becomes -110, so the split
                    ' gives -100 and -10.
                    If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                        TrnTotal = -TrnTotal
                    End If
                    ' Inclusive example at 10%: 110 / 110 * 100 = 100 exclusive, and tax is 110 -
                    ' 100 = 10. Exclusive example: 100 * 110 / 100 = 110 inclusive, again with tax
                    ' of 10. Both figures are rounded to 2 places before the difference is taken.
                    If ItemInvoice.IsTaxInclusive = True Then
                        TrnInclAmt = TrnTotal
                        TrnExclAmt = CDec(TrnInclAmt / (100 + XTaxRate) * 100)
                    Else
                        TrnInclAmt = CDec(TrnTotal * (100 + XTaxRate) / 100)
                        TrnExclAmt = TrnTotal
                    End If
                    Call Roundup(TrnInclAmt, 2)
                    Call Roundup(TrnExclAmt, 2)
                    XGSTAmt = TrnInclAmt - TrnExclAmt
                    ' This copy of the line's tax feeds the per-code tax totals below. It is set
                    ' only in this branch.
                    XGSTCopy = XGSTAmt
                    XTrnAmt = TrnExclAmt
                    K = 0
                    For I = 1 To TotIncTrnSub
                        If TranInc_Code(I) = XIncomeAcCode And TranInc_JobCode(I) = sCrtJobCode Then
                            TranInc_Amt(I) = TranInc_Amt(I) + XTrnAmt '(parent)
                            TranInc_GSTAmt(I) = TranInc_GSTAmt(I) + XGSTAmt '(parent)
                            K = I
                            Exit For
                        End If
                        If TranInc_Code(I) = "" Then
                            Exit For
                        End If
                    Next
                    If K = 0 Then
                        TotIncTrnSub = TotIncTrnSub + 1
                        If TotIncTrnSub > MaxIncTrnSub Then
                            MaxIncTrnSub = MaxIncTrnSub + 20
                            ReDim Preserve TranInc_Code(MaxIncTrnSub)
                            ReDim Preserve TranInc_ItemUID(MaxIncTrnSub)
                            ReDim Preserve TranInc_Amt(MaxIncTrnSub)
                            ReDim Preserve TranInc_GSTAmt(MaxIncTrnSub)
                            ReDim Preserve TranInc_JobCode(MaxIncTrnSub)
                        End If
                        TranInc_Code(TotIncTrnSub) = XIncomeAcCode
                        TranInc_ItemUID(TotIncTrnSub) = sCrtItemUID
                        TranInc_Amt(TotIncTrnSub) = XTrnAmt '(child)
                        TranInc_GSTAmt(TotIncTrnSub) = XGSTAmt '(child)
                        TranInc_JobCode(TotIncTrnSub) = sCrtJobCode
                    End If
                    XIncAmt = XIncAmt + XTrnAmt
                    GotIncValue = True
                Else
                    XAmt = 0
                    XTrnAmt = 0
                End If

                If XCostofSalesAcCode <> "" Then
                    ' Cost of sales uses the positive cost of goods sold, mirroring the inventory
                    ' credit. On cash basis it is scaled without a CDec or rounding step.
                    XTrnAmt = ItemInvoice.Lines(LineNbr).CostOfGoodsSold '(child)
                    If CashBasis <> 0 Then
                        XTrnAmt = XTrnAmt * PerCentPaid
                    End If
                    XGSTAmt = 0
                    ItemisCOS = -1
                    K = 0
                    For I = 1 To TotCOSTrnSub
                        If TranCOS_Code(I) = XCostofSalesAcCode And TranCOS_JobCode(I) = sCrtJobCode Then
                            TranCOS_Amt(I) = TranCOS_Amt(I) + XTrnAmt '(child)
                            TranCOS_GSTAmt(I) = TranCOS_GSTAmt(I) + XGSTAmt '(child)
                            K = I
                            Exit For
                        End If
                        If TranCOS_Code(I) = "" Then
                            Exit For
                        End If
                    Next
                    If K = 0 Then
                        TotCOSTrnSub = TotCOSTrnSub + 1
                        If TotCOSTrnSub > MaxCOSTrnSub Then
                            MaxCOSTrnSub = MaxCOSTrnSub + 20
                            ReDim Preserve TranCOS_Code(MaxCOSTrnSub)
                            ReDim Preserve TranCOS_ItemUID(MaxCOSTrnSub)
                            ReDim Preserve TranCOS_Amt(MaxCOSTrnSub)
                            ReDim Preserve TranCOS_GSTAmt(MaxCOSTrnSub)
                            ReDim Preserve TranCOS_JobCode(MaxCOSTrnSub)
                        End If
                        TranCOS_Code(TotCOSTrnSub) = XCostofSalesAcCode
                        TranCOS_ItemUID(TotCOSTrnSub) = sCrtItemUID
                        TranCOS_Amt(TotCOSTrnSub) = XTrnAmt '(child)
                        TranCOS_GSTAmt(TotCOSTrnSub) = XGSTAmt '(child)
                        TranCOS_JobCode(TotCOSTrnSub) = sCrtJobCode
                    End If
                    XCOSAmt = XCOSAmt + XTrnAmt
                    GotCOSValue = True
                Else
                    XAmt = 0
                    XTrnAmt = 0
                End If
                sCrtLD = Left(XIncomeAcCode, 1)  ' added 1.1.7.4
                ' This undoes the earlier negation on the tax copy, so the tax totals keep the
                ' sign the line's tax had before the account-based flip. For example, -10 on a "1"
                ' account goes back to +10.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                    XGSTCopy = -XGSTCopy
                End If
                ' Tax codes are loaded on demand the first time a line reaches this point. The
                ' load also sets TotLinkedTaxSub, which bounds the search below.
                If TaxCodesRead = False Then
                    Call ReadTaxCodes(TotLinkedTaxSub)
                End If
                For I = 1 To TotLinkedTaxSub
                    ' Tax is added to the first matching linked code only. A code not in the list
                    ' adds nothing to the totals.
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy '(child)
                        Exit For
                    End If
                Next
                ' Reset so that a later line with no income account contributes no tax from this
                ' line.
                XGSTCopy = 0
            Next LineNbr

            ' Posts the grouped inventory, income and cost of sales rows gathered for this
            ' invoice, before freight and receivables are posted.
            API_Post_ItemAccounts(sXTypeID)
            TrnTotal = ItemInvoice.Freight
            ' Zero freight jumps straight to the receivables posting.
            If TrnTotal = 0 Then
                GoTo SkipFreight
            End If
            Try
                sCrtTaxCode = ItemInvoice.FreightTaxCode.Code
                Call GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try
            If ItemInvoice.IsTaxInclusive = True Then

                TrnInclAmt = TrnTotal
                TrnExclAmt = CDec(TrnInclAmt / (100 + XTaxRate) * 100)
            Else
                TrnInclAmt = CDec(TrnTotal * (100 + XTaxRate) / 100)
                TrnExclAmt = TrnTotal
            End If
            Call Roundup(TrnInclAmt, 2)
            Call Roundup(TrnExclAmt, 2)
            sCrtAcCode = CompanyInfo.LinkedReceivablesFreightAcCode
            XGSTAmt = TrnInclAmt - TrnExclAmt
            ' Freight is credited, so both amounts are negated. For example, freight of 11
            ' inclusive at 10% gives an exclusive amount of 10 and tax of 1, which are posted as
            ' -10 and -1.
            XTrnAmt = -TrnExclAmt
            XGSTAmt = -XGSTAmt
            Call Roundup(XTrnAmt, 2)
            Call Roundup(XGSTAmt, 2)
            sCrtJobCode = ""
            sCrtItemUID = ""
            ' UpdateInvoiceLine takes its account, amounts, job, item and side from these shared
            ' variables, so all of them are set before the call.
            sCreditDebit = "C"
            Call UpdateInvoiceLine()
SkipFreight:
            ' The receivables debit carries the invoice's total, scaled by the paid share on cash
            ' basis. Tax is then credited from the per-code totals built from the lines.
            If LastSourceUID <> XSourceUID Then
                sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode
                XTrnAmt = TotalAmount
                If CashBasis <> 0 Then
                    XTrnAmt = CDec(XTrnAmt * PerCentPaid)
                    Call Roundup(XTrnAmt, 2)
                End If
                XGSTAmt = 0
                sCrtJobCode = ""
                sCrtItemUID = ""
                sCreditDebit = "D"
                Call UpdateInvoiceLine()
                ' The receivables debit and the tax credits are posted together. Tax totals are
                ' credited as one call using the per-code array built from the lines.
                LastSourceUID = XSourceUID
                Call API_PostGST_Account("C", TranTaxAmt)
            End If
        Next ItemInvoice
    End Sub

End Module
