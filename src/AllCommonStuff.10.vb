' Finishes a report run by closing the output file, telling the user about it and, if wanted,
' opening it. MainWrapup hides the progress window and then closes the output: an Excel workbook
' goes through CloseOutputFile, and any other file is closed directly. It then reports the file
' and reopens it in Excel or the default viewer. CloseOutputFile saves the workbook, then exports,
' prints or previews it, and releases the Excel COM objects. On a save error it hands cleanup to
' QuitExcelAfterFailedSave. Module-level fields such as OutputFileAction, OutputFileName and iRslt
' carry state between these steps.
Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Module AllCommonStuff

    Public Sub MainWrapup()
        Dim s As String = ""
        BodyFont = 9
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
        ' With no path or name, OutputFileType is cleared, so only a CSV file can still enter the
        ' block below.
        If OutputFilePath = "" Or OutputFileName = "" Then OutputFileType = ""
        If PrintToFile And (OutputFileType = "EXCEL" Or CSVFile = True Or OutputFileType = "TAB") Then
            If OutputFileType = "EXCEL" Then
                XLRow += 1
                CloseOutputFile(XLAPP, XLWB, XLWS, OutputFilePath, OutputFileName, iRslt)
            Else
                ' FileClose with no arguments closes every file opened with FileOpen; iRslt = -1
                ' is VB's True and marks success.
                FileClose()
                iRslt = -1
            End If
            ' Printer and preview output end here without a message, but QuickEnd still clears the
            ' path and name.
            If OutputFileAction = "PRINTER" Or OutputFileAction = "PREVIEW" Then GoTo QuickEnd
            If OutputFileAction = "EXCEL" Then sX1 = "An Excel"
            If OutputFileAction = "PDF" Then sX1 = "A PDF"
            If OutputFileAction = "TXT" Then sX1 = "A Text"
            If CSVFile = True Then
                sX1 = "A CSV"
                If OutputFileExtension = "" Then OutputFileExtension = ".CSV"
            End If
            ' iRslt is -1 on success and 0 otherwise, so the bitwise And with SomethingPrinted
            ' works as a logical test.
            If iRslt And SomethingPrinted Then
                sX = sX1 & " file has been created as follows:" & vbCrLf & vbCrLf
                sX = sX & "File Name   " & OutputFileName & vbCrLf & vbCrLf
                sX = sX & "Folder         " & OutputFilePath & vbCrLf & vbCrLf
                iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly, "Data File Created")
            End If
            If OutputFileAction = "EXCEL" And SomethingPrinted And iRslt Then
                If Not LeaveExcelClosed Then
                    XLAPP = New Microsoft.Office.Interop.Excel.Application
                    ' OutputFileName already carries the extension added by CloseOutputFile, so
                    ' this opens the saved workbook.
                    XLWB = XLAPP.Workbooks.Open(OutputFilePath & OutputFileName)
                    XLWS = XLWB.Worksheets(1)
                    XLAPP.Visible = True
                End If
            End If
            If OutputFileAction = "PDF" And SomethingPrinted And iRslt Then
                If Not LeaveExcelClosed Then
                    Process.Start(OutputFilePath & OutputFileName)
                End If
            End If
        End If
