' Fetches item purchase bills dated within a set period from the AccountRight API, then turns each
' bill line into purchase records. It reads every page of results into a collection first, then
' walks each bill and its lines. Freight and line amounts are split into tax-exclusive and
' tax-inclusive values, in local and foreign currency. Lines with an expense account are passed to
' DT_UpdatePurchaseArrays. The method shares all its working values through module-level
' variables, so sAPIFromDate, sAPIToDatePlusOne and the supplier and job tables must be filled
' before it is called.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services

Partial Module CommonRoutines

    Public Sub ReadAPI_Item_Purchase_Invoices()
        ' Totals and the purchase arrays are reset so that figures from an earlier run are not
        ' added to this one.
        TotPurchSub = 0
        MaxPurchSub = 0
        Call DT_ResetPurchArrays()
        ReadingDBase.Msg.Text = "Requesting Item Purchase details ..."
        ReadingDBase.Show()

        RecCount = 0
        Dim purchasePageOfItemBills As Contracts.Version2.PagedCollection(Of Contracts.Version2.Purchase.ItemBill)
        Dim itemBillService As New MYOB.AccountRight.SDK.Services.Purchase.ItemBillService(APIConfig, Nothing, APITokens)
        Dim Transactions As New Collection
        Dim oneItemBill As New Contracts.Version2.Purchase.ItemBill

        Try
            ' The filter takes bills on or after the start date and before the day after the end
            ' date, so bills dated on the last day are included.
            sX = "?$filter=Date ge datetime'" + sAPIFromDate + "' and Date lt datetime'" + sAPIToDatePlusOne + "'"
            purchasePageOfItemBills = itemBillService.GetRange(APIDataFile, sX, APICredentials)
            For Each oneItemBill In purchasePageOfItemBills.Items
                Transactions.Add(oneItemBill)
            Next

            ' Later pages come from the query part of NextPageLink, and the loop stops when no
            ' link is returned.
            While purchasePageOfItemBills.NextPageLink IsNot Nothing
                purchasePageOfItemBills = itemBillService.GetRange(APIDataFile, purchasePageOfItemBills.NextPageLink.Query, APICredentials)

                For Each oneItemBill In purchasePageOfItemBills.Items
                    Transactions.Add(oneItemBill)
                Next
            End While
        Catch ex As Exception
            ' A failure on any page, not only on an empty result, shows this message and sets Okay
            ' to False; pages already read are dropped.
            sX = "No transactions found"
            iMsgR = MsgBox(sX)
            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        RecCount = 0
        ReadingDBase.Close()
        For Each oneItemBill In Transactions

            ' The progress form is opened on the first bill, so its maximum can be set to the
            ' number of bills fetched.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Maximum = Transactions.Count
                Progress.Text = "Reading Item Purchase Bills ..."
                Progress.Show()
                ProgressShowing = True
            End If

            sJournalType = "Purchase"
            sCrtRef = oneItemBill.Number
            sCrtUID = oneItemBill.UID.ToString

            XCardUID = oneItemBill.Supplier.UID.ToString
            ' XCardSub is the position that BinarySearch returns for the supplier UID in
            ' ArySupplUID, searched up to TotSupplSub.
            XCardSub = BinarySearch(ArySupplUID, XCardUID, TotSupplSub)

            sXDate = Strings.Left(oneItemBill.Date, 10)
            sCrtInvNo = oneItemBill.Number
            ' If the bill has no freight tax code, the exception path leaves the code empty and
            ' the rate at 0, so freight is not grossed up.
            Try
                sCrtTaxCode = oneItemBill.FreightTaxCode.Code
                Call GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try

            TotV = oneItemBill.Freight
            ' Example at rate 10: inclusive freight of 110 gives an exclusive value of 110 / 110 *
            ' 100 = 100, and exclusive freight of 100 gives 100 * 110 / 100 = 110.
            If oneItemBill.IsTaxInclusive = True Then
                FreightInclAmt = oneItemBill.Freight
                FreightExclAmt = TotV / (100 + XTaxRate) * 100
            Else
                FreightInclAmt = TotV * (100 + XTaxRate) / 100
                FreightExclAmt = oneItemBill.Freight
            End If

            Call Roundup(FreightInclAmt, 2)
            Call Roundup(FreightExclAmt, 2)
            XFreight = FreightExclAmt

            Try
                ForeignCode = oneItemBill.ForeignCurrency.Code
                ForeignBalanceDue = oneItemBill.BalanceDueAmountForeign
                ForeignTotal = oneItemBill.TotalAmountForeign
                ForeignFreight = oneItemBill.FreightForeign
                ForeignTax = oneItemBill.TotalTaxForeign
            Catch ex As Exception
                ForeignCode = ""
                ForeignBalanceDue = 0
                ForeignTotal = 0
                ForeignFreight = 0
                ForeignTax = 0
            End Try

            Try
                ' A bill whose Lines cannot be counted is skipped, but it still moves the progress
                ' bar on at NextBill.
                N = oneItemBill.Lines.Count
            Catch ex As Exception
                GoTo NextBill
            End Try

            For LineNbr = 0 To oneItemBill.Lines.Count - 1
                ' Only lines whose type text starts with "T" are processed; all others are
                ' skipped.
                If Left(oneItemBill.Lines(LineNbr).Type.ToString, 1) <> "T" Then Continue For

                Try
                    sCrtItemUID = oneItemBill.Lines(LineNbr).Item.UID.ToString
                Catch ex As Exception
                    sCrtItemUID = ""
                End Try

                Call GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                XItemSub = ItemSub

                Try
                    sCrtJobCode = UCase(oneItemBill.Lines(LineNbr).Job.Number)
                    JobSub = 0
                    ' The job number is matched by a linear scan of JobCode(1..TotJobSub); JobSub
                    ' stays 0 when there is no match or no job.
                    For I = 1 To TotJobSub
                        If sCrtJobCode = JobCode(I) Then
                            JobSub = I
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    sCrtJobCode = ""
                    JobSub = 0
                End Try

                sCrtDescr = oneItemBill.Lines(LineNbr).Description

                XQty = oneItemBill.Lines(LineNbr).BillQuantity

                XPrice = oneItemBill.Lines(LineNbr).UnitPrice

                XDiscount = oneItemBill.Lines(LineNbr).DiscountPercent

                Try
                    sCrtTaxCode = oneItemBill.Lines(LineNbr).TaxCode.Code
                    Call GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                TrnTotal = oneItemBill.Lines(LineNbr).Total
                ' On tax-inclusive bills the unit price is also cut to its exclusive value, so
                ' XPrice is always exclusive when it is stored.
                If oneItemBill.IsTaxInclusive = True Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                    XPrice = XPrice / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If

                Call Roundup(TrnInclAmt, 2)
                Call Roundup(TrnExclAmt, 2)
                Call Roundup(XPrice, 2)

                ForeignCOS = 0
                ' Missing foreign values set the foreign amounts to zero, so the conversion below
                ' then gives zeros.
                Try
                    ForeignUnitPrice = oneItemBill.Lines(LineNbr).UnitPriceForeign
                    ForeignDiscount = oneItemBill.Lines(LineNbr).DiscountPercent
                    ForeignLineTotal = oneItemBill.Lines(LineNbr).TotalForeign
                Catch ex As Exception
                    ForeignUnitPrice = 0
                    ForeignDiscount = 0
                    ForeignLineTotal = 0
                End Try

                If oneItemBill.IsTaxInclusive = True Then
                    ForeignInclAmt = ForeignLineTotal
                    ForeignExclAmt = ForeignLineTotal / (100 + XTaxRate) * 100
                    ForeignUnitPrice = ForeignUnitPrice / (100 + XTaxRate) * 100
                Else
                    ForeignInclAmt = ForeignLineTotal * (100 + XTaxRate) / 100
                    ForeignExclAmt = ForeignLineTotal
                End If

                Call Roundup(ForeignInclAmt, 2)
                Call Roundup(ForeignExclAmt, 2)

                ' The foreign tax is taken from the rounded amounts, so it matches the two stored
                ' figures exactly.
                ForeignGST = ForeignInclAmt - ForeignExclAmt

                ' Lines whose item has no expense account are not recorded. A positive exclusive
                ' amount is a debit, and zero or a negative amount is marked as a credit.
                If sExpenseAcCode <> "" Then
                    sCrtAcCode = sExpenseAcCode
                    XAmount = TrnExclAmt
                    If XAmount > 0 Then
                        IsCreditValue = False
                    Else
                        IsCreditValue = True
                    End If

                    XSourceUID = oneItemBill.UID.ToString
                    sXDate = Strings.Left(oneItemBill.Date, 10)
                    sXMemo = oneItemBill.JournalMemo
                    sXDescr = oneItemBill.Lines(LineNbr).Description

                    Call DT_UpdatePurchaseArrays()
                End If
            Next

' Reached both after the last line of a bill and through the GoTo for a bill with no lines.
NextBill:
            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
        Next

        ReadingDBase.Close()
        ' The progress form exists only if at least one bill was read, so it is hidden only in
        ' that case.
        If ProgressShowing = True Then
            Progress.Hide()                 ' This is needed, as otherwise the process bar (half full) remains on screen
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

End Module
