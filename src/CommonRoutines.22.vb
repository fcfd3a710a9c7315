' Builds the working data for the purchase and pricing reports in module-level arrays that other
' routines in CommonRoutines read. UpdatePurchArray takes the current purchase line from shared
' globals (Trn*, s* and Foreign* values that the caller must set first) and either merges it into
' a matching row of the parallel DT_Ary arrays or appends a new row. ReadItemPriceMatrix fetches
' every item price matrix page from the AccountRight API and spreads each record's quantity breaks
' into arrays indexed by the item's position in ItemUID. It needs the item list loaded, so it
' reads the items itself when FullItemsHaveBeenRead is false. ReadPriceLevelNames fills default
' level names, and ReadOneShippingRecord only asks for a shipping path when none is set.
Imports CargoManager.AllCommonStuff
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks

Partial Module CommonRoutines
    Private Sub UpdatePurchArray()
        ' Cleared on every call so the merge search and the later add decision reflect only this
        ' transaction.
        Updated = 0

        ' Merging into an existing row happens only for the PRCHSUM summary; every other report
        ' goes straight to the add step.
        If RptNo = "PRCHSUM" Then
            For I = 1 To TotArySub
                If DT_AryPurchUID(I) = TrnPurchaseUID Then                              ' entry found
                    ' With any job option on, rows for other jobs must not absorb this line, and
                    ' DontCombineJobs turns merging off entirely.
                    If IncludeJobNbr Or SelectJobs Or SortbyJob Then                    ' combining by job#, so check it
                        If DontCombineJobs Then GoTo Def_Chk                            ' keep checking
                        If DT_AryJob(I) <> sXJob Then
                            GoTo Def_Chk                                                ' keep checking
                        End If
                    End If
                    ' A merge needs the same purchase UID, date and reference. For example, the
                    ' same UID on a different date leaves Updated false, so a separate row is
                    ' added later.
                    If DT_AryDate(I) <> sPchDate Then                                   ' not combining by Date, keep checking
                    Else
                        If DT_AryIDNo(I) <> sXTRnRef Then
                            GoTo Def_Chk                                                ' keep checking
                        End If
                        DT_AryAmt(I) = DT_AryAmt(I) + TrnExclAmt                        'update GL Code purchase amount 
                        DT_AryGSTAmt(I) = DT_AryGSTAmt(I) + TrnGST
                        ' A blank stored code is left blank. A code that differs from the current
                        ' tax code collapses to "X".
                        If DT_AryGSTCode(I) <> "" And DT_AryGSTCode(I) <> sCrtTaxCode Then
                            DT_AryGSTCode(I) = "X"                                      ' set to indicate multiple codes
                        End If
                        Updated = True
                    End If
                End If
