' Reads professional sale invoices through the AccountRight SDK and turns each one into ledger
' lines. It fetches either every invoice dated within the reporting range or, on a cash basis, the
' single invoice whose UID is passed in, and it follows every result page before any processing
' starts. For each invoice it puts values into module-level variables and calls UpdateInvoiceLine
' once per nonzero line. It then writes one receivables debit line for the invoice total. Finally
' it adds up the GST for each linked tax code and posts it through API_PostGST_Account.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2

Partial Module NewTableTrans
    Private Sub ReadSaleProfessionalInvoices(ByRef XSourceUID As String)
        Dim P1 As PagedCollection(Of Sale.ProfessionalInvoice)
        Dim S1 As New Services.Sale.ProfessionalInvoiceService(APIConfig, Nothing, APITokens)
        Dim XMCol As New Collection
        Dim XM As New Sale.ProfessionalInvoice
        Try
            If Not CashBasis Then
                ' The filter uses strict greater-than and less-than comparisons against the two
                ' outer bound dates.
                sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "'" & " and Date lt datetime'" & _
                    sAPIToDatePlusOne & "'"
            Else
                ' On a cash basis only the invoice identified by XSourceUID is requested.
                sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            End If
            P1 = S1.GetRange(APIDataFile, sX, APICredentials)
            For Each XM In P1.Items
                XMCol.Add(XM)
            Next XM
            ' All pages are gathered into XMCol first, so a later paging failure discards the
            ' invoices already read.
            While P1.NextPageLink IsNot Nothing
                P1 = S1.GetRange(APIDataFile, P1.NextPageLink.Query, APICredentials)
                For Each XM In P1.Items
                    XMCol.Add(XM)
                Next XM
            End While
            Progress.Text = "Reading Professional Sales"
        Catch
            ' Any failure while reading leaves this message in sX and sets Okay to False for the
            ' caller.
            sX = "No Professional Sale entries found"
            Okay = False
            Exit Sub
        End Try

        For Each XM In XMCol
            sXSrc = "SJP"
            sCardUID = XM.Customer.UID.ToString
            sXRef = XM.Number
            sXDate = Left(XM.Date, 10)
            TotalAmount = XM.TotalAmount
            XTaxRMthd = "S"
            sXStatus = XM.Status.ToString

            GSTAccount = 0
            LastSourceUID = ""

            sXCatgyCode = ""
            ' Reading DisplayID throws when the invoice has no category, and the code then stays
            ' empty.
            Try
                sXCatgyCode = XM.Category.DisplayID
            Catch
                sXCatgyCode = ""
            End Try

            ' When sJobCatFlag is "C", invoices without a category produce no lines at all.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then
                Continue For
            End If

            If CashBasis Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                ' Because XSourceUID is ByRef, on an accrual basis the caller ends up holding the
                ' UID of the last invoice processed.
                XSourceUID = XM.UID.ToString
            End If

            sCrtItemUID = ""
            ' Per-invoice tax totals are reset here, with slots 1 to TotLinkedTaxSub matching
            ' LinkedGSTCode.
            ReDim TranTaxAmt(TotLinkedTaxSub)
            For LineNbr = 0 To XM.Lines.Count - 1
                If XM.Lines(LineNbr).Total = 0 Then Continue For
                XLineID = XM.Lines(LineNbr).RowID
                ' A line whose account cannot be read is skipped completely, so it contributes no
                ' ledger line and no GST.
                Try
                    sCrtAcUID = XM.Lines(LineNbr).Account.UID.ToString
                    Call CheckGSTAccount()
                    sCrtAcCode = XM.Lines(LineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try
                sXDescr = XM.Lines(LineNbr).Description
                sXMemo = sXDescr

                Try
                    sCrtJobCode = UCase(XM.Lines(LineNbr).Job.Number)
                Catch
                    sCrtJobCode = ""
                End Try

                Try
                    sCrtTaxCode = XM.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                TrnTotal = XM.Lines(LineNbr).Total

                sCrtLD = Left(sCrtAcCode, 1)
                ' For accounts starting with 1, 5, 6 or 9, the line total is negated before any
                ' amounts are derived.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                    TrnTotal = -TrnTotal
                End If
                If XM.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    ' For example, an inclusive total of 110 at a rate of 10 gives an exclusive
                    ' amount of 100 and GST of 10.
                    TrnExclAmt = (TrnInclAmt / (100 + XTaxRate)) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Call Roundup(TrnInclAmt, 2)
                Call Roundup(TrnExclAmt, 2)
                XGSTAmt = TrnInclAmt - TrnExclAmt
                XGSTCopy = XGSTAmt
                XTrnAmt = TrnExclAmt
                XAmt = XTrnAmt
                sCreditDebit = ""

                Call UpdateInvoiceLine()

                ' The GST is negated again for these accounts, so the tax totals keep the sign of
                ' the invoice line.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then
                    XGSTCopy = -XGSTCopy
                End If
                If Not TaxCodesRead Then
                    Call MYOBODBC.ReadTaxCodes(TotLinkedTaxSub)
                End If
                ' Only the first matching linked code receives the GST, and an unmatched tax code
                ' is not added to any total.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy
                        Exit For
                    End If
                Next I
            Next LineNbr
            ' LastSourceUID is cleared for each invoice, so this block runs once per invoice
            ' whenever XSourceUID is non-empty.
            If LastSourceUID <> XSourceUID Then
                If Not LinkedAccountsRead Then
                    Call MYOBODBC.ReadLinkedAccounts()
                End If

                sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode
                ' The receivables line carries the full invoice total as a debit, with no GST
                ' amount and no job.
                XTrnAmt = TotalAmount
                XGSTAmt = Nothing
                sCrtJobCode = ""
                sCreditDebit = "D"
                Call UpdateInvoiceLine()

                LastSourceUID = XSourceUID

                Call API_PostGST_Account("C", TranTaxAmt)
            End If

        Next XM
    End Sub
End Module
