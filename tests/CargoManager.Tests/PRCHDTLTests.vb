''' <summary>
''' Runs the purchases detail report over two months, saves it as a workbook and checks its rows.
''' Each bill gets a heading row, then its item or service lines, then its bill total, and a grand
''' total closes the report.
''' </summary>
Public Class PRCHDTLTests
    <Fact>
    Public Sub PurchasesDetailsListsEachBillWithItsLines()
        ResetData()
        RunJob(Sub(main) main.MnuRptPurchDetail.PerformClick(), Months(11, 2026, 12, 2026), SaveAs("PurchDtl"))
        Dim rows = SheetRows("PurchDtl")
        ' Item, service and miscellaneous bills of November and December 2026, by number.
        Dim first = RowAt(rows, "Date|Bill No|Supplier|Item|Description|Quantity|Unit Price|Amount")
        Dim body = rows.Skip(first + 1).ToArray()
        Assert.EndsWith("|00000303|Sunshine Coast Foods Pty Ltd", body(0))
        ' Line rows leave the date, bill number and supplier cells empty. Their bill total is
        ' 3010.99 + 1912.09 = 4923.08.
        Assert.Equal({"|||FD-300|Macadamia Nuts 1kg (Ctn 10)|20.00|150.55|3010.99",
                      "|||FD-310|Roasted Coffee Beans 1kg (Ctn 6)|20.00|95.60|1912.09",
                      "||||Bill Total|||4923.08"}, body.Skip(1).Take(3).ToArray())
        Assert.EndsWith("|00000306|Harbour Customs Brokers Ltd", body(8))
        ' This bill's lines have no item code, so their fourth cell is empty.
        Assert.Equal({"||||Customs clearance and entry|||385.00",
                      "||||Freight Brisbane to Auckland|||690.00",
                      "||||Bill Total|||1075.00"}, body.Skip(9).Take(3).ToArray())
        Assert.EndsWith("|00000307|Kiwi Textiles Ltd", body(12))
        ' The grand total is 8673.08. Taking away 4923.08, 1075.00 and 600.00 leaves 2075.00 for
        ' the bill in body rows 4 to 7.
        Assert.Equal({"||||Store room rent December 2026|||600.00", "||||Bill Total|||600.00", "||||Total|||8673.08"}, body.Skip(13).Take(3).ToArray())
    End Sub
End Class
