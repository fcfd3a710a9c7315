''' <summary>
''' Runs purchases by item over three months with every tick-box entry chosen. It checks one row per
''' item and supplier: billed quantity and cost, then the quantity and value still on order, with
''' totals of both amount columns.
''' </summary>
Public Class PRCHITMTests
    <Fact>
    Public Sub PurchasesByItemGivesTheBilledAndOrderedQuantitiesPerItemAndSupplier()
        ResetData()
        RunJob(Sub(main) main.MnuRptPurchItem.PerformClick(),
               Months(10, 2026, 12, 2026),
               TickAll("FilterTickBoxes"),
               SaveAs("PurchItm"))
        Dim rows = SheetRows("PurchItm")
        ' Item bills 302-304 and the open item purchase orders 401-403, amounts excluding tax.
        Dim first = RowAt(rows, "Item Number|Item Name|Supplier|Quantity|Cost|On Order|Order Value")
        ' Cost total: 3010.99 + 1912.09 + 3610.17 + 2155.93 + 1275.00 + 800.00 = 12764.18. Order
        ' value: 2294.51 + 4813.56 + 2694.92 + 1440.00 = 11242.99. Items with nothing on order add
        ' 0.00.
        Assert.Equal({"FD-300|Macadamia Nuts 1kg (Ctn 10)|Sunshine Coast Foods Pty Ltd|20.00|3010.99|0.00|0.00",
                      "FD-310|Roasted Coffee Beans 1kg (Ctn 6)|Sunshine Coast Foods Pty Ltd|20.00|1912.09|24.00|2294.51",
                      "HW-100|Steel Shelving Unit|Pacific Metalworks Inc|30.00|3610.17|40.00|4813.56",
                      "HW-110|Tool Chest 7 Drawer|Pacific Metalworks Inc|12.00|2155.93|15.00|2694.92",
                      "TX-200|Cotton Canvas Roll 50m|Kiwi Textiles Ltd|15.00|1275.00|0.00|0.00",
                      "TX-210|Shade Cloth 3x10m|Kiwi Textiles Ltd|20.00|800.00|36.00|1440.00",
                      "||Total||12764.18||11242.99"}, rows.Skip(first + 1).Take(7).ToArray())
    End Sub
End Class
