''' <summary>
''' Dialog for landed-cost options: on load it sets its controls from shared flags, and on confirm
''' it writes the choices back as -1/0 flags, then shows PrintOptions. In Demo run mode the update
''' option is blocked. Cancel clears ExitOkay.
''' </summary>
Public Class FilterLandedCost
    Private Sub FilterLandedCost_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChkValue.Checked = True
        If AllocateVolume <> 0 Then ChkVolume.Checked = True
        ' Update is preselected only outside Demo mode with UpdateMYOB nonzero; otherwise trial is
        ' chosen.
        If RunMode <> "Demo" And UpdateMYOB <> 0 Then
            OptUpdate.Checked = True
        Else
            OptTrial.Checked = True
            If RunMode = "Demo" Then
                OptUpdate.Checked = False
                OptUpdate.Enabled = False
            End If
        End If
        ChkCosts.Checked = False
        If ShowCosts <> 0 Then ChkCosts.Checked = True
    End Sub
    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ' Value and volume allocation exclude each other: value by default, volume when ticked.
        AllocateValue = -1
        AllocateVolume = 0
        If ChkVolume.Checked = True Then
            AllocateVolume = -1
            AllocateValue = 0
        End If

        ' RunMode is rechecked so Demo never sets UpdateMYOB.
        If OptUpdate.Checked And RunMode <> "Demo" Then
            UpdateMYOB = -1
        Else
            UpdateMYOB = 0
        End If

        If ChkCredit.Checked = True Then
            AdjustmentCredit = -1
        Else
            AdjustmentCredit = 0
        End If

        ShowCosts = 0
        If ChkCosts.Checked Then ShowCosts = -1
        'Print options
        PrintOptions.ShowDialog()
        ' The form stays open if ExitOkay is false after PrintOptions closes.
        If Not ExitOkay Then Return
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub

    Private Sub FilterLandedCost_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F1 Then HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
    End Sub
End Class
