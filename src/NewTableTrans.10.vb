' Reads service bills from the AccountRight company file through the MYOB SDK and posts each one
' as transaction lines, using module-level variables as the hand-off to UpdateInvoiceLine. Every
' page of results is gathered first; posting starts only after that. For each bill, every nonzero
' line is posted, then any freight, then one payables line for the bill total. GST is summed per
' linked tax code and passed to API_PostGST_Account. Each shared variable that UpdateInvoiceLine
' reads must be set before it is called, so the order of assignments within each block matters.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Data.Odbc
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Query
Imports MYOB.AccountRight.SDK.Validation
Imports MYOB.AccountRight.SDK.Extensions
Imports AccountRight_SDK_Example_Console
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Module NewTableTrans


    ''' <summary>
    ''' XSourceUID is passed ByRef. In cash-basis mode it supplies the single bill UID to fetch.
    ''' Otherwise it is overwritten with each bill's UID, so the caller sees the last bill's UID.
    ''' </summary>
    Private Sub ReadPurchServiceInvoices(ByRef XSourceUID As String)
        ' Next read the Purchases to the data file for Service Bills only

        Dim CurrentPage As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of Purchase.ServiceBill)
        Dim BillSvce As MYOB.AccountRight.SDK.Services.Purchase.ServiceBillService

        BillSvce = New MYOB.AccountRight.SDK.Services.Purchase.ServiceBillService(AllCommonStuff.APIConfig, Nothing, AllCommonStuff.APITokens)
        Dim allBills As New Collection
        Dim listbill As New Purchase.ServiceBill
        Try
            If Not CashBasis Then
                ' gt and lt are strict comparisons, so bills dated exactly on either bound value
                ' are excluded.
                sX = "?$filter=Date gt datetime'" & sAPIFromDateLessOne & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Else
                sX = "?$filter=UID eq guid'" & XSourceUID & "'"
            End If
            CurrentPage = BillSvce.GetRange(APIDataFile, sX, APICredentials)
            For Each listbill In CurrentPage.Items
                allBills.Add(listbill)
            Next
            ' Follows NextPageLink until the service returns no further page, so every matching
            ' bill is collected before posting begins.
            Do While CurrentPage.NextPageLink IsNot Nothing
                CurrentPage = BillSvce.GetRange(APIDataFile, CurrentPage.NextPageLink.Query, APICredentials)
                For Each listbill In CurrentPage.Items
                    allBills.Add(listbill)
                Next
            Loop
            Progress.Text = "Reading Service Purchases"
        Catch
            sX = "No Purchase entries found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each list_bill As Purchase.ServiceBill In allBills
            ' sXSrc is set to Purchases Services "PJS"
            sXSrc = "PJS"
            sCardUID = list_bill.Supplier.UID.ToString
            sXRef = list_bill.Number
            ' Keeps the first 10 characters of the date's string form.
            sXDate = Left(list_bill.Date, 10)
            TotalAmount = list_bill.TotalAmount
            XTaxRMthd = "P"
            sXStatus = list_bill.Status.ToString
            GSTAccount = 0
            ' Reset for every bill, so the test near the end of the bill compares XSourceUID
            ' against an empty string.
            LastSourceUID = ""
            If CashBasis Then
                sXDate = sCashDate
                sXDatePaid = sCashDate
            Else
                XSourceUID = list_bill.UID.ToString
            End If
            sXCatgyCode = ""
            Try
                sXCatgyCode = list_bill.Category.DisplayID
            Catch
                sXCatgyCode = ""    '# Category not allocated to Invoice
            End Try

            ' When sJobCatFlag is "C", a bill with no category is skipped entirely and nothing is
            ' posted for it.
            If sJobCatFlag = "C" And sXCatgyCode = "" Then GoTo TrnEndS
            sCrtItemUID = ""

            If TaxCodesRead = False Then ReadTaxCodes(TotLinkedTaxSub)
            ' ReDim clears the per-bill tax totals. The loops below use indexes 1 to
            ' TotLinkedTaxSub.
            ReDim TranTaxAmt(TotLinkedTaxSub)

            For LineNbr = 0 To list_bill.Lines.Count - 1
                ' Lines with a zero total are skipped. So are lines whose account cannot be read.
                If list_bill.Lines.ElementAtOrDefault(LineNbr).Total = 0 Then GoTo SkipLines
                XLineID = list_bill.Lines.ElementAtOrDefault(LineNbr).RowID
                '# Get account to be posted to

                Try
                    sCrtAcCode = list_bill.Lines.ElementAtOrDefault(LineNbr).Account.DisplayID
                    sCrtAcUID = list_bill.Lines.ElementAtOrDefault(LineNbr).Account.UID.ToString
                    CheckGSTAccount()
                Catch s As Exception
                    GoTo SkipLines
                End Try

                sXDescr = list_bill.Lines.ElementAtOrDefault(LineNbr).Description
                sXMemo = sXDescr

                Try
                    sCrtJobCode = UCase(list_bill.Lines.ElementAtOrDefault(LineNbr).Job.Number)
                Catch
                    sCrtJobCode = ""
                End Try

                Try
                    sCrtTaxCode = list_bill.Lines.ElementAtOrDefault(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch s As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                XTaxRMthd = "P"
                TrnTotal = list_bill.Lines.ElementAtOrDefault(LineNbr).Total

                sCrtLD = Left(sCrtAcCode, 1)

                ' Accounts whose code starts with 2, 3, 4 or 8 have their sign flipped. For
                ' example, a total of 110 on account 4-1000 becomes -110.
                If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then
                    TrnTotal = -TrnTotal
                End If

                If list_bill.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    ' With an inclusive total of 110 and a rate of 10, the exclusive amount is
                    ' 110/110*100 = 100. With an exclusive total of 100, the inclusive amount is
                    ' 110.
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)
                ' GST is taken from the two rounded amounts, so the exclusive amount plus GST
                ' always equals the inclusive amount to the cent.
                XGSTAmt = TrnInclAmt - TrnExclAmt

                XGSTCopy = XGSTAmt
                XTrnAmt = TrnExclAmt

                sCreditDebit = ""
                UpdateInvoiceLine()

                ' TrnTotal was already negated for these accounts, so this second negation gives
                ' the tax total the bill's original sign. UpdateInvoiceLine has already received
                ' the negated figure.
                If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then
                    XGSTCopy = -XGSTCopy
                End If

                If TaxCodesRead = False Then ReadTaxCodes(TotLinkedTaxSub)

                ' Adds the GST to the first linked tax code that matches. A tax code with no match
                ' is not accumulated.
                For I = 1 To TotLinkedTaxSub
                    If LinkedGSTCode(I) = sCrtTaxCode Then
                        TranTaxAmt(I) += XGSTCopy
                        Exit For
                    End If
                Next

