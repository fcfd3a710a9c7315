''' <summary>
''' Modeless "reading the data file" window: the caller sets Msg.Text, shows it and closes it when
''' the reading is done.
''' </summary>
Public Class ReadingDBase

    ''' <summary>
    ''' The callers go on reading without a pause, so the window is painted at once.
    ''' </summary>
    Private Sub ReadingDBase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then Me.Refresh()
    End Sub

    Private Sub Msg_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Msg.TextChanged
        If Me.Visible Then Msg.Refresh()
    End Sub
End Class
