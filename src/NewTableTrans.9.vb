' Reads miscellaneous sale invoices from an MYOB AccountRight company file through the SDK and
' turns them into transaction rows. In accrual mode it fetches every invoice dated inside the
' report range; in cash mode it fetches the single invoice whose UID was passed in. All pages are
' gathered into a collection before any posting starts. Each invoice then writes one row per
' nonzero line, one receivables debit for its total, and a GST posting from per-tax-code
' accumulators. Rows are built in module-level variables that are set before each call to
' UpdateInvoiceLine.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports Newtonsoft.Json
Imports CargoManager.AllCommonStuff
Imports System.Reflection

Partial Module NewTableTrans

    ''' <summary>
    ''' XSourceUID is ByRef. In accrual mode it is overwritten with each invoice's UID, so the
    ''' caller gets back the UID of the last invoice processed.
    ''' </summary>
    Private Sub ReadSaleMiscellaneousInvoices(ByRef XSourceUID As String)

        Dim MiscellaneousInvoiceService As New MiscellaneousInvoiceService(APIConfig, Nothing, APITokens)
        Dim MiscellaneousInvoiceRangeIterator As PagedCollection(Of MiscellaneousInvoice)
        Dim MiscellaneousInvoiceListCollected As New Collection
        Dim MiscellaneousInvoice As New MiscellaneousInvoice
        Try
            If Not CashBasis Then
                ' gt and lt make both date bounds exclusive.
                sX = "?$filter=" & "Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Else
                sX = "?$filter=" &
                  "UID eq " &
                  "guid'" & XSourceUID & "'"
            End If
            MiscellaneousInvoiceRangeIterator = MiscellaneousInvoiceService.GetRange(APIDataFile, sX, APICredentials, Nothing)
            For Each MiscellaneousInvoice In MiscellaneousInvoiceRangeIterator.Items
                MiscellaneousInvoiceListCollected.Add(MiscellaneousInvoice)
            Next
            ' Each page's NextPageLink query is fed back into GetRange until no link remains, so
            ' every matching invoice is collected.
            While MiscellaneousInvoiceRangeIterator.NextPageLink IsNot Nothing
                MiscellaneousInvoiceRangeIterator = MiscellaneousInvoiceService.GetRange(APIDataFile, MiscellaneousInvoiceRangeIterator.NextPageLink.Query, APICredentials, Nothing)
                For Each MiscellaneousInvoice In MiscellaneousInvoiceRangeIterator.Items
                    MiscellaneousInvoiceListCollected.Add(MiscellaneousInvoice)
                Next
            End While
            Progress.Text = "Reading Miscellaneous Sales"
        Catch ex As Exception
            ' Any failure while fetching abandons the whole read: nothing is posted, sX holds the
            ' message and Okay is cleared for the caller.
            sX = "No Miscellaneous Sale entries found"
            Okay = False
            Exit Sub
        End Try
        For Each MiscellaneousInvoice In MiscellaneousInvoiceListCollected
            sXSrc = "SJM"
            sCardUID = MiscellaneousInvoice.Customer.UID.ToString
            sXRef = MiscellaneousInvoice.Number
            ' Takes the first ten characters of the date's string form.
            sXDate = Left(MiscellaneousInvoice.Date, 10)
            TotalAmount = MiscellaneousInvoice.TotalAmount
            XTaxRMthd = "S"

            sXStatus = MiscellaneousInvoice.Status.ToString

            GSTAccount = 0
            ' Clearing LastSourceUID makes the receivables check below succeed once for each
            ' invoice, unless XSourceUID is empty.
            LastSourceUID = ""
            If CashBasis Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                XSourceUID = MiscellaneousInvoice.UID.ToString
            End If
            sXCatgyCode = ""
            ' An invoice with no category leaves the code empty instead of throwing.
            Try
                sXCatgyCode = MiscellaneousInvoice.Category.DisplayID
            Catch ex As Exception
                sXCatgyCode = ""
            End Try
            ' When sJobCatFlag is "C", invoices without a category are skipped entirely.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then
                GoTo NextMsc
            End If
            sCrtItemUID = ""
            ' ReDim without Preserve zeroes the GST accumulators for each new invoice.
            ReDim TranTaxAmt(TotLinkedTaxSub)
            For LineNbr = 0 To MiscellaneousInvoice.Lines.Count - 1
                If MiscellaneousInvoice.Lines(LineNbr).Total = 0 Then
                    Continue For
                End If
                XLineID = MiscellaneousInvoice.Lines(LineNbr).RowID
                ' A line whose account cannot be read is skipped. CheckGSTAccount runs after
                ' sCrtAcUID is set for the line.
                Try
                    sCrtAcUID = MiscellaneousInvoice.Lines(LineNbr).Account.UID.ToString
                    CheckGSTAccount()
                    sCrtAcCode = MiscellaneousInvoice.Lines(LineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try
                sXDescr = MiscellaneousInvoice.Lines(LineNbr).Description
                sXMemo = sXDescr
                Try
                    sCrtJobCode = UCase(MiscellaneousInvoice.Lines(LineNbr).Job.Number)
                Catch
                    sCrtJobCode = ""
                End Try
                Try
                    sCrtTaxCode = MiscellaneousInvoice.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                XTaxRMthd = "S"

                TrnTotal = MiscellaneousInvoice.Lines(LineNbr).Total
                sCrtLD = Left(sCrtAcCode, 1)
                ' Amounts on accounts whose code starts with 1, 5, 6 or 9 have their sign
                ' reversed.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                    TrnTotal = 0 - TrnTotal
                End If
                If MiscellaneousInvoice.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = CDec(CDbl(TrnInclAmt) / (100 + XTaxRate) * 100)
                Else
                    TrnInclAmt = CDec(CDbl(TrnTotal) * (100 + XTaxRate) / 100)
                    TrnExclAmt = TrnTotal
                End If
                ' Both amounts are rounded before subtracting, so the GST is exactly the
                ' difference of the stored figures, e.g. 110 - 100 = 10.
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                XGSTAmt = TrnInclAmt - TrnExclAmt
                XGSTCopy = XGSTAmt
                XTrnAmt = TrnExclAmt
                sCreditDebit = ""
                UpdateInvoiceLine()
                ' The line row has already been written with the reversed sign. Flipping XGSTCopy
                ' back means the tax totals use the invoice's own sign.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                    XGSTCopy = 0 - XGSTCopy
                End If
                If Not TaxCodesRead Then
                    MYOBODBC.ReadTaxCodes(TotLinkedTaxSub)
                End If
                ' Only the first linked tax code that matches receives the GST. A line whose code
                ' matches none adds nothing.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy
                        Exit For
                    End If
                Next

            Next
            'Post the receivable transactions
            If LastSourceUID <> XSourceUID Then
                If Not LinkedAccountsRead Then
                    MYOBODBC.ReadLinkedAccounts()
                End If
                ' The receivables row debits the whole invoice total, with no GST and no job.
                sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode
                XTrnAmt = TotalAmount
                XGSTAmt = 0
                sCrtJobCode = ""
                sCreditDebit = "D"
                UpdateInvoiceLine()
                LastSourceUID = XSourceUID
                ' Posts the GST accumulated for this invoice against each linked tax code.
                API_PostGST_Account("C", TranTaxAmt)
            End If
' Jump target for invoices skipped by the category check.
NextMsc:
        Next
    End Sub

End Module
