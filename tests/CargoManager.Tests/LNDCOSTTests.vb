Imports System.IO

Public Class LNDCOSTTests
    ''' <summary>Runs Inventory Landed Costs from the Reports menu.</summary>
    Private Shared Sub RunLandedCosts(ByVal ParamArray answers() As Answer)
        ' Unlike the other report tests, this helper does not reset the data, so each test calls
        ' ResetData itself.
        RunJob(Sub(main) main.MnuRptLandedCost.PerformClick(), answers)
    End Sub

    ''' <summary>The workbook rows with each cell trimmed.</summary>
    Private Shared Function Rows(ByVal name As String) As List(Of String)
        ' Cells are split on the bar, trimmed and joined again, so padding around amounts and
        ' names does not break exact string comparisons.
        Return SheetRows(name).Select(Function(r) String.Join("|", r.Split("|"c).Select(Function(c) c.Trim()))).ToList()
    End Function

    <Fact>
    Public Sub ATrialRunByValueSpreadsTheBrokerBillOverTheChosenBillsItemsAfterRefusingTwoBrokers()
        ResetData()
        ' The broker list is answered three times: two brokers ticked (refused), one broker
        ' declined with No, then one confirmed with Yes. After that the cost bill is ticked, then
        ' the import bill.
        RunLandedCosts(Months(9, 2026, 12, 2026),
                       Dialog("FilterLandedCost", Sub(f) f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))),
                       Dialog("PrintOptions", Sub(f) Click(f, "Exit_Renamed")),
                       Dialog("FilterTickBoxes", Tick("Harbour+Kiwi")),
                       Dialog("FilterTickBoxes", Tick("Kiwi")),
                       Reply(DialogResult.No),
                       Dialog("FilterTickBoxes", Tick("Harbour")),
                       Reply(DialogResult.Yes),
                       Dialog("FilterTickBoxWide", Tick("20/10/2026")),
                       Dialog("FilterTickBoxWide", Tick("12/10/2026")),
                       SaveAs("LndCost"))
        Assert.Contains("Please select ONE Broker", Messages)
        ' After the refusal the broker is the one ticked now, not one ticked before.
        Assert.Equal({"Confirming - do you want to use Kiwi Textiles Ltd as the Broker ?",
                      "Confirming - do you want to use Harbour Customs Brokers Ltd as the Broker ?"},
                     Messages.Where(Function(m) m.StartsWith("Confirming")).ToArray())
        Dim r = Rows("LndCost")
        ' Each account's amount is split by value share: 797.50 × 3610.17/5766.10 = 499.32, and
        ' 1240.00 × the same share = 776.37. The bill total, 385.00 + 412.50 + 1240.00 = 2037.50,
        ' appears on the total line.
        Dim first = RowAt(r, "Item Code|Item Description|Amount|Account|Memo")
        ' Bill 00000305 (customs 385.00 + duty 412.50, freight 1240.00) over bill 00000302's items in
        ' proportion to their value (3610.17 and 2155.93 of 5766.10), customs first by account name.
        Assert.Equal({"HW-100|Steel Shelving Unit|$499.32|5-3000|Customs Duty and Clearance",
                      "HW-110|Tool Chest 7 Drawer|$298.18|5-3000|Customs Duty and Clearance",
                      "HW-100|Steel Shelving Unit|$776.37|5-2000|Freight Inwards",
                      "HW-110|Tool Chest 7 Drawer|$463.63|5-2000|Freight Inwards",
                      "||$2,037.50", "",
                      "Import Item Invoices:",
                      "Pacific Metalworks Inc  00000302  12/10/2026",
                      "Supplier Invoice for Costs:",
                      "Harbour Customs Brokers Ltd  00000305  20/10/2026||$2,037.50", "",
                      "Your MYOB file has NOT been updated."}, r.Skip(first + 1).Take(12).ToArray())
    End Sub

    <Fact>
    Public Sub InDemoModeTheAllocationStopsAtItsLineLimitAndTheCompanyFileIsNotUpdated()
        ResetData()
        ' The flag starts True, so the later False check passes only if the filter really had the
        ' update option disabled.
        Dim updateEnabled As Boolean = True
        RunLandedCosts(Months(10, 2026, 12, 2026),
                       Dialog("FilterLandedCost", Sub(f)
                                                      Dim o = CType(f, FilterLandedCost)
                                                      updateEnabled = o.OptUpdate.Enabled
                                                      ' The disabled update option is ticked anyway, so
                                                      ' the checks on the company file show it stays
                                                      ' unchanged even when an update is asked for.
                                                      o.OptUpdate.Checked = True
                                                      f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                                  End Sub),
                       Dialog("PrintOptions", Sub(f) Click(f, "Exit_Renamed")),
                       Dialog("FilterTickBoxes", Tick("Harbour")),
                       Reply(DialogResult.Yes),
                       Dialog("FilterTickBoxWide", Tick("20/10/2026")),
                       Dialog("FilterTickBoxWide", Tick("12/10/2026+01/12/2026")),
                       SaveAs("LndCostDemo"))
        Assert.False(updateEnabled)
        ' Two accounts over four items make eight lines; the heading lines count towards the ten.
        Assert.Equal(4, Messages.Where(Function(m) m = "Processing ceased for an unregistered version of Cargo Manager").Count())
        Dim r = Rows("LndCostDemo")
        Dim first = RowAt(r, "Item Code|Item Description|Amount|Account|Memo")
        ' The four customs lines add up to the whole customs amount: 367.18 + 219.27 + 129.68 +
        ' 81.37 = 797.50.
        Assert.Equal({"HW-100|Steel Shelving Unit|$367.18|5-3000|Customs Duty and Clearance",
                      "HW-110|Tool Chest 7 Drawer|$219.27|5-3000|Customs Duty and Clearance",
                      "TX-200|Cotton Canvas Roll 50m|$129.68|5-3000|Customs Duty and Clearance",
                      "TX-210|Shade Cloth 3x10m|$81.37|5-3000|Customs Duty and Clearance"}, r.Skip(first + 1).Take(4).ToArray())
        Assert.Contains("Your MYOB file has NOT been updated.", r)
        ' The sample company file is read back from disk to show that no adjustment was written to
        ' it.
        Dim data = File.ReadAllText(Path.Combine(Folder, "CompanyFiles", "CargoSample.json"))
        Assert.DoesNotContain("Cargo Manager Adjustment", data)
        Assert.DoesNotContain("UPDATED", data)
    End Sub
End Class
