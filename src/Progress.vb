''' <summary>
''' Modeless progress window: the caller sets Text and PBar's Minimum, Maximum and Value.
''' </summary>
Public Class Progress

    ''' <summary>
    ''' The callers go on working without a pause, so the window is painted at once.
    ''' </summary>
    Private Sub Progress_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then Me.Refresh()
    End Sub
End Class
