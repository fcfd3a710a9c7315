Imports System.IO

Public Class REORDERTests
    ''' <summary>Picks "Inventory ReOrders" in the reports grid and clicks Select.</summary>
    Private Shared Sub FromTheGrid(ByVal main As Main_Form)
        main.CmdReports.PerformClick()
        main.DGReports.CurrentCell = main.DGReports.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Inventory ReOrders").Cells(0)
        main.CmdSelect.PerformClick()
    End Sub

    ''' <summary>Chooses the active form in Preferences, then runs Inventory ReOrders and answers its dialogs.</summary>
    ''' <summary>Answers FilterReOrderSingle with Include All Items ticked.</summary>
    Private Shared Function AllItems() As Answer
        Return Dialog("FilterReOrderSingle", Sub(f)
                                                 CType(f, FilterReOrderSingle).ChkAllItems.Checked = True
                                                 Click(f, "CmdOK")
                                             End Sub)
    End Function

    Private Shared Sub RunActiveForm(ByVal ParamArray answers() As Answer)
        RunJob(Sub(main)
                   main.MnuPrefs.PerformClick()
                   main.MnuRptReOrder.PerformClick()
               End Sub,
               {Dialog("Preferences", Sub(f)
                                          CType(f, Preferences).OptInteractive.Checked = True
                                          Click(f, "Exit_Renamed")
                                      End Sub)}.Concat(answers).ToArray())
    End Sub

    <Fact>
    Public Sub TheStaticFormFromTheGridGivesEachItemsSalesStockOrdersAndBills()
        ResetData()
        RunJob(AddressOf FromTheGrid, TickAll("FilterTickBoxes"), TickAll("FilterTickBoxes"), SaveAs("ReOrderS"))
        Dim rows = SheetRows("ReOrderS")
        Assert.Contains("01/12/2025 to 30/11/2026", rows.Select(Function(r) r.Trim("|"c)))
        Dim at = RowAt(rows, "HW-100|Steel Shelving Unit")
        ' On hand, committed, on order and available from the item; 16 sold in the 12 months to
        ' November; bill 00000302 (30 at 3610.17, in US dollars) in the year's purchases.
        Assert.Equal({"Code|On Hand|Committed|Order|Transit|Stock|Demand|Cover|Month|Months|Quantity",
                      "|36.00|8.00|40.00||68.00|1.00|0.00|0.00|16.00", "",
                      "SUPPLIER|Item Code|Last Buy Date|Last Buy Price|Pack|Per|Per|YTD Quantity|Currency|YTD Cost",
                      "Pacific Metalworks Inc|PM-SS180||120.00||||30.00|USD|3610.17", "",
                      "SALES (12 Mths)",
                      "Warehouse|Dec|Nov|Oct|Sep|Aug|Jul|Jun|May|Apr|Mar|Feb|Jan|Total",
                      "Main Warehouse|0.00|0.00|10.00|0.00|0.00|0.00|0.00|6.00|0.00|0.00|0.00|0.00|16.00",
                      "Wellington Depot|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00",
                      "Christchurch Store|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00|0.00",
                      "|0.00|0.00|10.00|0.00|0.00|0.00|0.00|6.00|0.00|0.00|0.00|0.00|16.00"}, rows.Skip(at + 3).Take(12).ToArray())
    End Sub

    <Fact>
    Public Sub WithShippingRecordsAndNoShippingFileTheStaticFormAsksForTheFile()
        ResetData()
        File.AppendAllText(Path.Combine(Folder, "CargoSettings.Ini"), "IncludeShippingRecords=-1" & vbCrLf)
        Try
            RunJob(AddressOf FromTheGrid,
                TickAll("FilterTickBoxes"),
                Dialog("FilterFileTerms", Sub(f) f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))),
                Dialog("FilterFileTerms", Sub(f) Click(f, "Command1")))
        Finally
            ' The shipped settings file has no such line, so the setting read here would outlast the test.
            Global.CargoManager.AllCommonStuff.IncludeShippingRecords = 0
        End Try
        Assert.Contains("Please provide a Shipping Record file name", Messages)
        ' Cancelling ends the report before any workbook is asked for.
        Assert.DoesNotContain(Messages, Function(m) m.StartsWith("Please ensure that the file you select"))
    End Sub

    <Fact>
    Public Sub TheActiveFormChosenInPreferencesComputesTheReOrderForOneSupplier()
        ResetData()
        RunActiveForm(
            AllItems(),
            Dialog("FilterTickBoxes", Tick("Kiwi+Pacific")),
            Dialog("FilterTickBoxes", Tick("Kiwi")),
            Reply(DialogResult.Yes),
            TickAll("FilterTickBoxes"),
            SaveAs("ReOrderA"))
        Assert.Contains("Please select only ONE Supplier ", Messages)
        Using pkg As New OfficeOpenXml.ExcelPackage(New FileInfo(Path.Combine(Folder, "ReOrderA.XLSX")))
            Dim ws = pkg.Workbook.Worksheets("ReOrder Report")
            Dim last = ws.Dimension.End.Row
            Dim cells = Function(r As Integer, cols As String) String.Join("|", cols.Split(","c).Select(Function(c) ws.Cells(c & r).Text))
            Dim rowOf = Function(a As String) Enumerable.Range(1, last).First(Function(r) ws.Cells("A" & r).Text = a)
            ' Only the items of the supplier ticked last: Kiwi Textiles' two.
            Assert.Equal({"TX-200", "TX-210"}, Enumerable.Range(1, last).Select(Function(r) ws.Cells("A" & r).Text).Where(Function(a) a Like "??-###").ToArray())
            Dim item = rowOf("TX-200")
            ' Lead times 14 + 7 days (supplier), 60 days of cover (item).
            Assert.Equal("14|7|21|60", cells(item, "H,I,J,K"))
            ' Per warehouse: on hand, committed (sale order 00000202), on order, available after
            ' the lead-time cover, 12-month average demand (7 sold at 01) and the quantity to order:
            ' demand for 60 days less what is available.
            Dim w = rowOf("01")
            Assert.Equal({"01|30|0|0|29.6|0.58|-28.44", "02|6|10|0|-4|0|4", "11|12|0|0|12|0|-12"},
                         {cells(w, "A,B,C,D,F,G,N"), cells(w + 1, "A,B,C,D,F,G,N"), cells(w + 2, "A,B,C,D,F,G,N")})
            Dim sales = rowOf("Main Warehouse")
            Assert.Equal("Dec|Jan|Feb|Mar|Apr|May|Jun|Jul|Aug|Sep|Oct|Nov|Total", cells(sales - 1, "B,C,D,E,F,G,H,I,J,K,L,M,N"))
            Assert.Equal("0|0|4|0|0|0|0|0|0|0|3|0|7", cells(sales, "B,C,D,E,F,G,H,I,J,K,L,M,N"))
            ' The re-order quantity: 4 for Wellington (02) only.
            Assert.Equal("0|4|0|4", cells(item, "Q,R,S,T"))
        End Using
    End Sub

    <Fact>
    Public Sub WithoutIncludeAllItemsTheActiveFormOffersOnlyItemsShortInTotal()
        ResetData()
        ' Sale order 00000202 wants 60 of TX-200 at Wellington, more than the stock elsewhere makes up.
        Dim data = Path.Combine(Folder, "CompanyFiles", "CargoSample.json")
        Dim line = """Number"":""TX-200""},""Location"":{""UID"":""b18b810e-a290-5959-a2de-76607d5dbc9d"",""Identifier"":""02"",""Name"":""Wellington Depot""},""ShipQuantity"":10,"
        Assert.Single(Split(File.ReadAllText(data), line).Skip(1))
        File.WriteAllText(data, File.ReadAllText(data).Replace(line, line.Replace(":10,", ":60,")))
        Dim offered As String() = Nothing
        RunActiveForm(
            Dialog("FilterReOrderSingle", Sub(f) Click(f, "CmdOK")),
            Dialog("FilterTickBoxes", Tick("Kiwi")),
            Reply(DialogResult.Yes),
            Dialog("FilterTickBoxes", Sub(f)
                                          offered = CType(f, FilterTickBoxes).LstGroup.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                                          Click(f, "Exit_Renamed")
                                      End Sub),
            SaveAs("ReOrderShort"))
        ' TX-200: 54 short at 02 against 28.44 and 12 over at 01 and 11; TX-210 is over in total.
        Assert.Equal({"TX-200   Cotton Canvas Roll 50m"}, offered)
    End Sub

    <Fact>
    Public Sub TheActiveFormReOrdersAnItemWhoseBuyingUnitHoldsNoItems()
        ResetData()
        ' TX-210's buying unit holds 0 items.
        EditData(Sub(r) r("Item").Single(Function(i) CStr(i("Number")) = "TX-210")("BuyingDetails")("ItemsPerBuyingUnit") = 0)
        RunActiveForm(
            AllItems(),
            Dialog("FilterTickBoxes", Tick("Kiwi")),
            Reply(DialogResult.Yes),
            TickAll("FilterTickBoxes"),
            SaveAs("ReOrderZero"))
        Using pkg As New OfficeOpenXml.ExcelPackage(New FileInfo(Path.Combine(Folder, "ReOrderZero.XLSX")))
            Dim ws = pkg.Workbook.Worksheets("ReOrder Report")
            Assert.Equal({"TX-200", "TX-210"}, Enumerable.Range(1, ws.Dimension.End.Row).Select(Function(r) ws.Cells("A" & r).Text).Where(Function(a) a Like "??-###").ToArray())
        End Using
    End Sub
End Class
