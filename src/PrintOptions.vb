''' <summary>
''' The output of a report: an Excel file, a PDF file, the printer or a print preview. The report
''' is always built as a workbook; CloseOutputFile turns it into the chosen output. Cancel leaves
''' ExitOkay False, so the calling filter form stays open.
''' </summary>
Public Class PrintOptions

    Private Sub PrintOptions_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Me.Visible Then Exit Sub
        ExitOkay = False
        Select Case OutputFileAction
            Case "PDF" : OptPDF.Checked = True
            Case "PRINTER" : OptPrinter.Checked = True
            Case "PREVIEW" : OptPreview.Checked = True
            Case Else : OptExcel.Checked = True
        End Select
        ChkKeepExcel.Checked = (KeepExcelFile <> 0)
        ChkKeepExcel.Enabled = Not OptExcel.Checked
    End Sub

    Private Sub OptExcel_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptExcel.CheckedChanged
        ChkKeepExcel.Enabled = Not OptExcel.Checked
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        If OptPDF.Checked Then
            OutputFileAction = "PDF"
        ElseIf OptPrinter.Checked Then
            OutputFileAction = "PRINTER"
        ElseIf OptPreview.Checked Then
            OutputFileAction = "PREVIEW"
        Else
            OutputFileAction = "EXCEL"
        End If
        KeepExcelFile = If(ChkKeepExcel.Checked And Not OptExcel.Checked, -1, 0)
        ' The printing is done from the workbook, not through the printer device.
        OutputFileType = "EXCEL"
        PrintToFile = -1
        PrintToPrinter = 0
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
