''' <summary>
''' Runs the purchases summary over three months and checks that each bill gets one row and that the
''' total row sums them.
''' </summary>
Public Class PRCHSUMTests
    <Fact>
    Public Sub PurchasesSummaryGivesOneLinePerBillAndTheirTotal()
        ResetData()
        RunJob(Sub(main) main.MnuRptPurchSummary.PerformClick(), Months(10, 2026, 12, 2026), SaveAs("PurchSum"))
        Dim rows = SheetRows("PurchSum")
        ' Every bill layout of October to December 2026, amounts excluding tax and freight.
        Dim first = RowAt(rows, "Date|Bill No|Supplier|Amount")
        Dim body = rows.Skip(first + 1).Take(7).ToArray()
        Dim ends = {"|00000302|Pacific Metalworks Inc|5766.10", "|00000303|Sunshine Coast Foods Pty Ltd|4923.08",
                    "|00000304|Kiwi Textiles Ltd|2075.00", "|00000305|Harbour Customs Brokers Ltd|2037.50",
                    "|00000306|Harbour Customs Brokers Ltd|1075.00", "|00000307|Kiwi Textiles Ltd|600.00"}
        For i = 0 To 5
            ' Only row endings are compared, so the leading date cell is not checked.
            Assert.EndsWith(ends(i), body(i))
        Next
        ' 5766.10 + 4923.08 + 2075.00 + 2037.50 + 1075.00 + 600.00 = 16476.68.
        Assert.Equal("||Total|16476.68", body(6))
    End Sub
End Class
