' Folds each invoice line into a table of report rows held in parallel Itm arrays, one row per
' distinct key, where the key depends on the report code in RptNo and the option flags. For each
' line it resolves the item by UID, skips excluded items, works out the item group and records any
' new group in AryItemGroupID and AryItemGroupName. It then searches rows 1 to TotArySub for one
' with the same key and appends a row if none matches. Sales, cost, profit, GST, quantity and
' foreign amounts are added into that row, and customer totals, shipping-address totals and, when
' asked, group sales are updated alongside. All state is module-level, so CustSub, ShipSub,
' sXInvNo, sXDate, CustGroupID and the other current-invoice values must be set before the call.
Partial Module ReportITP
    ''' <summary>
    ''' Runs only when Okay is set; otherwise no table changes. Each line of the current invoice,
    ''' indexes 1 to TotInvceSub, is handled in turn, so with TotInvceSub of 0 the loop body never
    ''' runs.
    ''' </summary>
    Private Sub ITP_UpdateSalesInfo()
        If Okay Then
            For LineSub = 1 To TotInvceSub
                sXItemCode = InvceItemCode(LineSub)
                ' The longest item code is tracked before the lookup and exclusion checks, so
                ' codes on lines skipped below still widen LongestItemCode.
                L = Len(sXItemCode)
                If L > LongestItemCode Then LongestItemCode = L
                ' Left cuts the name to RptItemNameLen characters; a shorter name is kept whole.
                sXItemName = Left(InvceItemName(LineSub), RptItemNameLen)
                ItemGroupID = 0
                XItemUID = InvceItemUID(LineSub)
                ' BinarySearch looks the UID up among the first TotItemSub entries of ItemUID, so
                ' that array must be kept sorted by UID; a result below 1 means the item is
                ' unknown and the line is dropped.
                ItemSub = BinarySearch(ItemUID, XItemUID, TotItemSub)
                If ItemSub < 1 Then Continue For
                ' An item whose third field contains EXCLUDE in any letter case, such as 'exclude
                ' from sales', is left out of every total.
                If InStr(UCase(ItemField3(ItemSub)), "EXCLUDE") > 0 Then Continue For
                ItemFound(ItemSub) = True
                L = Len(sXItemCode)
                If L > LongestItemCode Then LongestItemCode = L
                ' XItemListNbr picks which of the three item lists supplies the group; any value
                ' other than 1, 2 or 3 leaves ItemGroupID at 0.
                If XItemListNbr = 1 Then ItemGroupID = ItemList1ID(ItemSub)
                If XItemListNbr = 2 Then ItemGroupID = ItemList2ID(ItemSub)
                If XItemListNbr = 3 Then ItemGroupID = ItemList3ID(ItemSub)
                If (FilterByCustGroup = 0 And ReportByCustGroup = 0) Then
                    XGroupID = 0
                End If
                ' XGroupID ends up as the item group whatever the customer-group flags are;
                ' GetListText receives it with sListType set to I, and the group name is then read
                ' from sGroupName.
                XGroupID = ItemGroupID
                sListType = "I"
                GetListText(XGroupID, sGroupName, TotListSub, GroupNameLen)
                sX = sGroupName
                ' And binds tighter than Or here, so the test reads: ITSCIT or ITSITM with
                ' ReportByItemGroup, or ITSVOL with either item-group flag. When it is false,
                ' GroupSub is not reset and keeps the value it held before this line.
                If (RptNo = "ITSCIT" Or RptNo = "ITSITM") And ReportByItemGroup Or RptNo = "ITSVOL" And (FilterByItemGroup Or ReportByItemGroup) Then
                    GroupSub = 0
                    ' Linear search among the groups already seen; GroupSub stays 0 when this
                    ' group is new.
                    For I = 1 To TotItemGroupSub
                        If AryItemGroupID(I) = XGroupID Then
                            GroupSub = I
                            Exit For
                        End If
                    Next
                    If GroupSub = 0 Then
                        ' New groups are appended; the two arrays grow 20 slots at a time, so
                        ' ReDim Preserve runs once per 20 new groups and keeps existing entries.
                        TotItemGroupSub += 1
                        If TotItemGroupSub > MaxItemGroupSub Then
                            MaxItemGroupSub += 20
                            ReDim Preserve AryItemGroupID(MaxItemGroupSub), AryItemGroupName(MaxItemGroupSub)
                        End If
                        AryItemGroupID(TotItemGroupSub) = XGroupID
                        AryItemGroupName(TotItemGroupSub) = sGroupName
                    End If
                End If
                If RptNo = "ITSITM" Then
                    ' While lists are being loaded for ITSITM, an item with a name adds its group
                    ' name through ITP_AddGroupName when location summary or either item-group
                    ' option is on, with AlreadyAdded reset to 0 first.
                    If LoadingLists Then
                        If sXItemName <> "" Then
                            AlreadyAdded = 0
                            If SummariseByLocn Or (FilterByItemGroup) Or ReportByItemGroup Then
                                sListType = "I"
                                ITP_AddGroupName()
                            End If
                        End If
                    Else
                    End If
                End If
                ' Lines with an empty item code add nothing to the rows or customer totals, though
                ' the group list above may already have gained an entry.
                If sXItemCode <> "" Then
                    TotSales = InvceExclSales(LineSub)
                    TotCost = InvceCOS(LineSub)
                    ' Profit is sales exclusive of tax less cost of sales, e.g. 120 less 80 gives
                    ' 40.
                    TotProfit = TotSales - TotCost
                    XGSTAmt = InvceGST(LineSub)
                    TotGST = InvceGST(LineSub)
                    ' When reporting in a foreign currency without conversion, profit is the
                    ' foreign exclusive amount less the cost as given, and GST becomes foreign
                    ' inclusive less exclusive, e.g. 115 less 100 gives 15.
                    If sCrtForeignCode <> "" And Not ConvertToLocal Then
                        ForeignInclAmt = InvceForeignInclAmt(LineSub)
                        ForeignExclAmt = InvceForeignExclAmt(LineSub)
                        TotProfit = ForeignExclAmt - TotCost
                        XGSTAmt = ForeignInclAmt - ForeignExclAmt
                        TotGST = XGSTAmt
                    End If
                    XQty = CType(InvceQty(LineSub), Double)
                    ' A line with negative sales but positive quantity is treated as a return, so
                    ' the quantity is negated: sales of -50 with quantity 2 record -2 units.
                    If TotSales < 0 And XQty > 0 Then
                        XQty = -XQty
                    End If
                    TotQtySold = XQty
                    sShippingMethod = InvceShipVia(LineSub)
                    XLocationUID = InvceLocnUID(LineSub)
                    If RptNo = "ITSITM" Then
                        ' For ITSITM item totals, location summary or item-group reports, zeroing
                        ' CustSub and ShipSub makes every customer and shipping address share one
                        ' key, so rows are told apart only by the other key fields.
                        If ItemTotalsOnly Or SummariseByLocn Or ReportByItemGroup Then
                            CustSub = 0
                            ShipSub = 0
                        End If
                    End If
                    ITSub = 0
                    ' MergeCustomers likewise sends every line to customer slot 0, which also
                    ' receives the customer totals at the end.
                    If MergeCustomers Then
                        CustSub = 0
                    End If
                    ' Searches rows 1 to TotArySub for one matching the current key; ITSub stays 0
                    ' when none matches, and a new row is appended further down.
                    If RptNo = "ITSCIT" Or RptNo = "ITSVOL" Or RptNo = "SCSHIP" Then
                        ITSub = 0
                        For ArySub = 1 To TotArySub
                            If ReportByCustGroup Then
                                If SelectIdentifiers <> 0 Then
                                    ' Each character of the customer's identifier string selects
                                    ' identifier N = Asc - 64, so A gives 1 and C gives 3; only
                                    ' selected identifiers set the name and CustGroupID and can
                                    ' match a row with the same identifier name and item.
                                    sXIdents = DT_CustIdents(CustSub)
                                    If sXIdents <> "" Then
                                        L = Len(sXIdents)
                                        For I = 1 To L
                                            sX = Mid(sXIdents, I, 1)
                                            N = Asc(sX) - 64
                                            If IDFSelected(N) Then
                                                sXIdentName = IDFDescr(N)
                                                CustGroupID = N
                                            End If
                                            If IDFSelected(N) AndAlso ItmCustIdent(ArySub) = sXIdentName And ItmItemSub(ArySub) = ItemSub Then
                                                ITSub = ArySub
                                                Exit For
                                            End If
                                        Next
                                        ' Exit For above leaves only the character loop, so a
                                        ' match is carried out of the row loop by this test.
                                        If ITSub > 0 Then
                                            Exit For
                                        End If
                                    End If
                                    ' Slot 0 of IDFSelected and IDFDescr is the slot the ITSITM
                                    ' search uses for customers with no identifiers; rows in it
                                    ' match by item group when reporting by item group, otherwise
                                    ' by item.
                                    If IDFSelected(0) Then
                                        If ReportByItemGroup Then
                                            If ItmCustIdent(ArySub) = IDFDescr(0) And ItmCustListItemID(ArySub) = ItemGroupID Then
                                                ITSub = ArySub
                                                Exit For
                                            End If
                                        Else
                                            If ItmCustIdent(ArySub) = IDFDescr(0) And ItmItemSub(ArySub) = ItemSub Then
                                                ITSub = ArySub
                                                Exit For
                                            End If
                                        End If
                                    End If
                                    If ITSub > 0 Then Exit For
                                Else
                                    ' Without identifiers, CustGroupID is whatever value it holds
                                    ' on entry; rows match on it plus either item group or item.
                                    If ReportByItemGroup Then
                                        If ItmCustListCustID(ArySub) = CustGroupID And ItmCustListItemID(ArySub) = ItemGroupID Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    Else
                                        If ItmCustListCustID(ArySub) = CustGroupID And ItmItemSub(ArySub) = ItemSub Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    End If
                                End If
                            ElseIf ReportByItemGroup Then
                                ' For ITSVOL the key is item group and item; for the other reports
                                ' here it is item group and customer.
                                If RptNo = "ITSVOL" Then
                                    If ItmCustListItemID(ArySub) = ItemGroupID And ItmItemSub(ArySub) = ItemSub Then
                                        ITSub = ArySub
                                        Exit For
                                    End If
                                Else
                                    If ItmCustListItemID(ArySub) = ItemGroupID And ItmCustSub(ArySub) = CustSub Then
                                        ITSub = ArySub
                                        Exit For
                                    End If
                                End If
                            ElseIf UseShippingAddress Then
                                ' Shipping-address reports key on ShipSub, then on invoice number
                                ' and date for invoice totals, or on item otherwise.
                                If ItmShipSub(ArySub) = ShipSub Then
                                    If InvoiceTotalsOnly Then
                                        If ItmInvNo(ArySub) = sXInvNo And ItmInvDate(ArySub) = sXDate Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    Else
                                        If ItmItemSub(ArySub) = ItemSub Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    End If
                                End If
                            Else
                                If RptNo = "ITSVOL" Then
                                    ' For ITSVOL, showing dates or invoice numbers forces ITSub to
                                    ' 0, so every line becomes its own row.
                                    If InclDate Or InclInvNo Then
                                        ITSub = 0
                                        Exit For
                                    End If
                                    ' OneLinePerCustomer keys by customer alone; otherwise
                                    ' SortbyCustomer keys by customer and item and SortbyItem by
                                    ' item alone. With neither sort flag set nothing matches and a
                                    ' new row is added.
                                    If OneLinePerCustomer Then
                                        If ItmCustSub(ArySub) = CustSub Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    Else
                                        If SortbyCustomer Then
                                            If ItmCustSub(ArySub) = CustSub And ItmItemSub(ArySub) = ItemSub Then
                                                ITSub = ArySub
                                                Exit For
                                            End If
                                        End If
                                        If SortbyItem Then
                                            If ItmItemSub(ArySub) = ItemSub Then
                                                ITSub = ArySub
                                                Exit For
                                            End If
                                        End If
                                    End If
                                End If
                                If RptNo <> "ITSVOL" Then
                                    ' For the other reports here, merged customers without date or
                                    ' invoice number key on item alone; otherwise the customer
                                    ' must match, then invoice number and date for invoice totals,
                                    ' invoice plus item when dates or invoice numbers are shown,
                                    ' or item alone.
                                    If MergeCustomers And InclDate = 0 And InclInvNo = 0 Then
                                        If ItmItemSub(ArySub) = ItemSub Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    Else
                                        If ItmCustSub(ArySub) = CustSub Then
                                            If InvoiceTotalsOnly Then
                                                If ItmInvNo(ArySub) = sXInvNo And ItmInvDate(ArySub) = sXDate Then
                                                    ITSub = ArySub
                                                    Exit For
                                                End If
                                            ElseIf InclDate Or InclInvNo Then
                                                If ItmInvNo(ArySub) = sXInvNo And ItmInvDate(ArySub) = sXDate Then
                                                    If ItmItemSub(ArySub) = ItemSub Then
                                                        ITSub = ArySub
                                                        Exit For
                                                    End If
                                                End If
                                            Else
                                                If ItmItemSub(ArySub) = ItemSub Then
                                                    ITSub = ArySub
                                                    Exit For
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    ' ITSITM runs its own search with the same approach but a different set of
                    ' keys.
                    If RptNo = "ITSITM" Then
                        ITSub = 0
                        For ArySub = 1 To TotArySub
                            If ReportByCustGroup Then
                                If SelectIdentifiers <> 0 Then
                                    sXIdents = DT_CustIdents(CustSub)
                                    If sXIdents <> "" Then
                                        L = Len(sXIdents)
                                        ' Unlike the block above, every identifier character sets
                                        ' sXIdentName and CustGroupID whether selected or not, so
                                        ' if nothing matches, the last character's identifier is
                                        ' the one stored on a new row.
                                        For I = 1 To L
                                            sX = Mid(sXIdents, I, 1)
                                            N = Asc(sX) - 64
                                            sXIdentName = IDFDescr(N)
                                            CustGroupID = N
                                            If ItmCustIdent(ArySub) = sXIdentName And ItmItemSub(ArySub) = ItemSub Then
                                                ITSub = ArySub
                                                Exit For
                                            End If
                                        Next
                                        If ITSub > 0 Then
                                            Exit For
                                        End If
                                    Else
                                        ' A customer with no identifiers falls into slot 0 with
                                        ' group ID 0.
                                        sXIdentName = IDFDescr(0)
                                        CustGroupID = 0
                                    End If
                                    ' When no character matched, a row in the slot 0 identifier
                                    ' with this item is also accepted.
                                    If ItmCustIdent(ArySub) = IDFDescr(0) And ItmItemSub(ArySub) = ItemSub Then
                                        ITSub = ArySub
                                        Exit For
                                    End If
                                Else
                                    ' Without identifiers the key is the current CustGroupID and
                                    ' item.
                                    If ItmCustListCustID(ArySub) = CustGroupID And ItmItemSub(ArySub) = ItemSub Then
                                        ITSub = ArySub
                                        Exit For
                                    End If
                                End If
                            Else
                                If ReportByItemGroup Then
                                    If ItmCustListItemID(ArySub) = ItemGroupID And ItmItemSub(ArySub) = ItemSub Then
                                        ITSub = ArySub
                                        Exit For
                                    End If
                                Else
                                    ' Location reports key on location UID and item;
                                    ' shipping-address reports on ShipSub and item, plus invoice
                                    ' number and date for invoice totals; the rest on customer and
                                    ' item, plus invoice number and date when either is shown.
                                    If SortByLocation Or SummariseByLocn Then
                                        If ItmLocationUID(ArySub) = XLocationUID And ItmItemSub(ArySub) = ItemSub Then
                                            ITSub = ArySub
                                            Exit For
                                        End If
                                    Else
                                        If UseShippingAddress Then
                                            If ItmShipSub(ArySub) = ShipSub Then
                                                If InvoiceTotalsOnly Then
                                                    If ItmItemSub(ArySub) = ItemSub And ItmInvNo(ArySub) = sXInvNo And ItmInvDate(ArySub) = sXDate Then
                                                        ITSub = ArySub
                                                        Exit For
                                                    End If
                                                Else
                                                    If ItmItemSub(ArySub) = ItemSub Then
                                                        ITSub = ArySub
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        Else
                                            If ItmCustSub(ArySub) = CustSub Then
                                                If InclDate Or InclInvNo Then
                                                    If ItmInvNo(ArySub) = sXInvNo And ItmInvDate(ArySub) = sXDate Then
                                                        If ItmItemSub(ArySub) = ItemSub Then
                                                            ITSub = ArySub
                                                            Exit For
                                                        End If
                                                    End If
                                                Else
                                                    If ItmItemSub(ArySub) = ItemSub Then
                                                        ITSub = ArySub
                                                        Exit For
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                    If RptNo = "ITSITM" Then
                        ' For ITSITM with invoice numbers shown, any match is discarded so each
                        ' invoice line gets its own row.
                        If InclInvNo <> 0 Then
                            ITSub = 0
                        End If
                    End If
                    If ITSub = 0 Then
                        ' A new row takes the next index; the parallel arrays grow 200 at a time
                        ' with ReDim Preserve, and new slots start at zero, so the += additions
                        ' below begin from zero. Every Itm array must be listed here so all keep
                        ' the same upper bound.
                        TotArySub += 1
                        If TotArySub > MaxArySub Then
                            MaxArySub += 200
                            ReDim Preserve ItmCustSub(MaxArySub), ItmItemSub(MaxArySub), ItmShipSub(MaxArySub), ItmShipCustSub(MaxArySub), ItmInvNo(MaxArySub), ItmInvDate(MaxArySub), ItmJob(MaxArySub), ItmSales(MaxArySub), ItmCost(MaxArySub), ItmProfit(MaxArySub), ItmGST(MaxArySub), ItmQtySold(MaxArySub), ItmTotalInvTax(MaxArySub), ItmCustListCustID(MaxArySub), ItmCustListItemID(MaxArySub), ItmGroupSub(MaxArySub), ItmCustIdent(MaxArySub), ItmForeignCode(MaxArySub), ItmForeignInclSales(MaxArySub), ItmForeignExclSales(MaxArySub), ItmLocationUID(MaxArySub), ItmMerged(MaxArySub), ItmStatus(MaxArySub), ItmCustomerVolume(MaxArySub), ItmCatgyDisplayID(MaxArySub), ItmSalesPersonSub(MaxArySub), ItmShippingMethod(MaxArySub)
                        End If
                        ITSub = TotArySub
                    End If
                    ' Key and descriptive fields are overwritten with the latest line's values,
                    ' while amounts accumulate: two lines of the same item and customer with sales
                    ' 100 and 40 leave ItmSales at 140.
                    ItmCustSub(ITSub) = CustSub
                    ItmItemSub(ITSub) = ItemSub
                    ItmShipSub(ITSub) = ShipSub
                    ItmShipCustSub(ITSub) = ShipCustSub
                    ItmInvNo(ITSub) = sXInvNo ' changed from sXinv$ so the grouping by invoice works ok
                    ItmInvDate(ITSub) = sXDate
                    ItmJob(ITSub) = InvceJob(LineSub)
                    ItmSales(ITSub) += TotSales
                    ItmCost(ITSub) += TotCost
                    ItmProfit(ITSub) += TotProfit
                    ItmGST(ITSub) += TotGST
                    ItmQtySold(ITSub) += TotQtySold
                    ItmForeignCode(ITSub) = sCrtForeignCode
                    ItmForeignInclSales(ITSub) += ForeignInclAmt
                    ItmForeignExclSales(ITSub) += ForeignExclAmt
                    ItmLocationUID(ITSub) = XLocationUID
                    ItmMerged(ITSub) = 0
                    ItmStatus(ITSub) = sXStatus
                    ' TotalTax is assigned rather than added, so the row keeps the value current
                    ' at its last line.
                    ItmTotalInvTax(ITSub) = TotalTax
                    ItmCatgyDisplayID(ITSub) = sCategoryCode
                    ItmSalesPersonSub(ITSub) = SalesPersonSub
                    ItmShippingMethod(ITSub) = sShippingMethod
                    ' For ITSCIT and ITSVOL, when both customer and item grouping apply, the item
                    ' group is assigned last, so XGroupID ends as the item group.
                    If RptNo = "ITSCIT" Or RptNo = "ITSVOL" Then
                        If FilterByCustGroup Or ReportByCustGroup Then
                            ItmCustListCustID(ITSub) = CustGroupID
                            XGroupID = CustGroupID
                            If SelectIdentifiers Then
                                ItmCustIdent(ITSub) = sXIdentName
                            End If
                        End If
                        If ReportByItemGroup Then
                            ItmCustListItemID(ITSub) = ItemGroupID
                            XGroupID = ItemGroupID
                        End If
                        ' ITSVOL sorted by group stores the item group even when ReportByItemGroup
                        ' is off.
                        If RptNo = "ITSVOL" And SortByGroup Then
                            ItmCustListItemID(ITSub) = ItemGroupID
                        End If
                    End If
                    If RptNo = "ITSITM" Then
                        ' For ITSITM the order is reversed: the customer group is assigned after
                        ' the item group, so XGroupID ends as the customer group when both apply.
                        If FilterByItemGroup Or ReportByItemGroup Then
                            ItmCustListItemID(ITSub) = ItemGroupID
                            XGroupID = ItemGroupID
                        End If
                        If ReportByCustGroup Then
                            ItmCustListCustID(ITSub) = CustGroupID
                            XGroupID = CustGroupID
                            If SelectIdentifiers Then
                                ItmCustIdent(ITSub) = sXIdentName
                            End If
                        End If
                    End If
                    If RptNo = "ITSVOL" Then
                        ' N is set to VolumeFieldNbr before GetVolumeMultiplier is called; the
                        ' volume added is quantity times VolumeMultiplier, e.g. 4 units at 0.25
                        ' add 1, and a return with negative quantity lowers it.
                        N = VolumeFieldNbr
                        GetVolumeMultiplier()
                        TotV = TotQtySold * VolumeMultiplier
                        ItmCustomerVolume(ITSub) += TotV
                    End If
                    sX = DT_CustName(CustSub)
                    If LoadingLists Then
                        If RptNo = "ITSITC" Then sListType = "C"
                        If RptNo = "ITSITM" Then sListType = "I"
                        If RptNo = "ITSVOL" Then sListType = "I"
                        ITP_AddGroupName()
                    End If
                    ' The row keeps the group index left by the group search; with SortbySales the
                    ' line's sales go into that group's running total, so AryGroupSales must cover
                    ' every GroupSub value.
                    ItmGroupSub(ITSub) = GroupSub
                    If SortbySales Then
                        AryGroupSales(GroupSub) += TotSales
                    End If
                    ' Customer totals and the found flag use CustSub after any zeroing above, so
                    ' merged lines all land in slot 0; shipping totals likewise use the current
                    ' ShipSub.
                    DT_CustTotSales(CustSub) += TotSales
                    DT_CustTotUnits(CustSub) += TotQtySold
                    If UseShippingAddress Then
                        ShipAddrTotal(ShipSub) += TotSales
                    End If
                    CustomerSalesFound(CustSub) = True
                End If
            Next
        End If
    End Sub
End Module
