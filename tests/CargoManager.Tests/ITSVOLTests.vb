''' <summary>
''' Runs the sales-by-item report with volumes. The test first answers its filter with an empty unit
''' name, which is refused, and then supplies the unit. It passes the print options, ticks every
''' item, and checks each item's quantity, volume, sales and sales per unit of volume, plus the
''' grand totals.
''' </summary>
Public Class ITSVOLTests
    <Fact>
    Public Sub SalesByItemWithVolumesGivesQuantityVolumeAndSalesAfterRefusingNoUnit()
        ResetData()
        RunJob(Sub(main) main.MnuRptSalesItemVolume.PerformClick(),
               Months(10, 2026, 12, 2026),
               Dialog("FilterITSVOL", Sub(f)
                                          Dim o = CType(f, FilterITSVOL)
                                          o.OptSortItem.Checked = True
                                          o.OptSummary.Checked = True
                                          o.OptAverages.Checked = True
                                          o.OptExclude.Checked = True
                                          o.SrtItemCode.Checked = True
                                          o.CmbField.SelectedIndex = 3
                                          ' An empty unit name brings up the "Please select a
                                          ' Volume Definition" message, and the filter then comes
                                          ' back as a second FilterITSVOL dialog, answered with
                                          ' only the unit.
                                          o.TxtUOM.Text = ""
                                          f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                      End Sub),
               Dialog("FilterITSVOL", Sub(f)
                                          CType(f, FilterITSVOL).TxtUOM.Text = "m3"
                                          f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                      End Sub),
               Dialog("PrintOptions", Sub(f) Click(f, "Exit_Renamed")),
               TickAll("FilterTickBoxes"),
               SaveAs("ItsVol"))
        Assert.Contains("Please select a Volume Definition", Messages)
        Dim rows = SheetRows("ItsVol")
        ' Item invoices of October to December 2026; volume is quantity times Custom Field 1 (m3 per unit).
        Dim first = RowAt(rows, "Item Number|Item Name|Quantity|m3|Sales|Average per m3")
        ' Average per m3 is sales over volume. FD-310's 1225.00/7000.00 shows its volume is 0.175,
        ' displayed as 0.18, so the true total is 8.115 and 11490.96/8.115 = 1416.01, not a figure
        ' worked from the rounded 8.12.
        Assert.Equal({"FD-300|Macadamia Nuts 1kg (Ctn 10)|10.00|0.30|2608.14|8693.80",
                      "FD-310|Roasted Coffee Beans 1kg (Ctn 6)|7.00|0.18|1225.00|7000.00",
                      "HW-100|Steel Shelving Unit|14.00|4.90|3361.50|686.02",
                      "HW-110|Tool Chest 7 Drawer|4.00|0.88|1559.32|1771.95",
                      "KIT-01|Workshop Starter Kit|2.00|1.14|1300.00|1140.35",
                      "TX-200|Cotton Canvas Roll 50m|4.00|0.32|636.00|1987.50",
                      "TX-210|Shade Cloth 3x10m|10.00|0.40|801.00|2002.50",
                      "Grand Totals||51.00|8.12|11490.96|1416.01"}, rows.Skip(first + 1).Take(8).ToArray())
    End Sub
End Class
