Imports System.IO
Imports Newtonsoft.Json.Linq

''' <summary>
''' Runs sales by customer with salesperson and checks each customer's sales, cost, gross profit,
''' rebate, commission and budget, plus the totals.
''' </summary>
Public Class SALECSPTests
    ''' <summary>Runs Reports ▸ Sales by Customer (With Salesperson).</summary>
    Private Shared Sub RunReport(ByVal ParamArray answers() As Answer)
        ' Answers are used in the order the report's dialogs appear.
        RunJob(Sub(main) main.MnuRptSalesCustSP.PerformClick(), answers)
    End Sub

    ''' <summary>
    ''' monthly picks monthly figures over year-to-date ones, and excludeZero leaves out customers
    ''' without sales.
    ''' </summary>
    Private Shared Function Filter(ByVal monthly As Boolean, ByVal salesperson As String, ByVal excludeZero As Boolean) As Answer
        Return Dialog("FilterCustSP", Sub(f)
                                          Dim o = CType(f, FilterCustSP)
                                          If monthly Then o.OptSalesMth.Checked = True Else o.OptSalesYtd.Checked = True
                                          ' FindStringExact needs the entry's full text, including
                                          ' any leading space. With no match it returns -1 and
                                          ' nothing stays selected.
                                          o.CmdSP.SelectedIndex = o.CmdSP.FindStringExact(salesperson)
                                          If excludeZero Then o.OptExclZero.Checked = True Else o.OptInclZero.Checked = True
                                          ' OK is queued with BeginInvoke, so it is clicked after
                                          ' this answer returns, from the dialog's message loop.
                                          f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                      End Sub)
    End Function

    ''' <summary>
    ''' The row without Territory and Industry: the custom list IDs behind them are left over from
    ''' earlier starts when the tests share one process.
    ''' </summary>
    Private Shared Function WithoutLists(ByVal row As String) As String
        Dim cells = row.Split("|"c).ToList()
        ' Cells 3 and 4 are Territory and Industry. Rows of five or fewer cells, such as notes or
        ' blanks, pass unchanged; for example, A|B|C|T|I|S becomes A|B|C|S.
        If cells.Count > 5 Then cells.RemoveRange(3, 2)
        Return String.Join("|", cells)
    End Function

    ''' <summary>
    ''' Shared by every test here; it chooses Excel as the output.
    ''' </summary>
    Private Shared ReadOnly ToExcel As Answer = Dialog("PrintOptions", Sub(f)
                                                                          CType(f, PrintOptions).OptExcel.Checked = True
                                                                          Click(f, "Exit_Renamed")
                                                                      End Sub)

    <Fact>
    Public Sub SalesByCustomerGivesEachCustomersSalespersonSalesProfitAndBudgetForThePeriod()
        ResetData()
        ' Yes answers the total-sales message box. Without it no workbook is written, as the
        ' no-sales test shows.
        RunReport(Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel,
                  Reply(DialogResult.Yes), SaveAs("SaleCsp"))
        ' 13540.96 is the four customers' sales below: 5793.50 + 2347.46 + 5066.00 + 334.00.
        Assert.StartsWith("Total Sales = 13540.96" & vbNewLine, Messages(0))
        Dim rows = SheetRows("SaleCsp")
        ' The period line follows the title directly and mirrors the month answer.
        Assert.True(RowAt(rows, "Sales by Customer (With Salesperson)") + 1 = RowAt(rows, "01/10/2026 to 31/12/2026"))
        ' For the first customer, GP is 3338.50 / 5793.50 = 0.58. Its budget is 12000 + 14000 +
        ' 16000 = 42000 at (30 + 30 + 32) / 3 ≈ 0.31, so the variance is 5793.50 − 42000 =
        ' −36206.50. Customers without a budget get their sales as variance, and the total
        ' variance is 13540.96 − 42000 = −28459.04.
        Dim first = RowAt(rows, "|Salesperson|Sales|COS|GP Value|GP %|Rebate|Adjusted Sales|Adjusted GP$|Adjusted GP%|Comm Rate|Commission|Budgeted Sales|Budgeted GP%|Budget Variance")
        ' Item and service sales net of tax for Oct-Dec; only Auckland Hardware's Notes hold a
        ' budget (Oct 12000, Nov 14000, Dec 16000 at 30, 30 and 32% GP).
        Assert.Equal({"AKLHW|Auckland Hardware Supplies Ltd|TA-AKLHW|||Jane Smith|5793.50|2455.00|3338.50|0.58|0.00|5793.50|3338.50|0.58|||42000.00|0.31|-36206.50",
                      "ISLTRD|Island Traders LLC|TA-ISLTRD|||Tom Brown|2347.46|1170.00|1177.46|0.50|0.00|2347.46|1177.46|0.50|||0.00|0.00|2347.46",
                      "WLGTC|Wellington Trade Centre Ltd|TA-WLGTC|||Tom Brown|5066.00|2106.00|2960.00|0.58|0.00|5066.00|2960.00|0.58|||0.00|0.00|5066.00",
                      "WILSAR|Wilson, Sarah|TA-WILSAR|||Jane Smith|334.00|181.00|153.00|0.46|0.00|334.00|153.00|0.46|||0.00|0.00|334.00",
                      "||||||13540.96|5912.00|7628.96|0.56|0.00|13540.96||0.56||0.00|42000.00|0.31|-28459.04"}, rows.Skip(first + 2).Take(5).Select(AddressOf WithoutLists).ToArray())
    End Sub

    <Fact>
    Public Sub MonthlySalesKeepTheSalespersonsCustomersWithSalesAndTheMonthsBudget()
        ResetData()
        ' Jane Smith's customers with sales in November: Sarah Wilson has none and is left out.
        Try
            ' Month mode for one month and one salesperson, leaving out customers without sales.
            RunReport(Months(11, 2026, 11, 2026), Filter(True, "Smith, Jane", True), ToExcel,
                      Reply(DialogResult.Yes), SaveAs("SaleCspMth"))
        Finally
            ' The dialog remembers the choice; later starts in this process take the shipped setting (a period).
            AllCommonStuff.SalesAreMonthly = 0
        End Try
        Dim rows = SheetRows("SaleCspMth")
        ' In month mode the heading adds a second budget pair and actual sales and GP. The row
        ' above names the month over the first budget pair and Period over the rest.
        Dim first = RowAt(rows, "|Commission|Budgeted Sales|Budgeted GP%|Actual Sales|Actual GP%|Budgeted Sales|Budgeted GP%|Budget Variance")
        Assert.EndsWith("|November|November|Period|Period|Period|Period|Period", rows(first - 1))
        ' The month's budget is 14000 at 30%, so the variance is 2101.00 − 14000 = −11899.00. The
        ' notes close the report with the chosen salesperson.
        Assert.Equal({"AKLHW|Auckland Hardware Supplies Ltd|TA-AKLHW|||Jane Smith|2101.00|1000.00|1101.00|0.52|0.00|2101.00|1101.00|0.52|||14000.00|0.30|2101.00|0.52|14000.00|0.30|-11899.00",
                      "||||||2101.00|1000.00|1101.00|0.52|0.00|2101.00||0.52||0.00|14000.00|0.30|2101.00|0.52|14000.00|0.30|-11899.00",
                      "",
                      "Notes: ",
                      "   The report includes Customers where Salesperson = Jane Smith"}, rows.Skip(first + 2).Take(5).Select(AddressOf WithoutLists).ToArray())
    End Sub

    <Fact>
    Public Sub NoSalesInThePeriodOrNoToTheTotalWritesNoWorkbook()
        ResetData()
        ' With no sales in the range, the run stops with one message before any total prompt or
        ' workbook.
        RunReport(Months(1, 2026, 1, 2026), Filter(False, " All Salespersons", False), ToExcel)
        Assert.Equal({"No Item Sales were found in the date range."}, Messages)
        ' Answering No to the total prompt writes no workbook, so no SaveAs answer is given.
        RunReport(Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel, Reply(DialogResult.No))
        ' Messages holds only this run's prompt, so each run starts with it empty.
        Assert.Single(Messages)
        Assert.StartsWith("Total Sales = 13540.96", Messages(0))
    End Sub

    <Fact>
    Public Sub TerritoryAndIndustryStayRightAfterAnotherReportRebuildsTheCustomLists()
        ' A single job clicks three menus, and its answers are used in order: five for the first
        ' report, three for the transfer report, and five for the rerun.
        ResetData()
        ' The first run reads the customers; the transfer's filter then numbers the custom lists afresh.
        RunJob(Sub(main)
                   main.MnuRptSalesCustSP.PerformClick()
                   main.MnuRptInvTransfer.PerformClick()
                   main.MnuRptSalesCustSP.PerformClick()
               End Sub,
               Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel, Reply(DialogResult.Yes), SaveAs("SaleCspBefore"),
               Months(10, 2026, 12, 2026),
               Dialog("FilterTransferBill", Sub(f)
                                                Dim o = CType(f, FilterTransferBill)
                                                o.OptTransfer.Checked = True : o.OptNotSuppl.Checked = True : o.OptSortItem.Checked = True : o.OptLocn.Checked = True
                                                o.CmbFromLocn.SelectedIndex = o.CmbFromLocn.FindStringExact("Main Warehouse")
                                                o.CmbToLocn.SelectedIndex = o.CmbToLocn.FindStringExact("Wellington Depot")
                                                ' The months entry has a leading space, which
                                                ' FindStringExact needs.
                                                o.CmbMths.SelectedIndex = o.CmbMths.FindStringExact(" 3 Months")
                                                f.BeginInvoke(Sub() Click(f, "Exit_Renamed"))
                                            End Sub),
               SaveAs("InvTfrBetween"),
               Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel, Reply(DialogResult.Yes), SaveAs("SaleCspAfter"))
        ' Only the run after the transfer report is read; the first workbook is written but not
        ' checked.
        Dim rows = SheetRows("SaleCspAfter")
        ' Territory and Industry are what this test checks, so WithoutLists is not used and only
        ' the first five cells of each row are compared.
        Dim first = RowAt(rows, "Card ID|Customer Name|Identifier|Territory|Industry|Rebate GL|Rebate %|Salesperson|Sales|COS|GP Value|GP %|Rebate|Adjusted Sales|Adjusted GP$|Adjusted GP%|Comm Rate|Commission|Budgeted Sales|Budgeted GP%|Budget Variance")
        ' Territory is the customer's first list (Region) in the sample; the second list is unused.
        Assert.Equal({"AKLHW|Auckland Hardware Supplies Ltd|TA-AKLHW|North Island|",
                      "ISLTRD|Island Traders LLC|TA-ISLTRD|Overseas|",
                      "WLGTC|Wellington Trade Centre Ltd|TA-WLGTC|North Island|",
                      "WILSAR|Wilson, Sarah|TA-WILSAR|South Island|"},
                     rows.Skip(first + 2).Take(4).Select(Function(r) String.Join("|", r.Split("|"c).Take(5))).ToArray())
    End Sub

    <Fact>
    Public Sub ACustomerCardWithNoAddressKeepsItsSales()
        ResetData()
        ' Empty addresses for one customer; its row and the total must stay as in the first test.
        EditData(Sub(r) r("Customer").Single(Function(c) CStr(c("DisplayID")) = "WLGTC")("Addresses") = New JArray())
        RunReport(Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel,
                  Reply(DialogResult.Yes), SaveAs("SaleCspNoAddress"))
        Dim rows = SheetRows("SaleCspNoAddress")
        ' first + 4 skips the heading, one more row and the first two customers, landing on the
        ' edited customer.
        Dim first = RowAt(rows, "|Salesperson|Sales|COS|GP Value|GP %|Rebate|Adjusted Sales|Adjusted GP$|Adjusted GP%|Comm Rate|Commission|Budgeted Sales|Budgeted GP%|Budget Variance")
        Assert.Equal({"WLGTC|Wellington Trade Centre Ltd|TA-WLGTC|||Tom Brown|5066.00|2106.00|2960.00|0.58|0.00|5066.00|2960.00|0.58|||0.00|0.00|5066.00",
                      "WILSAR|Wilson, Sarah|TA-WILSAR|||Jane Smith|334.00|181.00|153.00|0.46|0.00|334.00|153.00|0.46|||0.00|0.00|334.00",
                      "||||||13540.96|5912.00|7628.96|0.56|0.00|13540.96||0.56||0.00|42000.00|0.31|-28459.04"}, rows.Skip(first + 4).Take(3).Select(AddressOf WithoutLists).ToArray())
    End Sub

    <Fact>
    Public Sub WithNoEmployeeCardsTheFilterOpensAndTheReportIsWritten()
        ResetData()
        ' With every employee record removed, the filter dialog has no employee cards to list.
        EditData(Sub(r) r("Employee") = New JArray())
        RunReport(Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel,
                  Reply(DialogResult.Yes), SaveAs("SaleCspNoEmployees"))
        Assert.StartsWith("Total Sales = 13540.96" & vbNewLine, Messages(0))
        Dim rows = SheetRows("SaleCspNoEmployees")
        Dim first = RowAt(rows, "|Salesperson|Sales|COS|GP Value|GP %|Rebate|Adjusted Sales|Adjusted GP$|Adjusted GP%|Comm Rate|Commission|Budgeted Sales|Budgeted GP%|Budget Variance")
        ' first + 6 is the row after the four customer rows, and it must equal the first test's
        ' total.
        Assert.Equal("||||||13540.96|5912.00|7628.96|0.56|0.00|13540.96||0.56||0.00|42000.00|0.31|-28459.04", WithoutLists(rows(first + 6)))
    End Sub

    <Fact>
    Public Sub AWorkbookThatCannotBeSavedIsReportedAndNotOpened()
        ResetData()
        Dim ini = Path.Combine(Folder, "CargoSettings.Ini")
        ' If the settings file lacks that exact line, Replace changes nothing and the setting is
        ' left as it was.
        File.WriteAllText(ini, File.ReadAllText(ini).Replace("LeaveExcelClosed=-1", "LeaveExcelClosed=0"))
        ' Excel is to show the workbook afterwards, and a folder stands where it would be saved.
        Directory.CreateDirectory(Path.Combine(Folder, "Blocked.XLSX"))
        ' File.Exists is false for a folder, so SaveAs does not delete it and the save has to
        ' fail.
        RunReport(Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel,
                  Reply(DialogResult.Yes), SaveAs("Blocked"))
        ' The failure is reported as an error message, and the message saying the file was created
        ' never appears.
        Assert.Contains(Messages, Function(m) m.StartsWith("An error has occurred - "))
        Assert.DoesNotContain(Messages, Function(m) m.Contains("file has been created"))
    End Sub

    <Fact>
    Public Sub BudgetNotesFollowedByOtherTextStillAverageTheBudgetGP()
        ResetData()
        EditData(Sub(r)
                     ' This customer's notes hold the budget, and text appended on a new line must
                     ' not change the averaged budget GP.
                     Dim c = r("Customer").Single(Function(x) CStr(x("DisplayID")) = "AKLHW")
                     c("Notes") = CStr(c("Notes")) & vbCrLf & "Call before delivery"
                 End Sub)
        RunReport(Months(10, 2026, 12, 2026), Filter(False, " All Salespersons", False), ToExcel,
                  Reply(DialogResult.Yes), SaveAs("SaleCspNotes"))
        Dim rows = SheetRows("SaleCspNotes")
        ' Two rows below the heading is the first customer, whose budget, budget GP and variance
        ' must match the first test.
        Assert.EndsWith("|42000.00|0.31|-36206.50", rows(RowAt(rows, "|Budget Variance") + 2))
    End Sub
End Class
