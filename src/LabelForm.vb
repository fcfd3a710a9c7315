''' <summary>
''' Label layout and label output for PrintItemLabels. The layout (labels across and down,
''' margins, label size in cm, font) is kept per format in LabelSettings1..4.Txt through
''' ReadLabelFile1..4 and WriteLabelFile1..4. On Print the chosen items' labels (item code, name,
''' category and a CODE_128 barcode picture) are laid into the worksheet XLWS that PrintItemLabels
''' opened, after LabelsToSkip empty labels; PrintItemLabels then saves or prints it through
''' MainWrapup.
''' </summary>
Public Class LabelForm
    ''' <summary>
    ''' Text rows (code, name, category) and barcode rows of one label.
    ''' </summary>
    Private Const TextRows As Integer = 3
    Private Const BarRows As Integer = 2
    ''' <summary>
    ''' Excel's default row: 15 points, about 0.529 cm.
    ''' </summary>
    Private Const RowPoints As Single = 15
    Private Const CmPerRow As Single = 0.529
    ''' <summary>
    ''' LabelsPerItem as FilterLBLSkip set it; reading a settings file would replace it.
    ''' </summary>
    Private ChosenPerItem As Short

    Private Sub LabelForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim N As Integer

        ChosenPerItem = LabelsPerItem
        CmbFormat.Items.Clear()
        For N = 1 To 4
            CmbFormat.Items.Add("Format " & N)
        Next N
        N = LastLabelFormatUsed
        If N < 1 Or N > 4 Then N = 1
        ' Choosing the format reads its settings file (CmbFormat_SelectedIndexChanged).
        CmbFormat.SelectedIndex = N - 1

        If Preferences.LabelOrientation = "L" Then OptLandscape.Checked = True Else OptPortrait.Checked = True
        ChkPrint.Checked = False
    End Sub

    Private Sub CmbFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbFormat.SelectedIndexChanged
        Select Case CmbFormat.SelectedIndex + 1
            Case 1 : ReadLabelFile1()
            Case 2 : ReadLabelFile2()
            Case 3 : ReadLabelFile3()
            Case 4 : ReadLabelFile4()
        End Select
        LabelsPerItem = ChosenPerItem
        TxtName.Text = LabelFormatName
        NudAcross.Value = Math.Min(Math.Max(CInt(LblsPerRow), 1), 5)
        NudDown.Value = Math.Min(Math.Max(CInt(LblsPerCol), 1), 15)
        TxtTopMargin.Text = CStr(LblTopMargin)
        TxtLeftMargin.Text = CStr(LblLeftMargin)
        TxtWidth.Text = CStr(LblWidth)
        TxtHeight.Text = CStr(LblHeight)
        NudFont.Value = Math.Min(Math.Max(CInt(LblFontSize), 6), 36)
        ChkBold.Checked = (LblFontBold <> 0)
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim FormatNbr As Short = CShort(CmbFormat.SelectedIndex + 1)

        ' The dialog stays open until every size is a number and the label has a size.
        If Not (IsNumeric(TxtTopMargin.Text) And IsNumeric(TxtLeftMargin.Text) And IsNumeric(TxtWidth.Text) And IsNumeric(TxtHeight.Text)) Then
            iMsgR = MsgBox("Please enter the margins and label sizes in cm", MsgBoxStyle.OkOnly, "Label sizes")
            Exit Sub
        End If
        If CSng(TxtWidth.Text) <= 0 Or CSng(TxtHeight.Text) <= 0 Or CSng(TxtTopMargin.Text) < 0 Or CSng(TxtLeftMargin.Text) < 0 Then
            iMsgR = MsgBox("Please enter the margins and label sizes in cm", MsgBoxStyle.OkOnly, "Label sizes")
            Exit Sub
        End If

        LabelFormatName = Trim(TxtName.Text)
        LblsPerRow = CShort(NudAcross.Value)
        LblsPerCol = CShort(NudDown.Value)
        LblTopMargin = CSng(TxtTopMargin.Text)
        LblLeftMargin = CSng(TxtLeftMargin.Text)
        LblWidth = CSng(TxtWidth.Text)
        LblHeight = CSng(TxtHeight.Text)
        LblFontSize = CShort(NudFont.Value)
        LblFontBold = CShort(ChkBold.Checked)

        ' The layout is kept in this format's settings file and used again at the next run.
        LabelFormat = FormatNbr
        LabelFileOpen = FormatNbr
        LastLabelFormatUsed = FormatNbr
        Select Case FormatNbr
            Case 1 : WriteLabelFile1()
            Case 2 : WriteLabelFile2()
            Case 3 : WriteLabelFile3()
            Case 4 : WriteLabelFile4()
        End Select

        If OptLandscape.Checked Then
            Preferences.LabelOrientation = "L"
            PrnOrient = 2
        Else
            Preferences.LabelOrientation = "P"
            PrnOrient = 1
        End If
        ' MainWrapup prints the workbook for PRINTER; KeepExcelFile keeps the label workbook too.
        If ChkPrint.Checked Then
            OutputFileAction = "PRINTER"
            KeepExcelFile = -1
        Else
            OutputFileAction = "EXCEL"
        End If

        LayOutLabels()

        ExitOkay = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Excel column width (characters of 7 pixels plus 5 pixels padding) for a width in cm.
    ''' </summary>
    Private Function CmToChars(ByVal Cm As Single) As Single
        Dim Chars As Single = (Cm * 37.8F - 5) / 7
        If Chars < 0.5F Then Chars = 0.5F
        Return CSng(Math.Round(Chars, 1))
    End Function

    ''' <summary>
    ''' Writes one label block per chosen item (LabelsPerItem times each), left to right and top
    ''' to bottom, LblsPerRow across and LblsPerCol down a page, after LabelsToSkip empty blocks.
    ''' Column A is the left margin, one column per label across, and the top margin and label
    ''' height are whole rows of 15 points.
    ''' </summary>
    Private Sub LayOutLabels()
        Dim ItemSub, Copy, Col, Row, N As Integer
        Dim Position, PageNo, PlaceOnPage, BreaksAdded, LastRowUsed As Integer
        Dim RowsPerLabel, TopRows, PageRows, PerPage, FirstRow As Integer
        Dim LeftPt, TopPt, WidthPt As Single
        Dim sCode, sPicFile As String
        Dim ColPoints(LblsPerRow + 1) As Single
        Dim Sheet As Object

        RowsPerLabel = Math.Max(TextRows + BarRows, CInt(Math.Round(LblHeight / CmPerRow)))
        TopRows = Math.Max(0, CInt(Math.Round(LblTopMargin / CmPerRow)))
        PageRows = TopRows + LblsPerCol * RowsPerLabel
        PerPage = LblsPerRow * LblsPerCol
        FirstRow = XLRow
        LastRowUsed = FirstRow

        If PrnOrient = 2 Then
            XLWS.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
        Else
            XLWS.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
        End If

        ' Column widths, and each column's width in points (0.75 points a pixel) to place the
        ' barcode pictures.
        XLWS.Cells(FirstRow, 1).ColumnWidth = CmToChars(LblLeftMargin)
        ColPoints(1) = (CmToChars(LblLeftMargin) * 7 + 5) * 0.75F
        For Col = 2 To LblsPerRow + 1
            XLWS.Cells(FirstRow, Col).ColumnWidth = CmToChars(LblWidth)
            ColPoints(Col) = (CmToChars(LblWidth) * 7 + 5) * 0.75F
        Next Col

        ' The BarcodeWriter gives a bitmap, saved as a picture file for the worksheet.
        Dim Writer As New ZXing.BarcodeWriter()
        Writer.Format = ZXing.BarcodeFormat.CODE_128
        Writer.Options = New ZXing.Common.EncodingOptions With {.Height = 40, .Width = 160, .Margin = 0, .PureBarcode = True}
        Dim sPicFolder As String = IO.Path.Combine(IO.Path.GetTempPath(), "CargoLabels")
        IO.Directory.CreateDirectory(sPicFolder)
        Sheet = XLWS

        Position = LabelsToSkip
        BreaksAdded = 0
        For ItemSub = 1 To TotItemSub
            If AryTBItemSelected(ItemSub) = 0 Then Continue For
            For Copy = 1 To Math.Max(1, CInt(LabelsPerItem))
                PageNo = Position \ PerPage
                PlaceOnPage = Position Mod PerPage
                ' Each new page of labels starts after a page break.
                Do While BreaksAdded < PageNo
                    BreaksAdded += 1
                    XLWS.HPageBreaks.Add(XLWS.Cells(FirstRow + BreaksAdded * PageRows, 1))
                Loop
                Row = FirstRow + PageNo * PageRows + TopRows + (PlaceOnPage \ LblsPerRow) * RowsPerLabel
                Col = 2 + PlaceOnPage Mod LblsPerRow

                sCode = ItemCode(ItemSub)
                XLWS.Cells(Row, Col).Value = sCode
                XLWS.Cells(Row, Col).Font.Bold = (LblFontBold <> 0)
                XLWS.Cells(Row + 1, Col).Value = ItemName(ItemSub)
                XLWS.Cells(Row + 2, Col).Value = ItemList1Text(ItemSub)
                For N = 0 To TextRows - 1
                    XLWS.Cells(Row + N, Col).Font.Size = LblFontSize
                Next N

                If sCode <> "" Then
                    sPicFile = IO.Path.Combine(sPicFolder, "Label" & ItemSub & ".png")
                    Using Bmp As System.Drawing.Bitmap = Writer.Write(sCode)
                        Bmp.Save(sPicFile, System.Drawing.Imaging.ImageFormat.Png)
                    End Using
                    LeftPt = 0
                    For N = 1 To Col - 1
                        LeftPt += ColPoints(N)
                    Next N
                    TopPt = (Row + TextRows - 1) * RowPoints
                    WidthPt = Math.Min(ColPoints(Col) - 4, 120)
                    ' Late bound: Shapes.AddPicture(file, link, save with document, left, top,
                    ' width, height) in points.
                    Sheet.Shapes.AddPicture(sPicFile, False, True, LeftPt + 2, TopPt + 1, WidthPt, BarRows * RowPoints - 2)
                End If

                LastRowUsed = Math.Max(LastRowUsed, Row + RowsPerLabel - 1)
                SomethingPrinted = True
                Position += 1
            Next Copy
        Next ItemSub
        XLRow = LastRowUsed + 1
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
