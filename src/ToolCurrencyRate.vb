''' <summary>
''' Tool CRYRATE: converts a value between the local currency and a foreign one at today's rate.
''' GetCurrencyRate fetches the rate for sCrtForeignCode in the direction that CurrencyToForeign
''' or CurrencytoLocal gives and leaves it in XExchRate; GetCurrencyValues names the currency
''' from the company file's currencies.
''' </summary>
Public Class ToolCurrencyRate
    ''' <summary>
    ''' The currencies GetCurrencyRate knows.
    ''' </summary>
    Private ReadOnly CurrencyCodes() As String = {"AUD", "CAD", "CHF", "CNY", "EUR", "FJD", "GBP", "HKD", "JPY", "NZD", "SGD", "USD", "VND", "WST"}
    Private LocalCode As String = ""

    Private Sub ToolCurrencyRate_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Dim sCode As String

        If Not Me.Visible Then Exit Sub
        ' GetCurrencyRate takes the home currency from UserCountry.
        LocalCode = ""
        If UserCountry = "NZ" Then LocalCode = "NZD"
        If UserCountry = "AU" Or UserCountry = "AUS" Then LocalCode = "AUD"
        LblLocal.Text = "Local currency: " & LocalCode

        ' The company file's currencies give GetCurrencyValues the currency names.
        If TotCurrencySub = 0 Then ReadCurrencies()
        CmbCurrency.Items.Clear()
        For Each sCode In CurrencyCodes
            If sCode <> LocalCode Then CmbCurrency.Items.Add(sCode)
        Next
        If sCrtForeignCode <> "" AndAlso CmbCurrency.Items.Contains(sCrtForeignCode) Then CmbCurrency.SelectedItem = sCrtForeignCode Else CmbCurrency.SelectedIndex = 0
        If CurrencytoLocal <> 0 And CurrencyToForeign = 0 Then OptToLocal.Checked = True Else OptToForeign.Checked = True
        LblRate.Text = ""
        LblResult.Text = ""
    End Sub

    Private Sub CmbCurrency_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbCurrency.SelectedIndexChanged
        Dim sXCurrCode As String = ""
        Dim sXCurrName As String = ""
        Dim sXCurrSymbol As String = ""
        Dim XCurrRate As Decimal

        ' GetCurrencyValues answers with the local currency when the code is not in the file.
        sCrtForeignCode = CmbCurrency.Text
        GetCurrencyValues(sXCurrCode, sXCurrName, sXCurrSymbol, XCurrRate)
        If sXCurrCode = sCrtForeignCode Then LblCurrName.Text = sXCurrName Else LblCurrName.Text = ""
        LblRate.Text = ""
        LblResult.Text = ""
    End Sub

    Private Sub CmdConvert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdConvert.Click
        Dim Rate, Amount, Converted As Decimal
        Dim Decimals As Short = 2
        Dim FromCode, ToCode As String

        If CmbCurrency.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select a currency", MsgBoxStyle.OkOnly, "Currency")
            Exit Sub
        End If
        If Not IsNumeric(TxtAmount.Text) Then
            iMsgR = MsgBox("Please enter the value to convert", MsgBoxStyle.OkOnly, "Value")
            Exit Sub
        End If
        Amount = CDec(TxtAmount.Text)

        sCrtForeignCode = CmbCurrency.Text
        If OptToForeign.Checked Then
            CurrencyToForeign = -1
            CurrencytoLocal = 0
            FromCode = LocalCode
            ToCode = sCrtForeignCode
        Else
            CurrencyToForeign = 0
            CurrencytoLocal = -1
            FromCode = sCrtForeignCode
            ToCode = LocalCode
        End If

        XExchRate = 0
        Try
            GetCurrencyRate(CInt(NudDecimals.Value))
        Catch ex As System.Net.WebException
            iMsgR = MsgBox("Unable to obtain today's exchange rate" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly, "Exchange rate")
            Exit Sub
        End Try
        ' The home currency itself converts at 1.
        Rate = CDec(XExchRate)
        If CurrencyIsLocal Then Rate = 1
        If Rate = 0 Then
            LblRate.Text = "No exchange rate found for " & sCrtForeignCode
            LblResult.Text = ""
            Exit Sub
        End If

        Converted = Amount * Rate
        Roundup(Converted, Decimals)
        LblRate.Text = "Today's rate: 1 " & FromCode & " = " & CStr(Rate) & " " & ToCode
        LblResult.Text = Format(Amount, "#,##0.00") & " " & FromCode & " = " & Format(Converted, "#,##0.00") & " " & ToCode
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
