''' <summary>
''' Offers the currencies found in the data as a pick list and returns the choice through shared
''' variables: SelectedCurrCode holds the code and ExitOkay records whether OK was used.
''' </summary>
Public Class FilterCurrency

    Private Sub FilterCurrency_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CmbCurr.Items.Clear()
        If (SingleCurrency <> 0) Then
            sX = " Local Currency"
            CmbCurr.Items.Add(New CLstItem(sX, 0))
        Else
            sX = " All Currencies"
            CmbCurr.Items.Add(New CLstItem(sX, 0))
            sX = " Local Currency"
            CmbCurr.Items.Add(New CLstItem(sX, 1))

        End If
        ' Scans CurrencyCodeFound from index 1 and stops at the first empty slot or after 30;
        ' found codes with no match in CurrencyCode are left out.
        I = 1
        Do
            If CurrencyCodeFound(I) <> "" Then
                For J = 1 To TotCurrencySub
                    If CurrencyCode(J) = CurrencyCodeFound(I) Then
                        sTxt = CurrencyCodeFound(I) + " - " + CurrencyName(J)
                        CmbCurr.Items.Add(New CLstItem(sTxt, I))
                        Exit For
                    End If
                Next J
            Else
                Exit Do
            End If
            I = I + 1
        Loop While I <= 30
        CmbCurr.Text = CmbCurr.Items.Item(0).ToString
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Exit_Renamed.Click
        sItem = CType(CmbCurr.Items(CmbCurr.SelectedIndex), CLstItem)
        I = sItem.ItemID
        ' The first entry means local currency (empty code) when SingleCurrency is set, and all
        ' currencies ("ALL") otherwise.
        If CmbCurr.SelectedIndex = 0 Then
            If (SingleCurrency <> 0) Then
                SelectedCurrCode = ""
            Else
                SelectedCurrCode = "ALL"
            End If
        Else
            ' Entries read "USD - name", giving "USD"; " Local Currency" gives " Lo", which the
            ' next check clears to empty.
            SelectedCurrCode = Mid(CmbCurr.Text, 1, 3)
        End If
        If (SelectedCurrCode.Contains("Lo")) Then
            SelectedCurrCode = ""
        End If
        ExitOkay = True
        Close()
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelOut.Click
        ExitOkay = False
        Close()
    End Sub

    ''' <summary>
    ''' Escape closes without setting ExitOkay.
    ''' </summary>
    Private Sub FilterCurrency_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
        If e.KeyCode = Keys.F1 Then
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
