''' <summary>
''' Exercises the Sales by Customer (With Item) report. Every test goes through RunReport, which
''' calls ResetData before starting the job, so two runs in one test start from the same sample.
''' Options applies one fixed set of FilterITSC choices, lets the test change only what it checks,
''' then presses CmdOK. The tick-box pickers and the save name follow in the answer list. Expected
''' rows are the pipe-joined cells below the heading row.
''' </summary>
Public Class ITSCITTests
    ''' <summary>Runs Reports ▸ Sales by Customer (With Item).</summary>
    Private Shared Sub RunReport(ByVal ParamArray answers() As Answer)
        ResetData()
        RunJob(Sub(main) main.MnuRptSalesCustomerItem.PerformClick(), answers)
    End Sub

    ''' <summary>Answers FilterITSC: invoices, converted to local, sorted by customer name, then the given changes.</summary>
    Private Shared Function Options(ByVal change As Action(Of FilterITSC)) As Answer
        Return Dialog("FilterITSC", Sub(f)
                                        Dim o = CType(f, FilterITSC)
                                        ' Every option is set, so the baseline does not depend on
                                        ' how the dialog starts.
                                        o.OptSortName.Checked = True : o.OptAvCost.Checked = True : o.OptNoGroup.Checked = True
                                        o.ChkInvoices.Checked = True : o.ChkOrders.Checked = False : o.ChkConvert.Checked = True
                                        o.ChkItemGroup.Checked = False : o.ChkShipAddr.Checked = False : o.ChkCardDetails.Checked = False
                                        o.ChkInvNo.Checked = False : o.ChkInvTotals.Checked = False : o.ChkUnitSales.Checked = False : o.ChkDeduction.Checked = False
                                        ' change runs after the baseline and before CmdOK, so it
                                        ' overrides the baseline; Sub(o) Return keeps it as set.
                                        change(o)
                                        Click(f, "CmdOK")
                                    End Sub)
    End Function

    <Fact>
    Public Sub SalesByCustomerListsTheItemsSoldToEachChosenCustomerWithTotals()
        RunReport(Months(10, 2026, 12, 2026),
                  Options(Sub(o) Return),
                  NothingTicked(),
                  TickAllBut("Wilson, Sarah"),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsCit"))
        Assert.Contains("Please select an entry or Cancel", Messages)
        Dim rows = SheetRows("ItsCit")
        ' Worked example for HW-100: margin 2365.50 − 1200.00 = 1165.50, margin % 1165.50 /
        ' 1200.00 = 0.97, and average cost 1200.00 / 10 = 120.00. Totals follow the same rule,
        ' e.g. 2455.00 / 25 = 98.20. The grand total is 4943.50 + 2347.46 + 3866.00 = 11156.96,
        ' with Wilson left out.
        Dim first = RowAt(rows, "Customer|Item|Description|Sales|Cost of Sales|Margin $|Margin %|Units|Av Cost")
        ' Oct-Dec invoices, one line per customer and item; the US dollar customer's amounts are in
        ' local currency, so no line or total carries a currency code. Margin % is of cost (Excel keeps 97 % as 0.97).
        Assert.Equal({"Auckland Hardware Supplies Ltd",
                      "|HW-100|Steel Shelving Unit|2365.50|1200.00|1165.50|0.97|10.00|120.00",
                      "|KIT-01|Workshop Starter Kit|1300.00|600.00|700.00|1.17|2.00|300.00",
                      "|TX-200|Cotton Canvas Roll 50m|477.00|255.00|222.00|0.87|3.00|85.00",
                      "|TX-210|Shade Cloth 3x10m|801.00|400.00|401.00|1.00|10.00|40.00",
                      "Total Auckland Hardware Supplies Ltd|||4943.50|2455.00|2488.50|1.01|25.00|98.20",
                      "",
                      "Island Traders LLC",
                      "|FD-300|Macadamia Nuts 1kg (Ctn 10)|788.14|450.00|338.14|0.75|3.00|150.00",
                      "|HW-110|Tool Chest 7 Drawer|1559.32|720.00|839.32|1.17|4.00|180.00",
                      "Total Island Traders LLC|||2347.46|1170.00|1177.46|1.01|7.00|167.14",
                      "",
                      "Wellington Trade Centre Ltd",
                      "|FD-300|Macadamia Nuts 1kg (Ctn 10)|1820.00|1050.00|770.00|0.73|7.00|150.00",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|1050.00|576.00|474.00|0.82|6.00|96.00",
                      "|HW-100|Steel Shelving Unit|996.00|480.00|516.00|1.08|4.00|120.00",
                      "Total Wellington Trade Centre Ltd|||3866.00|2106.00|1760.00|0.84|17.00|123.88",
                      "",
                      "Grand Total|||11156.96|5731.00|5425.96|0.95|49.00|116.96"}, rows.Skip(first + 1).Take(19).ToArray())
    End Sub

    <Fact>
    Public Sub ShippingAddressesCanBeChosenInsteadOfCustomers()
        RunReport(Months(10, 2026, 12, 2026),
                  Options(Sub(o) o.ChkShipAddr.Checked = True),
                  Dialog("FilterTickBoxes", Sub(f)
                                                Dim t = CType(f, FilterTickBoxes)
                                                ' The ship-to names of the invoices, not the cards.
                                                Assert.Equal({"Auckland Hardware Supplies Ltd", "Island Traders LLC", "Sarah Wilson", "Wellington Trade Centre Ltd"},
                                                             t.LstGroup.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
                                                ' CmdAll ticks every entry, then the first two are
                                                ' unticked, leaving Sarah Wilson and Wellington
                                                ' Trade Centre Ltd.
                                                Click(f, "CmdAll")
                                                t.LstGroup.SetItemChecked(0, False)
                                                t.LstGroup.SetItemChecked(1, False)
                                                Click(f, "Exit_Renamed")
                                            End Sub),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsCitShip"))
        Dim rows = SheetRows("ItsCitShip")
        Assert.DoesNotContain(rows, Function(r) r.StartsWith("Auckland") OrElse r.StartsWith("Island Traders"))
        Assert.Contains("Total Wellington Trade Centre Ltd|||3866.00|2106.00|1760.00|0.84|17.00|123.88", rows)
        ' The ship-to name "Sarah Wilson" is totalled under the card name "Wilson, Sarah". The
        ' grand total is 3866.00 + 334.00 = 4200.00.
        Assert.Contains("Total Wilson, Sarah|||334.00|181.00|153.00|0.85|2.00|90.50", rows)
        Assert.Contains("Grand Total|||4200.00|2287.00|1913.00|0.84|19.00|120.37", rows)
    End Sub

    <Fact>
    Public Sub CustomerGroupsCollectTheirCustomersItemsInItemOrder()
        ' A customer left out of an earlier run counts again in the group report.
        RunReport(Months(10, 2026, 12, 2026), Options(Sub(o) Return), TickAllBut("Wilson, Sarah"), TickAll("FilterTickBoxes"), SaveAs("ItsCit"))
        RunReport(Months(10, 2026, 12, 2026),
                  Options(Sub(o)
                              o.OptReportCustGroup.Checked = True
                              ' The list chosen here is "Region", which then heads the first
                              ' column.
                              o.CmbCustList.SelectedItem = "Region"
                          End Sub),
                  TickAllBut("Overseas"),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsCitGroup"))
        Dim rows = SheetRows("ItsCitGroup")
        Dim first = RowAt(rows, "Region|Item|Description|Sales|Cost of Sales|Margin $|Margin %|Units|Av Cost")
        Assert.Equal({"North Island",
                      "|FD-300|Macadamia Nuts 1kg (Ctn 10)|1820.00|1050.00|770.00|0.73|7.00|150.00",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|1050.00|576.00|474.00|0.82|6.00|96.00",
                      "|HW-100|Steel Shelving Unit|3361.50|1680.00|1681.50|1.00|14.00|120.00",
                      "|KIT-01|Workshop Starter Kit|1300.00|600.00|700.00|1.17|2.00|300.00",
                      "|TX-200|Cotton Canvas Roll 50m|477.00|255.00|222.00|0.87|3.00|85.00",
                      "|TX-210|Shade Cloth 3x10m|801.00|400.00|401.00|1.00|10.00|40.00",
                      "Total North Island|||8809.50|4561.00|4248.50|0.93|42.00|108.60",
                      "",
                      "South Island",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|175.00|96.00|79.00|0.82|1.00|96.00",
                      "|TX-200|Cotton Canvas Roll 50m|159.00|85.00|74.00|0.87|1.00|85.00",
                      "Total South Island|||334.00|181.00|153.00|0.85|2.00|90.50",
                      "",
                      "Grand Total|||9143.50|4742.00|4401.50|0.93|44.00|107.77"}, rows.Skip(first + 1).Take(15).ToArray())
    End Sub

    <Fact>
    Public Sub TheDemoVersionStopsALongRunAndOrdersCarryNoCost()
        ' Invoices and open orders with invoice numbers and item subtotals: more than the 30 lines
        ' a page that the Demo version writes.
        RunReport(Months(10, 2026, 12, 2026),
                  Options(Sub(o)
                              o.ChkOrders.Checked = True
                              o.ChkInvNo.Checked = True
                              o.OptSortCustItem.Checked = True
                          End Sub),
                  TickAll("FilterTickBoxes"),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsCitDemo"))
        ' Blank rows are dropped, so Last is the final line the report wrote.
        Dim rows = SheetRows("ItsCitDemo").Where(Function(r) r <> "").ToList()
        Assert.Equal("Printing ceased for unregistered version", rows.Last())
        Assert.Contains("|25/11/2026|201.00|HW-100|Steel Shelving Unit|1992.00|0.00|1992.00|0.00|8.00|0.00|Order", rows)
        ' The HW-100 total is 10 invoiced units costing 1200.00 plus 8 ordered units at no cost.
        ' That gives 1200.00 / 18 = 66.67 average cost and 3157.50 / 1200.00 = 2.63 margin %.
        Assert.Contains("|||Total HW-100||4357.50|1200.00|3157.50|2.63|18.00|66.67", rows)
        Assert.Contains("|03/12/2026|202.00|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|700.00|0.00|700.00|0.00|4.00|0.00|Order", rows)
        ' Wilson's lines come after the limit.
        Assert.DoesNotContain(rows, Function(r) r.Contains("Wilson"))
    End Sub

    <Fact>
    Public Sub APeriodWithoutSalesEndsWithAMessage()
        RunReport(Months(1, 2026, 1, 2026),
                  Options(Sub(o) Return),
                  TickAll("FilterTickBoxes"))
        ' The job ends on this message before any save, so no SaveAs answer is given.
        Assert.Contains("Sorry, no sales found in the date range ", Messages)
    End Sub

    <Fact>
    Public Sub LeavingOutTheShippingAddressOfTheLastSaleStillReportsTheOthers()
        ' Ship-to names are listed from the sale lines read first; Wellington's are the last of them.
        RunReport(Months(10, 2026, 12, 2026),
                  Options(Sub(o) o.ChkShipAddr.Checked = True),
                  TickAllBut("Wellington"),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsCitNoWellington"))
        ' Leaving out the last ship-to name must not produce a "No entries found" message; the
        ' other customers are still reported.
        Assert.DoesNotContain(Messages, Function(m) m.StartsWith("No entries found"))
        Dim rows = SheetRows("ItsCitNoWellington")
        Assert.Contains("Total Auckland Hardware Supplies Ltd|||4943.50|2455.00|2488.50|1.01|25.00|98.20", rows)
        Assert.DoesNotContain(rows, Function(r) r.StartsWith("Wellington"))
    End Sub
End Class
