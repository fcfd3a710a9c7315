' Lets the user pick shipping report options held in shared variables. Load copies ShipDirection,
' DetailFormat and SortbyDate into the option buttons; Exit_Renamed writes the choices back, then
' shows PrintOptions modally. ExitOkay carries the outcome: Command1 sets it False, and
' Exit_Renamed closes the form with it True only if it is still True after PrintOptions returns.
Option Strict Off
Option Explicit On
Public Class FilterShipping
	Inherits System.Windows.Forms.Form
	
	Private Sub FilterShipping_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' An empty direction defaults to IN, and any value other than OUT also shows as In.
		If ShipDirection = "" Then ShipDirection = "IN"
		
		OptShipIn.Checked = True
		If ShipDirection = "OUT" Then OptShipOut.Checked = True
		
		OptSummary.Checked = True
		' Checking OptDetail raises OptDetail_CheckedChanged, which swaps which group box is
		' enabled.
		If DetailFormat Then OptDetail.Checked = True
		ChkIncludeItems.Checked = True
		
		SrtShip.Checked = True
		If SortbyDate Then SrtDate.Checked = True
		
	End Sub
	
	Private Sub OptDetail_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptDetail.CheckedChanged
		' Detail always includes items; leaving detail clears the item box.
		If OptDetail.Checked = True Then
			ChkIncludeItems.Checked = True
			GroupBox2.Enabled = False
			GroupBox3.Enabled = True
		Else
			ChkIncludeItems.Checked = False
			GroupBox2.Enabled = True
			GroupBox3.Enabled = False
		End If
	End Sub
	
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		ExitOkay = False
		Me.Close()
	End Sub
	
	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
		
		ShipDirection = "IN"
		If OptShipOut.Checked = True Then ShipDirection = "OUT"
		
		SummaryFormat = True
		DetailFormat = False
		If OptDetail.Checked = True Then
			DetailFormat = True
			SummaryFormat = False
		End If
		
		IncludeInvoices = False
		
		SortbyDate = False
		If SrtDate.Checked = True Then SortbyDate = True
		
		IncludeItemsOnOrder = False
		If ChkIncludeItems.Checked = True Then IncludeItemsOnOrder = True
		
		PrintOptions.ShowDialog()
		
		' If ExitOkay is False once PrintOptions closes, this form stays open.
		If ExitOkay = False Then Exit Sub
		
		ExitOkay = True
		Me.Close()
		
	End Sub
	
    Private Sub OptSummary_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptSummary.CheckedChanged

    End Sub

    Private Sub FilterShipping_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes without setting ExitOkay.
        If e.KeyCode = Keys.Escape Then Me.Close()
        If e.KeyCode = Keys.F1 Then
            Main_Form.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
