Public Class INVAVLTests
    <Fact>
    Public Sub InventoryAvailabilityGivesStockOrdersAndSalesOfTheTickedItems()
        ResetData()
        RunJob(Sub(main) main.MnuRptInvAvail.PerformClick(),
              Months(10, 2026, 12, 2026),
              AvailabilityWithSales(),
              NothingTicked(),
              TickAllBut("HW-110"),
              SaveAs("InvAvl"))
        Assert.Contains("Please select an entry or Cancel", Messages)
        Dim rows = SheetRows("InvAvl")
        Dim first = RowAt(rows, "|Sales|Sold|Per Month|On Hand|Months|On Order|Available|Level|ReOrder|Required")
        ' Item number, then sales, units sold and monthly average of October to December 2026, on
        ' hand, supply months, net on order (on order less committed), available, minimum level and
        ' default re-order of the sample's items; HW-110 was not chosen and the freight item is not
        ' an inventory item.
        Dim body = rows.Skip(first + 1).Take(7).Select(Function(r) r.Split("|"c)).ToArray()
        Assert.Equal({"FD-300|2608.14|10.00|3.00|23.00|7.00|0.00|23.00|6.00|12.00",
                      "FD-310|1225.00|7.00|2.00|21.00|10.00|20.00|41.00|6.00|12.00",
                      "HW-100|3361.50|14.00|5.00|36.00|7.00|32.00|68.00|10.00|20.00",
                      "KIT-01|1300.00|2.00|1.00|4.00|4.00|(1)|3.00|2.00|4.00",
                      "TX-200|636.00|4.00|1.00|48.00|48.00|(10)|38.00|8.00|15.00",
                      "TX-210|801.00|10.00|3.00|12.00|4.00|36.00|48.00|12.00|24.00"},
                     body.Take(6).Select(Function(f) f(0) & "|" & String.Join("|", f.Skip(f.Length - 9).Select(Function(x) x.Trim()))).ToArray())
        Assert.Equal({"$9,931.64", "47.00", "16.00", "144.00"}, body(6).Skip(body(6).Length - 4).Select(Function(x) x.Trim()).ToArray())
    End Sub
End Class
