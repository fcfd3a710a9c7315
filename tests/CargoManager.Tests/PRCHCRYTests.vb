''' <summary>
''' Runs the purchases-by-currency report for USD over a range of months. It captures the suppliers
''' offered in the tick list, then checks that the saved sheet lists the one USD bill under its
''' currency heading, with foreign and local amounts and both totals.
''' </summary>
Public Class PRCHCRYTests
    <Fact>
    Public Sub PurchasesByCurrencyListsTheBillsOfTheCurrencyChosen()
        ResetData()
        Dim suppliers As String() = Nothing
        RunJob(Sub(main) main.MnuRptPurchCurrency.PerformClick(),
               Months(10, 2026, 12, 2026),
               Dialog("FilterCurrency", Sub(f)
                                            Dim c = CType(f, FilterCurrency).CmbCurr
                                            ' FindStringExact returns -1 when the text is absent,
                                            ' and setting that index would leave no currency
                                            ' selected.
                                            c.SelectedIndex = c.FindStringExact("USD - US Dollar")
                                            Click(f, "Exit_Renamed")
                                        End Sub),
               Dialog("FilterTickBoxes", Sub(f)
                                             suppliers = CType(f, FilterTickBoxes).LstGroup.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                                             Click(f, "Exit_Renamed")
                                         End Sub),
               SaveAs("PurchCry"))
        Assert.Equal({"Pacific Metalworks Inc"}, suppliers)
        Dim rows = SheetRows("PurchCry")
        ' Bill 00000302: 6189.83 less 423.73 freight, US$3652 less US$250 freight.
        Dim first = RowAt(rows, "Date|Bill No|Supplier|Foreign Amount|Local Amount")
        Assert.Equal("USD - US Dollar", rows(first + 1))
        Assert.EndsWith("|00000302|Pacific Metalworks Inc|3402.00|5766.10", rows(first + 2))
        ' With a single bill, the USD total and the local-currency total both equal that bill,
        ' which is 5766.10 local for 3402.00 foreign, about 1.695 local per dollar.
        Assert.Equal({"||Total USD|3402.00|5766.10", "||Total in Local Currency||5766.10"}, rows.Skip(first + 3).Take(2).ToArray())
    End Sub
End Class