Def_Chk:
                ' Stops at the first merged row, so each line is added to at most one row.
                If Updated = True Then Exit For
            Next I
        End If

        CrtSupplSub = 0

        ' Linear lookup of the supplier. If the supplier is not found, the sub exits and skips
        ' both the add and the currency update, although a merge above has already been applied.
        For I = 1 To TotSupplSub                                                                ' locate suppl in supplier array
            If ArySupplUID(I) = sCrtSupplUID Then
                CrtSupplSub = I
                Exit For
            End If
        Next I
        If CrtSupplSub = 0 Then Exit Sub

        ' The supplier is marked active even if the zero-value or paid filters below then skip the
        ' row.
        If RptNo = "PRCHSUM" Or RptNo = "PRCHDTL" Then                                          ' activate this supplier
            SupplierActive(CrtSupplSub) = True
        End If

        ZeroValue = 0
        ' A line counts as zero-value only when both the ex-tax amount and the GST are zero.
        If TrnExclAmt = 0 And TrnGST = 0 Then ZeroValue = True

        If Not Updated And (ZeroValue = False Or IncludeZeroValues) Then                        ' Not total updated & NOT Zero Value or Incl Zero Values      
            If RptNo = "PRCHSUM" Or RptNo = "PRCHDTL" Then
                ' "P" keeps only status "C" purchases and "U" keeps only the others. Any other
                ' flag keeps all of them.
                If PaidPurchasesFlag = "P" And sTrnStatus <> "C" Then GoTo Skip_Add
                If PaidPurchasesFlag = "U" And sTrnStatus = "C" Then GoTo Skip_Add
            End If

            TotArySub = TotArySub + 1
            ' Every DT_Ary array grows together in blocks of 200 so that the same index stays
            ' valid across them; a new parallel array must be added to this list. For example,
            ' with MaxArySub 200, row 201 raises it to 400.
            If TotArySub > MaxArySub Then
                MaxArySub = MaxArySub + 200
                ReDim Preserve DT_ArySupplSub(MaxArySub)
                ReDim Preserve DT_AryPurchUID(MaxArySub)                                        ' holds purchase UID
                ReDim Preserve DT_AryIDNo(MaxArySub)                                            ' Holds copy of Supplier Invoice nbr
                ReDim Preserve DT_AryStatus(MaxArySub)
                ReDim Preserve DT_AryDate(MaxArySub)
                ReDim Preserve DT_AryQty(MaxArySub)
                ReDim Preserve DT_AryItemCode(MaxArySub)
                ReDim Preserve DT_AryItemDescr(MaxArySub)
                ReDim Preserve DT_AryAmt(MaxArySub)
                ReDim Preserve DT_AryGSTAmt(MaxArySub)
                ReDim Preserve DT_AryGSTCode(MaxArySub)
                ReDim Preserve DT_ArySupplInv(MaxArySub)
                ReDim Preserve DT_AryComment(MaxArySub)
                ReDim Preserve DT_AryJob(MaxArySub)
                ReDim Preserve DT_AryCrtBal(MaxArySub)
                ReDim Preserve DT_AryDatePaid(MaxArySub)
                ReDim Preserve DT_AryDueDate(MaxArySub)
                ReDim Preserve DT_AryPrmDate(MaxArySub)
                ReDim Preserve DT_AryTotalExcltot(MaxArySub)
                ReDim Preserve DT_AryTotalGSTTot(MaxArySub)
                ReDim Preserve DT_AryTotalAmount(MaxArySub)
                ReDim Preserve DT_AryTotalForeignExcltot(MaxArySub)
                ReDim Preserve DT_AryTotalForeignGSTTot(MaxArySub)
                ReDim Preserve DT_AryTotalForeignAmount(MaxArySub)
                ReDim Preserve DT_AryForeignCode(MaxArySub)
                ReDim Preserve DT_AryForeignPrice(MaxArySub)
                ReDim Preserve DT_AryForeignInclAmt(MaxArySub)
                ReDim Preserve DT_AryForeignExclAmt(MaxArySub)
                ReDim Preserve DT_AryForeignCOS(MaxArySub)
                ReDim Preserve DT_AryForeignBalance(MaxArySub)
                ReDim Preserve DT_AryForeignFreight(MaxArySub)
                ReDim Preserve DT_AryForeignGST(MaxArySub)
            End If

            DT_ArySupplSub(TotArySub) = CrtSupplSub
            DT_AryPurchUID(TotArySub) = TrnPurchaseUID                                  ' Holds TRN UID to prevent updating purchase twice 
            DT_AryIDNo(TotArySub) = sXTRnRef                                            ' Holds Supplier Invoice from Purchase
            DT_AryStatus(TotArySub) = sTrnStatus                                        ' Holds Status from Purchase 
            DT_AryItemCode(TotArySub) = sCrtItemAc                                      ' Holds item account code                                                         
            DT_AryItemDescr(TotArySub) = sCrtDescr                                      ' Holds Description (MYOB Item Code) 
            ' Keeps a running maximum of the description lengths stored so far.
            If Len(sCrtDescr) > MaxDescr Then MaxDescr = Len(sCrtDescr)
            DT_AryDate(TotArySub) = sPchDate                                            ' Holds Purchase Date
            DT_AryDueDate(TotArySub) = sBalDueDate                                      ' Holds payment due date
            DT_AryPrmDate(TotArySub) = sPrmDate                                         ' Holds promised payment date
            DT_AryDatePaid(TotArySub) = sLastDatePaid                                   ' Holds last payment date
            DT_AryJob(TotArySub) = sCrtJobCode
            ' Excel output keeps the whole comment; other output is cut to MaxCommentLen
            ' characters.
            If ExcelFile Then
                DT_AryComment(TotArySub) = sInvComment                                  ' Holds first part of Purchase Comment
            Else
                DT_AryComment(TotArySub) = Left(sInvComment, MaxCommentLen)             ' Holds first part of Purchase Comment
            End If
            DT_AryAmt(TotArySub) = TrnExclAmt                                           ' Holds Purchase Amount
            DT_AryGSTAmt(TotArySub) = TrnGST                                            ' Holds Purchase Tax Amount
            ' In a freshly grown slot the code is blank, so the current tax code is stored. Any
            ' value already in the slot is compared instead, and a mismatch becomes "X".
            If DT_AryGSTCode(TotArySub) = "" Then
                DT_AryGSTCode(TotArySub) = sCrtTaxCode                                  ' Holds Purchase Tax Code, if non-existent
            Else
                If DT_AryGSTCode(TotArySub) <> sCrtTaxCode Then                         ' if not the same
                    DT_AryGSTCode(TotArySub) = "X"                                      ' set to indicate 2 or more different codes
                End If
            End If
            ' Quantity is recorded only for invoice type "I"; every other type stores 0.
            If sInvoiceType = "I" Then
                DT_AryQty(TotArySub) = XQty                                             ' Qty in detail report 
            Else
                DT_AryQty(TotArySub) = 0
            End If
            DT_ArySupplInv(TotArySub) = sCrtInvSuppinv                                  ' Holds supplier inv#, saved to get Item Account if needed
            DT_AryCrtBal(TotArySub) = TrnBalance                                        ' Holds transaction balance due
            DT_AryTotalExcltot(TotArySub) = TotalExclTot
            DT_AryTotalGSTTot(TotArySub) = TotalGSTTot
            DT_AryTotalAmount(TotArySub) = TotalAmount
            DT_AryTotalForeignExcltot(TotArySub) = TotalForeignExclTot
            DT_AryTotalForeignGSTTot(TotArySub) = TotalForeignGSTTot
            DT_AryTotalForeignAmount(TotArySub) = TotalForeignAmount
            DT_AryForeignCode(TotArySub) = ForeignCode
            DT_AryForeignPrice(TotArySub) = ForeignUnitPrice
            DT_AryForeignInclAmt(TotArySub) = ForeignInclAmt
            DT_AryForeignExclAmt(TotArySub) = ForeignExclAmt
            DT_AryForeignCOS(TotArySub) = ForeignCOS
            DT_AryForeignBalance(TotArySub) = ForeignBalanceDue
            DT_AryForeignFreight(TotArySub) = ForeignFreight
            DT_AryForeignGST(TotArySub) = ForeignGST
