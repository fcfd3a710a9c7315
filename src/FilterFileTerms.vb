''' <summary>
''' Asks where the Shipping Records workbook is, and sets ShippingPath, ShippingFile and ExitOkay.
''' </summary>
Public Class FilterFileTerms

    Private Sub FilterFileTerms_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        ExitOkay = False
        ShipFile.Text = ShippingFile
    End Sub

    ''' <summary>
    ''' Uses FilePath's picker without showing that form: the shipping values are copied into the
    ''' Target values, the picker runs, and the results are copied back.
    ''' </summary>
    Private Sub ShipButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShipButton.Click
        ' The picker reads and writes the Target values.
        TargetPath = ShippingPath
        TargetFile = ShippingFile
        TargetType = "XLS"
        ' ChgFile_Click uses the form's Text as the picker title, so this sets the title the user
        ' sees.
        My.Forms.FilePath.Text = "Shipping Records file"
        My.Forms.FilePath.ChgFile_Click(Nothing, New System.EventArgs())
        ' A cancelled pick leaves the Target values unchanged, so the shipping values keep what
        ' they held before.
        ShippingPath = TargetPath
        ShippingFile = TargetFile
        ShipFile.Text = ShippingFile
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ' Either part being blank keeps the dialog open.
        If ShippingPath = "" Or ShippingFile = "" Then
            iMsgR = MsgBox("Please provide a Shipping Record file name")
            Exit Sub
        End If
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
