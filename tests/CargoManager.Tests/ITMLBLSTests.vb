Imports System.IO
Imports OfficeOpenXml

Public Class ITMLBLSTests
    ''' <summary>Runs Inventory Item Labels from the tools grid for the three items, skipping that many labels.</summary>
    Private Sub RunLabels(ByVal skip As Integer, ByVal saveName As String, ByVal layout As Action(Of LabelForm), Optional ByVal exitAfter As Boolean = False)
        RunJob(Sub(main)
                   main.CmdTools.PerformClick()
                   ' Row 4 of DGTools is made the current cell before CmdToolsSelect, so the
                   ' selection acts on that row.
                   main.DGTools.CurrentCell = main.DGTools.Rows(4).Cells(0)
                   main.CmdToolsSelect.PerformClick()
                   ' When exitAfter is set, MnuExit is clicked once CmdToolsSelect returns. The
                   ' first test checks CargoSettings.Ini after such a run.
                   If exitAfter Then main.MnuExit.PerformClick()
               End Sub,
               Dialog("FilterLBLSkip", Sub(f)
                                           Dim d = CType(f, FilterLBLSkip)
                                           f.BeginInvoke(Sub()
                                                             ' Nothing ticked is refused.
                                                             Click(f, "CmdOK")
                                                             For i = 0 To d.LstItems.Items.Count - 1
                                                                 Dim s = d.LstItems.Items(i).ToString()
                                                                 ' Every entry is set to true or false, so any
                                                                 ' earlier ticks are cleared and only the three codes
                                                                 ' end up ticked.
                                                                 d.LstItems.SetItemChecked(i, s.StartsWith("HW-110") OrElse s.StartsWith("TX-200") OrElse s.StartsWith("FD-310"))
                                                             Next
                                                             ' NudSkip is the number of label places left empty
                                                             ' before the first item.
                                                             d.NudSkip.Value = skip
                                                             Click(f, "CmdOK")
                                                         End Sub)
                                       End Sub),
               SaveAs(saveName),
               Dialog("LabelForm", Sub(f) f.BeginInvoke(Sub() layout(CType(f, LabelForm)))))
    End Sub

    <Fact>
    Public Sub ItemLabelsSkipALabelLayTheChosenItemsInTheChosenLayoutAndKeepIt()
        ResetData()
        ' Deleting the layout files means LabelSettings2.Txt can only hold what this run saved.
        For Each f In Directory.GetFiles(Folder, "LabelSettings*.Txt")
            File.Delete(f)
        Next
        RunLabels(1, "ItemLbls", Sub(d)
                                     ' Index 1 is the second format. It is saved as
                                     ' LabelSettings2.Txt, recorded as LastLabelFormatUsed=2 and
                                     ' shown later as "Format 2".
                                     d.CmbFormat.SelectedIndex = 1
                                     d.TxtName.Text = "Three across"
                                     d.NudAcross.Value = 3
                                     d.NudDown.Value = 5
                                     d.TxtWidth.Text = "wide"
                                     ' A size that is not a number is refused.
                                     Click(d, "CmdOK")
                                     d.TxtWidth.Text = "6"
                                     Click(d, "CmdOK")
                                 End Sub, exitAfter:=True)
        Assert.Equal("Please select an entry or Cancel", Messages(0))
        Assert.Contains("Please enter the margins and label sizes in cm", Messages)
        ' Labels of 4 cm are 8 rows of 15 points, after a top margin of 1 cm (2 rows); column A is the
        ' left margin. The first label (B3) is skipped; the items follow in the file's order.
        Dim rows = SheetRows("ItemLbls")
        ' Skip(2) passes the two top-margin rows, so the first label row starts at row 3. Three
        ' across with one label skipped puts FD-310 and TX-200 in C and D, leaving B empty. HW-110
        ' wraps to the next label row, 8 rows further down (Skip(10)).
        Assert.Equal({"||FD-310|TX-200", "||Roasted Coffee Beans 1kg (Ctn 6)|Cotton Canvas Roll 50m", "||Food|Textiles"}, rows.Skip(2).Take(3).ToArray())
        Assert.Equal({"|HW-110", "|Tool Chest 7 Drawer", "|Hardware"}, rows.Skip(10).Take(3).ToArray())
        Assert.True(rows.Take(2).Concat(rows.Skip(5).Take(5)).All(Function(r) r = ""))
        ' Each label's barcode picture lies under its text (rows 6 and 14, counted from 0 here).
        Using pkg As New ExcelPackage(New FileInfo(Path.Combine(Folder, "ItemLbls.XLSX")))
            ' From.Column also counts from 0, so columns 2, 3 and 1 are C, D and B, the columns of
            ' FD-310, TX-200 and HW-110.
            Assert.Equal({"5,2", "5,3", "13,1"}, pkg.Workbook.Worksheets(1).Drawings.Cast(Of Drawing.ExcelDrawing).Select(Function(p) p.From.Row & "," & p.From.Column).ToArray())
        End Using
        Dim settings = File.ReadAllLines(Path.Combine(Folder, "LabelSettings2.Txt"))
        Assert.Contains("LabelFormatName=Three across", settings)
        Assert.Contains("LblsPerRow=3", settings)
        Assert.Contains("LblsPerCol=5", settings)
        Assert.Contains("LastLabelFormatUsed=2", File.ReadAllLines(Path.Combine(Folder, "CargoSettings.Ini")))

        ' At the next start the layout comes back from the files alone.
        LastLabelFormatUsed = 0 : LblsPerRow = 0 : LblsPerCol = 0 : LabelFormatName = ""
        Dim shown = ""
        ' With no label skipped, all three items fit across the first label row, as the last
        ' assertion shows.
        RunLabels(0, "ItemLbls2", Sub(d)
                                      shown = String.Join("|", d.CmbFormat.Text, d.TxtName.Text, d.NudAcross.Value, d.NudDown.Value)
                                      Click(d, "CmdOK")
                                  End Sub)
        ' The form must show the second format's name and the 3 × 5 layout read back from the
        ' files, although the in-memory values were cleared above.
        Assert.Equal("Format 2|Three across|3|5", shown)
        Assert.Equal("|FD-310|TX-200|HW-110", SheetRows("ItemLbls2")(2))
    End Sub
End Class
