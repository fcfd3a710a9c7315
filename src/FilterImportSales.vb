' Collects options for a sales import: a trial or update run, a month and the prior sales file.
' The choices go back through shared globals such as ExitOkay, CheckOnly, SelectedMth, SelectedMM,
' PriorSalesPath and PriorSalesFile, which the caller can read once the form closes. Load fills
' the month list starting at month 4, and the OK handler maps the chosen entry back to its month
' number.
Option Strict Off
Option Explicit On
Public Class FilterImportSales

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        ' Cancel path: a False ExitOkay marks the other globals as not set by this dialog.
        ExitOkay = False
        Close()
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ' -1 means trial check only; only the Update option clears it to 0.
        CheckOnly = -1
        AdjustStockOnly = 0
        If OptUpdate.Checked = True Then
            CheckOnly = 0
        End If
        I = CmbMths.SelectedIndex
        ' With no selection the month defaults to 4, matching the first list entry.
        If I < 0 Then
            MM = 4
        Else
            sItem = CmbMths.Items(CmbMths.SelectedIndex)
            MM = sItem.ItemID
            sX = LTrim(sItem.Text)
        End If
        SelectedMth = Mths(MM)
        SelectedMM = MM
        ExitOkay = True
        Close()
    End Sub

    Private Sub ShipButton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ShipButton.Click
        TargetPath = PriorSalesPath : TargetFile = PriorSalesFile : TargetType = "XLS"
        SalesFile.Text = PriorSalesFile
        FilePath.Text = "Prior Sales file"
        ' The Target globals are set before ChgFile_Click and read back after it, so whatever they
        ' then hold becomes the prior sales path and file.
        FilePath.ChgFile_Click(Nothing, New System.EventArgs())
        SalesFile.Text = TargetFile
        PriorSalesPath = TargetPath
        PriorSalesFile = TargetFile
    End Sub

    Private Sub FilterImportSales_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OptTrial.Checked = True
        CmbMths.Items.Clear()
        ' Starting at 3 and wrapping after 12 lists months 4 to 12, then 1 to 3, so the 10th entry
        ' is month 1.
        J = 3
        For I = 1 To 12
            J = J + 1
            If J > 12 Then
                J = 1
            End If
            CmbMths.Items.Add(New CLstItem(Mths(J), J))
        Next I
        CmbMths.Text = CmbMths.Items(0).ToString
        SalesFile.Text = PriorSalesFile

    End Sub

    Private Sub FilterImportSales_KeyDown(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes without touching ExitOkay.
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Close()
        End If

        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            Main_Form.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub

End Class