Skip_Add:
        End If

        ' Runs for every foreign-currency line once the supplier is found, including merged lines
        ' and lines skipped by the zero-value or paid filters.
        If ForeignCode <> "" Then                                                           ' Also Total Spend by Supplier/Currency Report
            UpdatePurchaseCurrencyCodeArray()
        End If

        Return
    End Sub
    '----------------------------------------------- Read Item Price Matrix -------------------------------------------------
    Public Sub ReadItemPriceMatrix()
        ' Loads the full item list when needed, because the matrix records are matched against
        ' ItemUID. InventoryOnly is set to False before that read.
        If Not FullItemsHaveBeenRead Then
            NoProgressBar = True
            InventoryOnly = False
            If Not FullItemsHaveBeenRead Then
                ReadItemsByID(MaxItemSub, TotItemSub)
                ' On failure or cancel, the sub exits before the price arrays are reset, so their
                ' earlier contents remain.
                If Not Okay Or EscapeKeyPressed Or ExitOkay = False Then Exit Sub
            End If
        End If
        ' ReDim without Preserve clears the earlier prices. The first index runs 0 to 5, but only
        ' 1 to 5 are filled, one per quantity break.
        ReDim ItemPriceItemCode(TotItemSub)
        ReDim ItemPriceQtyOver(5, TotItemSub)
        ReDim ItemPriceLevelA(5, TotItemSub)
        ReDim ItemPriceLevelB(5, TotItemSub)
        ReDim ItemPriceLevelC(5, TotItemSub)
        ReDim ItemPriceLevelD(5, TotItemSub)
        ReDim ItemPriceLevelE(5, TotItemSub)
        ReDim ItemPriceLevelF(5, TotItemSub)
        RecCount = 0
        Dim Request As PagedCollection(Of ItemPriceMatrix)
        Dim Service As New ItemPriceMatrixService(APIConfig, Nothing, APITokens)
        Dim Matrix As New Collection
        Dim Record As ItemPriceMatrix
        Try
            ' An empty query fetches the first page. The loop then follows NextPageLink until it
            ' is Nothing, so all records are collected before any are processed. An error on any
            ' page discards them all and sets Okay False.
            Request = Service.GetRange(APIDataFile, "", APICredentials, Nothing)
            For Each Record In Request.Items
                Matrix.Add(Record)
            Next
            While Request.NextPageLink IsNot Nothing
                Request = Service.GetRange(APIDataFile, Request.NextPageLink.Query, APICredentials, Nothing)
                For Each Record In Request.Items
                    Matrix.Add(Record)
                Next
            End While
        Catch ex As Exception
            sX = "No Activities found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try
        For Each Record In Matrix
            ' The progress form opens only when the first record is handled, so an empty matrix
            ' shows no progress form.
            If RecCount = 0 Then
                ReadingDBase.Close()                                                    ' read InventoryPrice Levels
                Progress.PBar.Maximum = Matrix.Count
                Progress.Text = "Reading Item Price Levels ..."
                Progress.Show()
                ProgressShowing = True
            End If
            sCrtItemUID = Record.Item.UID.ToString
            ' A result of 0 means the item is not in the loaded list, and its matrix record is
            ' ignored.
            ItemSub = BinarySearch(ItemUID, sCrtItemUID, TotItemSub)
            If ItemSub > 0 Then
                ' SellingPrices is zero-based but the arrays are one-based, so break N goes to
                ' column N+1 (break 0 goes to column 1).
                For N = 0 To 4                                                      ' read the Sales Pricing levels, up to 5
                    I = N + 1
                    ' Catches errors when a record has fewer than five breaks or lacks levels.
                    ' Fields set before the error stay set, and later breaks are still tried.
                    Try
                        ItemPriceQtyOver(I, ItemSub) = Record.SellingPrices(N).QuantityOver
                        ItemPriceLevelA(I, ItemSub) = Record.SellingPrices(N).Levels.LevelA
                        ItemPriceLevelB(I, ItemSub) = Record.SellingPrices(N).Levels.LevelB
                        ItemPriceLevelC(I, ItemSub) = Record.SellingPrices(N).Levels.LevelC
                        ItemPriceLevelD(I, ItemSub) = Record.SellingPrices(N).Levels.LevelD
                        ItemPriceLevelE(I, ItemSub) = Record.SellingPrices(N).Levels.LevelE
                        ItemPriceLevelF(I, ItemSub) = Record.SellingPrices(N).Levels.LevelF
                    Catch ex As Exception
                    End Try
                Next N
            End If
            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            ' DoEvents lets the Escape key register between records.
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For
        Next Record
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
        ' Set even after an Escape, so a partly filled matrix is also treated as read.
        ItemPriceMatrixHasBeenRead = True
        Exit Sub
    End Sub

    Public Sub ReadOneShippingRecord()
        ' Only prompts through FilterFileTerms when no shipping path is set; no record is read
        ' here.
        If ShippingPath = "" Then
            FilterFileTerms.ShowDialog()
            If ExitOkay = False Then Exit Sub
        End If
    End Sub

    Public Sub ReadPriceLevelNames()
        ' Sized to 10, but only entries 1 to 6 are filled.
        ReDim PriceLevelName(10)                                                ' read price level names up to 6
        RecCount = 0
        For I = 1 To 6
            PriceLevelName(I) = "Level" & Chr(64 + I)
        Next
        Exit Sub
    End Sub

End Module
