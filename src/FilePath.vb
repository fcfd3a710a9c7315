''' <summary>
''' Chooses a file. It reads and writes TargetPath (ending in "\"), TargetFile and TargetType
''' ("XLS" lists the Excel workbooks). Callers may call ChgFile_Click alone, without showing the
''' form.
''' </summary>
Public Class FilePath

    ''' <summary>
    ''' ExitOkay is reset on each showing, so closing by any route other than Exit_Renamed leaves it
    ''' False.
    ''' </summary>
    Private Sub FilePath_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        ExitOkay = False
        TxtPath.Text = TargetPath
        TxtFile.Text = TargetFile
    End Sub

    ''' <summary>
    ''' Public so other forms can call it directly; TargetPath and TargetFile change only when the
    ''' picker returns OK, so cancelling leaves them as they were.
    ''' </summary>
    Public Sub ChgFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ChgFile.Click
        Dim Dlg As New OpenFileDialog
        If TargetType = "XLS" Then
            Dlg.Filter = "Excel files (*.xlsx;*.xls)|*.xlsx;*.xls|All files (*.*)|*.*"
        Else
            Dlg.Filter = "All files (*.*)|*.*"
        End If
        Dlg.Title = Me.Text
        ' The starting folder is set only when it exists; otherwise the picker chooses its own.
        If TargetPath <> "" AndAlso System.IO.Directory.Exists(TargetPath) Then Dlg.InitialDirectory = TargetPath
        Dlg.FileName = TargetFile
        If Dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The folder goes through FixPath, as the typed path does on exit, so both routes
            ' store it the same way.
            TargetPath = FixPath(System.IO.Path.GetDirectoryName(Dlg.FileName))
            TargetFile = System.IO.Path.GetFileName(Dlg.FileName)
            TxtPath.Text = TargetPath
            TxtFile.Text = TargetFile
        End If
        Dlg.Dispose()
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ' The typed values are trimmed but not checked, so an empty path or file is accepted here.
        TargetPath = FixPath(Trim(TxtPath.Text))
        TargetFile = Trim(TxtFile.Text)
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
