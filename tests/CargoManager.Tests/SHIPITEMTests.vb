''' <summary>
''' Tests the shipping items report behind MnuRptItemStatus, which reads a shipping records workbook
''' and lists items against the shipments their orders sit under. Each run answers the dialogs in
''' order: the filter and print options from Options, the file choice from ChooseShippingFile, then
''' the date range, the tick boxes and the save. The inward run lists purchase order items by item,
''' and the outward run lists sale order lines by shipment.
''' </summary>
Public Class SHIPITEMTests
    ''' <summary>Answers FilterShipItems (items with no shipments left out) and its PrintOptions.</summary>
    Private Shared Function Options(ByVal outward As Boolean, ByVal byShipment As Boolean) As Answer()
        Return {Dialog("FilterShipItems", Sub(f)
                                              Dim d = CType(f, FilterShipItems)
                                              If outward Then d.OptShipOut.Checked = True Else d.OptShipIn.Checked = True
                                              If byShipment Then d.OptSortShip.Checked = True Else d.OptSortItem.Checked = True
                                              d.ChkIncludeItems.Checked = False
                                              ' The Exit click is posted with BeginInvoke, so it
                                              ' runs after this setup has returned and the options
                                              ' are already set.
                                              f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                          End Sub),
                Dialog("PrintOptions", Sub(f) Click(f, "Exit_Renamed"))}
    End Function

    <Fact>
    Public Sub ShippingItemsListsTheItemsOnTheShipmentsOrdersWithTheirArrival()
        ResetData()
        ' Settings as they stand before any Shipping Record Status run; the workbook must still be read.
        Dim ini = IO.Path.Combine(Folder, "CargoSettings.Ini")
        ' Turning UseOneShipRecord from -1 to 0 checks that the report still reads the chosen
        ' workbook under those settings.
        IO.File.WriteAllText(ini, IO.File.ReadAllText(ini).Replace("UseOneShipRecord=-1", "UseOneShipRecord=0"))
        Dim answers = Options(False, False).ToList()
        ' One title row and the SI prefix make the shipments SI-101 and SI-102, so the expected
        ' rows can only come from this workbook.
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipItemRecords", 1, "SI")))
        answers.AddRange({Months(12, 2026, 12, 2026), TickAll("FilterTickBoxes"), SaveAs("ShipItem")})
        RunJob(Sub(main) main.MnuRptItemStatus.PerformClick(), answers.ToArray())
        Dim rows = SheetRows("ShipItem")
        ' Blank rows are dropped, and each item name row is followed by its shipment row. The two
        ' arrival date values differ by 16, as 20/01/2027 and 05/02/2027 do.
        Dim first = RowAt(rows, "Shipment No.|Company|Consignment|Order No|Order Date|Arrival Date|Arrival Port|Received|On Order|Inventory")
        ' The items of the purchase orders listed under shipments (not bills), by item, with the
        ' quantity on order; the arrival dates are kept as dates (20/01/2027 and 05/02/2027).
        Assert.Equal({"HW-100|Steel Shelving Unit",
                      "Shipment No SI-101|Maersk Line|CN-5501|00000401|03/12/2026|46407.00|Auckland||40.00",
                      "HW-110|Tool Chest 7 Drawer",
                      "Shipment No SI-101|Maersk Line|CN-5501|00000401|03/12/2026|46407.00|Auckland||15.00",
                      "TX-210|Shade Cloth 3x10m",
                      "Shipment No SI-102|ANL|CN-5502|00000402|07/12/2026|46423.00|Lyttelton||36.00"},
                     rows.Skip(first + 1).Where(Function(r) r <> "").ToArray())
    End Sub

    <Fact>
    Public Sub ShippingItemsByShipmentListsTheSaleOrderLinesOfOutwardShipments()
        ResetData()
        Dim answers = Options(True, True).ToList()
        answers.AddRange(ChooseShippingFile(MakeShippingRecords("ShipItemRecords")))
        answers.AddRange({Months(12, 2026, 12, 2026), TickAll("FilterTickBoxes"), SaveAs("ShipItemOut")})
        RunJob(Sub(main) main.MnuRptItemStatus.PerformClick(), answers.ToArray())
        Dim rows = SheetRows("ShipItemOut")
        ' Line totals are Quantity × Price: 10 × 159.00 = 1590.00 and 4 × 175.00 = 700.00.
        Dim first = RowAt(rows, "Shipment No.|Company|Consignment|Arrival Date|Arrival Port|Received")
        ' Only sale order 202 is listed under a shipment (SH-201, arriving 18/12/2026).
        Assert.Equal({"Shipment SH-201|Mainfreight|CN-6001|46374.00|Wellington",
                      "Date|Order No|Item Number|Description|Location|Quantity|Price|Total|Type",
                      "03/12/2026|00000202|TX-200|Cotton Canvas Roll 50m||10.00|159.00|1590.00|ORDER",
                      "03/12/2026|00000202|FD-310|Roasted Coffee Beans 1kg (Ctn 6)||4.00|175.00|700.00|ORDER"},
                     rows.Skip(first + 1).Where(Function(r) r <> "").ToArray())
    End Sub
End Class
