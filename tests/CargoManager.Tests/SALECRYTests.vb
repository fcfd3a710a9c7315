Imports System.Globalization
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports OfficeOpenXml

''' <summary>
''' Runs sales by currency and checks the order of each currency's heading, invoice rows and
''' subtotal, then the local-currency grand total.
''' </summary>
Public Class SALECRYTests
    ''' <summary>Answers FilterCurrency with its first entry, all currencies.</summary>
    Private Shared Function AllCurrencies() As Answer
        Return Dialog("FilterCurrency", Sub(f)
                                              CType(f, FilterCurrency).CmbCurr.SelectedIndex = 0
                                              Click(f, "Exit_Renamed")
                                          End Sub)
    End Function

    <Fact>
    Public Sub SalesByCurrencyGroupsTheInvoicesByCurrencyAfterRefusingNoTicks()
        ResetData()
        ' NothingTicked is refused with a message, and the TickAll that follows answers the
        ' tick-box dialog.
        RunJob(Sub(main) main.MnuRptSalesCurrency.PerformClick(),
               Months(10, 2026, 12, 2026),
               AllCurrencies(),
               NothingTicked(),
               TickAll("FilterTickBoxes"),
               SaveAs("SaleCry"))
        Assert.Contains("Please select an entry or Cancel", Messages)
        Dim rows = SheetRows("SaleCry")
        ' at finds a row by its ending, so the checks below compare row positions rather than
        ' fixed indexes.
        Dim at = Function(s As String) RowAt(rows, s)
        ' Local sales (amounts net of tax and freight) come first, then the US dollar invoice.
        Assert.True(at("NZD - New Zealand Dollar") < at("|00000104|Auckland Hardware Supplies Ltd|2842.50|2842.50"))
        ' The last NZD invoice row comes before the NZD total, and that total comes before the USD
        ' heading.
        Assert.True(at("|00000110|Auckland Hardware Supplies Ltd|850.00|850.00") < at("||Total NZD|11193.50|11193.50"))
        Assert.True(at("||Total NZD|11193.50|11193.50") < at("USD - US Dollar"))
        ' The USD invoice shows 1385.00 in its own currency and 2347.46 in local currency.
        Assert.True(at("USD - US Dollar") < at("|00000106|Island Traders LLC|1385.00|2347.46"))
        ' The local grand total is 11193.50 from NZD plus 2347.46 converted from USD, which gives
        ' 13540.96.
        Assert.True(at("||Total USD|1385.00|2347.46") < at("||Total in Local Currency||13540.96"))
        ' The Like pattern counts rows with a 000001-series bill number between pipes: seven plus
        ' the single US dollar invoice.
        Assert.Equal(7 + 1, rows.Where(Function(r) r Like "*|000001##|*").Count())
    End Sub

    <Fact>
    Public Sub SalesByCurrencyReadsACustomerCardWithoutNotes()
        ResetData()
        ' One customer's Notes set to null must not stop the report; the subtotal, grand total and
        ' invoice count stay as in the first test.
        EditData(Sub(r) r("Customer").Single(Function(c) CStr(c("DisplayID")) = "WLGTC")("Notes") = JValue.CreateNull())
        RunJob(Sub(main) main.MnuRptSalesCurrency.PerformClick(),
               Months(10, 2026, 12, 2026),
               AllCurrencies(),
               TickAll("FilterTickBoxes"),
               SaveAs("SaleCryNoNotes"))
        Dim rows = SheetRows("SaleCryNoNotes")
        Assert.True(RowAt(rows, "||Total NZD|11193.50|11193.50") < RowAt(rows, "||Total in Local Currency||13540.96"))
        Assert.Equal(7 + 1, rows.Where(Function(r) r Like "*|000001##|*").Count())
    End Sub
End Class
