''' <summary>
''' Shows whether this copy is registered, with its user key. It registers nothing: the program
''' stays in the mode that start-up set.
''' </summary>
Public Class RegOpts

    Private Sub RegOpts_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        If RunMode = "Reg" Then
            LblStatus.Text = "Cargo Manager is Registered"
        Else
            LblStatus.Text = "Cargo Manager is not Registered (" & RunMode & ")"
        End If
        TxtUserKey.Text = UserKey
    End Sub

    Private Sub CmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub
End Class
