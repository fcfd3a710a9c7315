Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports Excel = Microsoft.Office.Interop.Excel

Partial Module CommonRoutines

    ''' <summary>
    ''' Loads the company file's currencies into CurrencyUID/Code/Name/Rate/Symbol, 1 to
    ''' TotCurrencySub, for FilterCurrency and GetCurrencyValues.
    ''' </summary>
    Public Sub ReadCurrencies()
        Dim AllCurrencies As List(Of Currency)
        Try
            AllCurrencies = ReadAllPages(New CurrencyService(APIConfig, Nothing, APITokens), "")
        Catch ex As Exception
            iMsgR = MsgBox("No Currencies found")
            Okay = False
            Exit Sub
        End Try
        TotCurrencySub = AllCurrencies.Count
        MaxCurrencySub = TotCurrencySub
        ReDim CurrencyUID(TotCurrencySub), CurrencyCode(TotCurrencySub), CurrencyName(TotCurrencySub), CurrencyRate(TotCurrencySub), CurrencySymbol(TotCurrencySub)
        For CurrencySub = 1 To TotCurrencySub
            With AllCurrencies(CurrencySub - 1)
                CurrencyUID(CurrencySub) = .UID.ToString
                CurrencyCode(CurrencySub) = .Code
                CurrencyName(CurrencySub) = .CurrencyName
                CurrencyRate(CurrencySub) = .ExchangeRate
                CurrencySymbol(CurrencySub) = .CurrencySymbol
            End With
        Next
    End Sub

    ''' <summary>
    ''' Every record that the query selects, following the pages to the end. Failures are thrown.
    ''' </summary>
    Friend Function ReadAllPages(Of T)(ByVal Service As ReadableRangeService(Of T), ByVal sQuery As String) As List(Of T)
        Dim Records As New List(Of T)
        Dim Page As PagedCollection(Of T) = Service.GetRange(APIDataFile, sQuery, APICredentials)
        Records.AddRange(Page.Items)
        Do While Page.NextPageLink IsNot Nothing
            Page = Service.GetRange(APIDataFile, Page.NextPageLink.Query, APICredentials)
            Records.AddRange(Page.Items)
        Loop
        Return Records
    End Function

    ' ---- Steps shared by the sales and purchase reports (SALECRY, SALEITM, PRCHCRY, PRCHITM, PRCHDTL, PRCHSUM) ----

    ''' <summary>
    ''' Asks the report's date range (by month, or typed when DatefromKeys) and sets the report
    ''' dates from it. False when the dialog is cancelled.
    ''' </summary>
    Friend Function AskReportDates() As Boolean
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            DateRangeMth.Dispose()
        Else
            DateRange.ShowDialog()
            DateRange.Dispose()
        End If
        If Not ExitOkay Or EscapeKeyPressed Then
            MainWrapup()
            Return False
        End If
        sFromDate = FromDateX
        sToDate = ToDateX
        sStartFY = StartFinancialYear
        sEndFY = EndFinancialYear
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)
        Return True
    End Function

    ''' <summary>
    ''' Reads the suppliers once (ArySupplUID and ArySupplName, by UID). False when that fails or is
    ''' cancelled.
    ''' </summary>
    Friend Function ReadReportSuppliers() As Boolean
        If Not SuppliersHaveBeenReadByID Then ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
        If Not SuppliersHaveBeenReadByID Then MainWrapup()
        Return SuppliersHaveBeenReadByID
    End Function

    ''' <summary>
    ''' Shows FilterTickBoxes with the entries the caller put in its list, all ticked; for the key
    ''' sKey it marks the ticked ones in AryTBItemSelected(0 To LastSub). FilterTickBoxes refuses OK
    ''' with nothing ticked; False when cancelled.
    ''' </summary>
    Friend Function AskTickedEntries(ByVal sWhat As String, ByVal sKey As String, ByVal LastSub As Integer) As Boolean
        FilterTickBoxes.Text = sWhat
        FilterTickBoxes.LblHeading.Text = "Select your " & sWhat
        FilterTickBoxes.CurrentArray = sKey
        For Entry As Integer = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(Entry, True)
        Next
        ReDim AryTBItemSelected(LastSub)
        FilterTickBoxes.ShowDialog()
        If Not ExitOkay Then
            MainWrapup()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Asks for the output file, opens the workbook and writes the report heading across columns
    ''' A to sLastCol. False when the file is not chosen.
    ''' </summary>
    Friend Function StartReportSheet(ByVal sTitle As String, ByVal sLastCol As String) As Boolean
        OutputFileType = "EXCEL"
        GetOutputFileName(ExitOkay, OutputFileType)
        If Not ExitOkay Then
            MainWrapup()
            Return False
        End If
        PrintToPrinter = 0
        PrintToFile = True
        ExcelFile = True
        ExcelOutputFile = True
        OpenExcelFile(XLAPP, XLWB, XLWS, "P")
        XLRow = 1
        PageNbr = 0
        NewPage = 0
        NeedHdg = True
        PrtCancelled = 0
        ShowPrtDialog = 0
        SomethingPrinted = 0
        HdgText = sTitle
        HdgText2 = ""
        MergeCols = "A" & sLastCol
        sRightCol = sLastCol
        ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, XLRow, PrnCopies, PrtCancelled)
        Return Not PrtCancelled
    End Function

    ''' <summary>
    ''' Writes Values into columns A, B, ... of XLRow and moves to the next row; Decimal values get
    ''' the money format. sStyle "H" makes a bold heading row underlined, "T" a bold total row.
    ''' </summary>
    Friend Sub PutReportRow(ByVal sStyle As String, ByVal ParamArray Values() As Object)
        For Col As Integer = 1 To Values.Length
            If TypeOf Values(Col - 1) Is Decimal Then XLWS.Cells(XLRow, Col).NumberFormat = "#,##0.00"
            ' The leading apostrophe keeps texts such as numbers and dates as they are.
            If TypeOf Values(Col - 1) Is String AndAlso Values(Col - 1) <> "" Then Values(Col - 1) = "'" & Values(Col - 1)
            XLWS.Cells(XLRow, Col).Value = Values(Col - 1)
        Next
        If sStyle <> "" Then XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        If sStyle = "H" Then XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
        XLRow += 1
        TotLines += 1
        SomethingPrinted = True
    End Sub

    ''' <summary>
    ''' In Demo mode a report stops after 30 lines unless Lorlaro is set: writes the notice and
    ''' cancels the rest of the printing.
    ''' </summary>
    Friend Function DemoLimitReached() As Boolean
        If RunMode = "Demo" And TotLines > 30 And Not Lorlaro Then
            XLWS.Cells(XLRow, "A").Value = sCeasePrinting
            XLRow += 1
            PrtCancelled = True
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fills a combo with the names of the custom lists of one type ("C", "I" or "S") and selects
    ''' sCurrent, or else the first name.
    ''' </summary>
    Friend Sub FillListNames(ByVal Cmb As System.Windows.Forms.ComboBox, ByVal sType As String, ByVal sCurrent As String)
        Dim ListSub As Integer
        Cmb.Items.Clear()
        For ListSub = 1 To TotListSub
            If CustomListType(ListSub) = sType AndAlso CustomListName(ListSub) <> "" AndAlso Not Cmb.Items.Contains(CustomListName(ListSub)) Then Cmb.Items.Add(CustomListName(ListSub))
        Next ListSub
        If sCurrent <> "" AndAlso Cmb.Items.Contains(sCurrent) Then
            Cmb.SelectedItem = sCurrent
        ElseIf Cmb.Items.Count > 0 Then
            Cmb.SelectedIndex = 0
        End If
    End Sub

End Module
