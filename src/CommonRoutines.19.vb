Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Services.Sale

Partial Module CommonRoutines

    Public Sub ReadSimplePurchaseItemOrders()

        Dim Invs As New ItemPurchaseOrderService(APIConfig, Nothing, APITokens)
        Dim InvPage As PagedCollection(Of ItemPurchaseOrder)

        Dim ColInv As Collection = New Collection
        Dim Inv As New ItemPurchaseOrder

        ReadingDBase.Msg.Text = "Requesting Item Purchase Orders ..."
        ReadingDBase.Show()
        RecCount = 0
        Try
            ' The range is from the start date up to but not including the day after the end date,
            ' so orders on the final day are included whatever their time of day.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate _
               & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            InvPage = Invs.GetRange(APIDataFile, sX, APICredentials, Nothing)
            For Each Inv In InvPage.Items
                ColInv.Add(Inv)
            Next
            ' Every page is collected before any order is processed, so the progress bar maximum
            ' can be the total count of orders.
            While InvPage.NextPageLink IsNot Nothing
                InvPage = Invs.GetRange(APIDataFile, InvPage.NextPageLink.Query, APICredentials, Nothing)
                For Each Inv In InvPage.Items
                    ColInv.Add(Inv)
                Next
            End While
        Catch ex As Exception
            ' Any failure during paging discards the pages already read. Okay = False reports the
            ' failure to the caller, and the reading form is closed before leaving.
            sX = "Error while reading Item Purchase Orders: " & vbNewLine
            sX = sX & InterpretMYOBException(ex)
            MessageBox.Show(sX, "An Error has occured ")
            Okay = False
            ReadingDBase.Close()
            Exit Sub
        End Try
        ReadingDBase.Close()

        For Each Inv In ColInv
            ' RecCount is reset to 0 before the loop and rises once per order, so this setup runs
            ' only on the first order.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = ColInv.Count
                Progress.Text = "Reading Item Purchase Orders ..."
                Progress.Show()
                ProgressShowing = True
                EventInterval = Int(InvPage.Count / EventItems)
                If EventInterval < 1 Then EventInterval = 1
            End If

            ' For INVLCN the supplier lookup is skipped. For other reports, an order whose
            ' supplier is not in the supplier table is dropped entirely, but it still counts
            ' towards progress.
            If RptNo <> "INVLCN" Then
                ' Set XCardUID only when there is a Card for the transaction
                XCardUID = DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder).Supplier.UID.ToString

                ' Check if the Card exists - locate the Card-Table Sub-Subscript
                CardSub = BinarySearch(DataTransfer.ArySupplUID, XCardUID, TotSupplSub)
                ' Cards do not allow children, so no Parent can exist, 
                ' hence no parent Sub-Subscript

                ' Skip Transaction if the Card does not exist on the file
                If CardSub < 1 Then   'Invalid Card ID -
                    'Skip Card does not exist and there are no parent entries
                    GoTo NextInvoice
                End If
            End If

            sXTypeID = "PO"
            sXSrc = "PJIO"
            sXRef = DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder).Number
            sCrtUID = Inv.UID.ToString                   ' unique ID of the MYOB Purchase Order
            sXDate = Left(DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder).Date, 10)
            sXRef = DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder).Number
            ' Reference No.- max 20 characters
            sXMemo = DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder).JournalMemo       ' Description - max 255 characters
            sXStatus = DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder).Status.ToString
            sXSupplInv = DirectCast(Inv, MYOB.AccountRight.SDK.Contracts.Version2.Purchase.PurchaseOrder). _
                                     SupplierInvoiceNumber

            If Not LocationsHaveBeenRead Then
                Call GetLocations(TotLocnSub, MaxLocnSub) ' Read MYOB Locations 
            End If

            ' Only lines whose type starts with "T" are written.
            For LineNbr = 0 To Inv.Lines.Count - 1

                ' ============== Skip the Line if it is not a Transaction line ========
                If Left(DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)).Lines(LineNbr).Type.ToString, 1) <> "T" Then
                    Continue For
                End If

                ' ============== Locate the Job in the Table ==============================
                Try
                    ' A line with no job goes to the Catch and gets an empty code. The table
                    ' search compares against the upper-cased number, so JobCode entries only
                    ' match when stored in upper case.
                    sCrtJobCode = UCase(DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)).
                                                 Lines(LineNbr).Job.Number)
                    JobSub = 0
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

                ' The JBTRN report drops lines that have no job or whose job is not in the table.
                If RptNo = "JBTRN" _
                        And (sCrtJobCode = "" Or JobSub < 1) Then
                    Continue For
                End If

                ' ============================== Get Inventory Item ================================
                ' Locate the Item's Inventory Account Code
                Try
                    sCrtItemUID = DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)). _
                                  Lines(LineNbr).Item.UID.ToString 'See if this transaction includes an Item
                Catch ex As Exception
                    sCrtItemUID = "" 'No Item, the Inventory account will be the default for the MCO
                End Try

                Call GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, _
                          sExpenseAcCode, sInventoryAcCode)
                ItemSub = ItemSub

                Try
                    ' A missing or unconvertible bill quantity becomes 0 rather than stopping the
                    ' read.
                    XQty = Convert.ToDouble(DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)). _
                                            Lines(LineNbr).BillQuantity)

                Catch ex As Exception
                    XQty = 0
                End Try

                Try
                    sX = DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)). _
                                Lines(LineNbr).Location.Identifier
                    LocnSub = 0
                    For I = 1 To TotLocnSub
                        ' Location identifiers must match exactly, including case. An unmatched or
                        ' missing location leaves LocnSub at 0.
                        If Locn_Code(I) = sX Then
                            LocnSub = I
                            Exit For
                        End If
                    Next

                Catch ex As Exception

                    LocnSub = 0
                End Try

                ' These are reset for every line, so INVLCN lines reach DT_UpdateSimpleArrays with
                ' zero amounts and no account.
                AcSub = 0
                sCrtJobCode = ""

                TrnInclAmt = 0
                TrnExclAmt = 0

                ' MCO only post costing for Item Receipts
                '   The Item Invoices cannot be posted 
                '   So the following codes apply only to Item Receipts and Inventory Adjustments

                If RptNo <> "INVLCN" Then

                    ' sXInventory selects the inventory or expense account. A line whose account
                    ' is not in the table is not written.
                    If sXInventory = "Y" Then
                        sCrtAcCode = sInventoryAcCode
                        AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                    Else
                        sCrtAcCode = sExpenseAcCode
                        AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                    End If

                    ' Get the Account Sub-Subscript
                    If AcSub < 1 Then
                        Continue For
                    End If

                    sXDescr = (DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)).
                               Lines(LineNbr)).Description

                    ' sXMemo is not restored between lines, so a line with an empty description
                    ' keeps the memo from the line before it.
                    If sXDescr <> "" Then
                        sXMemo = sXDescr
                    End If

                    Try
                        sCrtTaxCode = (DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)).
                                       Lines(LineNbr)).TaxCode.Code
                        Call GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch ex As Exception
                        sCrtTaxCode = ""
                        ' A missing tax code gives a rate of 0, which makes the amounts including
                        ' and excluding tax equal.
                        XTaxRate = 0
                    End Try

                    ' For MCO  the line total INCLUDES the Item- Cost, not just the Freight charges
                    ' So all the code changes for the Freight Charges is no longer applicable
                    TrnTotal = (DirectCast(Inv, PurchaseOrderWithLines(Of ItemPurchaseOrderLine)).
                                Lines(LineNbr)).Total

                    If (DirectCast(Inv, PurchaseOrder)).IsTaxInclusive Then
                        TrnInclAmt = TrnTotal
                        ' Example: an inclusive total of 110 at a rate of 10 gives 110 / 110 * 100
                        ' = 100 excluding tax.
                        TrnExclAmt = CDec(CDbl(TrnInclAmt) / (100 + XTaxRate) * 100)

                        ' MCO for some reason does not round up the XPrice
                        XPrice = XPrice / (100 + XTaxRate) * 100

                    Else
                        ' Example: an exclusive total of 100 at a rate of 10 gives 100 * 110 / 100
                        ' = 110 including tax.
                        TrnInclAmt = CDec(CDbl(TrnTotal) * (100 + XTaxRate) / 100)
                        TrnExclAmt = TrnTotal
                    End If

                    ' ------------------------ Now need to round up to Two decimals
                    Call Roundup(TrnInclAmt, 2)
                    Call Roundup(TrnExclAmt, 2)
                    Call Roundup(XPrice, 2)
                End If

                Call DT_UpdateSimpleArrays()

            Next
' Skipped orders jump here so the progress bar still advances. DoEvents keeps the forms repainting
' during the loop.
NextInvoice:
            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()

        Next
        ReadingDBase.Close()
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

End Module
