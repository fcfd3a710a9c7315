' Loads every receive-money transaction dated in the report window from the accounting API, one
' page at a time, then posts each receipt into the shared report arrays. Each receipt is handled
' in two passes over its lines. The first pass passes each line's amount, tax code and inclusive
' flag to GLD_GetValuesForThisLine. The second pass reads the inclusive and exclusive values back
' by line index, posts each line, and adds its GST to per-tax-code totals. The receiving account
' is then posted with the receipt total, and the GST totals are passed on. All values travel
' through module-level variables, so the call order matters.
Imports MYOB.AccountRight.SDK.Contracts.Version2

Partial Module NewTableTrans

    Private Sub ReadReceiveMoney()

        '   Received Money from API Invoice file with optional date variables

        Dim myRMQueryOption As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of Banking.ReceiveMoneyTxn)
        Dim myReceiveMoneyService As New MYOB.AccountRight.SDK.Services.Banking.ReceiveMoneyTxnService(APIConfig, Nothing, APITokens)

        Dim fullCollection As New Collection
        Dim singleResult As New Banking.ReceiveMoneyTxn

        Try
            ' The upper bound uses the day after the to-date with a strict "lt", so every entry on
            ' the to-date itself is included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "'" &
                             " and Date lt datetime'" & sAPIToDatePlusOne & "'"
            myRMQueryOption = myReceiveMoneyService.GetRange(APIDataFile, sX, APICredentials)

            For Each singleResult In myRMQueryOption.Items
                fullCollection.Add(singleResult)
            Next

            ' Pages are followed until NextPageLink is Nothing, so fullCollection holds every
            ' matching receipt before any posting starts.
            While myRMQueryOption.NextPageLink IsNot Nothing
                myRMQueryOption = myReceiveMoneyService.GetRange(APIDataFile, myRMQueryOption.NextPageLink.Query, APICredentials)
                For Each singleResult In myRMQueryOption.Items
                    fullCollection.Add(singleResult)
                Next
            End While
            Progress.Text = "Reading Receive Money"
        Catch ex As Exception
            sX = "No Receive Money entries found"
            Okay = False
            Exit Sub
        End Try

        For Each singleRM As Banking.ReceiveMoneyTxn In fullCollection
            sXSrc = "MR"
            sXRef = singleRM.ReceiptNumber
            ' Keeps the first ten characters of the converted date's string form as the
            ' transaction date, and the same value is used as the cash date.
            sXDate = Left(CDate(singleRM.Date), 10)
            sCashDate = sXDate
            XTaxRMthd = "S" ' Tax Reporting Mthd04 / Single Source
            GSTAccount = 0
            XSourceUID = singleRM.UID.ToString
            ' Cleared for each receipt, so the closing block posts that receipt's receiving
            ' account and GST once, after its lines.
            LastSourceUID = ""
            TotalAmount = singleRM.AmountReceived.Value
            RecipientAcID = 0
            RecipientAcCode = singleRM.Account.DisplayID
            sCrtItemUID = ""
            Try
                sCardUID = singleRM.Contact.UID.ToString
            Catch ex As Exception
                sCardUID = ""
            End Try
            sXDescr = singleRM.Memo
            sXMemo = singleRM.Memo
            XExchRate = 1
            XSpentID = 0

            XAmtPaid = singleRM.AmountReceived.Value
            sXCatgyCode = ""
            Try
                sXCatgyCode = singleRM.Category.DisplayID
            Catch ex As Exception
                sXCatgyCode = ""
            End Try
            ' When sJobCatFlag is "C", a receipt without a category is skipped entirely, including
            ' its lines, recipient account and GST.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then

            Else
                Dim TrnTaxValue() As Decimal

                ReDim TrnTaxValue(TotLinkedTaxSub)

                ' These arrays are sized from 0 to 100 and are indexed by line number in both
                ' passes.
                ReDim TrnInclValue(100) : ReDim TrnExclValue(100) : ReDim TrnGSTValue(100) : ReDim TrnLineVal(10, 100)

                For LineNbr = 0 To singleRM.Lines.Count - 1
                    TrnTotal4Digs = singleRM.Lines(LineNbr).Amount
                    'API Tax inclusive flag
                    If singleRM.IsTaxInclusive = True Then
                        TotalIsInclusive = True
                    Else
                        TotalIsInclusive = False
                    End If
                    Try
                        sCrtTaxCode = singleRM.Lines(LineNbr).TaxCode.Code
                    Catch ex As Exception
                        sCrtTaxCode = ""
                    End Try
                    GLD_GetValuesForThisLine(LineNbr, TrnTotal4Digs, sCrtTaxCode, TotalIsInclusive)
                Next
                ' Re-dimensioning clears the per-tax-code totals, which are indexed 1 to
                ' TotLinkedTaxSub, before this receipt's lines are added.
                ReDim TrnTaxValue(TotLinkedTaxSub)
                For LineNbr = 0 To singleRM.Lines.Count - 1
                    ' Zero-amount lines are not posted and add nothing to the GST totals.
                    If singleRM.Lines(LineNbr).Amount = 0 Then
                        Continue For
                    End If
                    XLineID = singleRM.Lines(LineNbr).RowID
                    Try
                        sCrtTaxCode = singleRM.Lines(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch ex As Exception
                        sCrtTaxCode = ""
                        XTaxRate = 0
                    End Try
                    TrnTotal = singleRM.Lines(LineNbr).Amount
                    TrnInclAmt = TrnInclValue(LineNbr)
                    TrnExclAmt = TrnExclValue(LineNbr)
                    XTrnAmt = TrnExclAmt
                    XAmt = TrnExclAmt
                    ' GST is the inclusive value minus the exclusive value. For example, 110
                    ' inclusive and 100 exclusive give 10.
                    XGSTAmt = TrnInclAmt - TrnExclAmt
                    ' The copy is taken before any sign change, so the GST totals below always add
                    ' the line's unsigned GST.
                    XGSTCopy = XGSTAmt
                    Try
                        sCrtJobCode = UCase(singleRM.Lines(LineNbr).Job.Number)
                    Catch ex As Exception
                        sCrtJobCode = ""
                    End Try
                    XTaxRMthd = "S"
                    Try
                        sCrtAcUID = singleRM.Lines(LineNbr).Account.UID.ToString
                    Catch ex As Exception
                        ' A line with no account is skipped and adds nothing to the GST totals.
                        Continue For
                    End Try
                    CheckGSTAccount()
                    Try
                        sCrtAcCode = singleRM.Lines(LineNbr).Account.DisplayID
                    Catch ex As Exception
                        Continue For
                    End Try
                    sCrtLD = Left$(sCrtAcCode, 1)
                    ' Amounts are negated on accounts whose code starts with 1, 5, 6 or 9. For
                    ' example, on "6-1000", 110/100 becomes -110/-100 and the GST becomes -10.
                    If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                        TrnTotal = 0 - TrnTotal
                        TrnInclAmt = 0 - TrnInclAmt
                        TrnExclAmt = 0 - TrnExclAmt
                        XGSTAmt = 0 - XGSTAmt
                        XTrnAmt = 0 - XTrnAmt
                        XAmt = 0 - XAmt
                    End If

                    sChqFlag = ""
                    For I = 1 To TotLinkedTaxSub
                        ' Marks lines that post to one of the linked GST-collected accounts.
                        If sCrtAcCode = LinkedGSTCollectedAcCode(I) Then sChqFlag = "Y"
                    Next

                    ' This is a string comparison of the leading character. Lines on accounts that
                    ' sort below sFirstDigit are neither posted nor added to the GST totals.
                    If sCrtLD >= sFirstDigit Then
                        If XExchRate <> 0 And XExchRate <> 1 And CanConvert Then
                            XAmt = XAmt * XExchRate
                            XGSTAmt = XGSTAmt * XExchRate
                        End If
                        ' For array type "A", the amount is negated once more before going to the
                        ' account actuals instead of the transaction arrays.
                        If sArrayType = "A" Then
                            XAmt = 0 - XAmt
                            UpdateAccountActuals(sCrtAcCode, XAmt, sXDate, sStartYMD, sQtrFromYMD, sToYMD, sEndYMD, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths)
                        Else
                            UpdateTransActuals(sArrayType, sEntryType, CashBasis, IncludeOpBal, IncludeJournals, sJobCatFlag, AcOpBal, AryAcSub, AryAcSrcID, AryRef, ArySrc, AryDate, AryInvAmt, AryAmtAlloc, AryGSTAmt, AryAmtPaid, AryDatePaid, AryPrePeriod, AryMemo, AryJobUID, AryTaxCode, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths, RptBgtTot, AryTaxReportingMthd, TotExchSub, sQtrFromYMD)
                        End If
                        ' Adds the line's GST to the first linked tax code that matches its tax
                        ' code. A line with no matching code adds nothing.
                        For I = 1 To TotLinkedTaxSub
                            If LinkedGSTCode(I) = sCrtTaxCode Then
                                TrnTaxValue(I) = TrnTaxValue(I) + XGSTCopy
                                Exit For
                            End If
                        Next
                    End If
                Next

                If LastSourceUID <> XSourceUID Then
                    ' The receiving account is posted with the full amount received and zero GST,
                    ' with no job.
                    sCrtAcCode = RecipientAcCode
                    XTrnAmt = TotalAmount
                    XGSTAmt = 0
                    sCrtJobCode = ""
                    UpdateTransActuals(sArrayType, sEntryType, CashBasis, IncludeOpBal, IncludeJournals, sJobCatFlag, AcOpBal, AryAcSub, AryAcSrcID, AryRef, ArySrc, AryDate, AryInvAmt, AryAmtAlloc, AryGSTAmt, AryAmtPaid, AryDatePaid, AryPrePeriod, AryMemo, AryJobUID, AryTaxCode, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths, RptBgtTot, AryTaxReportingMthd, TotExchSub, sQtrFromYMD)

                    LastSourceUID = XSourceUID
                    ' Passes this receipt's accumulated GST totals with the "C" flag.
                    API_PostGST_Account("C", TrnTaxValue)
                End If
            End If
        Next

    End Sub

End Module
