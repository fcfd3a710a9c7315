' The posting piece of NewTableTrans: it posts the current line (the sCrt... and X... values the
' readers set) into the transaction arrays, posts the per-invoice item account and tax totals, looks
' up an item's accounts, and reads transfer-money entries.

Partial Module NewTableTrans

    ''' <summary>
    ''' Posts the current line: sCrtAcCode, XTrnAmt (tax exclusive), XGSTAmt, sCrtJobCode,
    ''' sCrtItemUID. Amounts are positive on the account's own side (a debit to an account starting
    ''' 1, 5, 6 or 9, a credit to one starting 2, 3, 4 or 8). sCreditDebit "C" reverses the sign of
    ''' the amounts the caller set, and the reversed values stay in XTrnAmt and XGSTAmt.
    ''' </summary>
    Private Sub UpdateInvoiceLine()
        Dim sAcLD As String

        If sCrtAcCode = "" Then Exit Sub

        If sCreditDebit = "C" Then
            XTrnAmt = 0 - XTrnAmt
            XGSTAmt = 0 - XGSTAmt
        End If

        ' Accounts whose leading digit sorts below sFirstDigit are not posting accounts.
        sAcLD = Left(sCrtAcCode, 1)
        If sAcLD < sFirstDigit Then Exit Sub

        If CanConvert And XExchRate <> 0 And XExchRate <> 1 Then
            XTrnAmt = XTrnAmt * XExchRate
            XGSTAmt = XGSTAmt * XExchRate
        End If

        XAmt = XTrnAmt
        ' On cash basis the line read is the part paid, so it is also the amount paid.
        If CashBasis Then
            XAmtPaid = XTrnAmt
        Else
            XAmtPaid = 0
        End If

        If sArrayType = "A" Then
            UpdateAccountActuals(sCrtAcCode, XAmt, sXDate, sStartYMD, sQtrFromYMD, sToYMD, sEndYMD, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths)
        Else
            UpdateTransActuals(sArrayType, sEntryType, CashBasis, IncludeOpBal, IncludeJournals, sJobCatFlag, AcOpBal, AryAcSub, AryAcSrcID, AryRef, ArySrc, AryDate, AryInvAmt, AryAmtAlloc, AryGSTAmt, AryAmtPaid, AryDatePaid, AryPrePeriod, AryMemo, AryJobUID, AryTaxCode, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths, RptBgtTot, AryTaxReportingMthd, TotExchSub, sQtrFromYMD)
        End If
    End Sub

    ''' <summary>
    ''' Sets GSTAccount to -1 when the current line's account (sCrtAcUID) is one of the linked GST
    ''' collected or paid accounts. The readers clear GSTAccount for each transaction; an empty
    ''' sCrtAcUID leaves it as it is.
    ''' </summary>
    Private Sub CheckGSTAccount()
        Dim iAc, iTax As Integer

        If sCrtAcUID = "" Then Exit Sub
        If Not TaxCodesRead Then ReadTaxCodes(TotLinkedTaxSub)

        For iAc = 1 To TotAcSub
            If AcUID(iAc) = sCrtAcUID Then
                For iTax = 1 To TotLinkedTaxSub
                    If AcCode(iAc) = LinkedGSTCollectedAcCode(iTax) Or AcCode(iAc) = LinkedGSTPaidAcCode(iTax) Then
                        GSTAccount = -1
                        Exit For
                    End If
                Next iTax
                Exit For
            End If
        Next iAc
    End Sub

    ''' <summary>
    ''' Posts the tax totals of one transaction, held per linked tax code (1 to TotLinkedTaxSub), to
    ''' the linked GST accounts: type "P" debits the GST paid account, any other type ("C") credits
    ''' the GST collected account. Codes that share an account are posted as one line.
    ''' </summary>
    Private Sub API_PostGST_Account(ByRef sGSTType As String, ByRef TaxAmt() As Decimal)
        Dim GSTAcCode() As String, GSTTaxCode() As String, GSTAmt() As Decimal
        Dim NbrGSTAcs, iTax, iAc, LastTax As Integer
        Dim sAcCode, sAcLD As String

        If TaxAmt Is Nothing Then Exit Sub
        If Not TaxCodesRead Then ReadTaxCodes(TotLinkedTaxSub)

        LastTax = TotLinkedTaxSub
        If UBound(TaxAmt) < LastTax Then LastTax = UBound(TaxAmt)
        ReDim GSTAcCode(LastTax), GSTTaxCode(LastTax), GSTAmt(LastTax)

        For iTax = 1 To LastTax
            If TaxAmt(iTax) = 0 Then Continue For
            If sGSTType = "P" Then
                sAcCode = LinkedGSTPaidAcCode(iTax)
            Else
                sAcCode = LinkedGSTCollectedAcCode(iTax)
            End If
            If sAcCode = "" Then Continue For
            For iAc = 1 To NbrGSTAcs
                If GSTAcCode(iAc) = sAcCode Then Exit For
            Next iAc
            If iAc > NbrGSTAcs Then
                NbrGSTAcs = NbrGSTAcs + 1
                iAc = NbrGSTAcs
                GSTAcCode(iAc) = sAcCode
                GSTTaxCode(iAc) = LinkedGSTCode(iTax)
            End If
            GSTAmt(iAc) = GSTAmt(iAc) + TaxAmt(iTax)
        Next iTax

        For iAc = 1 To NbrGSTAcs
            sCrtAcCode = GSTAcCode(iAc)
            XTrnAmt = GSTAmt(iAc)
            ' A debit is positive on an account starting 1, 5, 6 or 9, a credit on one starting 2,
            ' 3, 4 or 8.
            sAcLD = Left(sCrtAcCode, 1)
            If sGSTType = "P" Then
                If sAcLD = "2" Or sAcLD = "3" Or sAcLD = "4" Or sAcLD = "8" Then XTrnAmt = 0 - XTrnAmt
            Else
                If sAcLD = "1" Or sAcLD = "5" Or sAcLD = "6" Or sAcLD = "9" Then XTrnAmt = 0 - XTrnAmt
            End If
            XGSTAmt = 0
            sCrtTaxCode = GSTTaxCode(iAc)
            sCrtJobCode = ""
            sCrtItemUID = ""
            sChqFlag = ""
            sCreditDebit = ""
            ' Negative line numbers keep these lines apart from the transaction's own lines in the
            ' source key.
            XLineID = -iAc
            UpdateInvoiceLine()
        Next iAc
    End Sub

    ''' <summary>
    ''' Posts the merged item totals of one item invoice or bill: the inventory entries
    ''' (TranInv_*), for sales ("SI") the income entries (TranInc_*), and the cost-of-sales or
    ''' expense entries (TranCOS_*). The amounts are already signed for their accounts.
    ''' </summary>
    Private Sub API_Post_ItemAccounts(ByRef sTypeID As String)
        Dim TrnSub As Integer

        sCreditDebit = ""
        For TrnSub = 1 To TotInvTrnSub
            sCrtAcCode = TranInv_Code(TrnSub)
            XTrnAmt = TranInv_Amt(TrnSub)
            XGSTAmt = TranInv_GSTAmt(TrnSub)
            sCrtItemUID = TranInv_ItemUID(TrnSub)
            sCrtJobCode = TranInv_JobCode(TrnSub)
            XLineID = TrnSub
            UpdateInvoiceLine()
        Next TrnSub

        If sTypeID = "SI" Then
            For TrnSub = 1 To TotIncTrnSub
                sCrtAcCode = TranInc_Code(TrnSub)
                XTrnAmt = TranInc_Amt(TrnSub)
                XGSTAmt = TranInc_GSTAmt(TrnSub)
                sCrtItemUID = TranInc_ItemUID(TrnSub)
                sCrtJobCode = TranInc_JobCode(TrnSub)
                XLineID = TrnSub
                UpdateInvoiceLine()
            Next TrnSub
        End If

        For TrnSub = 1 To TotCOSTrnSub
            sCrtAcCode = TranCOS_Code(TrnSub)
            XTrnAmt = TranCOS_Amt(TrnSub)
            XGSTAmt = TranCOS_GSTAmt(TrnSub)
            sCrtItemUID = TranCOS_ItemUID(TrnSub)
            sCrtJobCode = TranCOS_JobCode(TrnSub)
            XLineID = TrnSub
            UpdateInvoiceLine()
        Next TrnSub

        sCrtItemUID = ""
        sCrtJobCode = ""
    End Sub

    ''' <summary>
    ''' Finds an item by UID in ItemUIDs (sorted, 1 to TotItemSub) and returns its inventory,
    ''' income, cost-of-sales and expense account codes, reading the items first if needed. The
    ''' cost-of-sales code falls back to the expense code when it is blank. RecsRead is 1 when the
    ''' item was found, else 0 and the codes are blank.
    ''' </summary>
    Private Sub NT_Get_ItemAccounts(ByRef sItemUID As String, ByRef ItemUIDs() As String, ByRef sInvAcCode As String, ByRef sIncAcCode As String,
                                    ByRef sCOSAcCode As String, ByRef sExpAcCode As String, ByRef RecsRead As Short)
        If Not FullItemsHaveBeenRead Then
            NoProgressBar = True
            InventoryOnly = False
            ReadItemsByID(MaxItemSub, TotItemSub)
        End If

        ItemSub = BinarySearch(ItemUIDs, sItemUID, TotItemSub)
        If ItemSub > 0 Then
            sInvAcCode = ItemInvAcCode(ItemSub)
            sIncAcCode = ItemIncAcCode(ItemSub)
            sCOSAcCode = ItemCOSAcCode(ItemSub)
            sExpAcCode = ItemExpAcCode(ItemSub)
            If sCOSAcCode = "" Then sCOSAcCode = sExpAcCode
            RecsRead = 1
        Else
            sInvAcCode = ""
            sIncAcCode = ""
            sCOSAcCode = ""
            sExpAcCode = ""
            RecsRead = 0
        End If
    End Sub

    ''' <summary>
    ''' Reads the transfer-money entries of the date range. The services offer them as journal
    ''' transactions of type "TM" (ConvertAPIJournalTypeID); each line is posted to its account,
    ''' with no tax.
    ''' </summary>
    Private Sub ReadTransferMoney()
        Dim TransferService As New MYOB.AccountRight.SDK.Services.GeneralLedger.JournalTransactionService(APIConfig, Nothing, APITokens)
        Dim Transfers As List(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JournalTransaction)
        Dim Transfer As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.JournalTransaction
        Dim TrnLineNbr As Integer

        Try
            sX = "?$filter=DateOccurred ge datetime'" & sAPIFromDate & "' and DateOccurred lt datetime'" & sAPIToDatePlusOne & "'"
            Transfers = ReadAllPages(TransferService, sX)
            Progress.Text = "Reading Transfer Money"
        Catch ex As Exception
            sX = "No Transfer Money entries found"
            Okay = False
            Exit Sub
        End Try

        For Each Transfer In Transfers
            sJournalType = Transfer.JournalType.ToString
            Try
                sTransType = Transfer.SourceTransaction.TransactionType.ToString
            Catch ex As Exception
                sTransType = ""
            End Try
            ConvertAPIJournalTypeID(sJournalType, sTransType, sXTypeID)
            If sXTypeID <> "TM" Then Continue For

            ' Transfers carry no category, so the category selection skips them.
            sXCatgyCode = ""
            If sJobCatFlag = "C" Then Continue For

            sXSrc = "TM"
            sXRef = Transfer.DisplayID
            sXDate = Left(Transfer.DateOccurred, 10)
            sCashDate = sXDate
            sXDatePaid = sXDate
            XSourceUID = Transfer.SourceTransaction.UID.ToString
            LastSourceUID = ""
            sCardUID = ""
            sXDescr = ""
            sXMemo = ""
            sCrtItemUID = ""
            sCrtJobCode = ""
            sCrtTaxCode = ""
            sChqFlag = ""
            XTaxRMthd = ""
            XExchRate = 1
            GSTAccount = 0

            For TrnLineNbr = 0 To Transfer.Lines.Count - 1
                If Transfer.Lines(TrnLineNbr).Amount = 0 Then Continue For
                Try
                    sCrtAcCode = Transfer.Lines(TrnLineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try
                sCrtLD = Left(sCrtAcCode, 1)
                XLineID = TrnLineNbr + 1
                XTrnAmt = Transfer.Lines(TrnLineNbr).Amount
                XGSTAmt = 0
                ' Amounts are positive on the account's own side, so a credit to an account
                ' starting 1, 5, 6 or 9, or a debit to one starting 2, 3, 4 or 8, is reversed.
                sCreditDebit = ""
                If Transfer.Lines(TrnLineNbr).IsCredit Then
                    If sCrtLD = "1" Or sCrtLD = "5" Or sCrtLD = "6" Or sCrtLD = "9" Then sCreditDebit = "C"
                Else
                    If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then sCreditDebit = "C"
                End If
                UpdateInvoiceLine()
            Next TrnLineNbr
            LastSourceUID = XSourceUID
        Next
    End Sub

End Module
