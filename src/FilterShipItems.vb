' Edits the shared report settings ShipDirection, SortbyItem and ShowNoShipments. Load copies them
' into the option buttons and checkbox. The Exit_Renamed handler copies them back, opens
' PrintOptions modally, and closes this form only if ExitOkay is True afterwards. Command1 clears
' ExitOkay and closes.
Partial Public Class FilterShipItems

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()

    End Sub

    Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click

        ' Any state other than a checked OptShipOut yields IN.
        ShipDirection = "IN"
        If OptShipOut.Checked = True Then
            ShipDirection = "OUT"
        End If
        SortbyItem = True
        If OptSortShip.Checked = True Then
            SortbyItem = False
            ShowNoShipments = 0
        End If
        ' -1 is Visual Basic's True, so ShowNoShipments is set only when the checkbox is ticked.
        ShowNoShipments = 0
        If ChkIncludeItems.Checked = True Then
            ShowNoShipments = -1
        End If
        ' ShowDialog blocks, so ExitOkay is read only after PrintOptions has closed.
        PrintOptions.ShowDialog()
        If ExitOkay = True Then
            ExitOkay = True
            Me.Close()
        End If

    End Sub
    Private Sub FilterShipItems_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' A blank direction falls back to IN before the option buttons are set.
        If ShipDirection = "" Then
            ShipDirection = "IN"
        End If
        OptShipIn.Checked = True
        If ShipDirection = "OUT" Then
            OptShipOut.Checked = True
        End If
        OptSortItem.Checked = True
        If SortbyItem = False Then
            OptSortShip.Checked = True
        End If
        ChkIncludeItems.Checked = False
        ' Any nonzero value, such as the -1 stored by the Exit_Renamed handler, ticks the
        ' checkbox.
        If ShowNoShipments Then
            ChkIncludeItems.Checked = True
        End If

    End Sub

    Private Sub OptSortItem_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSortItem.CheckedChanged
        If OptSortItem.Checked Then
            ChkIncludeItems.Enabled = True
        End If

    End Sub

    Private Sub OptSortShip_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSortShip.CheckedChanged
        ' Sorting by shipment forces the checkbox off. OptSortItem re-enables it but leaves it
        ' unticked.
        If OptSortShip.Checked Then
            ChkIncludeItems.Checked = False
            ChkIncludeItems.Enabled = False
        End If
    End Sub
    Private Sub FilterShipItems_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        If KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
        If KeyCode = System.Windows.Forms.Keys.F1 Then
            Main_Form.AssignHelpID(HelpContextID)
            Call HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If

    End Sub
End Class
