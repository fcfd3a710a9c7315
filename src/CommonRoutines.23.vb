' Fills buy prices and shipping details for selected purchase rows, looks up job, item account and
' location data, and builds a one-line shipping address, all through shared module-level arrays
' and variables. UpdateFromManyShippingRecords walks the purchase arrays, takes buy data from
' bills, and for other rows pulls a shipment number out of the description. It loads each shipment
' number once and records it in ShipRecordRead, then copies the shipping globals into the rows
' that share the date and reference. GLD_GetItemAccount loads the full item list on first use
' before a binary search.
Partial Module CommonRoutines
    Public Sub UpdateFromManyShippingRecords()
        ' Nothing to do when there are no purchase rows; the loop would otherwise run with bounds
        ' 1 To 0 or less.
        If (TotPurchSub <= 0) Then Exit Sub
        For Purchsub = 1 To TotPurchSub
            ItemSub = PurchItemSub(Purchsub)
            ' Passes only when Not of the selection flag equals zero, which holds when the flag is
            ' True (or -1).
            If (Not AryTBItemSelected(ItemSub)) = 0 Then
                If PurchType(Purchsub) = "BILL" Then
                    sX = PurchDate(Purchsub)
                    Call FlipDateNZ(sX)
                    ItemSub = PurchItemSub(Purchsub)
                    If ItemSub > 0 Then
                        sX1 = RTrim(AryItemBuyDate(ItemSub))
                        ' Keeps the latest bill per item: the stored buy date and price are
                        ' overwritten when none is stored yet or when the flipped date string
                        ' compares greater.
                        If sX1 = "" Or sX > sX1 Then
                            XPrice = CDbl(PurchPrice(Purchsub))
                            AryItemBuyDate(ItemSub) = sX
                            AryItemBuyPrice(ItemSub) = CDec(XPrice)
                        End If
                    End If
                Else
                    ' Cleared on every row so shipping values from an earlier row can't leak into
                    ' this one.
                    sShipNbr = ""
                    sShipCompany = ""
                    sShipStatus = ""
                    sVesselName = ""
                    sArrivalPort = ""
                    sArrivalDate = ""
                    sConsignNo = ""
                    sX = PurchType(Purchsub)
                    If PurchItemCode(Purchsub) = "SHIPNBR" Then
                        sX = UCase(PurchDescr(Purchsub))
                        sX2 = ""
                        ' Scans the description from its end, keeping digits and skipping other
                        ' characters until the first space. Example: "SHIP NO 12A34" collects
                        ' "4321".
                        For J = Len(sX) To 1 Step -1
                            sX1 = Mid(sX, J, 1)
                            If (sX1) = " " Then Exit For
                            If IsNumeric(sX1) Then
                                sX2 = sX2 + sX1
                            End If
                        Next J
                        sShipNbr = ""
                        ' The digits were gathered backwards, so they are reversed here: "4321"
                        ' becomes "1234".
                        For J = Len(sX2) To 1 Step -1
                            sShipNbr = sShipNbr + Mid(sX2, J, 1)
                        Next J
                        If (sShipNbr) <> "" Then
                            sCrtRef = PurchRef(Purchsub)
                            sCrtDate = PurchDate(Purchsub)
                            ' Only rows up to the current one that share its date and reference
                            ' are tagged. Later rows get the number only from their own SHIPNBR
                            ' line.
                            For I = 1 To Purchsub
                                If PurchDate(I) = sCrtDate And PurchRef(I) = sCrtRef Then
                                    PurchShipNo(I) = sShipNbr
                                End If
                            Next I
                            Okay = False
                            ' Checks whether this shipment number has already been loaded, so each
                            ' number is read at most once.
                            For I = 1 To TotShipSub
                                If ShipRecordRead(I) = sShipNbr Then Okay = True
                            Next I
                            If Not Okay Then
                                Call ReadMultiLineShippingExcel(sShipNbr)
                                If FileOkay Then
                                    TotShipSub = TotShipSub + 1
                                    ' Grows the list in steps of 100, keeping the entries already
                                    ' stored.
                                    If TotShipSub > MaxShipSub Then
                                        MaxShipSub = MaxShipSub + 100
                                        ReDim Preserve ShipRecordRead(MaxShipSub)
                                    End If
                                    ' Recorded only when the read succeeded, so a failed number is
                                    ' tried again on its next occurrence.
                                    ShipRecordRead(TotShipSub) = sShipNbr
                                End If
                                ' Copies the shipping globals left after the read into every
                                ' matching row, overwriting any earlier values.
                                sCrtRef = PurchRef(Purchsub)
                                sCrtDate = PurchDate(Purchsub)
                                For I = 1 To Purchsub
                                    If PurchDate(I) = sCrtDate And PurchRef(I) = sCrtRef Then
                                        PurchShipNo(I) = sShipNbr
                                        PurchCompany(I) = sShipCompany
                                        PurchVessel(I) = sVesselName
                                        PurchArrivalPort(I) = sArrivalPort
                                        PurchArrivalDate(I) = sArrivalDate
                                        PurchConsignNo(I) = sConsignNo
                                        PurchStatus(I) = sShipStatus
                                    End If
                                Next I
                            End If
                        End If
                    End If
                End If
            End If
        Next Purchsub
    End Sub

    ''' <summary>
    ''' Looks up a job code. A known code returns its stored name through sCrtJobName and sets
    ''' sXJob. An unknown code is appended with the name passed in and the current sCrtJobUID. An
    ''' empty code only clears sXJob.
    ''' </summary>
    Private Sub UpdateJobArray(ByRef sCrtJobCode As String, ByRef sCrtJobName As String)
        sXJob = ""      '4/8/17
        If (sCrtJobCode) <> "" Then
            For JobSub = 1 To TotINDPJobSub
                If Indp_JobCode(JobSub) = sCrtJobCode Then
                    sXJob = Indp_JobCode(JobSub)
                    sCrtJobName = Indp_JobName(JobSub)
                    Exit Sub
                End If
            Next JobSub
            TotINDPJobSub = TotINDPJobSub + 1
            ' The three job arrays grow together in steps of 100 so their indexes stay aligned.
            If TotINDPJobSub > MaxINDPJobSub Then
                MaxINDPJobSub = MaxINDPJobSub + 100
                ReDim Preserve Indp_JobUID(MaxINDPJobSub)   '4/8/17
                ReDim Preserve Indp_JobCode(MaxINDPJobSub)
                ReDim Preserve Indp_JobName(MaxINDPJobSub)
            End If
            Indp_JobUID(TotINDPJobSub) = sCrtJobUID '4/8/17
            Indp_JobCode(TotINDPJobSub) = sCrtJobCode
            Indp_JobName(TotINDPJobSub) = sCrtJobName
        End If
    End Sub

    ''' <summary>
    ''' Outputs the item's account codes through ByRef and sets the sX item globals. An unknown UID
    ''' blanks all codes and sets every flag to "N".
    ''' </summary>
    Public Sub GLD_GetItemAccount(ByRef sCrtItemUID As String, ByRef sIncomeAcCode As String,
                                  ByRef sExpenseAcCode As String, ByRef sInventoryAcCode As String)
        If Not FullItemsHaveBeenRead Then
            NoProgressBar = True
            InventoryOnly = False
            If Not FullItemsHaveBeenRead Then
                Call ReadItemsByID(MaxItemSub, TotItemSub)
                ' On a failed or cancelled load it returns without touching the outputs, so
                ' callers keep whatever values they passed in.
                If Not Okay Or EscapeKeyPressed Or Not ExitOkay Then Exit Sub
            End If
        End If
        ' Binary search needs ItemUID ordered by UID. A result of zero or less means the UID was
        ' not found.
        ItemSub = BinarySearch(ItemUID, sCrtItemUID, TotItemSub)
        If ItemSub > 0 Then '6/12/16
            sXItemNbr = ItemCode(ItemSub)
            sXItemName = ItemName(ItemSub)
            sInventoryAcCode = ItemInvAcCode(ItemSub)
            sIncomeAcCode = ItemIncAcCode(ItemSub)
            sExpenseAcCode = ItemCOSAcCode(ItemSub)
            ' Falls back to the expense account when the cost-of-sales account is blank.
            If sExpenseAcCode = "" Then     '27/6/22
                sExpenseAcCode = ItemExpAcCode(ItemSub)
            End If
            ' Any value other than "Y" is normalised to "N".
            If ItemBuy(ItemSub) = "Y" Then
                sXBought = "Y"
            Else
                sXBought = "N"
            End If
            If ItemSell(ItemSub) = "Y" Then
                sXSold = "Y"
            Else
                sXSold = "N"
            End If
            If ItemInventory(ItemSub) = "Y" Then
                sXInventory = "Y"
            Else
                sXInventory = "N"
            End If
        Else
            sXItemNbr = ""
            sXItemName = ""
            sInventoryAcCode = ""
            sIncomeAcCode = ""
            sExpenseAcCode = ""
            sXBought = "N"
            sXSold = "N"
            sXInventory = "N"
        End If
    End Sub

    ''' <summary>
    ''' Linear scan with no early exit, so when codes are duplicated the last match wins. An unknown
    ''' code returns an empty name.
    ''' </summary>
    Public Sub GetLocationName(ByRef scrtLocationIdent As String, ByRef sCrtLocationName As String)
        LocnSub = 0
        For I = 1 To TotLocnSub
            If Locn_Code(I) = scrtLocationIdent Then LocnSub = I
        Next I
        If LocnSub > 0 Then
            sCrtLocationName = Locn_Name(LocnSub)
        Else
            sCrtLocationName = ""
        End If
    End Sub

    ''' <summary>
    ''' Joins sSplitAddr elements 0 to 7 with ", " and ignores any beyond index 7. Example: {"1 Main
    ''' St", "Town" + LF, "NZ"} gives "1 Main St, Town, NZ".
    ''' </summary>
    Public Sub ExtractShippingAddress()
        N = UBound(sSplitAddr)
        sShipAddress = sSplitAddr(0)
        If (N >= 1) Then
            ' Line feeds are stripped in place from elements 1 onward, but element 0 is left
            ' unchanged.
            sSplitAddr(1) = Replace(sSplitAddr(1), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(1)
        End If
        If (N >= 2) Then
            sSplitAddr(2) = Replace(sSplitAddr(2), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(2)
        End If
        If (N >= 3) Then
            sSplitAddr(3) = Replace(sSplitAddr(3), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(3)
        End If
        If (N >= 4) Then
            sSplitAddr(4) = Replace(sSplitAddr(4), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(4)
        End If
        If (N >= 5) Then
            sSplitAddr(5) = Replace(sSplitAddr(5), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(5)
        End If
        If (N >= 6) Then
            sSplitAddr(6) = Replace(sSplitAddr(6), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(6)
        End If
        If (N >= 7) Then
            sSplitAddr(7) = Replace(sSplitAddr(7), Chr(10), "")
            sShipAddress = sShipAddress + ", " + sSplitAddr(7)
        End If
    End Sub

End Module
