Imports System.IO
Imports Newtonsoft.Json.Linq
Imports OfficeOpenXml

''' <summary>
''' Drives the purchase-order import tool. It writes a supplier workbook, answers both steps of the
''' filter dialog, and reads the company JSON file back to check the saved order and how a later
''' report counts it.
''' </summary>
Public Class PRCHIMPTests
    ''' <summary>Writes a supplier's order workbook (a title, then headings and "code|qty|price" rows) and gives its path as the user types it.</summary>
    Private Shared Function OrderBook(ByVal name As String, ByVal ParamArray lines() As String) As String
        ' Any workbook of the same name left by an earlier run is deleted first, so the import
        ' never reads stale lines.
        Dim file = Path.Combine(Folder, name & ".xlsx")
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Using pkg As New ExcelPackage()
            Dim ws = pkg.Workbook.Worksheets.Add("Order")
            ws.Cells(1, 1).Value = "Order for Cargo Sample Ltd"
            ' Row 1 holds the title, row 2 stays empty and row 3 holds the headings, so data
            ' starts at row 4.
            ws.Cells(3, 1).Value = "Item Code" : ws.Cells(3, 2).Value = "Description" : ws.Cells(3, 3).Value = "Qty" : ws.Cells(3, 4).Value = "Unit Price"
            For i As Integer = 0 To lines.Length - 1
                ' Each line needs three "|"-separated parts: code, quantity and unit price. With
                ' fewer parts, v(1) or v(2) throws.
                Dim v = lines(i).Split("|"c)
                ws.Cells(4 + i, 1).Value = v(0)
                ws.Cells(4 + i, 2).Value = "Line " & (i + 1)
                ' Quantity and price are stored as numbers, not text.
                ws.Cells(4 + i, 3).Value = CDbl(v(1))
                ws.Cells(4 + i, 4).Value = CDbl(v(2))
            Next
            pkg.SaveAs(New FileInfo(file))
        End Using
        ' The path is rebuilt from Folder with backslashes instead of reusing file; both name the
        ' same workbook.
        Return Folder.Replace("/", "\") & "\" & name & ".xlsx"
    End Function

    ''' <summary>
    ''' Fills the dialog once it is ready: step 1 reads the suppliers while it is already shown (with
    ''' DoEvents), so the answer waits, as a user does, until its lists are filled. A failure lands in Messages.
    ''' </summary>
    Private Shared Function WhenReady(ByVal ready As Func(Of FilterPurchOrders, Boolean), ByVal act As Action(Of FilterPurchOrders)) As Action(Of Form)
        Return Sub(f)
                   Dim p = CType(f, FilterPurchOrders)
                   ' This is a Windows Forms timer, so Tick runs on the UI thread and can set the
                   ' dialog's controls directly.
                   Dim t As New Timer With {.Interval = 100}
                   AddHandler t.Tick, Sub()
                                          ' Until the form is visible and the ready test passes,
                                          ' each tick just returns and polling goes on.
                                          If Not (p.Visible AndAlso ready(p)) Then Return
                                          ' Disposing the timer before act stops further ticks, so
                                          ' the answer runs only once.
                                          t.Dispose()
                                          Try
                                              act(p)
                                          Catch ex As Exception
                                              ' A failed assertion or control error becomes a
                                              ' message the test can check, instead of being
                                              ' thrown out of the Tick handler.
                                              Messages.Add("Failed: " & ex.Message)
                                          End Try
                                      End Sub
                   t.Start()
               End Sub
    End Function

    ''' <summary>Fills step 1 of FilterPurchOrders: the workbook, the supplier, the order details, the workbook's prices, update on.</summary>
    Private Shared Function Step1(ByVal file As String) As Answer
        Return Dialog("FilterPurchOrders", WhenReady(Function(p) p.PnlStep1.Visible AndAlso p.CmbBarCode.Items.Count = 4,
                                           Sub(p)
                                               p.TxtFile.Text = file
                                               ' FindIndex gives -1 when no supplier has that name.
                                               ' That leaves the combo with no selection rather
                                               ' than failing here.
                                               p.CmbSupplier.SelectedIndex = p.CmbSupplier.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = "Kiwi Textiles Ltd")
                                               p.DtpOrderDate.Value = New Date(2026, 12, 14)
                                               p.TxtPONbr.Text = "PO-9001"
                                               p.TxtSupplNbr.Text = "KT-55"
                                               p.TxtComment.Text = "Summer shade stock"
                                               p.ChkReport.Checked = False
                                               p.ChkFormPrice.Checked = True
                                               p.ChkUpdate.Checked = True
                                               ' With an unknown item code, OK ends in messages and
                                               ' step 2 never shows, as the second test relies on.
                                               Click(p, "CmdOK")
                                           End Sub))
    End Function

    ''' <summary>Fills step 2 once every line matched: the Wellington Depot location and the Wellington category.</summary>
    Private Shared Function Step2() As Answer
        ' Step 2's panel only shows after step 1's OK, so waiting for it also waits for the
        ' workbook lines to be matched.
        Return Dialog("FilterPurchOrders", WhenReady(Function(p) p.PnlStep2.Visible,
                                           Sub(p)
                                               ' This runs inside the timer. If it fails, WhenReady
                                               ' records it in Messages and OK is never clicked.
                                               Assert.Contains("Every line matches an Inventory Item", p.LblSummary.Text)
                                               p.CmbLocation.SelectedIndex = p.CmbLocation.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = "Wellington Depot")
                                               p.CmbCategory.SelectedIndex = p.CmbCategory.Items.Cast(Of Object).ToList().FindIndex(Function(i) i.ToString() = "Wellington")
                                               Click(p, "CmdOK")
                                           End Sub))
    End Function

    Private Shared Function Records(ByVal kind As String) As JArray
        ' Rereads the company file on each call, so it sees whatever the last run saved. kind
        ' picks one list under Records.
        Return CType(JObject.Parse(File.ReadAllText(Path.Combine(Folder, "CompanyFiles", "CargoSample.json")))("Records")(kind), JArray)
    End Function

    Private Shared Function UidOf(ByVal kind As String, ByVal field As String, ByVal value As String) As String
        ' Single throws when no record, or more than one, has that value, so a UID comes back only
        ' for a unique match.
        Return CStr(Records(kind).Single(Function(r) CStr(r(field)) = value)("UID"))
    End Function

    <Fact>
    Public Sub OrderWorkbookBecomesAPurchaseOrderThatPurchasesByItemShowsOnOrder()
        ResetData()
        Dim file = OrderBook("SupplOrder", "TX-200|10|80.5", "TX-210|6|38", "KIT-01|2|295")
        ' Answers are used in order: step 1, step 2, then Yes to the message box that follows.
        RunJob(Sub(main) main.MnuToolPurchImport.PerformClick(),
               Step1(file), Step2(), Reply(DialogResult.Yes))
        Assert.Contains(Messages, Function(m) m.StartsWith("A new Purchase Order has been added") AndAlso m.EndsWith("for 3 Items"))
        Dim po = Records("ItemPurchaseOrder").Single(Function(o) CStr(o("Number")) = "PO-9001")
        Assert.Equal("KIWTEX", CStr(po("Supplier")("DisplayID")))
        Assert.Equal("KT-55", CStr(po("SupplierInvoiceNumber")))
        Assert.Equal("Summer shade stock", CStr(po("Comment")))
        Assert.Equal(New Date(2026, 12, 14), CDate(po("Date")))
        ' The category is checked by a UID looked up from its display ID, so the test does not
        ' depend on the file's UIDs.
        Assert.Equal(UidOf("Category", "DisplayID", "WLG"), CStr(po("Category")("UID")))
        ' The lines by item code, at the chosen location, with the workbook's prices.
        Dim wlg = UidOf("Location", "Identifier", "02")
        ' Lines are expected in item-code order, not the workbook's order. Each line carries the
        ' location whose identifier is 02.
        Assert.Equal({"KIT-01|2|295|" & wlg, "TX-200|10|80.5|" & wlg, "TX-210|6|38|" & wlg},
                     po("Lines").Select(Function(l) CStr(l("Item")("Number")) & "|" & CDec(l("BillQuantity")) & "|" & CDec(l("UnitPrice")) & "|" & CStr(l("Location")("UID"))).ToArray())

        ' Purchases by Item counts the new open order with the three sample orders (TX-210 had 36 on order).
        RunJob(Sub(main) main.MnuRptPurchItem.PerformClick(),
               Months(10, 2026, 12, 2026),
               TickAll("FilterTickBoxes"),
               SaveAs("PurchItmAfterPO"))
        Dim rows = SheetRows("PurchItmAfterPO")
        ' The new order adds its lines: 10 of TX-200 at 80.50 gives 805.00. For TX-210, 36 + 6 =
        ' 42 on order, worth 1440.00 + 6 × 38 = 1668.00.
        Assert.Contains("TX-200|Cotton Canvas Roll 50m|Kiwi Textiles Ltd|15.00|1275.00|10.00|805.00", rows)
        Assert.Contains("TX-210|Shade Cloth 3x10m|Kiwi Textiles Ltd|20.00|800.00|42.00|1668.00", rows)
        ' Only the ends of the KIT-01 row are matched: 2 on order at 295 gives 590.00.
        Assert.Contains(rows, Function(r) r.StartsWith("KIT-01|Workshop Starter Kit|") AndAlso r.EndsWith("|2.00|590.00"))
    End Sub

    <Fact>
    Public Sub ACodeNotInInventoryStopsTheRunWithoutAnOrder()
        ResetData()
        ' The count is taken before the run, so the last check proves no order was added.
        Dim before = Records("ItemPurchaseOrder").Count
        ' TX-200 is in inventory and TX-999 is not, so exactly one line fails to match.
        Dim file = OrderBook("SupplOrderBad", "TX-200|10|80", "TX-999|4|12")
        ' Only step 1 is answered, because the run must stop before step 2 appears.
        RunJob(Sub(main) main.MnuToolPurchImport.PerformClick(), Step1(file))
        Assert.Contains("The Item TX-999 in your Excel file is not in Inventory", Messages)
        Assert.Contains("Some Items not found in Inventory - unable to continue", Messages)
        Assert.Equal(before, Records("ItemPurchaseOrder").Count)
    End Sub

    <Fact>
    Public Sub CodesInOtherCaseOrOfManyCharactersBecomeOrderLinesAndTheOrderKeepsItsTaxBasisAndCategory()
        ResetData()
        ' A code of 17 characters, two of the three items sold tax-inclusive, and a first page of
        ' categories that ends before Wellington.
        EditData(Sub(r)
                     ' The workbook below uses the new code, so a match can only come from the
                     ' renamed item.
                     r("Item").Single(Function(i) CStr(i("Number")) = "TX-210")("Number") = "SHADE-CLOTH-3X10M"
                     For Each code In {"TX-200", "KIT-01"}
                         r("Item").Single(Function(i) CStr(i("Number")) = code)("SellingDetails")("IsTaxInclusive") = True
                     Next
                     ' Step2 still picks the category by name, so the dialog must list categories
                     ' beyond these 400 added ones.
                     For n = 0 To 399
                         CType(r("Category"), JArray).Add(New JObject From {{"UID", Guid.NewGuid().ToString()}, {"DisplayID", "CAT" & n.ToString("000")}, {"Name", "Branch " & n}, {"IsActive", True}})
                     Next
                 End Sub)
        ' The first code is lower case while the item is TX-200, so matching must ignore case.
        Dim file = OrderBook("SupplOrderCodes", "tx-200|10|80.5", "SHADE-CLOTH-3X10M|6|38", "KIT-01|2|295")
        RunJob(Sub(main) main.MnuToolPurchImport.PerformClick(), Step1(file), Step2(), Reply(DialogResult.Yes))
        Dim po = Records("ItemPurchaseOrder").Single(Function(o) CStr(o("Number")) = "PO-9001")
        ' Lines sort by item code, so the renamed code falls between KIT-01 and TX-200.
        Assert.Equal({"KIT-01|2", "SHADE-CLOTH-3X10M|6", "TX-200|10"}, po("Lines").Select(Function(l) CStr(l("Item")("Number")) & "|" & CDec(l("BillQuantity"))).ToArray())
        ' Tax basis is kept for the order as a whole, and it is true here with two of the three
        ' items sold tax-inclusive.
        Assert.True(CBool(po("IsTaxInclusive")))
        Assert.Equal(UidOf("Category", "DisplayID", "WLG"), CStr(po("Category")("UID")))
    End Sub
End Class
