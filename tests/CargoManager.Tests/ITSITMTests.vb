''' <summary>
''' Tests the sales-by-item report with customers from start to finish. Each test resets the data,
''' opens the report from the menu and answers its dialogs in turn: months, the FilterITSM options,
''' the tick list and the save. It then compares the saved workbook rows with expected figures.
''' SetOptions sets one fixed baseline for every option, so each test changes only what it checks,
''' and Filter turns that baseline into a dialog answer that presses OK. The cases cover refused
''' input, groups from an item list, a per-unit deduction, location layouts and the standard-cost
''' heading.
''' </summary>
Public Class ITSITMTests
    ''' <summary>Runs Reports ▸ Sales by Item (With Customer).</summary>
    Private Shared Sub RunReport(ByVal ParamArray answers() As Answer)
        ' The data is reset first so each run starts from the same sample data, which every
        ' expected total here depends on.
        ResetData()
        ' The answers are listed in the order the report opens its dialogs: month range, filter,
        ' tick list, then the save.
        RunJob(Sub(main) main.MnuRptSalesItemCustomer.PerformClick(), answers)
    End Sub

    ''' <summary>Fills FilterITSM: invoices, by item number, no locations or groups, cost columns, then the given changes.</summary>
    Private Shared Sub SetOptions(ByVal o As FilterITSM, ByVal change As Action(Of FilterITSM))
        ' Every option is set, not only those that differ from the form's defaults, so a result
        ' never depends on the state the form opens in.
        o.OptSortItem.Checked = True : o.OptLocnNone.Checked = True : o.OptAvCost.Checked = True : o.OptNoGroup.Checked = True
        o.ChkInvoices.Checked = True : o.ChkOrders.Checked = False : o.ChkClosed.Checked = False : o.ChkShipAddr.Checked = False
        o.ChkGroupTotals.Checked = False : o.ChkItemTotals.Checked = False : o.ChkNoCost.Checked = False
        o.ChkUnitSales.Checked = False : o.ChkDeduction.Checked = False
        ' The caller's change runs last, so it can override any baseline choice, for example
        ' unticking invoices.
        change(o)
    End Sub

    ''' <summary>Answers FilterITSM with SetOptions and the given changes, then OK.</summary>
    Private Shared Function Filter(ByVal change As Action(Of FilterITSM)) As Answer
        Return Dialog("FilterITSM", Sub(f)
                                       SetOptions(CType(f, FilterITSM), change)
                                       ' OK is posted with BeginInvoke rather than clicked at
                                       ' once, so it runs on the form's UI thread after this
                                       ' answer returns.
                                       f.BeginInvoke(Sub() Click(f, "CmdOK"))
                                   End Sub)
    End Function

    <Fact>
    Public Sub SalesByItemListsTheCustomersOfEachChosenItemWithTotals()
        RunReport(Months(10, 2026, 12, 2026),
                  Dialog("FilterITSM", Sub(f)
                                           ' Orders are already off in the baseline, so unticking
                                           ' invoices leaves neither source chosen, the case the
                                           ' filter refuses.
                                           SetOptions(CType(f, FilterITSM), Sub(o) o.ChkInvoices.Checked = False)
                                           ' Both OK presses run in one queued call, so the tick
                                           ' box can be restored between the refused press and the
                                           ' accepted one.
                                           f.BeginInvoke(Sub()
                                                             Click(f, "CmdOK")
                                                             ' Neither invoices nor orders: refused, the dialog stays open.
                                                             CType(f, FilterITSM).ChkInvoices.Checked = True
                                                             Click(f, "CmdOK")
                                                         End Sub)
                                       End Sub),
                  TickAllBut("HW-110"),
                  SaveAs("ItsItm"))
        ' The refusal shows only as a message; the rows checked below show that the second OK was
        ' accepted.
        Assert.Contains("Please include Invoices or Sales Orders", Messages)
        Dim rows = SheetRows("ItsItm")
        ' The 29 rows after the header are six item blocks and the grand total, with a blank line
        ' after each item total. Margin % is margin over cost and Av Cost is cost over units, for
        ' example 338.14/450.00 = 0.75 and 450.00/3 = 150.00. Leaving out HW-110 gives 11490.96 −
        ' 1559.32 = 9931.64 sales and 51 − 4 = 47 units.
        Dim first = RowAt(rows, "Item|Description|Sales|Cost of Sales|Margin $|Margin %|Units|Av Cost")
        ' Oct-Dec invoices by item number, each item's customers and its total; HW-110 was not chosen.
        Assert.Equal({"FD-300|Macadamia Nuts 1kg (Ctn 10)",
                      "|Island Traders LLC|788.14|450.00|338.14|0.75|3.00|150.00",
                      "|Wellington Trade Centre Ltd|1820.00|1050.00|770.00|0.73|7.00|150.00",
                      "Total FD-300||2608.14|1500.00|1108.14|0.74|10.00|150.00",
                      "",
                      "FD-310|Roasted Coffee Beans 1kg (Ctn 6)",
                      "|Wellington Trade Centre Ltd|1050.00|576.00|474.00|0.82|6.00|96.00",
                      "|Wilson, Sarah|175.00|96.00|79.00|0.82|1.00|96.00",
                      "Total FD-310||1225.00|672.00|553.00|0.82|7.00|96.00",
                      "",
                      "HW-100|Steel Shelving Unit",
                      "|Auckland Hardware Supplies Ltd|2365.50|1200.00|1165.50|0.97|10.00|120.00",
                      "|Wellington Trade Centre Ltd|996.00|480.00|516.00|1.08|4.00|120.00",
                      "Total HW-100||3361.50|1680.00|1681.50|1.00|14.00|120.00",
                      "",
                      "KIT-01|Workshop Starter Kit",
                      "|Auckland Hardware Supplies Ltd|1300.00|600.00|700.00|1.17|2.00|300.00",
                      "Total KIT-01||1300.00|600.00|700.00|1.17|2.00|300.00",
                      "",
                      "TX-200|Cotton Canvas Roll 50m",
                      "|Auckland Hardware Supplies Ltd|477.00|255.00|222.00|0.87|3.00|85.00",
                      "|Wilson, Sarah|159.00|85.00|74.00|0.87|1.00|85.00",
                      "Total TX-200||636.00|340.00|296.00|0.87|4.00|85.00",
                      "",
                      "TX-210|Shade Cloth 3x10m",
                      "|Auckland Hardware Supplies Ltd|801.00|400.00|401.00|1.00|10.00|40.00",
                      "Total TX-210||801.00|400.00|401.00|1.00|10.00|40.00",
                      "",
                      "Grand Total||9931.64|5192.00|4739.64|0.91|47.00|110.47"}, rows.Skip(first + 1).Take(29).ToArray())
    End Sub

    <Fact>
    Public Sub ItemGroupsAreNamedFromTheItemsOwnCustomList()
        RunReport(Months(10, 2026, 12, 2026),
                  Dialog("FilterITSM", Sub(f)
                                           SetOptions(CType(f, FilterITSM), Sub(o)
                                                                                ' With the item-group layout, the groups come from
                                                                                ' the list chosen in CmbItemList, and the tick list
                                                                                ' offers group names instead of items.
                                                                                o.OptReportItemGroup.Checked = True
                                                                                o.CmbItemList.SelectedItem = "Product Group"
                                                                            End Sub)
                                           ' OK is clicked directly here because no refusal is
                                           ' expected, so nothing has to run after a rejected
                                           ' press.
                                           Click(f, "CmdOK")
                                       End Sub),
                  Dialog("FilterTickBoxes", Sub(f)
                                                Dim t = CType(f, FilterTickBoxes)
                                                Assert.Equal({"Food", "Hardware", "Kits", "Textiles"}, t.LstGroup.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
                                                ' CmdAll ticks every group before the dialog is
                                                ' closed, so every item, HW-110 included, reaches
                                                ' the report.
                                                Click(f, "CmdAll")
                                                Click(f, "Exit_Renamed")
                                            End Sub),
                  SaveAs("ItsItmGroup"))
        ' Blank separator lines are dropped so that each position lookup sees only rows with
        ' content.
        Dim rows = SheetRows("ItsItmGroup").Where(Function(r) r <> "").ToList()
        Dim at = Function(s As String) RowAt(rows, s)
        ' These checks compare row positions, so they prove order: group heading, its items, group
        ' total, then the next group. Food's total is 2608.14 + 1225.00 = 3833.14, and its Av Cost
        ' is 2172.00/17 = 127.76.
        Assert.True(at("Food") < at("|FD-300|Macadamia Nuts 1kg (Ctn 10)|2608.14|1500.00|1108.14|0.74|10.00|150.00"))
        Assert.True(at("|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|1225.00|672.00|553.00|0.82|7.00|96.00") < at("Total Food|||3833.14|2172.00|1661.14|0.76|17.00|127.76"))
        Assert.True(at("Total Food|||3833.14|2172.00|1661.14|0.76|17.00|127.76") < at("|HW-100|Steel Shelving Unit|3361.50|1680.00|1681.50|1.00|14.00|120.00"))
        Assert.True(at("|HW-110|Tool Chest 7 Drawer|1559.32|720.00|839.32|1.17|4.00|180.00") < at("Total Hardware|||4920.82|2400.00|2520.82|1.05|18.00|133.33"))
        Assert.True(at("Total Kits|||1300.00|600.00|700.00|1.17|2.00|300.00") < at("Total Textiles|||1437.00|740.00|697.00|0.94|14.00|52.86"))
        ' The grand total must be the last non-blank row, and the group layout's extra leading
        ' column adds a third bar after its label.
        Assert.Equal("Grand Total|||11490.96|5912.00|5578.96|0.94|51.00|115.92", rows.Last())
    End Sub

    <Fact>
    Public Sub TheDeductionFormatChargesTheDeductionPerUnitSold()
        RunReport(Months(10, 2026, 12, 2026),
                  Filter(Sub(o) o.ChkDeduction.Checked = True),
                  Dialog("DefineDeduction", Sub(f)
                                                Dim d = CType(f, DefineDeduction)
                                                ' The name typed here becomes the heading of the
                                                ' deduction column, as the header check shows.
                                                d.TxtName.Text = "Levy"
                                                ' A non-numeric amount triggers the refusal that the
                                                ' message check below expects.
                                                d.TxtAmount.Text = "two"
                                                f.BeginInvoke(Sub()
                                                                  Click(f, "CmdOK")
                                                                  ' Not a number: refused, the dialog stays open.
                                                                  d.TxtAmount.Text = "2.5"
                                                                  Click(f, "CmdOK")
                                                              End Sub)
                                            End Sub),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsItmLevy"))
        Assert.Contains("Please enter the Deduction Amount per Unit", Messages)
        Dim rows = SheetRows("ItsItmLevy")
        ' With a deduction, the cost, margin and average-cost cells are left blank, and the last
        ' columns become the named deduction, Net Sales and Av Net Sale.
        Assert.Contains("Item|Description|Sales||||||Levy|Net Sales|Units|Av Net Sale", rows)
        ' 2.50 a unit: 10 units of HW-100 to Auckland give 25.00, leaving 2340.50.
        Assert.Contains("|Auckland Hardware Supplies Ltd|2365.50||||||25.00|2340.50|10.00|234.05", rows)
        ' HW-100's 14 units at 2.50 give 35.00, and Av Net Sale is net over units: 3326.50/14 =
        ' 237.61.
        Assert.Contains("Total HW-100||3361.50||||||35.00|3326.50|14.00|237.61", rows)
        ' Over all 51 units, 127.50 is taken off 11490.96, which leaves 11363.46, and 11363.46/51
        ' = 222.81.
        Assert.Contains("Grand Total||11490.96||||||127.50|11363.46|51.00|222.81", rows)
        ' The next run without the deduction shows the cost columns again.
        RunReport(Months(10, 2026, 12, 2026),
                  Filter(Sub(o) Return),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsItm"))
        ' SetOptions unticks ChkDeduction, so this run shows that the deduction layout is not kept
        ' once the option is off.
        Assert.Contains("Grand Total||11490.96|5912.00|5578.96|0.94|51.00|115.92", SheetRows("ItsItm"))
    End Sub

    <Fact>
    Public Sub SummariseByLocationTotalsEachItemsSalesAtEachLocation()
        RunReport(Months(10, 2026, 12, 2026),
                  Filter(Sub(o) o.OptSummLocn.Checked = True),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsItmLocn"))
        ' Blank lines are dropped so that the block below can be compared as one contiguous run of
        ' rows.
        Dim rows = SheetRows("ItsItmLocn").Where(Function(r) r <> "").ToList()
        ' This layout adds a leading empty column and an empty column before Sales. Each location
        ' total adds up its lines, for example Main Warehouse's 3625.00/32 = 113.28 Av Cost. The
        ' three totals, 7290.96 + 3866.00 + 334.00, give the 11490.96 grand total.
        Dim first = RowAt(rows, "|Item|Description||Sales|Cost of Sales|Margin $|Margin %|Units|Av Cost")
        ' Oct-Dec invoice lines by the location on each line (01, 02, 11), one line per item there.
        Assert.Equal({"Main Warehouse",
                      "|FD-300|Macadamia Nuts 1kg (Ctn 10)||788.14|450.00|338.14|0.75|3.00|150.00",
                      "|HW-100|Steel Shelving Unit||2365.50|1200.00|1165.50|0.97|10.00|120.00",
                      "|HW-110|Tool Chest 7 Drawer||1559.32|720.00|839.32|1.17|4.00|180.00",
                      "|KIT-01|Workshop Starter Kit||1300.00|600.00|700.00|1.17|2.00|300.00",
                      "|TX-200|Cotton Canvas Roll 50m||477.00|255.00|222.00|0.87|3.00|85.00",
                      "|TX-210|Shade Cloth 3x10m||801.00|400.00|401.00|1.00|10.00|40.00",
                      "Total Main Warehouse||||7290.96|3625.00|3665.96|1.01|32.00|113.28",
                      "Wellington Depot",
                      "|FD-300|Macadamia Nuts 1kg (Ctn 10)||1820.00|1050.00|770.00|0.73|7.00|150.00",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)||1050.00|576.00|474.00|0.82|6.00|96.00",
                      "|HW-100|Steel Shelving Unit||996.00|480.00|516.00|1.08|4.00|120.00",
                      "Total Wellington Depot||||3866.00|2106.00|1760.00|0.84|17.00|123.88",
                      "Christchurch Store",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)||175.00|96.00|79.00|0.82|1.00|96.00",
                      "|TX-200|Cotton Canvas Roll 50m||159.00|85.00|74.00|0.87|1.00|85.00",
                      "Total Christchurch Store||||334.00|181.00|153.00|0.85|2.00|90.50",
                      "Grand Total||||11490.96|5912.00|5578.96|0.94|51.00|115.92"}, rows.Skip(first + 1).ToArray())
        ' Sorting by location puts each item's customers under the location they were sold from.
        RunReport(Months(10, 2026, 12, 2026),
                  Filter(Sub(o) o.OptSortLocn.Checked = True),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsItmSortLocn"))
        rows = SheetRows("ItsItmSortLocn")
        Assert.True(RowAt(rows, "Main Warehouse") < RowAt(rows, "Total Main Warehouse||||7290.96|3625.00|3665.96|1.01|32.00|113.28"))
        ' When sorting by location, customer lines sit two columns further right, under the
        ' heading of the location they were sold from.
        Assert.True(RowAt(rows, "Wellington Depot") < RowAt(rows, "|||Wellington Trade Centre Ltd|1820.00|1050.00|770.00|0.73|7.00|150.00"))
        ' Every invoice line in range carries a location, so no "No Location allocated" group
        ' should appear.
        Assert.DoesNotContain("No Location allocated", rows)
    End Sub

    <Fact>
    Public Sub StandardCostingHeadsTheCostColumnStdCost()
        RunReport(Months(10, 2026, 12, 2026),
                  Filter(Sub(o) o.OptStdCost.Checked = True),
                  TickAll("FilterTickBoxes"),
                  SaveAs("ItsItmStd"))
        ' Only the header is looked up here: its last column should read Std Cost in place of Av
        ' Cost, and the index is not used further.
        RowAt(SheetRows("ItsItmStd"), "Item|Description|Sales|Cost of Sales|Margin $|Margin %|Units|Std Cost")
    End Sub
End Class
