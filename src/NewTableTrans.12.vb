' Reads professional purchase bills through the MYOB AccountRight SDK and writes them as
' transaction entries through shared state in AllCommonStuff and module-level fields. Bills are
' fetched either for a date window or, on cash basis, as the single bill whose UID is passed in,
' following page links until none remain. Each bill line with an account gets its tax-exclusive
' amount and GST worked out and written through UpdateInvoiceLine, while GST is added up per
' linked tax code. Each written bill then gets a payables entry for its total, and its accumulated
' GST is posted through API_PostGST_Account.
Option Strict Off
Option Explicit On

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Partial Module NewTableTrans

	''' <summary>
	''' XSourceUID is ByRef: in accrual mode it is overwritten with each bill's UID, so the caller
	''' sees the last bill processed.
	''' </summary>
	Private Sub ReadPurchProfessionalInvoices(ByRef XSourceUID As String)

        Dim api = New ProfessionalBillService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
        Dim OneCard As PagedCollection(Of ProfessionalBill)
        Dim AllBills As New Collection
        Dim CardX As New ProfessionalBill
        Try
            If Not AllCommonStuff.CashBasis Then
                ' The filter comparisons are strict gt and lt, so both date bounds are exclusive.
                AllCommonStuff.sX = "?$filter=Date gt datetime'" & AllCommonStuff.sAPIFromDateLessOne & "' and Date lt datetime'" & AllCommonStuff.sAPIToDatePlusOne & "'"
            Else
                AllCommonStuff.sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            End If
            ' The query string is kept in AllCommonStuff.sX, shared with other code.
            OneCard = api.GetRange(AllCommonStuff.APIDataFile, AllCommonStuff.sX, AllCommonStuff.APICredentials)
            ' instantiates found Cards into list or next 100 records - until none remain
            For Each CardX In OneCard.Items
                AllBills.Add(CardX)
            Next
            ' Each later page is requested with the query part of the previous page's NextPageLink
            ' until the API returns no link.
            Do Until OneCard.NextPageLink Is Nothing
                OneCard = api.GetRange(AllCommonStuff.APIDataFile, OneCard.NextPageLink.Query, AllCommonStuff.APICredentials)
                For Each CardX In OneCard.Items
                    AllBills.Add(CardX)
                Next
            Loop
            Progress.Text = "Reading Professional Purchases"

        Catch ex As Exception
            ' Any failure while fetching, including a network error, is reported as no entries
            ' found, sets Okay to False and leaves without writing anything, even pages already
            ' collected.
            AllCommonStuff.sX = "No Purchase entries found"
            AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sX)
            AllCommonStuff.Okay = False
            Return
        End Try

        For Each CardX In AllBills
            AllCommonStuff.sXSrc = "PJP"
            AllCommonStuff.sCardUID = CardX.Supplier.UID.ToString
            AllCommonStuff.sXRef = CardX.Number
            AllCommonStuff.sXDate = Left(CardX.Date, 10)
            AllCommonStuff.TotalAmount = CardX.TotalAmount
            XTaxRMthd = "P"
            AllCommonStuff.sXStatus = CardX.Status.ToString
            GSTAccount = 0
            ' Cleared for every bill, so the payables and GST block at the end runs once per bill
            ' whenever XSourceUID is not empty.
            AllCommonStuff.LastSourceUID = ""
            If AllCommonStuff.CashBasis Then
                AllCommonStuff.sXDate = sCashDate
                AllCommonStuff.sXDatePaid = sCashDate
            Else
                XSourceUID = CType(CardX, BaseEntity).UID.ToString
            End If

            AllCommonStuff.sXCatgyCode = ""
            Try
                AllCommonStuff.sXCatgyCode = CardX.Category.DisplayID
            Catch
                AllCommonStuff.sXCatgyCode = ""
            End Try

            ' With flag "C", a bill without a category is skipped entirely, including its payables
            ' entry.
            If AllCommonStuff.sJobCatFlag = "C" And AllCommonStuff.sXCatgyCode = "" Then
                GoTo NextOneB
            End If

            AllCommonStuff.sCrtItemUID = ""

            ' ReDim without Preserve zeroes the per-tax-code GST accumulators for each bill.
            ReDim TranTaxAmt(AllCommonStuff.TotLinkedTaxSub)

            ' A bill with no lines gives an upper bound of -1, so the loop body never runs.
            For AllCommonStuff.LineNbr = 0 To CShort(CardX.Lines.Count - 1) ' zero based coz API
                If CardX.Lines(AllCommonStuff.LineNbr).Total = Decimal.Zero Then GoTo NextLineP
                AllCommonStuff.XLineID = CardX.Lines(AllCommonStuff.LineNbr).RowID
                Try
                    AllCommonStuff.sCrtAcCode = CardX.Lines(AllCommonStuff.LineNbr).Account.DisplayID
                    AllCommonStuff.sCrtAcUID = CType(CardX.Lines(AllCommonStuff.LineNbr).Account, BaseLink).UID.ToString
                    CheckGSTAccount()
                Catch ex As Exception
                    ' A line without an account gets an empty code; its amounts are still worked
                    ' out but it is dropped later, before anything is written.
                    AllCommonStuff.sCrtAcCode = ""
                    GSTAccount = 0
                End Try
                AllCommonStuff.sXDescr = CardX.Lines(AllCommonStuff.LineNbr).Description
                AllCommonStuff.sXMemo = AllCommonStuff.sXDescr

                Try
                    AllCommonStuff.sCrtJobCode = UCase(CardX.Lines(AllCommonStuff.LineNbr).Job.Number)
                Catch ex As Exception
                    AllCommonStuff.sCrtJobCode = ""
                End Try

                Try
                    AllCommonStuff.sCrtTaxCode = CardX.Lines(AllCommonStuff.LineNbr).TaxCode.Code
                    AllCommonStuff.GetTaxRate(AllCommonStuff.sCrtTaxCode, AllCommonStuff.XTaxRate, AllCommonStuff.TrnTaxCode)
                Catch
                    AllCommonStuff.sCrtTaxCode = ""
                    ' With no tax code the rate is 0, so inclusive and exclusive amounts come out
                    ' equal.
                    AllCommonStuff.XTaxRate = 0
                End Try

                XTaxRMthd = "P"

                AllCommonStuff.TrnTotal = CardX.Lines(AllCommonStuff.LineNbr).Total
                AllCommonStuff.sCrtLD = Left(AllCommonStuff.sCrtAcCode, 1)

                ''REVERSE TOTALS FOR CREDITS MADE IN PURCHASES
                If AllCommonStuff.sCrtLD = "2" Or AllCommonStuff.sCrtLD = "3" Or AllCommonStuff.sCrtLD = "4" Or AllCommonStuff.sCrtLD = "8" Then
                    AllCommonStuff.TrnTotal = -AllCommonStuff.TrnTotal
                End If
                If CardX.IsTaxInclusive Then
                    AllCommonStuff.TrnInclAmt = AllCommonStuff.TrnTotal
                    ' Inclusive 110 at rate 10 gives 110 / 110 * 100 = 100 exclusive; the else
                    ' branch turns exclusive 100 into 100 * 110 / 100 = 110. Both go through
                    ' Double before rounding to two places.
                    AllCommonStuff.TrnExclAmt = CDec((CDbl(AllCommonStuff.TrnInclAmt) / (100.0# + AllCommonStuff.XTaxRate)) * 100.0#)
                Else
                    AllCommonStuff.TrnInclAmt = CDec((CDbl(AllCommonStuff.TrnTotal) * (100.0# + AllCommonStuff.XTaxRate)) / 100.0#)
                    AllCommonStuff.TrnExclAmt = AllCommonStuff.TrnTotal
                End If
                AllCommonStuff.Roundup(AllCommonStuff.TrnInclAmt, 2)
                AllCommonStuff.Roundup(AllCommonStuff.TrnExclAmt, 2)

                'Now write entry to Table
                ' -------------- determine GST portion of amount ---------------------
                AllCommonStuff.XGSTAmt = AllCommonStuff.TrnInclAmt - AllCommonStuff.TrnExclAmt
                XGSTCopy = AllCommonStuff.XGSTAmt
                XTrnAmt = AllCommonStuff.TrnExclAmt
                sCreditDebit = ""
                ' Lines without an account code are neither written nor added to the tax totals.
                If AllCommonStuff.sCrtAcCode = "" Then GoTo NextLineP
                UpdateInvoiceLine()
                ' Negating again restores the line's own sign for tax tracking: a 110 inclusive
                ' line on an account starting with 4 is written with GST -10 but adds +10 to its
                ' tax code.
                If AllCommonStuff.sCrtLD = "2" Or AllCommonStuff.sCrtLD = "3" Or AllCommonStuff.sCrtLD = "4" Or AllCommonStuff.sCrtLD = "8" Then
                    XGSTCopy = -XGSTCopy
                End If

                ' track GST posting per Tax Code as Array

                If AllCommonStuff.TaxCodesRead = False Then
                    ReadTaxCodes(AllCommonStuff.TotLinkedTaxSub)
                End If
                ' The first linked code equal to the line's tax code takes the GST; a code not
                ' found there is not accumulated.
                For AllCommonStuff.I = 1 To AllCommonStuff.TotLinkedTaxSub
                    If AllCommonStuff.LinkedGSTCode(AllCommonStuff.I) = AllCommonStuff.sCrtTaxCode Then
                        TranTaxAmt(AllCommonStuff.I) = TranTaxAmt(AllCommonStuff.I) + XGSTCopy
                        Exit For
                    End If
                Next

NextLineP:
            Next AllCommonStuff.LineNbr

            If XSourceUID <> AllCommonStuff.LastSourceUID Then
                If AllCommonStuff.LinkedAccountsRead = False Then
                    ReadLinkedAccounts()
                End If
                ' The payables entry carries the bill's full TotalAmount, with no GST and no job.
                AllCommonStuff.sCrtAcCode = CompanyInfo.LinkedPayablesAcCode
                XTrnAmt = AllCommonStuff.TotalAmount
                AllCommonStuff.XGSTAmt = 0
                AllCommonStuff.sCrtJobCode = ""
                sCreditDebit = ""
                UpdateInvoiceLine()

                ' The credit flag is set only for the GST posting, after the payables line is
                ' written with an empty flag.
                sCreditDebit = "C"
                API_PostGST_Account("P", TranTaxAmt)

                AllCommonStuff.LastSourceUID = XSourceUID
            End If

' Jump target for bills skipped by the category check.
NextOneB:
        Next
    End Sub

End Module
