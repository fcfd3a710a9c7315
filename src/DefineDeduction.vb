''' <summary>
''' Asks for the deduction that the deduction format of the sales reports charges per unit sold
''' (ReportITP reads DeductionName and DeductionAmount after FilterITSC or FilterITSM closes).
''' </summary>
Public Class DefineDeduction
    Public DeductionName As String = ""
    Public DeductionAmount As Decimal

    Private Sub DefineDeduction_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Exit Sub
        TxtName.Text = DeductionName
        TxtAmount.Text = CStr(DeductionAmount)
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        ' The amount is charged per unit sold, so it must be a number; the dialog stays open
        ' until it is.
        If Not IsNumeric(TxtAmount.Text) Then
            iMsgR = MsgBox("Please enter the Deduction Amount per Unit", MsgBoxStyle.OkOnly, "Deduction Amount")
            Exit Sub
        End If
        DeductionName = Trim(TxtName.Text)
        DeductionAmount = CDec(TxtAmount.Text)
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
