Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports OfficeOpenXml

''' <summary>
''' Answers shared by the report tests: the month range, the availability options, the output file, the tick boxes, and the
''' workbook's rows.
''' </summary>
Public Module ReportSteps
    ''' <summary>Answers DateRangeMth with the months from/to (inclusive).</summary>
    Public Function Months(ByVal fromMonth As Integer, ByVal fromYear As Integer, ByVal toMonth As Integer, ByVal toYear As Integer) As Answer
        Return Dialog("DateRangeMth", Sub(f)
                                          Dim d = CType(f, DateRangeMth)
                                          d.CmbFromMth.SelectedIndex = fromMonth - 1
                                          d.NudFromYear.Value = fromYear
                                          d.CmbToMth.SelectedIndex = toMonth - 1
                                          d.NudToYear.Value = toYear
                                          Click(f, "Exit_Renamed")
                                      End Sub)
    End Function

    ''' <summary>Answers the save dialog: types the workbook's full path, as this machine writes it, and clicks Save.</summary>
    Public Function SaveAs(ByVal name As String) As Answer
        If File.Exists(Path.Combine(Folder, name & ".XLSX")) Then File.Delete(Path.Combine(Folder, name & ".XLSX"))
        Return TypeFileName(Path.Combine(Folder, name & ".xlsx"))
    End Function

    ''' <summary>Answers FilterTickBoxes with every entry ticked.</summary>
    Public Function TickAll(ByVal formName As String) As Answer
        Return Dialog(formName, Sub(f)
                                    Click(f, "CmdAll")
                                    Click(f, "Exit_Renamed")
                                End Sub)
    End Function

    ''' <summary>Answers the open-file dialog (behind FilePath's Change File): types the file's path and clicks Open.</summary>
    Public Function OpenFile(ByVal file As String) As Answer
        Return TypeFileName(file)
    End Function

    ''' <summary>Answers a file dialog: types the path into its file-name box and clicks its Open or Save button.</summary>
    Private Function TypeFileName(ByVal file As String) As Answer
        Return Dialog("DialogForm", Sub(f)
                                        Dim dlg = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
                                        Dim part = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                        CType(part("fileNameComboBox"), ComboBox).Text = file
                                        CType(part("openSaveButton"), Button).PerformClick()
                                    End Sub)
    End Function

    ''' <summary>Answers FilterTickBoxes with nothing ticked and OK, which it refuses and stays open.</summary>
    Public Function NothingTicked() As Answer
        Return Dialog("FilterTickBoxes", Sub(f)
                                             Click(f, "CmdNone")
                                             f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                         End Sub)
    End Function

    ''' <summary>Answers FilterTickBoxes with every entry ticked but the first that starts with the text.</summary>
    Public Function TickAllBut(ByVal leftOut As String) As Answer
        Return Dialog("FilterTickBoxes", Sub(f)
                                             Dim t = CType(f, FilterTickBoxes)
                                             Click(f, "CmdAll")
                                             t.LstGroup.SetItemChecked(t.LstGroup.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString().StartsWith(leftOut)), False)
                                             Click(f, "Exit_Renamed")
                                         End Sub)
    End Function

    ''' <summary>Ticks the list entries that start with one of the "+"-joined texts, then clicks OK.</summary>
    Public Function Tick(ByVal starts As String) As Action(Of Form)
        Return Sub(f)
                   Dim l = CType(f.Controls.Find("LstGroup", True)(0), CheckedListBox)
                   For i = 0 To l.Items.Count - 1
                       l.SetItemChecked(i, starts.Split("+"c).Any(Function(s) l.Items(i).ToString().StartsWith(s)))
                   Next
                   f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
               End Sub
    End Function

    ''' <summary>Answers FilterInvAvailability: sorted by item, every item, with sales, the first category and list, no months.</summary>
    Public Function AvailabilityWithSales() As Answer
        Return Dialog("FilterInvAvailability", Sub(f)
                                                   Dim o = CType(f, FilterInvAvailability)
                                                   o.OptSortItem.Checked = True
                                                   o.OptShowAll.Checked = True
                                                   o.ChkSales.Checked = True
                                                   o.CmbCatgy.SelectedIndex = 0
                                                   o.CmbList.SelectedIndex = 0
                                                   o.NudMonths.Value = 0
                                                   Click(f, "CmdOK")
                                               End Sub)
    End Function

    ''' <summary>The rows of the saved workbook, each its cells joined by "|" (amounts as 0.00).</summary>
    Public Function SheetRows(ByVal name As String) As List(Of String)
        Dim rows As New List(Of String)
        Using pkg As New ExcelPackage(New FileInfo(Path.Combine(Folder, name & ".XLSX")))
            Dim ws = pkg.Workbook.Worksheets(1)
            For r = 1 To ws.Dimension.End.Row
                Dim cells As New List(Of String)
                For c = 1 To ws.Dimension.End.Column
                    Dim v = ws.Cells(r, c).Value
                    cells.Add(If(TypeOf v Is Double OrElse TypeOf v Is Decimal, CDbl(v).ToString("0.00", CultureInfo.InvariantCulture), CStr(If(v, ""))))
                Next
                rows.Add(String.Join("|", cells).TrimEnd("|"c))
            Next
        End Using
        Return rows
    End Function

    ''' <summary>The index of the row that ends with the text; fails when there is none.</summary>
    Public Function RowAt(ByVal rows As List(Of String), ByVal ending As String) As Integer
        Dim i = rows.FindIndex(Function(r) r.EndsWith(ending))
        Assert.True(i >= 0, "No row ends with " & ending & ": " & String.Join(" / ", rows))
        Return i
    End Function
End Module
