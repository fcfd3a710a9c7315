Imports ZXing

Module ReportITMLBL
    Dim LblText(15, 5) As String, LblCode() As String, LblName() As String, LblCtgy() As String
    Dim AryTBItemCode() As String                ' table of Item Codes
    Dim CustomListNbr As Integer
    Dim LabelsWaiting As Integer, ListID As Long
    Dim FormRows As Integer, GotPrinter As Integer
    Dim NextExcelColumn As Short, NextExcelRow As Short
    Dim iCol As Integer, iRow As Integer, iSomeAdded As Integer
    Dim LblNbr As Integer, NbrAdded As Integer, NbrBlankLbls As Integer, NeedToLoadText As Integer
    Dim PrevTop As Single, RowsPrinted As Integer

    Public Sub PrintItemLabels(ByVal RptNo As Object)
        Dim writer As New ZXing.BarcodeWriter()
        writer.Format = ZXing.BarcodeFormat.CODE_128
        Dim ItemSub As Integer
        Dim Nbr As Integer = 0

        ReDim AryTBItemSelected(Nbr)
        ReDim LblCode(AllCommonStuff.LblsPerRow)
        ReDim LblName(AllCommonStuff.LblsPerRow)
        ReDim LblCtgy(AllCommonStuff.LblsPerRow)
        ReDim LblText(15, 5)

        If AllCommonStuff.LblsPerRow = 0 Then
            ' Initialise the Label settings to Cheap Labels...just in case we've crashed, and then, not had time to set them
            AllCommonStuff.LblFontSize = 11
            AllCommonStuff.LblsPerRow = 2
            AllCommonStuff.LblsPerCol = 8
            AllCommonStuff.LblLeftMargin = 1
            AllCommonStuff.LblTopMargin = 1
            AllCommonStuff.LblHeight = 4
            AllCommonStuff.LblWidth = 6
        End If
        ' Caps keep labels within LblText(15, 5), which allows at most 5 labels across and 15
        ' down.
        If AllCommonStuff.LblsPerRow > 5 Then AllCommonStuff.LblsPerRow = 5
        If AllCommonStuff.LblsPerCol > 15 Then AllCommonStuff.LblsPerCol = 15
        ' A zero font size or left margin would be unusable, so defaults replace them.
        If AllCommonStuff.LblFontSize = 0 Then AllCommonStuff.LblFontSize = 11
        If AllCommonStuff.LblLeftMargin = 0 Then AllCommonStuff.LblLeftMargin = 5

        GotPrinter = 0

        AllCommonStuff.ItemSub = 0
        AllCommonStuff.RptItemCodeLen = 15 : AllCommonStuff.RptItemNameLen = 25
        LabelsWaiting = 0

        AllCommonStuff.LabelSetupValuesChecked = 0
        LblNbr = 0 : NbrAdded = 0

        AllCommonStuff.NoMore = 0 : AllCommonStuff.NeedHdg = 0 : AllCommonStuff.NewPage = 0

        AllCommonStuff.NoPageNbr = -1
        AllCommonStuff.PrtCancelled = 0
        iRow = 0 : RowsPrinted = 0
        AllCommonStuff.ShowPrtDialog = -1
        AllCommonStuff.SomethingPrinted = 0

        AllCommonStuff.TotLines = 0
        AllCommonStuff.RptLines = AllCommonStuff.PTLines
        AllCommonStuff.PrnOrient = 1
        ' A LabelOrientation of "L" sets PrnOrient to 2; any other value leaves it at 1.
        If Preferences.LabelOrientation = "L" Then AllCommonStuff.PrnOrient = 2

        AllCommonStuff.sX = Date.Today.ToString("dd/MM/yyyy")
        ' sTodaysDate keeps the dd/MM/yyyy form; TodayFlipped takes sX after FlipDateNZ has been
        ' applied.
        AllCommonStuff.sTodaysDate = AllCommonStuff.sX : AllCommonStuff.FlipDateNZ(AllCommonStuff.sX) : AllCommonStuff.TodayFlipped = AllCommonStuff.sX
        AllCommonStuff.InventoryOnly = False
        ' if we haven't refreshed the item data today, then we will have to do it here....much the same for all reports
        If AllCommonStuff.FullItemsHaveBeenRead = False Then
            AllCommonStuff.LongestItemCode = 0 : AllCommonStuff.LongestItemName = 0
            ' The item read repeats while TimeOutError is set. Escape or a cleared ExitOkay leaves
            ' the sub without reaching MainWrapup.
            Do
                ReadItemsByID(ItemSub, AllCommonStuff.TotItemSub)
                If AllCommonStuff.EscapeKeyPressed = True Or AllCommonStuff.ExitOkay = False Then Exit Sub
                If Not AllCommonStuff.TimeOutError Then Exit Do
            Loop
        End If

        ' With no items there is nothing to label, so the user is told and MainWrapup runs before
        ' leaving.
        If AllCommonStuff.TotItemSub = 0 Then
            AllCommonStuff.sTxt = "No Items found in the data file" : AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sTxt, MsgBoxStyle.OkOnly, "No data for report") : MainWrapup()
            Exit Sub
        Else
            Nbr = AllCommonStuff.TotItemSub
            ' ReDim without Preserve clears earlier codes and selections and gives Nbr + 1
            ' elements, indexes 0 to Nbr.
            ReDim AryTBItemCode(Nbr)
            ReDim AryTBItemSelected(Nbr)

            ' doesn't do anything here, but we need to have called the subs
            FilterLBLSkip.ShowDialog()

            If AllCommonStuff.ExitOkay = False Then Exit Sub

            ' lets get all the info we need for the Excel workbook...if required
            AllCommonStuff.OutputFileType = "EXCEL" : AllCommonStuff.GetOutputFileName(AllCommonStuff.ExitOkay, AllCommonStuff.OutputFileType)
            ' If no output file is chosen, the sub leaves before Excel is opened or the label form
            ' is shown.
            If AllCommonStuff.ExitOkay = True Then
                AllCommonStuff.ExcelFile = -1 : AllCommonStuff.ExcelOutputFile = True
            Else
                Exit Sub
            End If

            ' if there's a excel template file to use we'll need to open it
            AllCommonStuff.OpenExcelFile(AllCommonStuff.XLAPP, AllCommonStuff.XLWB, AllCommonStuff.XLWS, "P")

            AllCommonStuff.XLRow = 1
            ' so any output will go to the excel file
            AllCommonStuff.ExcelFile = -1

            AllCommonStuff.ShowPrtDialog = 0
            LabelForm.ShowDialog()
            ' Disposing the default form instance means the next use gets a fresh form.
            LabelForm.Dispose()

            MainWrapup()
        End If

    End Sub

End Module
