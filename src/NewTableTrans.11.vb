Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Sale

Partial Module NewTableTrans


    ''' <summary>
    ''' Loads item bills and posts their totals to the transaction table. When CashBasis is on, it
    ''' reads the single bill whose UID is passed in. When CashBasis is off, it reads every bill
    ''' dated inside the report range. XSourceUID is ByRef, and each bill's UID overwrites it when
    ''' not on cash basis.
    ''' </summary>
    Private Sub ReadPurchItemInvoices(ByRef XSourceUID As String)
        Dim ItemBillLines As PagedCollection(Of ItemBill)
        Dim ItemBillLineService As New Services.Purchase.ItemBillService(APIConfig, Nothing, APITokens)
        Dim ItemBillCollection As New Collection
        Dim ItemBillLine As New ItemBill
        Try
            If Not CashBasis Then
                ' get transactions that have had a progress claim in the date range and filter later
                sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Else
                ' On cash basis the filter matches one bill by its UID, so at most one bill is
                ' processed.
                sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            End If
            ' Results come back in pages. Every page is gathered before any posting, so a failure
            ' on a later page leaves nothing posted for this call.
            ItemBillLines = ItemBillLineService.GetRange(APIDataFile, sX, APICredentials, Nothing)

            ' Iterate through the collection  

            For Each ItemBillLine In ItemBillLines.Items
                ItemBillCollection.Add(ItemBillLine)
            Next

            ' Check for next page link 
            While ItemBillLines.NextPageLink IsNot Nothing
                ' Use next page link 
                ItemBillLines = ItemBillLineService.GetRange(APIDataFile, ItemBillLines.NextPageLink.Query, APICredentials, Nothing)
                ' Iterate through the collection  
                For Each ItemBillLine In ItemBillLines.Items
                    ItemBillCollection.Add(ItemBillLine)
                Next
            End While
            Progress.Text = "Reading Item Purchases"
        Catch ex As Exception
            ' Any error while reading, including on a later page, shows this message, sets Okay to
            ' False and posts nothing.
            sX = "No Purchase entries found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try
        For Each ItemBillLine In ItemBillCollection
            sXSrc = "PJI"
            sCardUID = ItemBillLine.Supplier.UID.ToString

            sXRef = ItemBillLine.Number
            ' Keeps only the first 10 characters of the date text.
            sXDate = Left(ItemBillLine.Date, 10)
            TotalAmount = ItemBillLine.TotalAmount

            sXTypeID = "PI" ' Not if you have already added tax to invoice
            XTaxRMthd = "P"
            sXStatus = ItemBillLine.Status.ToString

            GSTAccount = 0  '  Do similar for things like Income Received - or Sales or Purchase Deposits - Payments
            ' Cleared for each bill, so the payables control line at AllDone is posted once per
            ' bill whenever XSourceUID is not empty.
            LastSourceUID = ""
            If CashBasis Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                XSourceUID = ItemBillLine.UID.ToString
            End If

            sXCatgyCode = ""
            Try
                sXCatgyCode = ItemBillLine.Category.DisplayID
            Catch
                sXCatgyCode = ""
            End Try
            ' With the job-category flag set to "C", bills without a category are skipped
            ' entirely.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then
                ' Do not process
            Else

                ' The totals arrays are rebuilt for each bill. Entries start at index 1 and slot 0
                ' is never used, so the first new entry forces the arrays to grow.
                GotInvValue = False
                GotIncValue = False
                GotCOSValue = False
                TotInvTrnSub = 0
                TotIncTrnSub = 0
                TotCOSTrnSub = 0
                MaxInvTrnSub = 0
                MaxIncTrnSub = 0
                MaxCOSTrnSub = 0

                ReDim TranInv_Amt(MaxInvTrnSub)
                ReDim TranInv_ItemUID(MaxInvTrnSub)
                ReDim TranInv_Code(MaxInvTrnSub)
                ReDim TranInv_GSTAmt(MaxInvTrnSub)
                ReDim TranInv_JobCode(MaxIncTrnSub)

                ReDim TranCOS_Amt(MaxCOSTrnSub)
                ReDim TranCOS_ItemUID(MaxCOSTrnSub)
                ReDim TranCOS_Code(MaxCOSTrnSub)
                ReDim TranCOS_GSTAmt(MaxInvTrnSub)
                ReDim TranCOS_JobCode(MaxIncTrnSub)

                ' One slot per linked tax code, indexed from 1 to match LinkedGSTCode.
                If TaxCodesRead = False Then ReadTaxCodes(TotLinkedTaxSub)
                ReDim TranTaxAmt(TotLinkedTaxSub)

                Dim TotalLines As Short = ItemBillLine.Lines.Count - 1
                For LineNbr = 0 To TotalLines
                    ' Zero-total lines add nothing to the account totals or the tax totals.
                    If ItemBillLine.Lines(LineNbr).Total = 0 Then Continue For

                    XLineID = ItemBillLine.Lines(LineNbr).RowID   ' Use it as Unique ID - hopefully is
                    sCrtItemUID = ItemBillLine.Lines(LineNbr).Item.UID.ToString
                    NT_Get_ItemAccounts(sCrtItemUID, DataTransfer.ItemUID, XInventoryAcCode, XIncomeAcCode, XCostofSalesAcCode, XExpenseAcCode, ItemRecsRead)
                    sCrtAcUID = ""

                    CheckGSTAccount()
                    sCrtAcCode = ""
                    sXDescr = ItemBillLine.Lines(LineNbr).Description
                    sXMemo = sXDescr

                    Try
                        sCrtJobCode = UCase(ItemBillLine.Lines(LineNbr).Job.Number)
                    Catch
                        sCrtJobCode = ""
                    End Try

                    XGSTAmt = 0
                    Try
                        ' A line with no tax code throws here, and its rate falls back to 0, so
                        ' its inclusive and exclusive amounts are equal.
                        sCrtTaxCode = ItemBillLine.Lines(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch ex As Exception
                        sCrtTaxCode = ""
                        XTaxRate = 0
                    End Try
                    XTaxRMthd = "P"

                    TrnTotal = ItemBillLine.Lines(LineNbr).Total
                    If ItemBillLine.IsTaxInclusive = True Then
                        TrnInclAmt = TrnTotal     ' in order for Item find account code routine
                        ' For example, 110.00 inclusive at a rate of 10 gives 110 / 110 * 100 =
                        ' 100.00 exclusive. Going the other way, 100.00 exclusive gives 110.00
                        ' inclusive.
                        TrnExclAmt = (TrnInclAmt / (100 + XTaxRate)) * 100 ' set excl GST value accordingly
                    Else
                        TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                        TrnExclAmt = TrnTotal
                    End If
                    Roundup(TrnInclAmt, 2)
                    Roundup(TrnExclAmt, 2)
                    ' GST is taken from the two rounded amounts, so exclusive plus GST always
                    ' equals inclusive to the cent.
                    XGSTAmt = TrnInclAmt - TrnExclAmt
                    ' XGSTCopy keeps the line's GST for the tax totals at the end of the line,
                    ' because the inventory path sets XGSTAmt to 0.
                    XGSTCopy = XGSTAmt
                    ' Inventory is posted at the exclusive amount (its paid share on cash basis) with no
                    ' GST. The tax is carried only through TranTaxAmt.
                    If XInventoryAcCode <> "" Then  '  Add Trn to Invoice Lines  has to be done first because of //--
                        If CashBasis Then TrnExclAmt = CDbl(TrnExclAmt) * PerCentPaid
                        Roundup(TrnInclAmt, 2)
                        Roundup(TrnExclAmt, 2)
                        XTrnAmt = TrnExclAmt
                        XGSTAmt = 0

                        K = 0
                        ' Lines with the same inventory account are merged into one entry,
                        ' whatever their job.
                        For I = 1 To TotInvTrnSub
                            If TranInv_Code(I) = XInventoryAcCode Then  ' Already in list
                                TranInv_Amt(I) += XTrnAmt
                                TranInv_GSTAmt(I) += XGSTAmt
                                K = I
                                Exit For
                            End If
                            If TranInv_Code(I) = "" Then Exit For ' End of list - add it here
                        Next
                        If K = 0 Then
                            TotInvTrnSub += 1
                            ' Capacity grows 20 slots at a time, and ReDim Preserve keeps the
                            ' entries already stored.
                            If TotInvTrnSub > MaxInvTrnSub Then
                                MaxInvTrnSub += 20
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
                        End If

                        XInvAmt += XTrnAmt
                        GotInvValue = True
                    Else
                        XAmt = 0
                        XTrnAmt = 0
                    End If

                    If XExpenseAcCode <> "" Then   '  Skip saving expense for cos update
                        TrnTotal = ItemBillLine.Lines(LineNbr).Total
                        ' On cash basis the line total is scaled by PerCentPaid before tax is
                        ' split out. For example, 220.00 at 0.5 paid becomes 110.00.
                        If CashBasis Then TrnTotal = CDbl(TrnTotal) * PerCentPaid
                        If ItemBillLine.IsTaxInclusive = True Then
                            TrnInclAmt = TrnTotal     ' in order for Item find account code routine
                            TrnExclAmt = (TrnInclAmt / (100 + XTaxRate)) * 100 ' set excl GST value accordingly
                        Else
                            TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                            TrnExclAmt = TrnTotal
                        End If

                        Roundup(TrnInclAmt, 2)
                        Roundup(TrnExclAmt, 2)
                        XGSTAmt = TrnInclAmt - TrnExclAmt
                        XGSTCopy = XGSTAmt

                        XTrnAmt = TrnExclAmt

                        K = 0
                        For I = 1 To TotCOSTrnSub
                            ' Cost-of-sales entries are merged only when both the account and the
                            ' job code match, so each job keeps its own total.
                            If TranCOS_Code(I) = XExpenseAcCode And TranCOS_JobCode(I) = sCrtJobCode Then  ' Already in list
                                TranCOS_Amt(I) += XTrnAmt
                                TranCOS_GSTAmt(I) += XGSTAmt
                                K = I
                                Exit For
                            End If
                            If TranCOS_Code(I) = "" Then Exit For ' End of list - add it here
                        Next
                        If K = 0 Then
                            TotCOSTrnSub += 1
                            If TotCOSTrnSub > MaxCOSTrnSub Then
                                MaxCOSTrnSub += 20
                                ReDim Preserve TranCOS_Code(MaxCOSTrnSub)
                                ReDim Preserve TranCOS_ItemUID(MaxCOSTrnSub)
                                ReDim Preserve TranCOS_Amt(MaxCOSTrnSub)
                                ReDim Preserve TranCOS_GSTAmt(MaxCOSTrnSub)
                                ReDim Preserve TranCOS_JobCode(MaxCOSTrnSub)
                            End If
                            TranCOS_Code(TotCOSTrnSub) = XExpenseAcCode
                            TranCOS_ItemUID(TotCOSTrnSub) = sCrtItemUID
                            TranCOS_Amt(TotCOSTrnSub) = XTrnAmt
                            TranCOS_GSTAmt(TotCOSTrnSub) = XGSTAmt
                            TranCOS_JobCode(TotCOSTrnSub) = sCrtJobCode
                        End If

                        XCOSAmt += XTrnAmt
                        GotCOSValue = True
                    Else
                        XAmt = 0
                        XTrnAmt = 0
                    End If

                    ' Add GST Value
                    If TaxCodesRead = False Then ReadTaxCodes(TotLinkedTaxSub)
                    For I = 1 To TotLinkedTaxSub
                        ' Only tax codes found in LinkedGSTCode are totalled. GST on a line with
                        ' any other code, or with no code, is not added.
                        If LinkedGSTCode(I) = sCrtTaxCode Then TranTaxAmt(I) += XGSTCopy : Exit For
                    Next

                Next LineNbr
                If CashBasis Then
                    sXDate = sCashDate
                End If
                ' Item account totals are posted before the freight and control lines, with the
                ' type and dates set above.
                API_Post_ItemAccounts(sXTypeID)

                ' Freight repeated here
                TrnTotal = ItemBillLine.Freight.Value
                ' A bill with no freight still goes on to post its control and tax lines.
                If TrnTotal = 0 Then GoTo AllDone
                Try
                    sCrtTaxCode = ItemBillLine.FreightTaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                If ItemBillLine.IsTaxInclusive = True Then
                    TrnInclAmt = TrnTotal     ' in order for Item find account code routine
                    TrnExclAmt = (TrnInclAmt / (100 + XTaxRate)) * 100 ' set excl GST value accordingly
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                ' Freight goes to the linked payables freight account with no job or item, and its
                ' GST is carried on the line itself and added to the bill's tax totals.
                sCrtAcCode = CompanyInfo.LinkedPayablesFreightAcCode
                XTrnAmt = TrnExclAmt
                XGSTAmt = TrnInclAmt - TrnExclAmt
                Roundup(XGSTAmt, 2)
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) += XGSTAmt
                        Exit For
                    End If
                Next
                sCrtJobCode = ""
                sCrtItemUID = ""
                sCreditDebit = ""
                UpdateInvoiceLine()
AllDone:
                If XSourceUID <> LastSourceUID Then ' -- Update Control Value

                    If LinkedAccountsRead = False Then ReadLinkedAccounts()

                    sCrtAcCode = CompanyInfo.LinkedPayablesAcCode
                    ' The payables control line takes the bill's TotalAmount with no GST.
                    XTrnAmt = TotalAmount
                    XGSTAmt = 0
                    sCrtJobCode = ""
                    sCrtItemUID = ""
                    sCreditDebit = ""
                    UpdateInvoiceLine()         '  Using XTrnAmt, XGst, XTaxCode, XJobCode, *DrCrInd
                    ' "C" marks the tax adjustment as cost of sales, following the field's own
                    ' comment, before the tax totals are posted.
                    sCreditDebit = "C"
                    API_PostGST_Account("P", TranTaxAmt)
                    LastSourceUID = XSourceUID
                End If
            End If

        Next
    End Sub

End Module
