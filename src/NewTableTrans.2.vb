' Reads general journals from the MYOB AccountRight API for a date range. It posts each journal
' line's amount to account totals and adds up GST for each linked tax code. ReadGeneralJournal
' fetches every page first, then works through each journal line by line. It hands each signed,
' tax-exclusive amount to UpdateGeneralJournal and posts the journal's GST totals through
' API_PostGST_Account. The two methods share module-level variables such as sCrtLD, XGSTAmt,
' XExchRate and CreditEntry, so UpdateGeneralJournal relies on values set just before it is
' called.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.GeneralLedger

Partial Module NewTableTrans

#Region "Code for MYOB API Version 2 Reading"

    ''' <summary>
    ''' Collects every page of matching journals before processing any of them, so a failure while
    ''' paging leaves nothing posted.
    ''' </summary>
    Private Sub ReadGeneralJournal()

        Dim AllData As PagedCollection(Of GeneralJournal)
        Dim GeneralJournalApi As New GeneralJournalService(APIConfig, Nothing, APITokens)
        Dim ThisGeneralJournalRec As New GeneralJournal
        Dim ThisRecCollection As New Collection

        'First read filtered General Journals into a collection
        Try
            ' The range is the from date inclusive and the day after the to date exclusive, so the
            ' whole last day is included.
            sX = "?$filter=DateOccurred ge datetime'" & sAPIFromDate & "' and DateOccurred lt datetime'" & sAPIToDatePlusOne & "'"
            AllData = GeneralJournalApi.GetRange(APIDataFile, sX, APICredentials)

            For Each ThisGeneralJournalRec In AllData.Items
                ThisRecCollection.Add(ThisGeneralJournalRec)
            Next
            ' Each page's NextPageLink query is passed back to GetRange until no link remains.
            While AllData.NextPageLink IsNot Nothing
                AllData = GeneralJournalApi.GetRange(APIDataFile, AllData.NextPageLink.Query, APICredentials)
                For Each ThisGeneralJournalRec In AllData.Items
                    ThisRecCollection.Add(ThisGeneralJournalRec)
                Next
            End While

            Progress.Text = "Reading General Journal"

        Catch ex As Exception

            ' Any exception while fetching or paging ends the method with Okay False and drops any
            ' journals already collected.
            sX = "No General Journals found"

            Okay = False

            Exit Sub

        End Try

        For Each ThisGeneralJournalRec In ThisRecCollection

            ' Resets the GST accumulators to zero for each journal, so totals never carry from one
            ' journal to the next.
            ReDim TranTaxAmt(TotLinkedTaxSub)

            sXDate = Left(ThisGeneralJournalRec.DateOccurred.ToString, 10)
            ' The key is built from the date itself as yyyymmdd. For example, 15 March 2021 becomes
            ' "20210315", so string comparison orders by date.
            sXDateYMD = ThisGeneralJournalRec.DateOccurred.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture)

            ' Journals outside sFromYMD to sToYMD skip their lines but still reach
            ' FinishedTranTax, so the posting there runs with the zeroed TranTaxAmt.
            If sXDateYMD >= sFromYMD And sXDateYMD <= sToYMD Then
            Else
                GoTo FinishedTranTax
            End If

            XCardUID = ""

            sXSrc = "GJ"
            sCardUID = ""

            sXRef = ThisGeneralJournalRec.DisplayID

            sXDatePaid = sXDate

            sXDescr = ThisGeneralJournalRec.Memo
            sXMemo = ThisGeneralJournalRec.Memo

            XTaxRMthd = Left(ThisGeneralJournalRec.GSTReportingMethod.ToString, 1)

            GSTAccount = 0

            XExchRate = 1
            If XExchRate = 0 Then XExchRate = 1

            sXCatgyCode = ""
            ' A journal without a category raises here and falls back to an empty code.
            Try
                sXCatgyCode = ThisGeneralJournalRec.Category.DisplayID
            Catch
                sXCatgyCode = ""
            End Try

            ' In category mode an uncategorised journal jumps past the GST posting as well as its
            ' lines.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then
                GoTo NextTranTax
            End If

            For LineNbr = 0 To ThisGeneralJournalRec.Lines.Count - 1

                ' Zero-amount lines contribute nothing and are skipped.
                If ThisGeneralJournalRec.Lines(LineNbr).Amount = 0 Then GoTo NextAc

                XLineID = ThisGeneralJournalRec.Lines(LineNbr).RowId '' Sept 2020

                ' A line whose account cannot be read is skipped entirely. CheckGSTAccount runs
                ' after the UID is taken.
                Try
                    sCrtAcUID = ThisGeneralJournalRec.Lines(LineNbr).Account.UID.ToString
                    CheckGSTAccount()
                    sCrtAcCode = ThisGeneralJournalRec.Lines(LineNbr).Account.DisplayID
                Catch ex As Exception
                    GoTo NextAc
                End Try

                sCrtLD = Left(sCrtAcCode, 1)

                ' A missing tax code gives rate 0, which makes the inclusive and exclusive amounts
                ' equal.
                Try
                    sCrtTaxCode = ThisGeneralJournalRec.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                If ThisGeneralJournalRec.Lines(LineNbr).IsCredit Then
                    CreditEntry = -1
                    DebitEntry = 0
                Else
                    DebitEntry = -1
                    CreditEntry = 0
                End If

                TrnTotal = ThisGeneralJournalRec.Lines(LineNbr).Amount

                If ThisGeneralJournalRec.IsTaxInclusive Then '' Sept 2020
                    TrnInclAmt = TrnTotal
                    ' Example at rate 10: an inclusive 110 gives 110 / 110 * 100 = 100 exclusive.
                    ' An exclusive 100 gives 100 * 110 / 100 = 110 inclusive.
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If

                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                XAmt = TrnExclAmt
                XTrnAmt = TrnExclAmt

                Try
                    XGSTAmt = ThisGeneralJournalRec.Lines(LineNbr).TaxAmount '' Sept 2020
                Catch
                    XGSTAmt = 0
                End Try
                XGSTCopy = XGSTAmt


                ' CreditEntry is cleared and set again here, and the GST copy signs below use this
                ' final value.
                CreditEntry = 0
                If ThisGeneralJournalRec.Lines(LineNbr).IsCredit Then

                    ' The sign depends on the first digit of the account code. For example, a
                    ' credit of 50 to an account starting with 5 becomes -50 in XAmt, XTrnAmt and
                    ' XGSTAmt. A debit to an account starting with 2 is negated the same way.
                    If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then '1 = Asset, 5 = Expense, 6 = Other Expense(10), 9 = Liability(20)

                        XTrnAmt = 0 - XTrnAmt           '' So Cost of Sales Report values GST correctly
                        XAmt = 0 - XAmt
                        XGSTAmt = 0 - XGSTAmt

                    End If
                    CreditEntry = -1

                Else

                    If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then '2 = Liability, 3 = Income, 4 = Other Income(15), 8 = Equity(25)

                        XTrnAmt = 0 - XTrnAmt           '' So Cost of Sales Report values GST correctly
                        XAmt = 0 - XAmt
                        XGSTAmt = 0 - XGSTAmt

                    End If

                End If

                'Account record has been read so update it - need to read job number before ready GJ header

                XJobCatID = 0
                Try
                    ' A line with no job raises here and gets an empty job code. Job numbers are
                    ' upper-cased for matching.
                    sCrtJobCode = UCase(ThisGeneralJournalRec.Lines(LineNbr).Job.Number)
                Catch
                    sCrtJobCode = ""
                End Try

                Try
                    sCrtLineMemo = ThisGeneralJournalRec.Lines(LineNbr).Memo
                Catch ex As Exception
                    sCrtLineMemo = ""
                End Try

                ' Flags the line when its account matches any linked GST paid account.
                sChqFlag = ""
                For I = 1 To TotLinkedTaxSub
                    If sCrtAcCode = LinkedGSTPaidAcCode(I) Then sChqFlag = "Y"
                Next I

                ' XAmt is passed ByRef and may be scaled by the exchange rate inside
                ' UpdateGeneralJournal.
                UpdateGeneralJournal(sCrtAcCode, XAmt, sXDate) ' Account Summary Report

                'GST Copy and Cost of Sales Report
                If XTaxRMthd = "S" Then
                    ' For method S, debit lines have their tax negated. For method P, credit lines
                    ' do. For example, a debit line with tax 5 under S adds -5.
                    If CreditEntry = -1 Then
                        XGSTCopy = XGSTCopy
                    Else
                        XGSTCopy = 0 - XGSTCopy
                    End If

                End If

                If XTaxRMthd = "P" Then
                    If CreditEntry = 0 Then
                        XGSTCopy = XGSTCopy
                    Else
                        XGSTCopy = 0 - XGSTCopy
                    End If

                End If

                ' Tax goes only to the first slot whose linked code matches. A code with no match
                ' adds nothing.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy
                        Exit For
                    End If
                Next

