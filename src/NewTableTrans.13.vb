' Reads miscellaneous purchase bills and inventory adjustments through the AccountRight SDK's
' paged services and turns their lines into ledger postings. UpdateInvoiceLine takes its inputs
' from module-level variables such as sCrtAcCode, XTrnAmt, XGSTAmt, sCrtJobCode and sCreditDebit,
' so each is set just before its call. Both readers first gather every page into a Collection by
' following NextPageLink until it is Nothing, then walk the gathered records. Bills total their
' GST per linked tax code and end with a payables line and a GST posting, while adjustments total
' their amounts per inventory account and post one line per account.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2.Overdues
Imports System.Linq
Imports MYOB.AccountRight.SDK.Contracts.Version2.Journal
Imports System.Security.Policy

Partial Module NewTableTrans

    ''' <summary>
    ''' TranInv_Amt, TranInv_ItemUID and TranInv_Code are parallel arrays used from index 1 to
    ''' TotInvTrnSub, and MaxInvTrnSub holds their current upper bound.
    ''' </summary>
    Private TranInv_Amt() As Decimal
    Private TranInv_ItemUID() As String
    Private TranInv_Code() As String
    ''' <summary>
    ''' Indexed from 1 to TotLinkedTaxSub, in step with LinkedGSTCode, and holding one GST total per
    ''' linked tax code for the current bill.
    ''' </summary>
    Private TranTaxAmt() As Decimal
    Private GSTAccount, ItemRecsRead, MaxInvTrnSub As Short
    Private sCashDate, sCreditDebit As String
    ''' <summary>
    ''' XGSTCopy is the sign-adjusted GST that feeds TranTaxAmt, so XGSTAmt can keep the value
    ''' passed to UpdateInvoiceLine.
    ''' </summary>
    Private XGSTCopy, XTrnAmt As Decimal
    Private XSpentID As Integer
    Private XTaxRMthd As String

    ''' <summary>
    ''' Under accrual basis this reads every bill in the date range, and XSourceUID is overwritten
    ''' with each bill's UID. Under cash basis it reads only the bill whose UID is passed in.
    ''' </summary>
    Private Sub ReadPurchMiscellaneousInvoices(ByRef XSourceUID As String)
        Dim serviceEntry1 As New MYOB.AccountRight.SDK.Services.Purchase.MiscellaneousBillService(APIConfig, Nothing, APITokens)
        Dim oPGCol As New Collection
        Dim oPG As Contracts.Version2.Purchase.MiscellaneousBill = New Contracts.Version2.Purchase.MiscellaneousBill
        Dim oPGSet As Contracts.Version2.PagedCollection(Of Contracts.Version2.Purchase.MiscellaneousBill)

        Try
            If CashBasis = 0 Then
                ' Strict gt and lt comparisons against dates one day outside the range make both
                ' the start and end dates count.
                sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Else
                sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            End If
            ' An exception on any page, including a later one, abandons the whole read and sets
            ' Okay to False, discarding pages already gathered.
            oPGSet = serviceEntry1.GetRange(APIDataFile, sX, APICredentials)
            For Each oPG In oPGSet.Items
                oPGCol.Add(oPG)
            Next
            While Not (oPGSet.NextPageLink Is Nothing)
                oPGSet = serviceEntry1.GetRange(APIDataFile, oPGSet.NextPageLink.Query, APICredentials)
                For Each oPG In oPGSet.Items
                    oPGCol.Add(oPG)
                Next
            End While
            Progress.Text = "Reading Miscellaneous Purchases"
        Catch ex As Exception
            sX = "No Purchase entries found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each oPG In oPGCol
            sXSrc = "PJM"
            sCardUID = oPG.Supplier.UID.ToString
            sXRef = oPG.Number

            sXDate = Left(oPG.Date, 10)
            TotalAmount = oPG.TotalAmount
            XTaxRMthd = "P"
            sXStatus = oPG.Status.ToString
            GSTAccount = 0

            ' LastSourceUID is cleared for every bill, so the closing payables block below runs
            ' once per bill unless XSourceUID is empty.
            LastSourceUID = ""

            ' On cash basis the dates come from sCashDate and the caller's UID is kept; on accrual
            ' basis the bill's own date and UID are used.
            If CashBasis <> 0 Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                XSourceUID = oPG.UID.ToString
            End If

            sXCatgyCode = ""
            Try
                sXCatgyCode = oPG.Category.DisplayID
            Catch ex As Exception
                sXCatgyCode = ""
            End Try
            ' With sJobCatFlag "C", a bill with no category is skipped entirely, including its
            ' payables line.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then Continue For
            sCrtItemUID = ""
            ' ReDim without Preserve zeroes the per-code GST totals for each bill.
            ReDim TranTaxAmt(TotLinkedTaxSub)
            For LineNbr = 0 To oPG.Lines.Count - 1
                If oPG.Lines(LineNbr).Total = 0 Then Continue For
                XLineID = oPG.Lines(LineNbr).RowID
                ' A line whose account cannot be read gets no posting and adds no GST.
                Try
                    sCrtAcUID = oPG.Lines(LineNbr).Account.UID.ToString
                    CheckGSTAccount()
                    sCrtAcCode = oPG.Lines(LineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try

                sXDescr = oPG.Lines(LineNbr).Description
                sXMemo = sXDescr
                Try
                    sCrtJobCode = UCase(oPG.Lines(LineNbr).Job.Number)
                Catch ex As Exception
                    sCrtJobCode = ""
                End Try

                ' A missing tax code gives a rate of 0, so the inclusive and exclusive amounts
                ' come out equal.
                Try
                    sCrtTaxCode = oPG.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                XTaxRMthd = "P"

                TrnTotal = oPG.Lines(LineNbr).Total
                sCrtLD = Left(sCrtAcCode, 1)
                ' Accounts whose code starts with 2, 3, 4 or 8 take the line total with its sign
                ' reversed.
                If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then TrnTotal = -TrnTotal

                ' At a 10 percent rate, an inclusive total of 110 gives 110 / 110 * 100 = 100
                ' exclusive, and an exclusive total of 100 gives 110 inclusive.
                If oPG.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If

                ' Both amounts are rounded before subtracting, so the GST is exactly the
                ' difference of the two rounded figures.
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                XGSTAmt = TrnInclAmt - TrnExclAmt
                XGSTCopy = XGSTAmt
                XTrnAmt = TrnExclAmt
                sCreditDebit = ""
                UpdateInvoiceLine()
                ' This flip comes after UpdateInvoiceLine, so the posted line keeps the signed
                ' GST. For a 2-prefixed account with 110 inclusive, XGSTAmt is -10 while the tax
                ' total receives +10.
                If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then XGSTCopy = -XGSTCopy
                If TaxCodesRead = False Then ReadTaxCodes(TotLinkedTaxSub)
                ' GST goes to the first linked code that matches, and a code with no match adds
                ' nothing.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) = TranTaxAmt(I) + XGSTCopy
                        Exit For
                    End If
                Next
            Next

            If XSourceUID <> LastSourceUID Then
                If LinkedAccountsRead = False Then ReadLinkedAccounts()
                ' The payables line posts the bill's full TotalAmount with no GST. sCreditDebit is
                ' then set to "C" for the per-code GST posting.
                sCrtAcCode = CompanyInfo.LinkedPayablesAcCode
                XTrnAmt = TotalAmount
                XGSTAmt = 0
                sCrtJobCode = ""
                sCreditDebit = ""
                UpdateInvoiceLine()
                sCreditDebit = "C"
                API_PostGST_Account("P", TranTaxAmt)

                LastSourceUID = XSourceUID
            End If
        Next

    End Sub

    Private Sub ReadInventoryAdjustment()
        Dim serviceEntry1 As New MYOB.AccountRight.SDK.Services.Inventory.InventoryAdjustmentService(APIConfig, Nothing, APITokens)
        Dim oPGCol As New Collection
        Dim oPG As Contracts.Version2.Inventory.InventoryAdjustment = New Contracts.Version2.Inventory.InventoryAdjustment
        Dim oPGSet As Contracts.Version2.PagedCollection(Of Contracts.Version2.Inventory.InventoryAdjustment)

        Try
            ' Adjustments always use the date-range filter, whatever CashBasis is.
            sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            oPGSet = serviceEntry1.GetRange(APIDataFile, sX, APICredentials)
            For Each oPG In oPGSet.Items
                oPGCol.Add(oPG)
            Next
            While Not (oPGSet.NextPageLink Is Nothing)
                oPGSet = serviceEntry1.GetRange(APIDataFile, oPGSet.NextPageLink.Query, APICredentials)
                For Each oPG In oPGSet.Items
                    oPGCol.Add(oPG)
                Next
            End While
            Progress.Text = "Reading Inventory Adjustments"
        Catch ex As Exception
            sX = "No transactions found"
            Okay = False
            Exit Sub
        End Try

        For Each oPG In oPGCol
            sXSrc = "IJ"
            sXDate = Left(oPG.Date, 10)
            sXRef = oPG.InventoryJournalNumber
            sTrnMemo = oPG.Memo
            '***************************************************************************************
            'THIS ONLY READS INVENTORY CHANGES
            '***************************************************************************************

            sX = XSourceUID

            XExchRate = 1
            XSpentID = 0
            Okay = True
            sCategoryCode = ""
            Try
                sCategoryCode = oPG.Category.DisplayID
            Catch ex As Exception
            End Try

            ' The totals restart for each adjustment, while MaxInvTrnSub keeps any growth from
            ' earlier adjustments.
            ReDim TranInv_Amt(MaxInvTrnSub)
            ReDim TranInv_ItemUID(MaxInvTrnSub)
            ReDim TranInv_Code(MaxInvTrnSub)
            TotInvTrnSub = 0

            For LineNbr = 0 To oPG.Lines.Count - 1
                If oPG.Lines(LineNbr).Amount = 0 Then Continue For ' If ZERO don't give a toss

                sCrtItemUID = oPG.Lines(LineNbr).Item.UID.ToString
                Try
                    sCrtAcCode = oPG.Lines(LineNbr).Account.DisplayID
                Catch ex As Exception
                    Continue For
                End Try
                sCrtLD = Left(sCrtAcCode, 1)

                Try
                    sTrnLineMemo = oPG.Lines(LineNbr).Memo
                Catch ex As Exception
                    sTrnLineMemo = ""
                End Try
                Try
                    sCrtJobCode = UCase(oPG.Lines(LineNbr).Job.Number)
                Catch ex As Exception
                    sCrtJobCode = ""
                End Try

                sCrtTaxCode = ""
                XTaxRMthd = ""
                If sTrnLineMemo <> "" Then
                    sXMemo = sTrnLineMemo
                Else
                    sXMemo = oPG.Memo
                End If

                TrnTotal = oPG.Lines(LineNbr).Amount
                TrnInclAmt = TrnTotal
                TrnExclAmt = TrnTotal
                XTrnAmt = TrnExclAmt
                XGSTAmt = 0
                XGSTCopy = XGSTAmt
                sCreditDebit = ""

                ' Negative lines post as positive amounts. The credit flag is set for 4 or 8
                ' accounts when the line is negative and for 5 or 6 accounts when it is positive.
                ' For example, -50 to a 5 account posts 50 with no flag.
                If TrnTotal < 0 Then
                    XTrnAmt = -XTrnAmt
                    If sCrtLD = "4" Or sCrtLD = "8" Then sCreditDebit = "C"
                Else
                    XTrnAmt = XTrnAmt
                    If sCrtLD = "5" Or sCrtLD = "6" Then sCreditDebit = "C"
                End If

                UpdateInvoiceLine()

                sCrtItemUID = oPG.Lines(LineNbr).Item.UID.ToString
                sX = oPG.Lines(LineNbr).Item.Number
                ' Only items that return an inventory account add to the per-account summary.
                NT_Get_ItemAccounts(sCrtItemUID, ItemUID, XInventoryAcCode, XIncomeAcCode, XCostofSalesAcCode, XExpenseAcCode, ItemRecsRead)
                If XInventoryAcCode <> "" Then
                    XTrnAmt = TrnTotal
                    XGSTAmt = 0
                    K = 0
                    ' A linear search adds the amount to a matching account's total and stops
                    ' early at the first empty code slot.
                    For I = 1 To TotInvTrnSub
                        If TranInv_Code(I) = XInventoryAcCode Then
                            TranInv_Amt(I) = TranInv_Amt(I) + XTrnAmt
                            K = I
                            Exit For
                        Else
                            If TranInv_Code(I) = "" Then Exit For
                        End If
                    Next
                    If K = 0 Then
                        TotInvTrnSub = TotInvTrnSub + 1
                        ' When the count passes the bound, the arrays grow by 20 with Preserve so
                        ' earlier totals survive.
                        If TotInvTrnSub > MaxInvTrnSub Then
                            MaxInvTrnSub = MaxInvTrnSub + 20
                            ReDim Preserve TranInv_Code(MaxInvTrnSub)
                            ReDim Preserve TranInv_Amt(MaxInvTrnSub)
                        End If
                        TranInv_Code(TotInvTrnSub) = XInventoryAcCode
                        TranInv_Amt(TotInvTrnSub) = XTrnAmt
                    End If
                Else
                    XAmt = 0
                    XTrnAmt = 0
                End If
            Next

            ' One posting is made per inventory account from its signed net total. Lines of 30 and
            ' -80 to one account net to -50, which posts as 50 flagged "C".
            For TrnSub = 1 To TotInvTrnSub
                sCrtAcCode = TranInv_Code(TrnSub)
                XTrnAmt = TranInv_Amt(TrnSub)
                sXMemo = oPG.Memo
                sCrtTaxCode = ""
                sCreditDebit = ""
                If XTrnAmt < 0 Then
                    XTrnAmt = -XTrnAmt
                    sCreditDebit = "C"
                End If
                UpdateInvoiceLine()
            Next

        Next


    End Sub


End Module
