' Loads every spend money transaction dated within the report range from the SDK's paged spend
' money service, then posts each one into the report's account totals. ReadSpendMoney first
' gathers all pages into a list, then handles each transaction in two passes over its lines. The
' first pass calls GLD_GetValuesForThisLine to fill the module-level inclusive and exclusive
' arrays for each line. The second pass reads those arrays back to post each line's ex-tax amount
' and add its tax into a per-tax-code total. The transaction then gets one credit to the paying
' account and its GST entries.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Partial Module NewTableTrans

    Private Sub ReadSpendMoney()

        Dim tSMService As New SpendMoneyTxnService(APIConfig, Nothing, APITokens)

        ' Every page is collected here before any posting starts, so a failed request stops the
        ' routine before any totals change.
        Dim listToAdd As New Collection
        Dim tSpendMoney As New SpendMoneyTxn
        Dim TrnGSTPaid() As Decimal


        Try

            ' The upper bound is strictly less than the day after the end date, so transactions on
            ' the last day are included whatever their time of day.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"

            Dim result = tSMService.GetRange(APIDataFile, sX, APICredentials, Nothing)

            ' Firstly add the results of the original query to the list
            For Each tSpendMoney In result.Items
                listToAdd.Add(tSpendMoney)
            Next

            ' Keep requesting more results until the NextPageLink is null.
            While result.NextPageLink IsNot Nothing

                ' Each later page comes from the query of the previous page's NextPageLink, until
                ' the service returns no link.
                result = tSMService.GetRange(APIDataFile, result.NextPageLink.Query, APICredentials, Nothing)

                ' Continue adding results to the list.
                For Each tSpendMoney In result.Items
                    listToAdd.Add(tSpendMoney)
                Next

            End While

            Progress.Text = "Reading Spend Money"

        Catch myErr As System.Exception
            ' On failure the message is left in sX and Okay is cleared, and the routine returns
            ' without posting anything.
            sX = "Reading Spend Money failed: " & myErr.Message
            Okay = False
            Exit Sub
        End Try

        For Each tSpendMoney In listToAdd

            XSourceUID = tSpendMoney.UID.ToString
            ' This is reset for every transaction, so at the check further down the UID comparison
            ' always holds and only LinesPosted decides whether the credit and GST entries are
            ' written.
            LastSourceUID = ""
            TotalAmount = tSpendMoney.AmountPaid
            sXSrc = "MS"
            sXRef = tSpendMoney.PaymentNumber
            ' Only the first ten characters of the date's string form are kept, dropping the time
            ' part.
            sXDate = Left(CType(tSpendMoney.Date, String), 10)
            sCashDate = sXDate '   <-- Cash Date (not seen on Screen)
            GSTAccount = 0
            XTaxRMthd = "P"
            sX = XSourceUID

            sCrtUID = tSpendMoney.UID.ToString

            IssuingAcID = 0
            IssuingAcCode = tSpendMoney.Account.DisplayID
            sCrtItemUID = ""

            Try
                ' A transaction with no contact makes this throw, and the card UID is then left
                ' empty.
                sCardUID = tSpendMoney.Contact.UID.ToString
            Catch ex As System.Exception
                sCardUID = ""
            End Try

            sXDescr = tSpendMoney.Memo
            sXMemo = tSpendMoney.Memo
            XExchRate = 1


            XSpentID = 0
            XAmtPaid = 0
            XTrnAmt = 0
            XAmt = 0
            XGSTAmt = 0.00
            XAmt = tSpendMoney.AmountPaid
            TrnExclAmt = XAmt

            sXCatgyCode = ""
            Try                                         '   <- TFS# 11604
                sXCatgyCode = tSpendMoney.Category.DisplayID
            Catch ex As Exception
                sXCatgyCode = ""
            End Try

            ' When sJobCatFlag is "C", a transaction with no category is skipped entirely, with no
            ' lines, credit or GST posted.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then

            Else

                '  At this stage we need a GST Paid Array
                '
                ReDim TrnGSTPaid(TotLinkedTaxSub)

                ReDim TrnInclValue(100)         ' Dimension 100 spaces to hold returns
                ReDim TrnExclValue(100)         ' Dimension 100 spaces to hold returns
                ReDim TrnGSTValue(100)          ' Dimension 100 spaces to hold returns

                ReDim TrnLineVal(10, 100)       ' Dimension 10 x 100 spaces to hold returns

                ' The first pass covers every line, including zero-amount ones, because
                ' GLD_GetValuesForThisLine builds running totals that depend on the previous
                ' line's row.
                For LineNbr = 0 To (tSpendMoney.Lines.Count - 1)        ' Established in Up Date Routine
                    ' GLD_GetValuesForThisLine reads this module-level value, not its TrnTotal
                    ' argument.
                    TrnTotal4Digs = Convert.ToDouble(tSpendMoney.Lines.ElementAtOrDefault(LineNbr).Amount)

                    If tSpendMoney.IsTaxInclusive = True Then
                        TotalIsInclusive = True
                    Else
                        TotalIsInclusive = False
                    End If

                    Try
                        sCrtTaxCode = tSpendMoney.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    Catch myErr As System.Exception
                        sCrtTaxCode = ""
                    End Try

                    GLD_GetValuesForThisLine(LineNbr, TrnTotal4Digs, sCrtTaxCode, TotalIsInclusive)

                Next

                LinesPosted = 0

                For LineNbr = 0 To (tSpendMoney.Lines.Count - 1)        ' Established in Up Date Routine

                    ' Zero-amount lines are not posted and do not set LinesPosted.
                    If tSpendMoney.Lines.ElementAtOrDefault(LineNbr).Amount = 0 Then
                        GoTo SkipIt
                    End If

                    ' Holds the line's RowID for API_PostGST_Account.
                    XLineID = tSpendMoney.Lines.ElementAtOrDefault(LineNbr).RowID        '   <- used in API_PostGST_Account

                    Try
                        sCrtTaxCode = tSpendMoney.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch myErr As System.Exception
                        sCrtTaxCode = ""
                        XTaxRate = 0
                    End Try

                    TrnTotal = tSpendMoney.Lines.ElementAtOrDefault(LineNbr).Amount
                    ' These are the rounded inclusive and exclusive amounts that the first pass
                    ' stored for this line index.
                    TrnInclAmt = TrnInclValue(LineNbr)           '  <- new variable set in Routine "GLD_GetValuesForThisLine"
                    TrnExclAmt = TrnExclValue(LineNbr)           '  <- new variable set in Routine "GLD_GetValuesForThisLine"

                    XTrnAmt = TrnExclAmt
                    XAmt = TrnExclAmt

                    RoundUp(XTrnAmt, 2)

                    ' The line's GST is the difference of the two rounded values. For example,
                    ' inclusive 11.00 minus exclusive 10.00 gives 1.00. XGSTCopy keeps this before
                    ' any sign change.
                    XGSTAmt = TrnInclAmt - TrnExclAmt
                    XGSTCopy = XGSTAmt

                    Try
                        sCrtJobCode = UCase(tSpendMoney.Lines.ElementAtOrDefault(LineNbr).Job.Number)
                    Catch
                        sCrtJobCode = ""
                    End Try

                    Try
                        sCrtAcUID = tSpendMoney.Lines.ElementAtOrDefault(LineNbr).Account.UID.ToString()
                        CheckGSTAccount()
                        sCrtAcCode = tSpendMoney.Lines.ElementAtOrDefault(LineNbr).Account.DisplayID
                    Catch myErr As System.Exception
                        ' If the line's account cannot be read, the line is skipped without
                        ' posting.
                        GoTo SkipIt
                    End Try

                    sCrtLD = Left(sCrtAcCode, 1)

                    ' For accounts whose code starts with 2, 3, 4 or 8, the amounts are negated
                    ' before posting. The unsigned XGSTCopy is still what goes into the GST
                    ' totals.
                    If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then
                        TrnTotal = (0 - TrnTotal)
                        TrnInclAmt = (0 - TrnInclAmt)
                        TrnExclAmt = (0 - TrnExclAmt)

                        XTrnAmt = 0 - XTrnAmt
                        XAmt = 0 - XAmt
                        XGSTAmt = 0 - XGSTAmt
                    End If

                    sChqFlag = ""

                    ' The flag is set to "Y" when the line's account is one of the linked GST paid
                    ' accounts.
                    For I = 1 To TotLinkedTaxSub
                        If sCrtAcCode = LinkedGSTPaidAcCode(I) Then
                            sChqFlag = "Y"
                        End If
                    Next I

                    ' This is a string comparison of first digits, so accounts below sFirstDigit
                    ' are not posted. They still count toward LinesPosted.
                    If sCrtLD < sFirstDigit Then

                    Else

                        If sArrayType = "A" Then
                            UpdateAccountActuals(sCrtAcCode, XAmt, sXDate, sStartYMD, sQtrFromYMD, sToYMD, sEndYMD, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths)
                        Else

                            UpdateTransActuals(sArrayType, sEntryType, CashBasis, IncludeOpBal, IncludeJournals, sJobCatFlag, AcOpBal, AryAcSub, AryAcSrcID, AryRef, ArySrc, AryDate, _
                                AryInvAmt, AryAmtAlloc, AryGSTAmt, AryAmtPaid, AryDatePaid, AryPrePeriod, AryMemo, AryJobUID, AryTaxCode, _
                                RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths, RptBgtTot, AryTaxReportingMthd, TotExchSub, sQtrFromYMD)

                        End If

                        ' The line's GST is added to the first linked tax slot whose code matches.
                        ' Tax codes with no match add nothing.
                        For I = 1 To TotLinkedTaxSub      '    <- TFS# 14118, 14588, 14493
                            If LinkedGSTCode(I) = sCrtTaxCode Then
                                TrnGSTPaid(I) = TrnGSTPaid(I) + XGSTCopy
                                Exit For
                            End If
                        Next

                    End If

                    ' In Visual Basic, -1 is True, which is what the later And test relies on.
                    LinesPosted = -1

