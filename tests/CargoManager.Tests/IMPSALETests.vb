Imports System.IO
Imports Newtonsoft.Json.Linq
Imports OfficeOpenXml

''' <summary>
''' Each test calls ResetData before it builds a workbook or counts records, so every
''' before-and-after comparison starts from the same CargoSample.json.
''' </summary>
Public Class IMPSALETests
    ''' <summary>
    ''' Writes a prior sales workbook: one sheet per month from Apr to Mar; the December sheet has
    ''' the ITEM and month headings, then "CUSTOMER:|id" and "code|Oct|Nov|Dec" rows, then LAST ROW.
    ''' </summary>
    Private Shared Function SalesBook(ByVal name As String, ByVal ParamArray lines() As String) As String
        ' The workbook is saved in the shared test folder under the given name, so a later call
        ' with the same name replaces it; any file left from an earlier run is deleted first.
        Dim file = Path.Combine(Folder, name & ".xlsx")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Using pkg As New ExcelPackage()
            ' All twelve month sheets are added in April-to-March order, but only the December
            ' sheet gets headings and data.
            For Each month As String In {"Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec", "Jan", "Feb", "Mar"}
                pkg.Workbook.Worksheets.Add(month)
            Next
            Dim ws = pkg.Workbook.Worksheets("Dec")
            ws.Cells(1, 1).Value = "Item Code" : ws.Cells(1, 2).Value = "Description"
            ws.Cells(1, 3).Value = "Oct" : ws.Cells(1, 4).Value = "Nov" : ws.Cells(1, 5).Value = "Dec"
            ' Row 1 holds the headings, so data starts at row 2 and r moves down one row for each
            ' line.
            Dim r = 2
            For Each line As String In lines
                ' A line is split on pipes. "CUSTOMER:|id" puts the id in column B. Any other line
                ' is an item code followed by three quantities (Oct, Nov, Dec), so it needs at
                ' least four fields or v(c) goes out of range.
                Dim v = line.Split("|"c)
                ws.Cells(r, 1).Value = v(0)
                If v(0) = "CUSTOMER:" Then
                    ws.Cells(r, 2).Value = v(1)
                Else
                    ws.Cells(r, 2).Value = "Sold to the customer"
                    For c As Integer = 1 To 3
                        ' CDbl stores real numbers rather than text; "HW-100|1|2|3" puts 1, 2 and
                        ' 3 in columns C, D and E.
                        ws.Cells(r, 2 + c).Value = CDbl(v(c))
                    Next
                End If
                r += 1
            Next
            ' The marker goes directly below the last line: with three lines r ends at 5, so LAST
            ' ROW is in A5.
            ws.Cells(r, 1).Value = "LAST ROW"
            pkg.SaveAs(New FileInfo(file))
        End Using
        Return file
    End Function

    ''' <summary>Answers the location picker with the locations whose entries start with those codes.</summary>
    Private Shared Function Locations(ByVal ParamArray codes() As String) As Answer
        ' CmdNone clears every tick first. Then each code ticks the entry that starts with the
        ' code plus a space, so "01" matches an entry beginning "01 " but not one beginning "011".
        Return Dialog("FilterTickBoxes", Sub(f)
                                             Dim t = CType(f, FilterTickBoxes)
                                             Click(f, "CmdNone")
                                             For Each c As String In codes
                                                 t.LstGroup.SetItemChecked(t.LstGroup.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString().StartsWith(c & " ")), True)
                                             Next
                                             Click(f, "Exit_Renamed")
                                         End Sub)
    End Function

    ''' <summary>
    ''' Answers FilterImportSales (check only or update, December) and picks the workbook through its
    ''' "Excel File" button: the open dialog, then OK on the filter.
    ''' </summary>
    Private Shared Function ImportOptions(ByVal update As Boolean, ByVal file As String) As Answer()
        ' Three answers are used in order. The first sets up the filter and posts the ShipButton
        ' click through BeginInvoke, so the click runs after this handler returns. The open-file
        ' answer then picks the workbook, and the third answer presses Exit_Renamed when
        ' FilterImportSales comes up again.
        Return {Dialog("FilterImportSales", Sub(f)
                                                Dim o = CType(f, FilterImportSales)
                                                ' The two options are set as opposites so exactly
                                                ' one mode is chosen; False gives check only.
                                                o.OptUpdate.Checked = update
                                                o.OptTrial.Checked = Not update
                                                ' The month is matched by its exact text "Dec", the
                                                ' month whose sheet SalesBook fills.
                                                o.CmbMths.SelectedIndex = o.CmbMths.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = "Dec")
                                                f.BeginInvoke(Sub() Click(f, "ShipButton"))
                                            End Sub),
                OpenFile(file),
                Dialog("FilterImportSales", Sub(f) Click(f, "Exit_Renamed"))}
    End Function

    ''' <summary>Answers an input box with the text.</summary>
    Private Shared Function Typed(ByVal text As String) As Answer
        ' Single requires exactly one TextBox on the form. The text is submitted through the
        ' form's AcceptButton, so an empty string goes through the same path as any typed value.
        Return Dialog("Form", Sub(f)
                                  f.Controls.OfType(Of TextBox)().Single().Text = text
                                  CType(f.AcceptButton, Button).PerformClick()
                              End Sub)
    End Function

    ''' <summary>
    ''' The sample file is read again on every call, so a count taken after a job shows what that
    ''' job wrote to the file.
    ''' </summary>
    Private Shared Function Records(ByVal kind As String) As JArray
        Return CType(JObject.Parse(File.ReadAllText(Path.Combine(Folder, "CompanyFiles", "CargoSample.json")))("Records")(kind), JArray)
    End Function

    ''' <summary>
    ''' Single requires exactly one record of that kind whose field equals value; none or several
    ''' throws.
    ''' </summary>
    Private Shared Function UidOf(ByVal kind As String, ByVal field As String, ByVal value As String) As String
        Return CStr(Records(kind).Single(Function(r) CStr(r(field)) = value)("UID"))
    End Function

    <Fact>
    Public Sub CheckOnlyListsTheItemsItCannotFindAndPostsNothing()
        ResetData()
        ' The count is taken after ResetData, so the last assertion shows that neither check-only
        ' pass added an invoice.
        Dim invoices = Records("ItemInvoice").Count
        ' Only the bad book holds XX-404, the code the log assertion looks for. The good book has
        ' just HW-100 under one customer.
        Dim bad = SalesBook("PriorSalesBad", "CUSTOMER:|AKLHW", "HW-100|1|2|3", "CUSTOMER:|WLGTC", "XX-404|0|1|1", "FD-310|4|0|6")
        Dim good = SalesBook("PriorSales", "CUSTOMER:|AKLHW", "HW-100|1|2|3")
        Dim log = Path.Combine(Folder, "Missing Items PriorSalesBad Dec.txt")
        If File.Exists(log) Then File.Delete(log)
        ' The answers follow the job's order: the location, then the bad file, OK on its result
        ' and Yes to check another, then the good file, OK and No to stop. This matches the four
        ' messages asserted below.
        RunJob(Sub(main) main.MnuTooImportSales.PerformClick(),
               {Locations("01")}.Concat(ImportOptions(False, bad)).Concat({Reply(DialogResult.OK), Reply(DialogResult.Yes)}).
                   Concat(ImportOptions(False, good)).Concat({Reply(DialogResult.OK), Reply(DialogResult.No)}).ToArray())
        ' The first file names its unknown item in the log beside it; the second is clean (and its log is removed).
        Assert.Equal({"Missing Item Found", "Do you want to check another file?", "All good!", "Do you want to check another file?"}, Messages.ToArray())
        ' The log name is built from "Missing Items ", the workbook name and the month.
        Assert.Contains(File.ReadAllLines(log), Function(l) l.StartsWith("Item = XX-404"))
        Assert.False(File.Exists(Path.Combine(Folder, "Missing Items PriorSales Dec.txt")))
        Assert.Equal(invoices, Records("ItemInvoice").Count)
    End Sub

    <Fact>
    Public Sub TwoLocationsAreRefusedThenUpdateAddsStockAndAnInvoicePerCustomerThatAvailabilityCounts()
        ResetData()
        ' Only the December figure (the third number) of each item line should reach the invoices.
        ' AKLHW gets HW-100 3 and TX-200 5, and WLGTC gets HW-100 2 and FD-310 6.
        Dim file = SalesBook("PriorSales", "CUSTOMER:|AKLHW", "HW-100|1|2|3", "TX-200|0|1|5", "CUSTOMER:|WLGTC", "HW-100|0|0|2", "FD-310|4|0|6")
        Dim invoices = Records("ItemInvoice").Count
        ' Two locations are refused and the picker comes back; a category, a date in the wrong month
        ' (asked again), the December date and the adjustment account follow.
        RunJob(Sub(main) main.MnuTooImportSales.PerformClick(),
               {Locations("01", "02"), Locations("01")}.Concat(ImportOptions(True, file)).Concat(
               {Typed("wlg"), Typed("30/11/2026"), Typed("15/12/2026"),
                Dialog("FilterTickBoxes", Sub(f)
                                              Dim t = CType(f, FilterTickBoxes)
                                              ' The account picker must list these four accounts
                                              ' in this order; index 3 is "5-4000  Inventory
                                              ' Adjustments", which then shows up as the account
                                              ' on every adjustment line.
                                              Assert.Equal({"5-1000  Cost of Goods Sold", "5-2000  Freight Inwards", "5-3000  Customs Duty and Clearance", "5-4000  Inventory Adjustments"}, t.LstGroup.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray())
                                              t.LstGroup.SetItemChecked(3, True)
                                              Click(f, "Exit_Renamed")
                                          End Sub),
                Reply(DialogResult.OK), Reply(DialogResult.Yes)}).ToArray())
        ' StartsWith is used because the message goes on past this text.
        Assert.Contains(Messages, Function(m) m.StartsWith("Please select only ONE Location"))
        Assert.Contains("Sales have successfully been added ", Messages)

        ' Location 01 was chosen, so every item under 1000 on hand is topped up there by 1000 on 2 April 2019.
        Dim main01 = UidOf("Location", "Identifier", "01")
        ' The memo picks out the single adjustment. It is dated 2 April 2019, not the December
        ' date typed for the sales.
        Dim adj = Records("InventoryAdjustment").Single(Function(a) CStr(a("Memo")) = "SOH for Imported Sales - W01")
        Assert.Equal(New Date(2019, 4, 2), CDate(adj("Date")))
        Assert.Equal(UidOf("Category", "DisplayID", "WLG"), CStr(adj("Category")("UID")))
        ' Both sides are sorted, so line order does not matter. Because the expected list is built
        ' from every item record, each item gets a 1000 line on account 5-4000 at location 01, not
        ' only the items that were sold.
        Assert.Equal(Records("Item").Select(Function(i) CStr(i("UID")) & "|1000|5-4000|" & main01).OrderBy(Function(x) x).ToArray(),
                     adj("Lines").Select(Function(l) CStr(l("Item")("UID")) & "|" & CDec(l("Quantity")) & "|" & CStr(l("Account")("DisplayID")) & "|" & CStr(l("Location")("UID"))).OrderBy(Function(x) x).ToArray())
        ' The count in the message must equal the number of item records.
        Assert.Contains("Stock has been added for " & Records("Item").Count & " Items", Messages)

        ' One open invoice per customer, dated as typed, with the December quantities at location 01.
        Dim added = Records("ItemInvoice").Skip(invoices).OrderBy(Function(i) CStr(i("Customer")("DisplayID"))).ToArray()
        Assert.Equal({"AKLHW", "WLGTC"}, added.Select(Function(i) CStr(i("Customer")("DisplayID"))).ToArray())
        Assert.All(added, Sub(i)
                              Assert.Equal(New Date(2026, 12, 15), CDate(i("Date")))
                              Assert.Equal("Inserted Prior Sale", CStr(i("Comment")))
                              Assert.Equal("Open", CStr(i("Status")))
                              Assert.All(i("Lines"), Sub(l) Assert.Equal(main01, CStr(l("Location")("UID"))))
                          End Sub)
        ' lines turns an invoice into sorted "number|ship quantity" strings, so line order inside
        ' an invoice does not matter.
        Dim lines = Function(i As JToken) i("Lines").Select(Function(l) CStr(l("Item")("Number")) & "|" & CDec(l("ShipQuantity"))).OrderBy(Function(x) x).ToArray()
        Assert.Equal({"HW-100|3", "TX-200|5"}, lines(added(0)))
        Assert.Equal({"FD-310|6", "HW-100|2"}, lines(added(1)))

        ' Inventory Availability counts the imported units (at no price) with the sample's sales.
        RunJob(Sub(main) main.MnuRptInvAvail.PerformClick(),
               Months(10, 2026, 12, 2026),
               AvailabilityWithSales(),
               TickAll("FilterTickBoxes"),
               SaveAs("InvAvlAfterImport"))
        Dim rows = SheetRows("InvAvlAfterImport")
        ' sold takes the third and fourth fields of the item's row: sales value and units.
        ' Compared with INVAVLTests, HW-100 rises from 14 to 19 units (3 + 2 imported), FD-310
        ' from 7 to 13 and TX-200 from 4 to 9. The sales values stay the same, since the imported
        ' lines add no value.
        Dim sold = Function(item As String) rows.Single(Function(r) r.StartsWith(item & "|")).Split("|"c).Skip(2).Take(2).ToArray()
        Assert.Equal({"1225.00", "13.00"}, sold("FD-310"))
        Assert.Equal({"3361.50", "19.00"}, sold("HW-100"))
        Assert.Equal({"636.00", "9.00"}, sold("TX-200"))
    End Sub

    <Fact>
    Public Sub LeavingTheSalesDateBlankEndsTheImportWithoutPostingAnything()
        ResetData()
        ' The workbook and category are accepted, but the blank date ends the job. The only
        ' message is the check's "All good!", and neither invoice nor adjustment counts change.
        Dim file = SalesBook("PriorSales", "CUSTOMER:|AKLHW", "HW-100|1|2|3")
        Dim invoices = Records("ItemInvoice").Count
        Dim adjustments = Records("InventoryAdjustment").Count
        RunJob(Sub(main) main.MnuTooImportSales.PerformClick(),
               {Locations("01")}.Concat(ImportOptions(True, file)).Concat({Typed("wlg"), Typed("")}).ToArray())
        Assert.Equal({"All good!"}, Messages.ToArray())
        Assert.Equal(invoices, Records("ItemInvoice").Count)
        Assert.Equal(adjustments, Records("InventoryAdjustment").Count)
    End Sub
End Class