QuickEnd:
        CSVFile = False
        OutputFilePath = ""
        OutputFileName = ""
    End Sub

    Public Sub CloseOutputFile(ByRef XLAPP As Object, ByRef XLWB As Object, ByRef XLWS As Object, ByRef OutputFilePath As String, ByRef OutputFileName As String, ByRef iRslt As Short)
        On Error GoTo BumPFileSave
        Dim ObjWB As Microsoft.Office.Interop.Excel.Workbook
        ObjWB = XLWB
        ' Starting at 0 means an error jump leaves the result as failure.
        iRslt = 0
        ' Drops everything from the last dot, so "Report.v2.xlsx" becomes "Report.v2".
        N = InStrRev(OutputFileName, ".")
        If N > 0 Then OutputFileName = Left(OutputFileName, N - 1)
        If Excel2003 Then OutputFileExtension = ".XLS" Else OutputFileExtension = ".XLSX"
        ExcelExtension = OutputFileExtension
        sX = ExcelExtension
        ' Deleting the old file first means SaveAs writes to a path that no longer exists.
        If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName & OutputFileExtension) Then
            Kill(OutputFilePath & OutputFileName & OutputFileExtension)
        End If
        XLWB.SaveAs(OutputFilePath & OutputFileName & OutputFileExtension)
        ' Any action other than PDF, PRINTER or PREVIEW becomes EXCEL, and that decides below
        ' whether the workbook is kept.
        If OutputFileAction <> "PDF" And OutputFileAction <> "PRINTER" And OutputFileAction <> "PREVIEW" Then OutputFileAction = "EXCEL"
        If OutputFileAction = "PDF" Then
            OutputFileExtension = ".PDF"
            ObjWB.ExportAsFixedFormat(
                        Type:=XlFixedFormatType.xlTypePDF,
                        Filename:=OutputFilePath & OutputFileName & OutputFileExtension)
        End If
        If OutputFileAction = "PRINTER" Then
            ObjWB.PrintOut()
        End If
        If OutputFileAction = "PREVIEW" Then
            ObjWB.PrintPreview()
        End If
        ' Worksheets and the workbook are released before Excel quits, and the application object
        ' is released last.
        XLWB.Close()
        ReleaseExcelObject(XLWS)
        If XLWS2 IsNot Nothing Then ReleaseExcelObject(XLWS2) : XLWS2 = Nothing
        ReleaseExcelObject(XLWB)
        XLWS = Nothing
        XLWB = Nothing
        XLAPP.Quit()
        ReleaseExcelObject(XLAPP)
        XLAPP = Nothing
        ExcelFileOpen = 0
        iRslt = -1
        ' Only the EXCEL action keeps the workbook. Otherwise it is deleted unless KeepExcelFile
        ' is set, using ExcelExtension because OutputFileExtension may now be ".PDF".
        If OutputFileAction = "EXCEL" Then
        Else
            If Not KeepExcelFile Then
                If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName & ExcelExtension) Then
                    Kill(OutputFilePath & OutputFileName & ExcelExtension)
                End If
            End If
            KeepExcelFile = 0
        End If
        ' For example, "Report.v2.xlsx" exported as PDF ends as "Report.v2.PDF".
        OutputFileName = OutputFileName & OutputFileExtension
        Exit Sub

BumPFileSave:
        Select Case Err.Number
            ' Error 1004 is reported as a cancelled save.
            Case 1004
                sTxt = "Excel file Save has been cancelled"
            Case Else
                sTxt = "An error has occurred - " & Err.Description
        End Select
        sHdg = "Saving Excel file"
        iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, sHdg)
        ExcelFile = 0
        ' Excel is quit only when it is not visible; a visible instance stays open for the user.
        If ExcelNotVisible Then QuitExcelAfterFailedSave(XLAPP, XLWB, XLWS)
    End Sub

    Private Sub QuitExcelAfterFailedSave(ByRef XLAPP As Object, ByRef XLWB As Object, ByRef XLWS As Object)
        Try
            ' Each cleanup step has its own Try so that a failing Close still lets Quit run;
            ' Close(False) discards changes without prompting.
            If XLWB IsNot Nothing Then XLWB.Close(False)
        Catch
        End Try
        Try
            If XLAPP IsNot Nothing Then
                XLAPP.Quit()
                ReleaseExcelObject(XLAPP)
            End If
        Catch
        End Try
        ' The references and ExcelFileOpen are cleared even if Close or Quit failed.
        XLWS = Nothing
        XLWS2 = Nothing
        XLWB = Nothing
        XLAPP = Nothing
        ExcelFileOpen = 0
    End Sub

    ''' <summary>
    ''' Releases an Excel object when it is a COM object; Marshal.ReleaseComObject refuses any other
    ''' object (such as Excel's stand-in under Mono) with an ArgumentException.
    ''' </summary>
    Public Sub ReleaseExcelObject(ByVal XLObject As Object)
        If Runtime.InteropServices.Marshal.IsComObject(XLObject) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLObject)
    End Sub

End Module
