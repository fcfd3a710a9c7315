Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

''' <summary>
''' Converts 100.00 between NZD and USD in the currency tool: first with no rate service answering,
''' then against a local HTTP listener serving rates.json. It then checks the single failure message
''' and both results against rates computed from that same file.
''' </summary>
Public Class CRYRATETests
    <Fact>
    Public Sub ConvertForeignValuesConvertsAtTodaysRateFromTheRateService()
        ResetData()
        ' The exchange-rate replacement answers at the address that the shipped settings file names.
        Dim address = File.ReadAllLines(Path.Combine(Folder, "CargoSettings.Ini")).Single(Function(l) l.StartsWith("ExchangeRateAddress=")).Substring(20)
        Dim rates = JObject.Parse(File.ReadAllText(Path.Combine(Folder, "rates.json")))("rates")
        ' Both rates are given against one base, so their quotient is USD per NZD; with USD 1.0
        ' and NZD 1.6 it is 0.625.
        Dim usd = CDec(rates("USD")) / CDec(rates("NZD"))
        Dim listener As HttpListener = Nothing
        Dim toUsd = "", toNzd = ""
        Try
            RunJob(Sub(main)
                       main.CmdTools.PerformClick()
                       main.DGTools.CurrentCell = main.DGTools.Rows(1).Cells(0)
                       main.CmdToolsSelect.PerformClick()
                   End Sub,
                   Dialog("ToolCurrencyRate", Sub(f)
                                                  Dim d = CType(f, ToolCurrencyRate)
                                                  ' The steps are queued rather than run inside the
                                                  ' harness timer's tick, which stops the timer until
                                                  ' it returns; run there, the message box from the
                                                  ' failing first Convert would never be answered and
                                                  ' the job would hang.
                                                  f.BeginInvoke(Sub()
                                                                    d.CmbCurrency.SelectedItem = "USD"
                                                                    d.TxtAmount.Text = "100.00"
                                                                    d.NudDecimals.Value = 2
                                                                    d.OptToForeign.Checked = True
                                                                    ' Nothing answers yet.
                                                                    Click(f, "CmdConvert")
                                                                    ' The listener gets the address cut just after its
                                                                    ' last slash, the form an HttpListener prefix needs.
                                                                    listener = ExchangeRates.Start(address.Substring(0, address.LastIndexOf("/") + 1), Path.Combine(Folder, "rates.json"))
                                                                    Click(f, "CmdConvert")
                                                                    toUsd = d.LblResult.Text
                                                                    d.OptToLocal.Checked = True
                                                                    Click(f, "CmdConvert")
                                                                    toNzd = d.LblResult.Text
                                                                    Click(f, "CmdOK")
                                                                End Sub)
                                              End Sub))
        Finally
            ' Stopped even when the job fails, so the listener does not outlive the test.
            If listener IsNot Nothing Then listener.Stop()
        End Try
        ' Only the first Convert, made before the listener started, shows a message.
        Assert.Equal(1, Messages.Count)
        Assert.StartsWith("Unable to obtain today's exchange rate", Messages(0))
        ' To the foreign currency the rate is rounded to the decimals chosen, to local always to 2.
        Assert.Equal("100.00 NZD = " & (100 * Math.Round(usd, 2, MidpointRounding.AwayFromZero)).ToString("#,##0.00") & " USD", toUsd)
        ' With 0.625 USD per NZD, the rate to USD rounds away from zero to 0.63, giving 63.00 USD;
        ' the rate back, 1/0.625 = 1.6, gives 160.00 NZD.
        Assert.Equal("100.00 USD = " & (100 * Math.Round(1 / usd, 2, MidpointRounding.AwayFromZero)).ToString("#,##0.00") & " NZD", toNzd)
    End Sub
End Class
