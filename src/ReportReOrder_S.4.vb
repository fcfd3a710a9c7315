' Reads inventory build journals for the report's date range from the AccountRight API in pages of
' 100, then adds every component line of each build (negative quantity) to per-month, per-item,
' per-location built totals and to each item's overall built quantity. The monthly arrays are
' shared with the rest of the module. When sales were not read, they are reset here. Otherwise
' built figures are added to the buckets already holding sales. SetDateRange runs before the API
' filter is built from the date strings.
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

Partial Module ReportReOrder_S

    Private Sub ReadBuiltItems()
        ' The arrays are cut to index 0 only, with totals at zero, so the first new bucket goes to
        ' index 1 and forces the arrays to grow.
        If Not UseSales Then
            TotMthSalesSub = 0 : MaxMthSalesSub = 0
            ReDim MonthSalesMth(TotMthSalesSub)
            ReDim MonthSalesItemSub(TotMthSalesSub)
            ReDim MonthSalesLocnIdent(TotMthSalesSub)
            ReDim MonthSalesQty(TotMthSalesSub)
            ReDim MonthSalesAmt(TotMthSalesSub)
            ReDim MonthBuiltQty(TotMthSalesSub)
            ReDim MonthBuiltAmt(TotMthSalesSub)
        End If
        SetDateRange()
        Dim InvResults As PagedCollection(Of InventoryBuild) = Nothing
        Dim InvService As New InventoryBuildService(APIConfig, Nothing, APITokens)
        'Read Built item data
        Dim ItmCollection As New Collection
        Dim ItmBuild As New InventoryBuild
        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Built Item details ..." : ReadingDBase.Show()
        ' Skip starts at -100 so the first pass asks for skip 0, then 100, 200 and so on, until a
        ' page comes back empty.
        PageTopV = 100 : PageSkipV = -100
        Do
            Try
                PageSkipV += 100
                sX = "?$filter=Date ge datetime'" & sXFromDate & "' and Date le datetime'" & sXToDate & "'" &
                    "&$top=" & PageTopV & "&$skip=" & PageSkipV
                InvResults = InvService.GetRange(APIDataFile, sX, APICredentials, Nothing)
                If InvResults.Items.Count = 0 Then Exit Do
                For Each ItmBuild In InvResults.Items
                    ItmCollection.Add(ItmBuild)
                Next
            Catch ex As Exception
                ' After an error the user either stops, which leaves the sub, or the whole read
                ' restarts from the first page.
                Okay = False
                sX = "Error when reading Built Items: " & vbCrLf
                sX += InterpretMYOBException(ex)
                If TimeOutError Then
                    sX += "  Do you wish to continue? "
                    iMsgR = CType(MsgBox(sX, vbYesNo, "An Error has occured"), Short)
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then ReadingDBase.Close() : Okay = False : Exit Sub
                PageTopV = 100 : PageSkipV = -100 : TimeOutError = False
                ' Builds already gathered are dropped so the restarted read does not add them
                ' twice.
                ItmCollection.Clear()
            End Try
        Loop
        For Each ItmBuild In ItmCollection
            ' The progress bar is set up on the first build only, once the total count is known.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = ItmCollection.Count
                Progress.Text = "Reading Built Items"
                Progress.Show()
                ProgressShowing = True
            End If
            ' The first ten characters of the date are kept, and the month is read from characters
            ' 4–5: "25/03/2024" gives MM = 3.
            sXDate = Left(CStr(ItmBuild.Date), 10)
            sCrtInvNo = ItmBuild.InventoryJournalNumber
            sJournalMemo = ItmBuild.Memo

            SupplSub = 0
            XTotalAmount = 0 : sCrtItemUID = "" : QtyV = 0 : TrnExclAmt = 0 : ForeignExclAmt = 0

            For LineNbr = 0 To ItmBuild.Lines.Count - 1
                ' Only lines with negative quantity count, as components used by the build. A
                ' quantity of -4 is stored as 4 built.
                If ItmBuild.Lines(LineNbr).Quantity < 0 Then
                    Try
                        XItemUID = ItmBuild.Lines(LineNbr).Item.UID.ToString
                        sX = ItmBuild.Lines(LineNbr).Item.Number
                    Catch
                        Continue For
                    End Try
                    ' A result of 0 means the item is not in the loaded item list, so the line is
                    ' ignored.
                    ItemSub = BinarySearch(ItemUID, XItemUID, TotItemSub)
                    If ItemSub > 0 Then
                        If SuppliersAreSelected Then
                            sCrtSupplUID = ItemSupplierUID(ItemSub)
                            SupplSub = BinarySearch(ArySupplUID, sCrtSupplUID, TotSupplSub)
                            ' With suppliers selected, only items whose supplier is ticked are
                            ' counted.
                            If Not AryTBSupplierSelected(SupplSub) Then Continue For
                        End If
                        QtyV = ItmBuild.Lines(LineNbr).Quantity
                        QtyV = -QtyV
                        sX = Mid(sXDate, 9, 2) & Mid(sXDate, 4, 2) & Mid(sXDate, 1, 2)
                        MM = Val(Mid(sXDate, 4, 2))
                        Try
                            sCrtLocationIdent = ItmBuild.Lines(LineNbr).Location.Identifier
                        Catch ex As Exception
                            ' A line with no location falls into the bucket with an empty location
                            ' identifier.
                            sCrtLocationIdent = ""
                        End Try
                        TrnExclAmt = ItmBuild.Lines(LineNbr).Amount.Value
                        ' === Add to Sales Months ===
                        CrtSub = 0
                        ' Linear search for a bucket matching month, item and location. Months
                        ' from different years share one bucket.
                        For I = 1 To TotMthSalesSub
                            If Not MonthSalesMth(I) = MM Then Continue For
                            If Not MonthSalesItemSub(I) = ItemSub Then Continue For
                            If Not MonthSalesLocnIdent(I) = sCrtLocationIdent Then Continue For
                            CrtSub = I : Exit For
                        Next
                        If CrtSub = 0 Then
                            TotMthSalesSub += 1
                            ' Capacity grows 1000 slots at a time, and all seven arrays keep the
                            ' same size.
                            If TotMthSalesSub > MaxMthSalesSub Then
                                MaxMthSalesSub += 1000
                                ReDim Preserve MonthSalesMth(MaxMthSalesSub)
                                ReDim Preserve MonthSalesItemSub(MaxMthSalesSub)
                                ReDim Preserve MonthSalesLocnIdent(MaxMthSalesSub)
                                ReDim Preserve MonthSalesQty(MaxMthSalesSub)
                                ReDim Preserve MonthSalesAmt(MaxMthSalesSub)
                                ReDim Preserve MonthBuiltQty(MaxMthSalesSub)
                                ReDim Preserve MonthBuiltAmt(MaxMthSalesSub)
                            End If
                            MonthSalesMth(TotMthSalesSub) = MM
                            MonthSalesItemSub(TotMthSalesSub) = ItemSub
                            MonthSalesLocnIdent(TotMthSalesSub) = sCrtLocationIdent
                            CrtSub = TotMthSalesSub
                        End If
                        ' Only the built arrays change here. Sales quantity and amount in the same
                        ' bucket are left as they were.
                        MonthBuiltQty(CrtSub) += QtyV
                        MonthBuiltAmt(CrtSub) += TrnExclAmt
                        ItemBuiltQty(ItemSub) += QtyV
                    End If
                End If
            Next
            RecCount += 1
            ' DoEvents keeps the form responsive while the loop runs.
            Progress.PBar.Value = RecCount : Application.DoEvents()
        Next
        ReadingDBase.Close()
        If ProgressShowing Then Progress.Close() : ProgressShowing = False
        If EscapeKeyPressed Then Exit Sub
    End Sub

End Module
