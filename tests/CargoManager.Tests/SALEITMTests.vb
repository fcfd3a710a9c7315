''' <summary>
''' Runs Reports ▸ Sales by Item for October to December 2026 with every item but KIT-01 ticked,
''' then checks the six item rows and the total under the column heading.
''' </summary>
Public Class SALEITMTests
    <Fact>
    Public Sub SalesByItemGivesQuantitySalesCostAndMarginOfTheItemsChosen()
        ResetData()
        RunJob(Sub(main) main.MnuRptSalesItem.PerformClick(),
               Months(10, 2026, 12, 2026),
               TickAllBut("KIT-01"),
               SaveAs("SaleItm"))
        Dim rows = SheetRows("SaleItm")
        ' Item invoices of October to December 2026, by item number; KIT-01 was not chosen.
        Dim first = RowAt(rows, "Item Number|Item Name|Quantity|Sales|Cost|Margin|Margin %")
        ' Margin is Sales less Cost, and Margin % is Margin over Sales to one decimal: FD-300
        ' gives 2608.14 − 1500.00 = 1108.14, and 1108.14 / 2608.14 ≈ 0.4249 shows as 42.50.
        Assert.Equal({"FD-300|Macadamia Nuts 1kg (Ctn 10)|10.00|2608.14|1500.00|1108.14|42.50",
                      "FD-310|Roasted Coffee Beans 1kg (Ctn 6)|7.00|1225.00|672.00|553.00|45.10",
                      "HW-100|Steel Shelving Unit|14.00|3361.50|1680.00|1681.50|50.00",
                      "HW-110|Tool Chest 7 Drawer|4.00|1559.32|720.00|839.32|53.80",
                      "TX-200|Cotton Canvas Roll 50m|4.00|636.00|340.00|296.00|46.50",
                      "TX-210|Shade Cloth 3x10m|10.00|801.00|400.00|401.00|50.10",
                      "|Total|49.00|10190.96|5312.00|4878.96|47.90"}, rows.Skip(first + 1).Take(7).ToArray())
    End Sub
End Class
