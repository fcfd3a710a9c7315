''' <summary>
''' Lets the user pick a Shipping Records spreadsheet, kept in the shared ShippingPath and
''' ShippingFile values. The pick button copies these into the shared Target values, calls the
''' FilePath form's change handler, then copies the Target values back. The exit button sets
''' FileOkay only for an .XLS or .XLSX name, and sets ExitOkay once any name is present; the other
''' button clears ExitOkay.
''' </summary>
Public Class FilterFileLocation
    Private Sub FilterFileLocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If ShippingPath <> "" Then ShipFile.Text = ShippingFile
    End Sub
    Private Sub Exit_Renamed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        If ShippingPath <> "" And ShippingFile <> "" Then
            If Len(ShippingFile) > 4 Then
                ' The extension is taken from the first dot: for "Ship.xlsx", N is 5 and Mid gives
                ' ".XLSX", but "Ship.v2.xls" gives ".V2.XLS" and matches neither test.
                N = InStr(ShippingFile, ".")
                If N > 0 Then
                    If UCase(Mid(ShippingFile, N)) = ".XLS" Then
                        ShipFile.Text = ShippingFile
                        FileOkay = True
                    End If
                    If UCase(Mid(ShippingFile, N)) = ".XLSX" Then
                        ShipFile.Text = ShippingFile
                        FileOkay = True
                    End If
                End If
            End If
        End If
        ' Closing depends only on a non-empty name, not on FileOkay.
        If ShippingFile = "" Then
            N = MsgBox("Please provide a Shipping Record file name")
        Else
            ExitOkay = True
            Me.Close()
        End If
    End Sub
    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub
    Private Sub ShipButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShipButton.Click
        TargetPath = ShippingPath
        TargetFile = ShippingFile
        TargetType = "XLS"
        ShipFile.Text = ShippingFile
        My.Forms.FilePath.Text = "Shipping Records file"
        ' Whatever this call leaves in TargetPath and TargetFile becomes the new shipping
        ' selection.
        My.Forms.FilePath.ChgFile_Click(Nothing, New System.EventArgs())
        ShipFile.Text = TargetFile
        ShippingPath = TargetPath
        ShippingFile = TargetFile
    End Sub

    Private Sub FilterFileLocation_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes without touching ExitOkay, so it keeps its earlier value.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
        If e.KeyCode = Keys.F1 Then
            Call My.Forms.Main_Form.AssignHelpID(HelpContextID)
            Call HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub

End Class
