' Loads the program's settings from CargoSettings.Ini in the program data folder into variables
' that the rest of AllCommonStuff shares. If the file is missing, ReadINIFile first writes a full
' default file with one key=value line per setting and sets a flag to record that it did so. It
' then reopens the file and passes each line, in file order, to AssignValue, which handles the key
' matching. Afterwards it can show a debug message, and it splits the comma-separated
' CentsLitreRates setting into three numeric rates. File number 1 must be free, and sX, N and sX1
' to sX3 are not declared locally, so their values outlive the call.
Imports Microsoft.VisualBasic.FileIO
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts


Partial Module AllCommonStuff


    ''' <summary>
    ''' Run this before any code reads the settings variables, because file values reach them only
    ''' through AssignValue here. The routine takes no arguments and returns nothing, and every
    ''' result lands in shared variables. Errors from FileOpen, LineInput or FileClose are not
    ''' caught here, so a locked or unreadable settings file raises an error to the caller.
    ''' </summary>
    Private Sub ReadINIFile()
        ' Both values are reset on each call, so a second call to ReadINIFile starts clean and
        ' does not keep the flag from an earlier run.
        NoIniFile = 0
        ' The count is only zeroed here, and nothing in this routine increments it.
        IniFileLinesAssigned = 0
        ' The path is built the same way for the existence test, the write and the read, so all
        ' three refer to the same file. Defaults are written only when FileExists reports the file
        ' missing, so an existing file's contents are never overwritten.
        If Not FileExists(FixPath(ProgramDataFolder) & "CargoSettings.Ini", GotError) Then
            ' -1 is the numeric value VB uses for True. It marks that this call created the file,
            ' and nothing later in the routine clears it.
            NoIniFile = -1
            ' OpenMode.Output creates the file. Each PrintLine writes one key=value line, and a
            ' key with nothing after the equals sign gets an empty value. The order of these lines
            ' is the order in which AssignValue receives them during the read below.
            FileOpen(1, FixPath(ProgramDataFolder) & "CargoSettings.Ini", OpenMode.Output)
            PrintLine(1, "AllocateValue=")
            PrintLine(1, "AllocateVolume=")
            PrintLine(1, "APIFileUID=")
            PrintLine(1, "APILocation=")
            PrintLine(1, "APIUserName=")
            PrintLine(1, "APIUserID=")
            PrintLine(1, "APIPassword=")
            PrintLine(1, "APIRemote=")
            PrintLine(1, "APIServerName=")
            PrintLine(1, "BudgetColDiff=")
            PrintLine(1, "CalculatePCSales=-1")
            PrintLine(1, "CarrierIn=Vessel")
            PrintLine(1, "CarrierOut=Truck")
            ' This is the same text the routine falls back to when the setting reads as empty, so
            ' a new file and a blank entry give the same three rates.
            PrintLine(1, "CentsLitreRates=0.85,20,0.53")
            PrintLine(1, "CompanyName=")
            PrintLine(1, "CompanyAbbrev=")
            PrintLine(1, "DateFromKeys=")
            PrintLine(1, "DetailFormat=")
            PrintLine(1, "BudgetPath=")
            PrintLine(1, "BudgetFile=")
            PrintLine(1, "CPSPDPath=")
            PrintLine(1, "CPSPDFile=")
            PrintLine(1, "OutputFilePath=")
            PrintLine(1, "OutputFileName=")
            PrintLine(1, "CurrentYear=")
            PrintLine(1, "ExcelFile=")
            PrintLine(1, "FirstMonth=4")
            PrintLine(1, "HeadingFont=11")
            PrintLine(1, "IncomeAccounts=")
            PrintLine(1, "IncludeAveragess=0")
            PrintLine(1, "IncludeInactiveCustomers=0")
            PrintLine(1, "IncludeInvoices=0")
            PrintLine(1, "IncludeMargins=0")
            PrintLine(1, "IncludeShipVia=0")
            PrintLine(1, "IncludeSales=0")
            PrintLine(1, "IncludeSalesPerson=0")
            PrintLine(1, "IncludeShippingRecords=0")
            PrintLine(1, "BodyFont=9")
            PrintLine(1, "LastFromDate=")
            PrintLine(1, "LastToDate=")
            PrintLine(1, "LastLabelFormatUsed=")
            PrintLine(1, "LeaveExcelClosed=")
            PrintLine(1, "LSLines=58")
            PrintLine(1, "MYDot=0")
            PrintLine(1, "MYDotChoice=")
            PrintLine(1, "NewPageFlag=")
            PrintLine(1, "ODBCMode=")
            PrintLine(1, "ODBCUserID=")
            PrintLine(1, "ODBCPassword=")
            PrintLine(1, "ODBCDataFile=")
            PrintLine(1, "ODBCProduct=")
            PrintLine(1, "ODBCDriver=")
            PrintLine(1, "PercentDecimal)s=0")
            PrintLine(1, "PTLines=68")
            PrintLine(1, "PurchaseOrderMethod=S")
            PrintLine(1, "QtyDecimals=0")
            PrintLine(1, "RetainPW=")
            PrintLine(1, "RunMode=")
            PrintLine(1, "SalesAreMonthly=")
            PrintLine(1, "SavedFormat=AO")
            PrintLine(1, "SavedRange=CMB")
            PrintLine(1, "SavedYear=2016")
            PrintLine(1, "SeparateOrderCols=")
            PrintLine(1, "ShipDirection=IN")
            PrintLine(1, "ShippingTermIn=Shipping")
            PrintLine(1, "ShippingTermOut=Shipping")
            PrintLine(1, "ShowCosts=")
            PrintLine(1, "ShowNoShipments=")
            PrintLine(1, "ShowSupplierItem=")
            PrintLine(1, "SortByGroup=False")
            PrintLine(1, "SortByItem=False")
            PrintLine(1, "SortByLocation=False")
            PrintLine(1, "SortByLocnItem=False")
            PrintLine(1, "SortByJob=False")
            PrintLine(1, "SortByName=False")
            PrintLine(1, "SortByOrder=True")
            PrintLine(1, "SpacesForZeroes=0")
            PrintLine(1, "StockSaleMonths=0")
            PrintLine(1, "SummariseByFranchisee=0")
            PrintLine(1, "SummaryFormat=0")
            PrintLine(1, "Underline=2")
            PrintLine(1, "UnitDefinition=")
            PrintLine(1, "UseInteractive=")
            PrintLine(1, "UseStatic=")
            PrintLine(1, "UseOneShipRecord=")
            PrintLine(1, "UseManyShipRecords=")
            PrintLine(1, "UseMTHValues=")
            PrintLine(1, "UseYTDValues=")
            PrintLine(1, "UseStockAvailable=-1")
            PrintLine(1, "UseStockOnHand=0")
            PrintLine(1, "Userkey=")
            PrintLine(1, "UserName=")
            PrintLine(1, "VolumeFieldNbr=")
            PrintLine(1, "VolumeListNbr=")
            PrintLine(1, "YearStarts=31-03-2016")
            PrintLine(1, "DebugMode=")
            PrintLine(1, "PriorSalesPath=")
            PrintLine(1, "PriorSalesFile=")
            PrintLine(1, "PurchImportPath=")
            PrintLine(1, "PurchImportFile=")
            PrintLine(1, "ShippingPath=")
            PrintLine(1, "ShippingFile=")
            ' The file must be closed before it is reopened for input on the same number 1,
            ' because opening a number that is still in use raises a run-time error.
            FileClose(1)
        End If

        ' Reading always happens, whether the file already existed or was just written. The reads
        ' below are a fixed sequence of 107 identical guarded steps, and each one checks EOF
        ' first, so a shorter file simply stops supplying lines. Any lines after the 107th are
        ' left unread. The default file has 102 lines, so all of them are read.
        FileOpen(1, FixPath(ProgramDataFolder) & "CargoSettings.Ini", OpenMode.Input)
        If Not EOF(1) Then
            ' LineInput returns one line without its line ending, stores it in the shared sX, and
            ' AssignValue receives the whole line, so separating the key from the value is up to
            ' AssignValue. Lines arrive in file order, so if a key appears twice AssignValue sees
            ' both, the later one last.
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        ' The number of these blocks, not the length of the file, sets how many settings are read.
        ' Adding a setting as a new line at the end of the file only takes effect if a block
        ' exists to read that line.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        ' This is the last read step, so the 107th line, if present, is the final one passed to
        ' AssignValue.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If
        ' Closing frees file number 1 for other code. It runs whether or not EOF was reached, and
        ' any unread lines are discarded along with the handle.
        FileClose(1)

        ' The message appears only when DebugMode holds the text ON after the lines have been
        ' assigned. The message box blocks until the user dismisses it.
        If DebugMode = "ON" Then MsgBox("Read Ini file", MsgBoxStyle.Information)

        ' Because sX is shared state, it holds the ShippingFile setting after this routine
        ' returns, not the last line read.
        sX = ShippingFile

        ' An empty setting falls back to the same default written into a new file, so the split
        ' below always has text to work on.
        If CentsLitreRates = "" Then CentsLitreRates = "0.85,20,0.53"
        ' The string is consumed from the left. Each field is cut at the first comma and the
        ' remainder is kept, so the fields become CentsLessLimit, CentsLimit and CentsOverLimit in
        ' that order. With 0.85,20,0.53 the first comma is at position 5, so Left gives 0.85 and
        ' Mid from position 6 leaves 20,0.53. The next comma is at position 3, so Left gives 20
        ' and Mid leaves 0.53, which becomes CentsOverLimit.
        N = InStr(CentsLitreRates, ",")
        ' InStr returns 0 when there is no comma. In that case none of the three rates is
        ' assigned, they keep whatever they held before, and CentsLitreRates stays as it is.
        If N > 0 Then
            sX1 = Left(CentsLitreRates, N - 1)
            ' Val reads the leading numeric text, using a period as the decimal point, and returns
            ' 0 when the field does not start with a number. A non-numeric field therefore gives a
            ' zero rate rather than an error.
            CentsLessLimit = Val(sX1)
            ' This overwrites the setting itself. After the routine, CentsLitreRates holds only
            ' the text after the last comma processed (0.53 for the default), not the full
            ' three-part string.
            CentsLitreRates = Mid(CentsLitreRates, N + 1)
            N = InStr(CentsLitreRates, ",")
            ' With only one comma, for example 0.85,20, CentsLessLimit is set, CentsLimit and
            ' CentsOverLimit are left as they were, and CentsLitreRates ends as 20.
            If N > 0 Then
                sX2 = Left(CentsLitreRates, N - 1)
                CentsLimit = Val(sX2)
                CentsLitreRates = Mid(CentsLitreRates, N + 1)
                ' Everything after the second comma goes to Val, so extra fields are ignored. For
                ' example, with 0.85,20,0.53,1, Val stops at the third comma and gives 0.53.
                sX3 = CentsLitreRates
                CentsOverLimit = Val(sX3)
            End If
        End If


    End Sub

End Module