NextAc:
            Next LineNbr

FinishedTranTax:

            ' Posts as type C by default or for method S, and as type P for method P. CreditEntry
            ' is set to match before the call.
            sGSTAcType = "C"    'Cash Entry
            If XTaxRMthd = "S" Then
                sGSTAcType = "C"            'Cash
                CreditEntry = -1            'Reverse entry
            End If
            If XTaxRMthd = "P" Then
                sGSTAcType = "P"
                CreditEntry = 0
            End If

            API_PostGST_Account(sGSTAcType, TranTaxAmt)

NextTranTax:
        Next

    End Sub


    ''' <summary>
    ''' Looks up the account, keeps only posting accounts and routes the amount to either account
    ''' actuals or transaction arrays, depending on sArrayType.
    ''' </summary>
    Private Sub UpdateGeneralJournal(ByRef sCrtAcCode As String,
                                     ByRef XAmt As Decimal,
                                     ByRef sXDate As String)

        ' AcSub is checked after the lookup, and a value above zero is treated as a found account.
        FindAccountFromCode(sCrtAcCode, sCrtAcName)

        If AcSub > 0 Then

            sCrtLD = Left$(sCrtAcCode, 1)

            sX = sCrtAcCode

        Else
            sCrtLD = ""

        End If

        ' An empty sCrtLD sorts below any non-empty sFirstDigit, so accounts that were not found
        ' fall into this empty branch and are not posted.
        If sCrtLD < sFirstDigit Then  'I.E NOT A POSTING ACCOUNT

        Else

            ' Amounts are converted only when the rate is neither 0 nor 1. XGSTAmt is scaled
            ' together with XAmt.
            If CanConvert And XExchRate <> 0 And XExchRate <> 1 Then
                XAmt = XAmt * XExchRate
                XGSTAmt = XGSTAmt * XExchRate
            End If

            ' Type "A" updates period, year-to-date and twelve-month actuals. Any other type
            ' appends to the transaction detail arrays.
            If sArrayType = "A" Then
                UpdateAccountActuals(sCrtAcCode, XAmt, sXDate, sStartYMD, sQtrFromYMD, sToYMD, sEndYMD,
                                     RptLastMth, RptLastYtd, RptLastAnn,
                                     RptActPd, RptActYtd, RptAct12Mths)
            Else
                UpdateTransActuals(sArrayType, sEntryType, CashBasis, IncludeOpBal, IncludeJournals, sJobCatFlag, AcOpBal, AryAcSub,
                                   AryAcSrcID, AryRef, ArySrc, AryDate, AryInvAmt, AryAmtAlloc,
                                   AryGSTAmt, AryAmtPaid, AryDatePaid, AryPrePeriod, AryMemo, AryJobUID, AryTaxCode,
                                   RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths,
                                   RptBgtTot, AryTaxReportingMthd, TotExchSub, sQtrFromYMD)
            End If

        End If

    End Sub
#End Region

End Module