SkipIt:

                Next        '      LineNbr = 0 To

                ' This runs only when every line was skipped. It posts XAmt, which is still the
                ' transaction's AmountPaid when every line had a zero amount.
                If LinesPosted = 0 Then
                    RoundUp(XAmt, 2)
                    XTrnAmt = XAmt
                    UpdateTransActuals(sArrayType, sEntryType, CashBasis, IncludeOpBal, IncludeJournals, sJobCatFlag, AcOpBal, AryAcSub, AryAcSrcID, AryRef, ArySrc, AryDate, _
                       AryInvAmt, AryAmtAlloc, AryGSTAmt, AryAmtPaid, AryDatePaid, AryPrePeriod, AryMemo, AryJobUID, AryTaxCode, _
                       RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths, RptBgtTot, AryTaxReportingMthd, TotExchSub, sQtrFromYMD)
                End If

                ' Writes the single credit for the whole amount paid to the issuing account, then
                ' the GST entries built from TrnGSTPaid.
                If (XSourceUID <> LastSourceUID) And LinesPosted Then

                    sCrtAcCode = IssuingAcCode
                    XTrnAmt = TotalAmount
                    XGSTAmt = 0.0
                    sCrtJobCode = ""
                    sCreditDebit = "C"
                    UpdateInvoiceLine()                '   <-- This is a core routine

                    '
                    '      Time to Create the GST Entries
                    '
                    sGSTAcType = "P"
                    API_PostGST_Account(sGSTAcType, TrnGSTPaid)

                    LastSourceUID = XSourceUID

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Works out one line's tax-inclusive and tax-exclusive amounts into TrnInclValue and
    ''' TrnExclValue. Lines must be called in order from 0, because each row adds to the previous
    ''' line's running totals in TrnLineVal.
    ''' </summary>
    Public Sub GLD_GetValuesForThisLine(ByRef LineNbr As Short, ByRef TrnTotal As Decimal, ByRef sCrtTaxCode As String, ByRef TotalIsInclusive As Boolean)

        TrnInclAmt = 0.00        '  <- Used to find GST Amt  =  Incl less Excl
        TrnExclAmt = 0.00

        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)

        If TotalIsInclusive = True Then

            '   Total is Inc Tax

            TrnLineVal(1, LineNbr) = TrnTotal4Digs
            ' Row 1 holds the entered amount and row 2 the running total, both to four places.
            TrnLineVal(1, LineNbr) = System.Math.Round(TrnLineVal(1, LineNbr), 4)           ' Total Amt Entered

            If LineNbr > 0 Then
                TrnLineVal(2, LineNbr) = TrnLineVal(1, LineNbr) + TrnLineVal(2, LineNbr - 1)    'Running Total
            Else
                TrnLineVal(2, LineNbr) = TrnLineVal(1, LineNbr)
            End If
            TrnLineVal(2, LineNbr) = System.Math.Round(TrnLineVal(2, LineNbr), 4)

            ' The tax inside an inclusive amount is amount times rate over (100 plus rate). For
            ' example, 11.00 at 10 gives 1.00.
            TrnLineVal(3, LineNbr) = TrnLineVal(1, LineNbr) * (XTaxRate / (100 + XTaxRate))          ' Tax in Total
            TrnLineVal(3, LineNbr) = System.Math.Round(TrnLineVal(3, LineNbr), 4)

            If LineNbr > 0 Then
                TrnLineVal(4, LineNbr) = TrnLineVal(3, LineNbr) + TrnLineVal(4, LineNbr - 1)
            Else
                TrnLineVal(4, LineNbr) = TrnLineVal(3, LineNbr)
            End If
            TrnLineVal(4, LineNbr) = System.Math.Round(TrnLineVal(4, LineNbr), 4)

            TrnLineVal(5, LineNbr) = TrnLineVal(2, LineNbr)
            TrnLineVal(5, LineNbr) = System.Math.Round(TrnLineVal(5, LineNbr), 2)

            TrnLineVal(6, LineNbr) = TrnLineVal(4, LineNbr)
            TrnLineVal(6, LineNbr) = System.Math.Round(TrnLineVal(6, LineNbr), 2)

            '
            '   THis is to round the tax amts
            '

            If LineNbr > 0 Then
                ' Each line's tax is the difference of rounded running tax totals, so the cents
                ' add up to the rounded total. For example, three lines of 0.05 at rate 10 give
                ' running tax 0.0045, 0.009 and 0.0135, rounded to 0.00, 0.01 and 0.01, so the
                ' line taxes are 0.00, 0.01 and 0.00.
                TrnLineVal(7, LineNbr) = TrnLineVal(6, LineNbr) - TrnLineVal(6, LineNbr - 1)
            Else
                TrnLineVal(7, LineNbr) = TrnLineVal(6, LineNbr)
            End If
            TrnLineVal(7, LineNbr) = System.Math.Round(TrnLineVal(7, LineNbr), 2)

            If LineNbr > 0 Then
                TrnLineVal(8, LineNbr) = TrnLineVal(5, LineNbr) - TrnLineVal(5, LineNbr - 1)
            Else
                TrnLineVal(8, LineNbr) = TrnLineVal(5, LineNbr)
            End If
            TrnLineVal(8, LineNbr) = System.Math.Round(TrnLineVal(8, LineNbr), 2)

            ' The exclusive amount is the rounded inclusive amount less the rounded tax, so
            ' exclusive plus tax always equals inclusive for the line.
            TrnLineVal(9, LineNbr) = TrnLineVal(8, LineNbr) - TrnLineVal(7, LineNbr)
            TrnLineVal(9, LineNbr) = System.Math.Round(TrnLineVal(9, LineNbr), 2)

            TrnInclValue(LineNbr) = TrnLineVal(8, LineNbr)
            TrnExclValue(LineNbr) = TrnLineVal(9, LineNbr)

        Else

            '    Total is ex-Tax

            TrnLineVal(1, LineNbr) = TrnTotal4Digs
            TrnLineVal(1, LineNbr) = System.Math.Round(TrnLineVal(1, LineNbr), 4)              ' Total Amt Entered

            ' The ex-tax entry is grossed up first. For example, 10.00 at rate 10 gives 11.00
            ' inclusive, and the same running-total rounding then applies.
            TrnLineVal(2, LineNbr) = TrnLineVal(1, LineNbr) * ((100 + XTaxRate) / 100)              ' Total Inc Tax

            If LineNbr > 0 Then
                TrnLineVal(3, LineNbr) = TrnLineVal(2, LineNbr) + TrnLineVal(3, LineNbr - 1)        'In Running Total
            Else
                TrnLineVal(3, LineNbr) = TrnLineVal(2, LineNbr)
            End If
            TrnLineVal(3, LineNbr) = System.Math.Round(TrnLineVal(3, LineNbr), 4)

            TrnLineVal(4, LineNbr) = TrnLineVal(2, LineNbr) * (XTaxRate / (100 + XTaxRate))         'Tax in Total Incl Tax
            TrnLineVal(4, LineNbr) = System.Math.Round(TrnLineVal(4, LineNbr), 4)

            If LineNbr > 0 Then
                TrnLineVal(5, LineNbr) = TrnLineVal(4, LineNbr) + TrnLineVal(5, LineNbr - 1)        'Running Total
            Else
                TrnLineVal(5, LineNbr) = TrnLineVal(4, LineNbr)
            End If
            TrnLineVal(5, LineNbr) = System.Math.Round(TrnLineVal(5, LineNbr), 4)

            TrnLineVal(6, LineNbr) = TrnLineVal(3, LineNbr)
            TrnLineVal(6, LineNbr) = System.Math.Round(TrnLineVal(6, LineNbr), 2)

            TrnLineVal(7, LineNbr) = TrnLineVal(5, LineNbr)
            TrnLineVal(7, LineNbr) = System.Math.Round(TrnLineVal(7, LineNbr), 2)

            If LineNbr > 0 Then
                TrnLineVal(8, LineNbr) = TrnLineVal(7, LineNbr) - TrnLineVal(7, LineNbr - 1)
            Else
                TrnLineVal(8, LineNbr) = TrnLineVal(7, LineNbr)
            End If
            TrnLineVal(8, LineNbr) = System.Math.Round(TrnLineVal(8, LineNbr), 2)

            If LineNbr > 0 Then
                TrnLineVal(9, LineNbr) = TrnLineVal(6, LineNbr) - TrnLineVal(6, LineNbr - 1)
            Else
                TrnLineVal(9, LineNbr) = TrnLineVal(6, LineNbr)
            End If
            TrnLineVal(9, LineNbr) = System.Math.Round(TrnLineVal(9, LineNbr), 2)

            ' Row 10 is the inclusive row 9 less the tax row 8. For 10.00 at rate 10 that is 11.00
            ' less 1.00, giving 10.00 exclusive.
            TrnLineVal(10, LineNbr) = TrnLineVal(9, LineNbr) - TrnLineVal(8, LineNbr)
            TrnLineVal(10, LineNbr) = System.Math.Round(TrnLineVal(10, LineNbr), 2)

            TrnInclValue(LineNbr) = TrnLineVal(9, LineNbr)
            TrnExclValue(LineNbr) = TrnLineVal(10, LineNbr)

        End If

    End Sub


End Module
