' Reads item sale invoices for the selected date range from the AccountRight API and turns each
' qualifying invoice line into values for DT_UpdateSimpleArrays. The work runs in two passes. The
' first pass pages through the API and gathers every invoice into a Collection. The second pass
' walks that collection with a progress bar, applies filters chosen by RptNo, and fills the
' module-level variables for one line at a time. DT_UpdateSimpleArrays is then called once per
' surviving line, so those variables must all be set before that call.
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.Drawing.Printing
Imports MoneyBinField = System.String
Imports MoneyBin = System.Decimal
Imports Newtonsoft.Json
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports System.Net.Http
Imports System.Net.Http.Headers


Partial Module CommonRoutines

    ''' <summary>
    ''' Several outcomes are reported through shared state. Okay is set to False and the sub exits
    ''' if any API page fails, and CheckValOH collects the tax-exclusive totals for REORDER.
    ''' </summary>
    Public Sub ReadSimpleItemSales()

        Dim MYOBDataE As Collection = New Collection


        ' === Create Item Invoice Service
        Dim service As MYOB.AccountRight.SDK.Services.Sale.ItemInvoiceService = New ItemInvoiceService(APIConfig, Nothing, APITokens)
        Dim ItemInvoice As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice
        Dim ItemInvoiceCollection As PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice)

        ReadingDBase.Msg.Text = "Requesting Item Invoice details ..."
        ReadingDBase.Show()

        ' === Commence Item Invoice reading loop ==============================

        PageTopV = 200  ' for MYOB APIs, only 200 records can be read at a time
        ' PageSkipV starts one page before zero so that the first pass of the loop asks for skip
        ' 0, then 200, 400 and so on.
        PageSkipV = -200

        Do
            Try
                PageSkipV = PageSkipV + 200  ' skip to next 200 records
                ' The upper bound uses "less than the day after the To date", so invoices on the
                ' To date itself are included.
                sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'&$top=" & PageTopV & "&$skip=" & PageSkipV
                ItemInvoiceCollection = service.GetRange(APIDataFile, sX, APICredentials)
                ' The loop ends on the first page that returns no items.
                If ItemInvoiceCollection.Items.Count = 0 Then Exit Do
                For Each ItemInvoice In ItemInvoiceCollection.Items
                    MYOBDataE.Add(ItemInvoice)  ' add Sale.ItemInvoice object to the collection
                Next

            Catch ex As Exception
                ' On any API error, nothing already collected is processed.
                ReadingDBase.Close()
                sX = "Error reading Item Invoices: " & ex.Message
                iMsgR = MsgBox(sX)
                Okay = False
                Exit Sub
            End Try
        Loop
        Dim w As Short = 0

        ReadingDBase.Close()

        For Each ItemInvoice In MYOBDataE  ' loop through the collection, one InvoiceDetail at a time
            ' The progress bar is set up only for the first invoice, and its maximum is the number
            ' of invoices collected.
            If w = 0 Then
                With Progress
                    .PBar.Minimum = 0
                    .PBar.Maximum = MYOBDataE.Count
                    .Text = "Reading Item Invoices ..."
                    .Show()
                End With
                ProgressShowing = True
            End If

            Okay = True

            ' For every other report, the invoice must match a loaded customer. When
            ' CustLoadedByID is False, CardSub stays 0, so every invoice is skipped.
            If RptNo <> "INVLCN" And RptNo <> "INVTFR" And RptNo <> "REORDER" Then
                sCardUID = ItemInvoice.Customer.UID.ToString
                CardSub = 0
                If CustLoadedByID Then CardSub = BinarySearch(DT_CardUID, sCardUID, TotCustSub)
                If CardSub < 1 Then GoTo NextDetail
                sX = DT_CustName(CardSub)
            End If

            sXDate = ItemInvoice.Date
            sXPONbr = ItemInvoice.CustomerPurchaseOrderNumber
            sXRef = ItemInvoice.Number
            sXComment = ItemInvoice.Comment
            sXMemo = ItemInvoice.JournalMemo
            sXTypeID = "SI"
            sXSrc = "SJII"
            sXStatus = ItemInvoice.Status.ToString
            Try
                ' A missing Category throws here and leaves the category code empty.
                sXCatgyCode = ItemInvoice.Category.DisplayID
            Catch ex As Exception
                sXCatgyCode = ""
            End Try

            ' With a category selected, SALECSP keeps only invoices in that category.
            If RptNo = "SALECSP" Then
                If SelectedCatgySub > 0 Then
                    If sXCatgyCode <> SelectedCatgyCode Then GoTo NextDetail
                End If
            End If

            XExchRate = 1D
            If XExchRate = 0.0 Then XExchRate = 1.0 ' just in case
            TotV = ItemInvoice.TotalAmount
            XTotalLines = ItemInvoice.TotalAmount - ItemInvoice.TotalTax
            XTotalTax = ItemInvoice.TotalTax

            ' Locations are loaded on demand the first time they are needed.
            If LocationsHaveBeenRead = False Then GetLocations(TotLocnSub, MaxLocnSub)

            For LineNbr = 0 To ItemInvoice.Lines.Count - 1
                If ItemInvoice.Lines(LineNbr).Total = 0 Then GoTo NextLine  ' skip comment lines
                If Left(ItemInvoice.Lines(LineNbr).Type.ToString, 1) <> "T" Then GoTo NextLine  ' looking for Type "T" lines
                ' The item account lookup is skipped for REORDER, and any failure in it drops the
                ' line.
                If RptNo <> "REORDER" Then
                    Try
                        sCrtItemUID = ItemInvoice.Lines(LineNbr).Item.UID.ToString
                        GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                        sCrtItemCode = DataTransfer.ItemCode(ItemSub)
                    Catch exx As Exception
                        GoTo NextLine
                    End Try
                End If

                ' When suppliers are being selected, INVTFR keeps only lines whose item supplier
                ' is found and marked as selected.
                If RptNo = "INVTFR" And SelectSupplier Then
                    sCrtUID = DataTransfer.ItemSupplierUID(ItemSub)
                    SupplSub = BinarySearch(DataTransfer.ArySupplUID, sCrtUID, TotSupplSub)
                    If SupplSub < 1 Or Not AryTBItemSelected(SupplSub) Then GoTo NextLine
                    sX = DataTransfer.ArySupplName(SupplSub)
                End If

                Try
                    ' A quantity that cannot be converted counts as zero instead of dropping the
                    ' line.
                    XQty = Convert.ToDouble(ItemInvoice.Lines(LineNbr).ShipQuantity)
                Catch ex As Exception
                    XQty = 0.0
                End Try

                Try
                    sX = ItemInvoice.Lines(LineNbr).Location.Identifier

                    LocnSub = 0
                    ' This is a linear search that takes the first matching location code. A
                    ' missing Location leaves LocnSub at 0.
                    For I = 1 To TotLocnSub
                        If DataTransfer.Locn_Code(I) = sX Then
                            LocnSub = I
                            Exit For
                        End If
                    Next
                Catch exx As Exception
                    LocnSub = 0
                End Try

                AcSub = 0
                sCrtJobCode = ""
                TrnInclAmt = 0
                TrnExclAmt = 0
                Try
                    ' The job number is upper-cased before it is compared. A line without a job
                    ' gets an empty code and JobSub 0.
                    sCrtJobCode = UCase(ItemInvoice.Lines(LineNbr).Job.Number)
                    JobSub = 0
                    For I = 1 To TotJobSub
                        If sCrtJobCode = DataTransfer.JobCode(I) Then
                            JobSub = I
                            Exit For
                        End If
                    Next
                Catch exx As Exception
                    sCrtJobCode = ""
                    JobSub = 0
                End Try

                ' JBTRN keeps only lines whose job is found in the loaded job list.
                If RptNo = "JBTRN" And (sCrtJobCode = "" Or JobSub = 0) Then GoTo NextLine
                Try
                    sCrtAcCode = sIncomeAcCode
                    AcSub = BinarySearch(DataTransfer.AcCode, sCrtAcCode, TotAcSub)
                Catch exx As Exception
                    AcSub = 0
                End Try

                sXDescr = ItemInvoice.Lines(LineNbr).Description
                ' A line description replaces the memo; a line with none takes the journal memo.
                If sXDescr <> "" Then sXMemo = sXDescr Else sXMemo = ItemInvoice.JournalMemo

                Try
                    sCrtTaxCode = ItemInvoice.Lines(LineNbr).TaxCode.Code
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch exx As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0D
                End Try

                ' Both amounts are derived from the line total using XTaxRate as a percentage. For
                ' example, a tax-inclusive 110 at rate 10 gives 110 / 110 × 100 = 100 exclusive,
                ' and a tax-exclusive 100 gives 100 × 110 / 100 = 110 inclusive.
                TrnTotal = ItemInvoice.Lines(LineNbr).Total
                If ItemInvoice.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = TrnInclAmt / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                XCOS = ItemInvoice.Lines(LineNbr).CostOfGoodsSold
                XPrice = ItemInvoice.Lines(LineNbr).UnitPrice

                ' XExchRate is fixed at 1, so the foreign amounts repeat the local calculation.
                ' The unit price is additionally brought to its tax-exclusive value when the
                ' invoice is tax-inclusive.
                ForeignCOS = 0D
                ForeignLineTotal = TrnTotal
                If ItemInvoice.IsTaxInclusive Then
                    ForeignInclAmt = ForeignLineTotal
                    ForeignExclAmt = ForeignLineTotal / (100 + XTaxRate) * 100
                    ForeignUnitPrice = XPrice / (100 + XTaxRate) * 100
                Else
                    ForeignInclAmt = ForeignLineTotal * (100 + XTaxRate) / 100
                    ForeignExclAmt = ForeignLineTotal
                    ForeignUnitPrice = XPrice
                End If
                Roundup(ForeignInclAmt, 2)
                Roundup(ForeignExclAmt, 2)
                ' Tax is the difference of the two amounts after Roundup has been applied to each,
                ' so 110 and 100 give 10.
                ForeignGST = ForeignInclAmt - ForeignExclAmt

                ' For REORDER, the line's tax-exclusive value is added to CheckValOH.
                If RptNo = "REORDER" Then
                    CheckValOH = CheckValOH + TrnExclAmt
                End If

                ' Every shared line variable set above is in place at this call.
                DT_UpdateSimpleArrays()

NextLine:   Next
NextDetail:
            ' Invoices skipped through NextDetail still advance the progress bar. Pressing Escape
            ' stops the pass early.
            w = w + 1
            Progress.PBar.Value = w
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For
        Next
        ' If no invoices were collected, the progress form was never shown, so this block is
        ' skipped.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

End Module
