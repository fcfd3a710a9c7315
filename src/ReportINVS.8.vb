Partial Module ReportINVS

    ''' <summary>
    ''' Fills the INVAVL item arrays from the items that ReadItemsByID holds (inventoried items
    ''' only). ReadItemsByID reads them ordered by UID, so AryItemUID stays sorted for the binary
    ''' searches on INVItemUID. On-hand, committed and on-order quantities are the company file's.
    ''' </summary>
    Private Sub INVS_ReadItems()
        INVSTotItemSub = 0
        INVSMaxItemSub = 0
        Okay = True

        For ItemSub = 1 To TotItemSub
            If ItemInventory(ItemSub) <> "Y" Then Continue For

            INVSTotItemSub = INVSTotItemSub + 1
            If INVSTotItemSub > INVSMaxItemSub Then IncreaseArrays()
            ArySub = INVSTotItemSub

            AryItemUID(ArySub) = ItemUID(ItemSub)
            AryItemSub(ArySub) = ArySub
            AryItemCode(ArySub) = ItemCode(ItemSub)
            AryItemName(ArySub) = ItemName(ItemSub)
            ' B = bought, S = sold, I = inventoried. An item that is not bought is a built item.
            AryBuySellInv(ArySub) = IIf(ItemBuy(ItemSub) = "Y", "B", "") & IIf(ItemSell(ItemSub) = "Y", "S", "") & "I"
            AryItemSupplierUID(ArySub) = ItemSupplierUID(ItemSub)
            AryInvType(ArySub) = "UNITS"
            AryQtyOnHand(ArySub) = ItemQtyOH(ItemSub)
            AryValOnHand(ArySub) = ItemValOH(ItemSub)
            AryAvCost(ArySub) = ItemAvCost(ItemSub)
            AryLastUnitCost(ArySub) = ItemLastCost(ItemSub)
            AryMinimumLevel(ArySub) = ItemMinimumLevel(ItemSub)
            AryDefaultOrder(ArySub) = ItemDefaultReOrder(ItemSub)
            AryList1ID(ArySub) = ItemList1ID(ItemSub)
            AryList2ID(ArySub) = ItemList2ID(ItemSub)
            AryList3ID(ArySub) = ItemList3ID(ItemSub)
            AryBuyUnitQty(ArySub) = ItemBuyPerUnit(ItemSub)
            ArySellUnitQty(ArySub) = ItemSellPerUnit(ItemSub)
            ArySupplItemNo(ArySub) = ItemSupplierItem(ItemSub)

            ' 0 is the "No Supplier" slot.
            ArySupplSub(ArySub) = 0
            If ItemSupplierUID(ItemSub) <> "" And TotSupplSub > 0 Then
                SupplSub = BinarySearch(ArySupplUID, ItemSupplierUID(ItemSub), TotSupplSub)
                If SupplSub > 0 Then ArySupplSub(ArySub) = SupplSub
            End If

            ' Committed stands for the open sales orders, on order for the open purchase orders.
            ArySalesOrderQty(ArySub) = ItemQtyCommitted(ItemSub)
            AryPurchaseOrderQty(ArySub) = ItemQtyOnOrder(ItemSub)
            ArySalesValue(ArySub) = 0
            ArySalesQty(ArySub) = 0
            AryCatgyFound(ArySub) = 0
        Next ItemSub

        INVS_ItemsRead = True
    End Sub

End Module