SkipLines:
            Next

            '#                Freight amount

            TrnTotal = list_bill.Freight.Value
            ' Zero freight jumps past the freight posting.
            If TrnTotal = 0 Then GoTo FreightZero

            Try
                sCrtTaxCode = list_bill.FreightTaxCode.Code
                GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
            Catch s As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try
            If list_bill.IsTaxInclusive Then
                TrnInclAmt = TrnTotal
                TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
            Else
                TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                TrnExclAmt = TrnTotal
            End If
            Roundup(TrnInclAmt, 2)
            Roundup(TrnExclAmt, 2)

            If LinkedAccountsRead = False Then ReadLinkedAccounts()
            ' Freight goes to the linked payables freight account, with no job and no sign flip.
            sCrtAcCode = CompanyInfo.LinkedPayablesFreightAcCode
            XTrnAmt = TrnExclAmt
            XGSTAmt = TrnInclAmt - TrnExclAmt

            Roundup(XGSTAmt, 2)
            For I = 1 To TotLinkedTaxSub
                If LinkedGSTCode(I) = sCrtTaxCode Then
                    TranTaxAmt(I) += XGSTAmt
                    Exit For
                End If
            Next
            sCrtJobCode = ""
            sCrtItemUID = ""

            sCreditDebit = ""
            UpdateInvoiceLine()
FreightZero:

            ' Posts the bill total to the linked payables account with zero GST. Then the
            ' accumulated per-code GST is posted with sCreditDebit set to "C".
            If XSourceUID <> LastSourceUID Then

                If LinkedAccountsRead = False Then ReadLinkedAccounts()

                sCrtAcCode = CompanyInfo.LinkedPayablesAcCode
                XTrnAmt = TotalAmount   '# amount
                XGSTAmt = 0
                sCrtJobCode = ""
                sCreditDebit = ""
                UpdateInvoiceLine()
                '#                      update GST table by GST code used and amount by tax rate
                sCreditDebit = "C"
                API_PostGST_Account("P", TranTaxAmt)
                ' Records this bill as processed for the comparison above.
                LastSourceUID = XSourceUID
            End If

TrnEndS:
        Next

    End Sub

End Module
