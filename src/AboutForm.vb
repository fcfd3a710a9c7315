''' <summary>
''' The program's name and version.
''' </summary>
Public Class AboutForm

    Private Sub AboutForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the form is hidden or closed, so the labels are refilled
        ' only when it is shown.
        If Not Me.Visible Then Exit Sub
        ' The caption and labels come from the assembly information each time the form is shown.
        Me.Text = "About " & My.Application.Info.Title
        LblTitle.Text = My.Application.Info.Title
        LblVersion.Text = "Version " & My.Application.Info.Version.ToString
        LblCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub CmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Me.Close()
    End Sub
End Class
