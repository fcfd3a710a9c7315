''' <summary>
''' Checks the Inventory Locations report. After an empty pick is refused, every item except TX-210
''' is ticked, and the saved rows below the heading must give each item's stock per location. The
''' last of those rows holds the column totals.
''' </summary>
Public Class INVLCNTests
    <Fact>
    Public Sub InventoryLocationsGivesTheStockOfTheTickedItemsAtEachLocation()
        ResetData()
        RunJob(Sub(main) main.MnuRptLocations.PerformClick(),
               NothingTicked(),
               TickAllBut("TX-210"),
               SaveAs("InvLcn"))
        Assert.Contains("Please select an entry or Cancel", Messages)
        Dim rows = SheetRows("InvLcn")
        Dim first = RowAt(rows, "Number|Name|Main Warehouse|Wellington Depot|Christchurch Store|Total On Hand")
        Assert.Equal("Item||01|02|11", rows(first - 1))
        ' On hand at 01, 02 and 11 of the items with stock by location, by number; TX-210 was not chosen.
        Assert.Equal({"FD-300|Macadamia Nuts 1kg (Ctn 10)|18.00|5.00|0.00|23.00",
                      "FD-310|Roasted Coffee Beans 1kg (Ctn 6)|14.00|4.00|3.00|21.00",
                      "HW-100|Steel Shelving Unit|24.00|8.00|4.00|36.00",
                      "HW-110|Tool Chest 7 Drawer|9.00|3.00|2.00|14.00",
                      "KIT-01|Workshop Starter Kit|4.00|0.00|0.00|4.00",
                      "TX-200|Cotton Canvas Roll 50m|30.00|6.00|12.00|48.00",
                      "Totals||99.00|26.00|21.00|146.00"}, rows.Skip(first + 1).Take(7).ToArray())
    End Sub
End Class
