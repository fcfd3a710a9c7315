''' <summary>
''' Drives the Inventory Transfer Summary through its filter dialogs and checks the saved sheet.
''' Transfer fills FilterTransferBill with the two locations, sort by item, location mode, a
''' supplier choice and an optional months entry, then closes it. The tests cover a same-location
''' pair that is refused before a valid one, a single supplier picked from the tick list, and a
''' months value taken from CargoSettings.Ini when Transfer is given 0. Each test reads the rows
''' that follow the heading row.
''' </summary>
Public Class INVTFRTests
    ''' <summary>
    ''' Answers FilterTransferBill: a transfer between the two locations, with or without choosing a supplier;
    ''' months 0 leaves the months box as the dialog sets it.
    ''' </summary>
    Private Shared Function Transfer(ByVal fromLocn As String, ByVal toLocn As String, ByVal months As Integer, ByVal bySupplier As Boolean) As Answer
        Return Dialog("FilterTransferBill", Sub(f)
                                                Dim o = CType(f, FilterTransferBill)
                                                o.OptTransfer.Checked = True
                                                ' The supplier options are set as a pair so exactly
                                                ' one of them ends up checked.
                                                If bySupplier Then o.OptSuppl.Checked = True Else o.OptNotSuppl.Checked = True
                                                o.OptSortItem.Checked = True
                                                o.OptLocn.Checked = True
                                                ' FindStringExact must match the whole entry text;
                                                ' it returns -1 when nothing matches, which leaves
                                                ' the box with no selection.
                                                o.CmbFromLocn.SelectedIndex = o.CmbFromLocn.FindStringExact(fromLocn)
                                                o.CmbToLocn.SelectedIndex = o.CmbToLocn.FindStringExact(toLocn)
                                                ' The entries are a two-wide number followed by "
                                                ' Months", so 3 looks for " 3 Months" and 12 looks
                                                ' for "12 Months".
                                                If months > 0 Then o.CmbMths.SelectedIndex = o.CmbMths.FindStringExact(months.ToString().PadLeft(2) & " Months")
                                                ' The close is posted with BeginInvoke so it runs
                                                ' after this handler has set every option.
                                                f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                            End Sub)
    End Function

    <Fact>
    Public Sub TransferSummaryGivesSalesOnHandAtBothLocationsAndTheQuantityToTransfer()
        ResetData()
        ' The first Transfer names the same location at both ends and is refused. The dialog
        ' therefore has to come back and takes the second Transfer.
        RunJob(Sub(main) main.MnuRptInvTransfer.PerformClick(),
               Months(10, 2026, 12, 2026),
               Transfer("Main Warehouse", "Main Warehouse", 3, False),
               Transfer("Main Warehouse", "Wellington Depot", 3, False),
               SaveAs("InvTfr"))
        Assert.Contains("Please select different locations." & vbCrLf, Messages)
        Dim rows = SheetRows("InvTfr")
        ' The "from To to" line must sit directly below the title.
        Assert.True(RowAt(rows, "Inventory Transfer Summary") + 1 = RowAt(rows, "Main Warehouse To Wellington Depot"))
        ' first + 2 skips the row right after the headings. Worked example: FD-300 sold 7 units at
        ' 02 over 3 months, shown as 2.00 a month; 2 × 3 less the 5 on hand at 02 gives 1.00 to
        ' send. HW-100 gives 1 × 3 − 8 = −5, so a negative means 02 already holds more than
        ' needed. The last field matches the on-hand figure at 01 in the locations report. The
        ' total row gives 1820 + 1050 + 996 = 3866.00 and 7 + 6 + 4 = 17.00.
        Dim first = RowAt(rows, "Code|Item|Description|Supplier|Sales|Quantity|Report|Monthly|On Hand|Required|Measure|Required|Quantity||Cost|On Hand|Quantity")
        ' Sales at Wellington Depot (02) over the 3 months; the monthly average times 3 months less
        ' what 02 holds is the quantity to send from Main Warehouse (01).
        Assert.Equal({"|FD-300|Macadamia Nuts 1kg (Ctn 10)|Sunshine Coast Foods Pty Ltd|1820.00|7.00|3.00|2.00|5.00|3.00|Each|1.00|1.00||150.00|18.00",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|Sunshine Coast Foods Pty Ltd|1050.00|6.00|3.00|2.00|4.00|3.00|Each|2.00|1.00||96.00|14.00",
                      "|HW-100|Steel Shelving Unit|Pacific Metalworks Inc|996.00|4.00|3.00|1.00|8.00|3.00|Each|-5.00|1.00||120.00|24.00",
                      "|HW-110|Tool Chest 7 Drawer|Pacific Metalworks Inc|0.00|0.00|3.00|0.00|3.00|3.00|Each|-3.00|1.00||180.00|9.00",
                      "|KIT-01|Workshop Starter Kit||0.00|0.00|3.00|0.00|0.00|3.00|Each|0.00|1.00||300.00|4.00",
                      "|SV-FRT|Freight Charge||0.00|0.00|3.00|0.00|0.00|3.00||0.00|0.00||0.00|0.00",
                      "|TX-200|Cotton Canvas Roll 50m|Kiwi Textiles Ltd|0.00|0.00|3.00|0.00|6.00|3.00|Each|-6.00|1.00||85.00|30.00",
                      "|TX-210|Shade Cloth 3x10m|Kiwi Textiles Ltd|0.00|0.00|3.00|0.00|4.00|3.00|Each|-4.00|1.00||40.00|6.00",
                      "",
                      "||||3866.00|17.00"}, rows.Skip(first + 2).Take(10).ToArray())
    End Sub

    <Fact>
    Public Sub ChoosingASupplierTakesOnlyOneAndKeepsItsItems()
        ResetData()
        ' All suppliers come ticked: leaving them so is refused and nothing is written.
        RunJob(Sub(main) main.MnuRptInvTransfer.PerformClick(),
               Months(10, 2026, 12, 2026),
               Transfer("Main Warehouse", "Christchurch Store", 2, True),
               Dialog("FilterTickBoxes", Sub(f) Click(f, "Exit_Renamed")))
        ' Leaving every supplier ticked produces only this message and ends the job before any
        ' save, which is why this run has no SaveAs answer.
        Assert.Equal({"Please select ONE Supplier"}, Messages)
        RunJob(Sub(main) main.MnuRptInvTransfer.PerformClick(),
               Months(10, 2026, 12, 2026),
               Transfer("Main Warehouse", "Christchurch Store", 2, True),
               Dialog("FilterTickBoxes", Sub(f)
                                             Dim t = CType(f, FilterTickBoxes)
                                             Click(f, "CmdNone")
                                             ' After CmdNone clears every tick, exactly one
                                             ' supplier is ticked by its exact text.
                                             t.LstGroup.SetItemChecked(t.LstGroup.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = "Sunshine Coast Foods Pty Ltd"), True)
                                             Click(f, "Exit_Renamed")
                                         End Sub),
               SaveAs("InvTfrSuppl"))
        Dim rows = SheetRows("InvTfrSuppl")
        Dim first = RowAt(rows, "Code|Item|Description|Supplier|Sales|Quantity|Report|Monthly|On Hand|Required|Measure|Required|Quantity||Cost|On Hand|Quantity")
        ' Only that supplier's two items appear. With Christchurch Store as the target over 2
        ' months, FD-310 sold 1 unit (175.00) there, shown as 0.00 a month, and 0 less the 3 on
        ' hand gives −3.00.
        Assert.Equal({"|FD-300|Macadamia Nuts 1kg (Ctn 10)|Sunshine Coast Foods Pty Ltd|0.00|0.00|3.00|0.00|0.00|2.00|Each|0.00|1.00||150.00|18.00",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|Sunshine Coast Foods Pty Ltd|175.00|1.00|3.00|0.00|3.00|2.00|Each|-3.00|1.00||96.00|14.00",
                      "",
                      "||||175.00|1.00",
                      "",
                      "Note: Selected Supplier: Sunshine Coast Foods Pty Ltd"}, rows.Skip(first + 2).Take(6).ToArray())
    End Sub

    <Fact>
    Public Sub TheTransferSummaryStartsWithTheMonthsKeptInTheSettings()
        ResetData()
        ' The line is appended after ResetData and before the job, so it is in the file when the
        ' report starts. Transfer with 0 then leaves the months box as the dialog sets it from
        ' this value.
        IO.File.AppendAllText(IO.Path.Combine(Folder, "CargoSettings.Ini"), "StockSaleMonths=3" & vbCrLf)
        RunJob(Sub(main) main.MnuRptInvTransfer.PerformClick(),
               Months(10, 2026, 12, 2026),
               Transfer("Main Warehouse", "Wellington Depot", 0, False),
               SaveAs("InvTfrKept"))
        Dim rows = SheetRows("InvTfrKept")
        Dim first = RowAt(rows, "Code|Item|Description|Supplier|Sales|Quantity|Report|Monthly|On Hand|Required|Measure|Required|Quantity||Cost|On Hand|Quantity")
        ' The same 3 months' figures as when the 3 months are chosen in the dialog.
        Assert.Equal({"|FD-300|Macadamia Nuts 1kg (Ctn 10)|Sunshine Coast Foods Pty Ltd|1820.00|7.00|3.00|2.00|5.00|3.00|Each|1.00|1.00||150.00|18.00",
                      "|FD-310|Roasted Coffee Beans 1kg (Ctn 6)|Sunshine Coast Foods Pty Ltd|1050.00|6.00|3.00|2.00|4.00|3.00|Each|2.00|1.00||96.00|14.00"}, rows.Skip(first + 2).Take(2).ToArray())
    End Sub
End Class
