' Reads time-billing sale invoices through the AccountRight API and turns each one into
' transaction lines. The method first collects the invoices, by date window or, on cash basis, by
' a single UID, and follows page links until none remain. It then posts each invoice's lines and a
' receivables line, and totals tax per linked tax code. Values pass to UpdateInvoiceLine and
' API_PostGST_Account through module-level variables, so each must be set before those calls.
Imports System.Data.Odbc
Imports System.Math
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2

Partial Module NewTableTrans

    Private Sub ReadSaleTimeBillingInvoices(ByRef XSourceUID As String)
        Dim tbiCol As PagedCollection(Of Sale.TimeBillingInvoice)
        Dim apiTimeBilling As New Services.Sale.TimeBillingInvoiceService(APIConfig, Nothing, APITokens)
        Dim TimeBilliningItems As New Collection
        Dim TimeBillingItem As New Sale.TimeBillingInvoice
        Try
            If Not CashBasis Then
                ' The filter uses strict gt and lt against the day before the from-date and the
                ' day after the to-date, so invoices on both boundary dates are included.
                sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Else
                sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            End If
            tbiCol = apiTimeBilling.GetRange(APIDataFile, sX, APICredentials)
            For Each TimeBillingItem In tbiCol.Items
                TimeBilliningItems.Add(TimeBillingItem)
            Next
            ' Keeps requesting pages until the API stops returning a next-page link, so every
            ' matching invoice is gathered before any posting starts.
            While tbiCol.NextPageLink IsNot Nothing
                tbiCol = apiTimeBilling.GetRange(APIDataFile, tbiCol.NextPageLink.Query, APICredentials)
                For Each TimeBillingItem In tbiCol.Items
                    TimeBilliningItems.Add(TimeBillingItem)
                Next
            End While
            Progress.Text = "Reading TimeBilling Sales"
        Catch ex As Exception
            ' Any failure while fetching sets Okay to False with this message in sX and returns
            ' before anything is posted.
            sX = "No TimeBilling Sale entries found"
            Okay = False
            Return
        End Try

        For Each TimeBillingItem In TimeBilliningItems
            sXsrc = "SJT"
            sCardUID = TimeBillingItem.Customer.UID.ToString
            sXRef = TimeBillingItem.Number
            sXDate = Left(TimeBillingItem.Date, 10)
            TotalAmount = TimeBillingItem.TotalAmount
            XTaxRMthd = "S"
            sXStatus = TimeBillingItem.Status.ToString
            GSTAccount = 0
            LastSourceUID = ""
            ' On cash basis both dates become the cash date. Otherwise the invoice UID goes into
            ' the ByRef XSourceUID, so the caller sees the last invoice processed.
            If CashBasis Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                XSourceUID = TimeBillingItem.UID.ToString
            End If
            sXCatgyCode = ""
            Try
                sXCatgyCode = TimeBillingItem.Category.DisplayID
            Catch
                sXCatgyCode = ""
            End Try
            ' When sJobCatFlag is "C", invoices with no category are skipped.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then Continue For
            ' Clears the per-tax-code totals for each invoice.
            ReDim TranTaxAmt(TotLinkedTaxSub)
            For LineNbr = 0 To TimeBillingItem.Lines.Count - 1
                If TimeBillingItem.Lines(LineNbr).Total = 0 Then Continue For
                XLineID = TimeBillingItem.Lines(LineNbr).RowID
                sCrtAcUID = ""
                Call CheckGSTAccount()
                sCrtAcCode = ""
                sXDescr = TimeBillingItem.Lines(LineNbr).Description
                sXMemo = sXDescr
                Try
                    sCrtJobCode = UCase(TimeBillingItem.Lines(LineNbr).Job.Number)
                Catch
                    sCrtJobCode = ""
                End Try
                Try
                    sCrtTaxCode = TimeBillingItem.Lines(LineNbr).TaxCode.Code
                    Call GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                XTaxRMthd = "S"
                TrnTotal = TimeBillingItem.Lines(LineNbr).Total
                sCrtLD = Left(sCrtAcCode, 1)
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then TrnTotal = -TrnTotal
                ' For example, a tax-inclusive total of 110 at rate 10 gives 110 / 110 * 100 = 100
                ' excluding tax. An exclusive 100 gives 110 including tax.
                If TimeBillingItem.IsTaxInclusive = True Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                ' The tax is taken from the two rounded amounts, so the exclusive amount plus the
                ' tax always equals the inclusive amount.
                XGSTAmt = TrnInclAmt - TrnExclAmt
                XGSTCopy = XGSTAmt
                XTrnAmt = TrnExclAmt
                sCreditDebit = ""
                Call UpdateInvoiceLine()
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then XGSTCopy = -XGSTCopy
                If Not TaxCodesRead Then Call ReadTaxCodes(TotLinkedTaxSub)
                ' Adds the line's tax to the first slot whose linked code matches. Codes with no
                ' slot are not totalled.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy
                        Exit For
                    End If
                Next
            Next
            ' LastSourceUID is cleared for each invoice, so this runs once per invoice whenever
            ' XSourceUID is not empty.
            If LastSourceUID <> XSourceUID Then
                If Not LinkedAccountsRead Then Call ReadLinkedAccounts()
                sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode
                ' Posts the invoice total as a debit to the receivables account, with no tax and
                ' no job.
                XTrnAmt = TotalAmount
                XGSTAmt = 0
                sCrtJobCode = ""
                sCreditDebit = "D"
                Call UpdateInvoiceLine()
                LastSourceUID = XSourceUID
                Call API_PostGST_Account("C", TranTaxAmt)
            End If
        Next
    End Sub

End Module
