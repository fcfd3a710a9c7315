' Turns service sale invoices fetched from the AccountRight API into posting lines for this
' module's transaction table. Invoices are gathered page by page. Each invoice's lines, its
' freight and a receivables control entry are then posted one at a time through UpdateInvoiceLine,
' which works from module-level fields set just before each call. GST from the line and freight
' amounts is summed per linked tax code in TranTaxAmt and handed to API_PostGST_Account at the end
' of each invoice. On cash basis only the invoice whose UID is passed in is read, and its dates
' come from sCashDate.
Imports CargoManager.AllCommonStuff
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Accounts
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale

Partial Module NewTableTrans

    '****************************************************************
    '*** S E R V I C E   S A L E   E N T R I E S
    '****************************************************************
    Private Sub ReadSaleServiceInvoices(ByRef XSourceUID As String)
        Dim SvSrv = New ServiceInvoiceService(APIConfig, , APITokens)
        Dim allInvos As New Collection
        Dim SSvcInvoice As New ServiceInvoice

        ' Accrual mode takes every invoice dated strictly after the day before the start date and
        ' strictly before the day after the end date, so both end dates are included.
        If Not CashBasis Then
            sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
        Else
            ' READING THE INVOICE HEADER FILE FIRST TO GET THE TOTAL AMOUNT, TO BE POSTED FOR DEBTORS CONTROL.
            sX = "?$filter=UID eq guid'" & XSourceUID & "'"
        End If

        Dim ServiceInvoices As PagedCollection(Of ServiceInvoice)
        Try
            ' Each page is appended to allInvos and NextPageLink is followed until it is Nothing;
            ' any exception while fetching clears Okay and leaves the method before anything is
            ' posted.
            ServiceInvoices = SvSrv.GetRange(APIDataFile, sX, APICredentials)
            For Each SSvcInvoice In ServiceInvoices.Items
                allInvos.Add(SSvcInvoice)
            Next SSvcInvoice
            While ServiceInvoices.NextPageLink IsNot Nothing
                ServiceInvoices = SvSrv.GetRange(APIDataFile, ServiceInvoices.NextPageLink.Query, APICredentials)
                For Each SSvcInvoice In ServiceInvoices.Items
                    allInvos.Add(SSvcInvoice)
                Next SSvcInvoice
            End While
            Progress.Text = "Reading Service Sales"
        Catch ex As Exception
            sX = "No Service Sale entries found"
            Okay = False
            Exit Sub
        End Try

        For Each SSvcInvoice In allInvos
            sXSrc = "SJS"
            sCardUID = SSvcInvoice.Customer.UID.ToString
            sXRef = SSvcInvoice.Number
            sXDate = Left(SSvcInvoice.Date, 10)
            TotalAmount = SSvcInvoice.TotalAmount
            XTaxRMthd = "S"

            sXStatus = SSvcInvoice.Status.ToString
            GSTAccount = 0
            LastSourceUID = ""
            If CashBasis <> 0 Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                ' XSourceUID is ByRef, so on accrual the caller ends up holding the UID of the
                ' last invoice processed.
                XSourceUID = SSvcInvoice.UID.ToString
            End If

            sXCatgyCode = ""
            Try
                sXCatgyCode = SSvcInvoice.Category.DisplayID
            Catch ex As Exception
                sXCatgyCode = ""
            End Try
            ' With the job category flag set to C, invoices that have no category are skipped
            ' entirely.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then Continue For

            sCrtItemUID = ""

            If Not TaxCodesRead Then ReadTaxCodes(TotLinkedTaxSub)
            ' TranTaxAmt is resized for each invoice, so GST totals restart at zero for every
            ' invoice; slots 1 to TotLinkedTaxSub line up with LinkedGSTCode.
            ReDim TranTaxAmt(TotLinkedTaxSub)
            For LineNbr = 0 To SSvcInvoice.Lines.Count - 1
                If SSvcInvoice.Lines(LineNbr).Total = 0 Then Continue For

                XLineID = SSvcInvoice.Lines(LineNbr).RowID
                ' If reading the line's account throws, the line is skipped without posting.
                Try
                    sCrtAcCode = SSvcInvoice.Lines(LineNbr).Account.DisplayID
                    sCrtAcUID = SSvcInvoice.Lines(LineNbr).Account.UID.ToString
                    CheckGSTAccount()
                Catch ex As Exception
                    Continue For
                End Try

                sXDescr = SSvcInvoice.Lines(LineNbr).Description
                sXMemo = sXDescr

                Try
                    sCrtJobCode = UCase(SSvcInvoice.Lines(LineNbr).Job.Number)
                Catch ex As Exception
                    sCrtJobCode = ""
                End Try
                ' If the tax code cannot be read, the rate stays at 0, so the inclusive and
                ' exclusive amounts are equal and GST is zero.
                Try
                    sCrtTaxCode = SSvcInvoice.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                XTaxRMthd = "S"
                TrnTotal = SSvcInvoice.Lines(LineNbr).Total
                sCrtLD = Left(sCrtAcCode, 1)
                ' Amounts on accounts whose code starts with 1, 5, 6 or 9 are negated before the
                ' tax split.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then TrnTotal = 0 - TrnTotal
                ' Example at a 10 percent rate: an inclusive 110 gives 110 / 110 * 100 = 100
                ' exclusive and 10 GST, and an exclusive 100 gives 110 inclusive.
                If SSvcInvoice.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = CDec(CDbl(TrnInclAmt) / (100 + XTaxRate) * 100)
                Else
                    TrnInclAmt = CDec(CDbl(TrnTotal) * (100 + XTaxRate) / 100)
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                XGSTAmt = TrnInclAmt - TrnExclAmt

                'PERFORM THE CASH APPORTIONING
                XGSTCopy = XGSTAmt
                XTrnAmt = TrnExclAmt
                XAmt = TrnExclAmt
                Roundup(XTrnAmt, 2)
                ' On cash basis TotV scales the exclusive amount by PerCentPaid, for example 100 *
                ' 0.4 = 40; on accrual PerCentPaid is forced to 1.
                If CashBasis <> 0 Then
                    TotV = XTrnAmt * PerCentPaid
                Else
                    PerCentPaid = 1
                End If

                sCreditDebit = ""
                UpdateInvoiceLine()

                ' The GST copy gets the same sign flip as the line amount before it is added to
                ' the per-code totals.
                If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then XGSTCopy = 0 - XGSTCopy
                If Not TaxCodesRead Then ReadTaxCodes(TotLinkedTaxSub)
                ' GST goes to the first slot whose linked code matches; a tax code with no
                ' matching slot adds nothing to the totals.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy
                        Exit For
                    End If
                Next I
            Next LineNbr

            ' Freight is taxed with its own freight tax code and posted to the linked receivables
            ' freight account, with no job or item and without the sign flip applied to lines.
            TrnTotal = SSvcInvoice.Freight
            If TrnTotal <> 0 Then

                Try
                    sCrtTaxCode = SSvcInvoice.FreightTaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try
                If SSvcInvoice.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = CDec(CDbl(TrnInclAmt) / (100 + XTaxRate) * 100)
                Else
                    TrnInclAmt = CDec(CDbl(TrnTotal) * (100 + XTaxRate) / 100)
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                sCrtAcCode = CompanyInfo.LinkedReceivablesFreightAcCode
                XGSTAmt = TrnInclAmt - TrnExclAmt
                XTrnAmt = TrnExclAmt
                XGSTAmt = XGSTAmt
                Roundup(XTrnAmt, 2)
                Roundup(XGSTAmt, 2)
                sCrtJobCode = ""
                sCrtItemUID = ""

                sCreditDebit = ""

                UpdateInvoiceLine()

                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTAmt
                        Exit For
                    End If
                Next I
            End If

            ' LastSourceUID is cleared at the start of every invoice, and it is set to XSourceUID
            ' here once the block has run.
            If LastSourceUID <> XSourceUID Then

                If Not LinkedAccountsRead Then ReadLinkedAccounts()
                sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode
                ' The receivables line carries the full invoice total with zero GST and tax method
                ' P, after which the summed GST per code is posted.
                XTrnAmt = TotalAmount
                XGSTAmt = 0
                sCrtJobCode = ""
                XTaxRMthd = "P"
                UpdateInvoiceLine()
                LastSourceUID = XSourceUID

                API_PostGST_Account("C", TranTaxAmt)
            End If
        Next SSvcInvoice

    End Sub

End Module
