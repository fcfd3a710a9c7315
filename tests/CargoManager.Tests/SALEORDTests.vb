''' <summary>
''' Tests Reports ▸ Sales Order Status, which sets each open sale order line at one location against
''' the stock on hand there. Each run goes through RunReport with the date range first, then the
''' FilterSaleOrderStatus answer from Status, then the save answer, in the order the dialogs come
''' up. The tests cover sorting by order and by item, an order already made an invoice, a period
''' with no orders and a cleared location box.
''' </summary>
Public Class SALEORDTests
    ''' <summary>Runs Reports ▸ Sales Order Status.</summary>
    Private Shared Sub RunReport(ByVal ParamArray answers() As Answer)
        RunJob(Sub(main) main.MnuRptSalesOrderStatus.PerformClick(), answers)
    End Sub

    ''' <summary>
    ''' Builds the filter answer: byItem picks the item sorting over the order sorting, on-hand
    ''' stock is always chosen, and the location is picked by its exact listed text, such as "02 -
    ''' Wellington Depot".
    ''' </summary>
    Private Shared Function Status(ByVal byItem As Boolean, ByVal location As String) As Answer
        Return Dialog("FilterSaleOrderStatus", Sub(f)
                                                   Dim o = CType(f, FilterSaleOrderStatus)
                                                   If byItem Then o.SrtItem.Checked = True Else o.SrtOrder.Checked = True
                                                   o.OptOnHand.Checked = True
                                                   o.CmbLocn.SelectedIndex = o.CmbLocn.FindStringExact(location)
                                                   Click(f, "Exit_Renamed")
                                               End Sub)
    End Function

    <Fact>
    Public Sub SaleOrderStatusSetsTheOpenOrdersAgainstStockAtTheLocation()
        ResetData()
        RunReport(Months(10, 2026, 12, 2026), Status(False, "02 - Wellington Depot"), SaveAs("SaleOrd"))
        Dim rows = SheetRows("SaleOrd")
        Assert.True(RowAt(rows, "Sales Order Status for Wellington Depot (02)") + 1 = RowAt(rows, "01/10/2026 to 31/12/2026"))
        ' Surplus or Deficit is On Hand less Ordered: FD-310 gives 4 − 4 = 0.00 under Deficit and
        ' TX-200 gives 6 − 10 = −4.00, and the second line leaves the order columns empty.
        Dim first = RowAt(rows, "Order No|Date|Customer|Number|Name|Ordered|On Hand|Surplus|Deficit")
        ' Order 202 is the only open order at 02: 4 of FD-310 with 4 on hand, 10 of TX-200 with 6.
        Assert.Equal({"00000202|03/12/2026|Wellington Trade Centre Ltd|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|4.00|4.00||0.00",
                      "|||TX-200|Cotton Canvas Roll 50m|10.00|6.00||-4.00"}, rows.Skip(first + 1).Take(2).ToArray())
    End Sub

    <Fact>
    Public Sub ItemOrderStatusGroupsByItemAndLeavesOutConvertedOrders()
        ResetData()
        ' Order 204 of September (TX-210 at 01) has become an invoice and is not shown.
        RunReport(Months(9, 2026, 12, 2026), Status(True, "01 - Main Warehouse"), SaveAs("SaleOrdItem"))
        Dim rows = SheetRows("SaleOrdItem")
        RowAt(rows, "Item Order Status for Main Warehouse (01)")
        Dim first = RowAt(rows, "Number|Name|Order No|Date|Customer|Ordered|On Hand|Surplus|Deficit")
        ' HW-100 shows 24 − 8 = 16 surplus and HW-110 shows 9 − 3 = 6, with a blank row between
        ' the two item groups.
        Assert.Equal({"HW-100|Steel Shelving Unit|00000201|25/11/2026|Auckland Hardware Supplies Ltd|8.00|24.00|16.00",
                      "",
                      "HW-110|Tool Chest 7 Drawer|00000201|25/11/2026|Auckland Hardware Supplies Ltd|3.00|9.00|6.00"}, rows.Skip(first + 1).Take(3).ToArray())
    End Sub

    <Fact>
    Public Sub APeriodWithNoOrdersWritesNoWorkbook()
        ResetData()
        ' No SaveAs answer is given because no save dialog is expected, and the message, with its
        ' trailing space, must be the only one.
        RunReport(Months(1, 2026, 1, 2026), Status(False, "01 - Main Warehouse"))
        Assert.Equal({"No Item Sales found in the date range specified "}, Messages)
    End Sub

    <Fact>
    Public Sub SaleOrderStatusWithTheLocationBoxClearedWritesAnEmptyWorkbook()
        ResetData()
        ' No order stands at no location, so nothing is listed.
        RunReport(Months(10, 2026, 12, 2026), Status(False, ""), SaveAs("SaleOrdNoLocn"))
        Assert.Empty(SheetRows("SaleOrdNoLocn").Where(Function(r) r <> ""))
    End Sub
End Class
