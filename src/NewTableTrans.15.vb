' Folds transaction lines, one per call, into parallel report arrays and supplies the type codes
' those lines carry. UpdateTransActuals reads the current line from module-level fields and
' filters it by report, cash basis, date window and account class. It then either appends a row
' keyed by a source-reference string or adds into a matching row. ConvertAPIJournalTypeID sets
' sXTypeID, which UpdateTransActuals tests for GJ, CP and SP. The caller fills the module fields
' before each call, and the row arrays and the TotArySub and MaxArySub counters carry over between
' calls.
Imports System.Data.Odbc
Imports System.Windows.Forms.ComponentModel.Com2Interop

Partial Module NewTableTrans

    ''' <summary>
    ''' Takes one transaction line whose details sit in module fields (account code, amounts, dates,
    ''' source, memo, card, job and item identifiers) and records it in the row arrays. Each row has
    ''' a source-reference key, and a line whose key repeats is merged only in the cases tested
    ''' below. Pre-period amounts on accounts whose leading digit is 4 or more go to AcOpBal, and
    ''' they reach a row only when sJobCatFlag is set.
    ''' </summary>
    Private Sub UpdateTransActuals(ByRef sArrayType As String, ByRef sEntryType As String, ByRef CashBasis As Short,
                                   ByRef IncludeOpBal As Short, ByRef IncludeJournals As Short, ByRef sJobCatFlag As String,
                                   ByRef AryAcOpBal() As Decimal, ByRef AryAcSub() As Short, ByRef AryAcSrcID() As String, ByRef AryRef() As String, ByRef ArySrc() As String, ByRef AryDate() As String,
                                   ByRef AryInvAmt() As Decimal, ByRef AryAmtAlloc() As Decimal, ByRef AryGSTAmt() As Decimal, ByRef AryAmtPaid() As Decimal,
                                   ByRef AryDatePaid() As String, ByRef AryPrePeriod() As Decimal, ByRef AryMemo() As String, ByRef AryJobUID() As String, ByRef AryTaxCode() As String,
                                   ByRef RptLastMth() As Decimal, ByRef RptLastYtd() As Decimal, ByRef RptLastAnn() As Decimal, ByRef RptActPd() As Decimal,
                                   ByRef RptActYtd() As Decimal, ByRef RptAct12Mths(,) As Decimal, ByRef AryBgtTot() As Decimal, ByRef AryTaxReportingMthd() As String, ByRef TotExchSub As Short, ByRef sQtrFromYMD As String)
        
        sX = sCrtAcCode

        ' AryAcSrcID is grown here against TotSrcSub with 100 spare slots, and again with the
        ' other row arrays when TotArySub passes MaxArySub.
        If TotSrcSub > MaxSrcSub Then
            MaxSrcSub = TotSrcSub + 100
            ReDim Preserve AryAcSrcID(MaxSrcSub)
        End If

        ' CShort(True) is -1, so the bitwise And is nonzero only when the report is BSCASH and
        ' CashBasis is nonzero.
        If CShort(RptNo = "BSCASH") And CashBasis Then
            ' The leading digit is taken from the current account code here. sCrtLD is set from
            ' it only further down.
            If sXTypeID = "GJ" And Left(sCrtAcCode, 1) > "3" Then Exit Sub
            ' Here BSAmt serves as the transaction, allocated and paid amount alike.
            XAccountUID = BSAccountUID
            XTrnAmt = BSAmt
            XAmt = BSAmt
            XAmtPaid = BSAmt

            ' The loop makes at most one pass, and each Exit Do zeroes XGSTAmt for a control or
            ' linked account and skips the remaining checks. When APIDriver is false the loop
            ' never runs and XGSTAmt keeps its value. Linked accounts and tax codes are read only
            ' when their Read flags are unset.
            Do While APIDriver
                If sCrtAcCode = IssuingAcCode Then
                    XGSTAmt = 0 : Exit Do
                ElseIf sCrtAcCode = RecipientAcCode Then
                    XGSTAmt = 0 : Exit Do
                ElseIf sXTypeID = "CP" Or sXTypeID = "SP" Then
                    XGSTAmt = 0 : Exit Do
                ElseIf Not LinkedAccountsRead Then
                    ReadLinkedAccounts()
                End If
                If sCrtAcCode = CompanyInfo.LinkedReceivablesAcCode Then
                    XGSTAmt = 0 : Exit Do
                ElseIf sCrtAcCode = CompanyInfo.LinkedPayablesAcCode Then
                    XGSTAmt = 0 : Exit Do
                End If
                If Not TaxCodesRead Then
                    ReadTaxCodes(TotLinkedTaxSub)
                End If

                ' A match on either the collected or the paid GST account of any linked tax code
                ' zeroes the GST.
                For I = 1 To TotLinkedTaxSub
                    If sCrtAcCode = LinkedGSTCollectedAcCode(I) Then
                        XGSTAmt = 0 : Exit Do
                    ElseIf sCrtAcCode = LinkedGSTPaidAcCode(I) Then
                        XGSTAmt = 0 : Exit Do
                    End If
                Next
                Exit Do
            Loop
        Else
        End If

        ' All four amounts pass through Roundup with 2 before they are tested against zero and
        ' summed.
        Roundup(XTrnAmt, 2)
        Roundup(XAmt, 2)
        Roundup(XAmtPaid, 2)
        Roundup(XGSTAmt, 2)


        StripLeftZeros(sXRef, sCrtRef)

        sXInvDate = sXDate

        sX = sXDate
        ' Rebuilds the date as YYYYMMDD so the string comparisons below order by date. It assumes
        ' ten characters with separators at 3 and 6: DMY 25/03/2024 gives 2024 + 03 + 25 =
        ' 20240325, and MDY 03/25/2024 gives the same.
        If WinDateFormat = "DMY" Then
            sXThisDate = Mid(sX, 7, 4) & Mid(sX, 4, 2) & Left(sX, 2)
        Else
            sXThisDate = Mid(sX, 7, 4) & Mid(sX, 1, 2) & Mid(sX, 4, 2)
        End If

        OpBalOkay = 0
        YtdOkay = 0
        ' The sFromYMD..sToYMD window includes both ends. Earlier dates count as opening balance
        ' only from 20000101 on, and a date before that sets neither flag, so the next test drops
        ' the line.
        If sXThisDate >= sFromYMD And sXThisDate <= sToYMD Then YtdOkay = True
        If sXThisDate >= "20000101" And sXThisDate < sFromYMD Then OpBalOkay = True


            ' A nonzero paid amount alone passes here but still stops at the XAmt test below.
            If (XAmt <> 0 Or XAmtPaid <> 0) And (OpBalOkay Or YtdOkay) Then

                If sXSrc = "CP" Then sXSrc = "CR"
                If sXSrc = "SP" Then sXSrc = "CD"

                FindAccountFromCode(sCrtAcCode, sCrtAcName)

                ' When AcSub is below 1 after the lookup, or the code is blank, the empty Then
                ' branch skips the line.
                If AcSub < 1 Or sCrtAcCode = "" Then
                Else


                    sCrtLD = Left(sCrtAcCode, 1)
                    ' The leading digit sets the account class by string comparison: BSCASH keeps
                    ' digits up to 3 and PLCASH keeps 4 and above. Otherwise, a digit of 4 or more
                    ' with a pre-period date adds XAmt to AcOpBal(AcSub) and ends the call unless
                    ' sJobCatFlag is set.
                    If RptNo = "BSCASH" And sCrtLD > "3" Then
                        Exit Sub
                    ElseIf RptNo = "PLCASH" And sCrtLD < "4" Then
                        Exit Sub
                    ElseIf sCrtLD < "4" Then
                        If sCrtAcCode = "" Then Exit Sub
                    Else
                        If OpBalOkay Then
                            AcOpBal(AcSub) = AcOpBal(AcSub) + XAmt
                            If sJobCatFlag = "" Then Exit Sub
                        End If
                    End If


                    ' A zero XAmt adds nothing to a row, so the line stops even when XAmtPaid is
                    ' nonzero.
                    If XAmt = 0 Then Exit Sub

                    Update = 0

                    ' Builds the row key from five characters of account code, then the source UID
                    ' and the line ID. Mid never lengthens the padded string, so longer values are
                    ' cut off, and code 6-1100 gives 61100. The non-API key is 20 wide, and its
                    ' line ID at 12 overwrites the end of the blank block at 6.
                    If APIDriver Then
                        sSrcRef = Space(50)
                        Mid(sSrcRef, 1, 5) = Left(sCrtAcCode, 1) & Mid(sCrtAcCode, 3) 'allows for new 6-digit chart numbers
                        Mid(sSrcRef, 6, 38) = Left(XSourceUID, 38)
                        Mid(sSrcRef, 44, 7) = XLineID
                    Else
                        sSrcRef = Space(20)
                        Mid(sSrcRef, 1, 5) = Left(sCrtAcCode, 1) & Mid(sCrtAcCode, 3) 'allows for new 6-digit chart numbers
                        Mid(sSrcRef, 6, 8) = Space(8)
                        Mid(sSrcRef, 12, 7) = XLineID
                    End If

                    ' A linear search over the filled rows leaves SrcSub at the first row with the
                    ' same key, or at 0.
                    SrcSub = 0
                    For I = 1 To TotArySub
                        If AryAcSrcID(I) = sSrcRef Then SrcSub = I : Exit For
                    Next

                    ' A repeated key is merged only outside BSCASH, for an exchange adjustment
                    ' account whose leading digit is at least sFirstDigit. Any other repeat is
                    ' dropped.
                    If SrcSub > 0 Then
                        If RptNo = "BSCASH" Then
                            Exit Sub
                        ElseIf Not ExchAdjAc Then
                            Exit Sub
                        End If
                        If sCrtLD >= sFirstDigit Then
                            Update = True
                        Else
                            Exit Sub
                        End If
                    End If

                    If Update = 0 Then

                        ' Every row array shares this index, so each one grows by the same 300
                        ' slots with Preserve. An array left out would end up shorter than the
                        ' rest.
                        TotArySub = TotArySub + 1

                        If TotArySub > MaxArySub Then
                            MaxArySub += 300
                            ReDim Preserve AryCardUID(MaxArySub)
                            ReDim Preserve AryAcSub(MaxArySub)
                            ReDim Preserve AryAcSrcID(MaxArySub)
                            ReDim Preserve AryRef(MaxArySub)
                            ReDim Preserve ArySrc(MaxArySub)
                            ReDim Preserve AryDate(MaxArySub)
                            ReDim Preserve AryInvAmt(MaxArySub)
                            ReDim Preserve AryAmtAlloc(MaxArySub)
                            ReDim Preserve AryGSTAmt(MaxArySub)
                            ReDim Preserve AryGSTCode(MaxArySub)
                            ReDim Preserve AryGSTCheque(MaxArySub)
                            ReDim Preserve AryIsCredit(MaxArySub)
                            ReDim Preserve AryAmtPaid(MaxArySub)
                            ReDim Preserve AryDatePaid(MaxArySub)
                            ReDim Preserve AryPrePeriod(MaxArySub)
                            ReDim Preserve AryMemo(MaxArySub)
                            ReDim Preserve AryLineMemo(MaxArySub)
                            ReDim Preserve AryItemUID(MaxArySub)
                            ReDim Preserve AryCatgyUID(MaxArySub)
                            ReDim Preserve AryCatgyCode(MaxArySub)
                            ReDim Preserve AryJobUID(MaxArySub)
                            ReDim Preserve AryJobCode(MaxArySub)
                            ReDim Preserve AryTaxCode(MaxArySub)
                            ReDim Preserve AryTaxReportingMthd(MaxArySub)
                            ReDim Preserve AryCurrencyUID(MaxArySub)
                            ReDim Preserve AryGJSignChanged(MaxArySub)
                        End If

                        AryCardUID(TotArySub) = sCardUID
                        AryAcSub(TotArySub) = AcSub
                        AryAcSrcID(TotArySub) = sSrcRef
                        AryRef(TotArySub) = sXRef
                        ArySrc(TotArySub) = sXSrc
                        AryDate(TotArySub) = sXInvDate
                        AryDatePaid(TotArySub) = sXDatePaid

                        ' CShort(True) is -1 here too, so a GJ row is marked Y whenever
                        ' CreditEntry is nonzero.
                        If CShort(sXSrc = "GJ") And CreditEntry Then
                            AryIsCredit(TotArySub) = "Y"
                        Else
                            AryIsCredit(TotArySub) = ""
                        End If
                        ' These Try blocks let a failed assignment pass without stopping the row,
                        ' and a failed item UID is stored as blank.
                        Try
                            AryTaxCode(TotArySub) = sCrtTaxCode
                        Catch
                        End Try
                        AryTaxReportingMthd(TotArySub) = XTaxRMthd

                        ' Keeps the memo text from six characters past the match, skipping the
                        ' label and one character more. For example, Charge: Fuel finds arge: at 3
                        ' and keeps Mid from 9, which is Fuel.
                        N = InStr(sXMemo, "arge:")
                        If N > 0 Then
                            sXMemo = Mid(sXMemo, N + 6)
                        End If
                        N = InStr(sXMemo, "ment;")
                        If N > 0 Then
                            sXMemo = Mid(sXMemo, N + 6)
                        End If

                        If sXDescr <> "" Then
                            AryMemo(TotArySub) = sXDescr
                        Else
                            AryMemo(TotArySub) = sXMemo
                        End If
                        Try
                            AryLineMemo(TotArySub) = sXLineMemo
                        Catch ex As Exception
                        End Try
                        Try
                            AryItemUID(TotArySub) = sCrtItemUID
                        Catch ex As Exception
                            AryItemUID(TotArySub) = ""
                        End Try
                        Try
                            AryCatgyUID(TotArySub) = XCatgyUID
                        Catch ex As Exception
                        End Try
                        Try
                            AryCatgyCode(TotArySub) = sXCatgyCode
                        Catch ex As Exception
                        End Try
                        AryJobUID(TotArySub) = sCrtJobUID
                        Try
                            If Not DontAddJob Then AryJobCode(TotArySub) = sCrtJobCode
                        Catch ex As Exception
                        End Try


                        ' With job/category reporting on, a pre-period line adds XAmt plus GST to
                        ' AryPrePeriod and ends the call, so the row's paid amount, GST code and
                        ' period totals stay unset.
                        If sJobCatFlag <> "" Then
                            If OpBalOkay Then
                                AryPrePeriod(TotArySub) = AryPrePeriod(TotArySub) + XAmt + XGSTAmt
                                Exit Sub
                            End If
                        End If

                        AryAmtPaid(TotArySub) = XAmtPaid
                        ' The tax code is appended to whatever the slot holds, and a newly grown
                        ' slot holds Nothing, which joins as empty.
                        AryGSTCode(TotArySub) = AryGSTCode(TotArySub) & sCrtTaxCode
                        AryGSTCheque(TotArySub) = sChqFlag

                        ' A new row gets its in-period amounts here, and the call ends before the
                        ' merge step and the field clearing.
                        If YtdOkay Then
                            AryInvAmt(TotArySub) = AryInvAmt(TotArySub) + XTrnAmt
                            AryAmtAlloc(TotArySub) = AryAmtAlloc(TotArySub) + XAmt
                            AryGSTAmt(TotArySub) = AryGSTAmt(TotArySub) + XGSTAmt
                            Exit Sub
                        End If

                    End If
                    ' Only a merged row, with SrcSub above 0, reaches this point with YtdOkay set,
                    ' because a new in-period row has already exited.
                    If YtdOkay Then
                        AryInvAmt(SrcSub) = AryInvAmt(SrcSub) + XTrnAmt
                        AryAmtAlloc(SrcSub) = AryAmtAlloc(SrcSub) + XAmt
                        AryGSTAmt(SrcSub) = AryGSTAmt(SrcSub) + XGSTAmt
                    End If

                    ' These per-line fields are cleared only on paths that reach here, and each
                    ' earlier Exit Sub leaves them set for the next call.
                    sCardUID = ""
                    sXCatgyCode = ""
                    sXDescr = ""
                    sXMemo = ""
                    sXLineMemo = ""
                    sCrtItemUID = ""
                    sChqFlag = ""
                End If
            End If
    End Sub

    ''' <summary>
    ''' Maps a journal type and transaction type text to the two-letter codes that
    ''' UpdateTransActuals tests. Each If runs on its own, so a later match overrides an earlier one
    ''' and an unmatched pair stays blank. For example, CashPayment with SupplierPayment gives SP.
    ''' </summary>
    Sub ConvertAPIJournalTypeID(ByRef sJournalType As String, ByRef sTransType As String, ByRef sXTypeID As String)

        sXTypeID = ""

        If sJournalType = "CashPayment" And InStr(sTransType, "SpendMoney") > 0 Then sXTypeID = "MS"
        If sJournalType = "CashPayment" And InStr(sTransType, "SupplierPayment") > 0 Then sXTypeID = "SP"
        If sJournalType = "CashReceipt" And InStr(sTransType, "ReceiveMoney") > 0 Then sXTypeID = "MR"
        If sJournalType = "CashReceipt" And InStr(sTransType, "CustomerPayment") > 0 Then sXTypeID = "CP"
        ' GeneralJournal must match exactly, while the other transaction types need only contain
        ' the tested text.
        If sJournalType = "General" And sTransType = "GeneralJournal" Then sXTypeID = "GJ"
        If sJournalType = "Sale" And InStr(sTransType, "Invoice") > 0 Then sXTypeID = "SI"
        If sJournalType = "Purchase" And InStr(sTransType, "Bill") > 0 Then sXTypeID = "PO"
        If sJournalType = "Inventory" And InStr(sTransType, "InventoryAdjustment") > 0 Then sXTypeID = "IA"
        ' Refunds and settlements with a blank journal type get a blank code, the same as the
        ' default.
        If sJournalType = "" And InStr(sTransType, "CreditRefund") > 0 Then sXTypeID = ""
        If sJournalType = "" And InStr(sTransType, "CreditSettlement") > 0 Then sXTypeID = ""
        If sJournalType = "" And InStr(sTransType, "DebitRefund") > 0 Then sXTypeID = ""
        If sJournalType = "" And InStr(sTransType, "DebitSettlement") > 0 Then sXTypeID = ""
        If sJournalType = "CashPayment" And InStr(sTransType, "TransferMoney") > 0 Then sXTypeID = "TM"

    End Sub

End Module
