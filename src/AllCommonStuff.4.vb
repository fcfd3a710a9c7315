' Loads program settings and label-format settings into module-wide variables. AssignValue takes
' one "name=value" line at a time, splits it at the first equals sign and stores the value in the
' matching setting, converting numeric settings with Val and the API password with Decrypt.
' ReadLabelFile1 to ReadLabelFile4 each handle one LabelSettingsN.Txt file in ProgramDataFolder:
' they create it with default lines when it is missing, initialise the label settings, read the
' file back through file number 1, and then record which format is loaded in LabelFileOpen and
' LabelFormat. All of them use file number 1 and module variables, so their calls must not overlap
' with other use of that file number.
Imports System.Diagnostics.Debug
Imports Microsoft.Office.Interop
Imports CargoManager.MYOBODBC
Imports System.Guid
Imports System.Runtime.Serialization.Formatters
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Data.Odbc.OdbcCommand
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions.Regex


Partial Module AllCommonStuff


    ''' <summary>
    ''' Expects sX to hold one setting line that contains "=". N, sParameter and sValue are not
    ''' declared here, so each call overwrites their outer values. Example: "QtyDecimals=2" gives N
    ''' = 12, sParameter "QtyDecimals" and sValue "2", and QtyDecimals becomes 2.
    ''' </summary>
    Private Sub AssignValue(ByVal sX As String)

        ' InStr finds the first "=", so in "A=b=c" the name is "A" and the value keeps "b=c". With
        ' no "=", N is 0 and Left is asked for -1 characters, which raises an ArgumentException.
        N = InStr(sX, "=")
        sParameter = Left(sX, [N] - 1)
        sValue = Mid(sX, [N] + 1)

        ' Each test below is a separate If rather than ElseIf, so every name is compared on each
        ' call. A name that matches none of them is ignored without any error.
        If sParameter = "AllocateValue" Then
            ' Val reads leading numeric characters and stops at the first one it cannot use. For
            ' example, "5 kg" gives 5, and an empty or non-numeric value gives 0. Every numeric
            ' setting below behaves this way.
            AllocateValue = Val(sValue)
        End If

        If sParameter = "AllocateVolume" Then
            AllocateVolume = Val(sValue)
        End If

        If sParameter = "APILocation" Then
            APILocation = sValue
        End If

        If sParameter = "APIFileUID" Then
            APIFileUID = sValue
        End If

        If sParameter = "APIUserName" Then
            APIUsername = sValue
        End If

        If sParameter = "APIUserID" Then
            APIUserID = sValue
        End If

        If sParameter = "APIPassword" Then
            ' The password value passes through Decrypt before it is kept, unlike every other
            ' setting in this method.
            APIPassword = Decrypt(sValue)
        End If

        If sParameter = "APIRemote" Then
            APIRemote = sValue
        End If

        If sParameter = "APIServerName" Then
            APIServerName = sValue
        End If

        If sParameter = "BudgetColDiff" Then
            BudgetColDiff = Val(sValue)
        End If

        If sParameter = "CalculatePCSales" Then
            CalculatePCSales = Val(sValue)
        End If

        If sParameter = "CarrierIn" Then
            CarrierIn = sValue
        End If

        If sParameter = "CarrierOut" Then
            CarrierOut = sValue
        End If

        If sParameter = "CentsLitreRates" Then
            CentsLitreRates = sValue
        End If

        If sParameter = "CompanyName" Then
            CompanyName = sValue
        End If

        If sParameter = "CompanyAbbrev" Then
            CompanyAbbrev = sValue
        End If

        If sParameter = "DateFromKeys" Then
            DatefromKeys = Val(sValue)
        End If

        If sParameter = "DetailFormat" Then
            DetailFormat = Val(sValue)
        End If

        If sParameter = "BudgetPath" Then
            BudgetPath = sValue
        End If

        If sParameter = "BudgetFile" Then
            BudgetFile = sValue
        End If

        If sParameter = "CPSPDPath" Then
            CPSPDPath = sValue
        End If

        If sParameter = "CPSPDFile" Then
            CPSPDFile = sValue
        End If

        If sParameter = "OutputFilePath" Then
            OutputFilePath = sValue
        End If

        If sParameter = "OutputFileName" Then
            OutputFileName = sValue
        End If

        If sParameter = "CurrentYear" Then
            CurrentYear = Val(sValue)
        End If

        If sParameter = "ExcelFile" Then
            ExcelFile = Val(sValue)
        End If

        If sParameter = "FirstMonth" Then
            FirstMonth = Val(sValue)
        End If

        If sParameter = "HeadingFont" Then
            HeadingFont = Val(sValue)
        End If

        If sParameter = "IncomeAccounts" Then
            IncomeAccounts = sValue
        End If

        If sParameter = "IncludeAverages" Then
            IncludeAverages = Val(sValue)
        End If

        If sParameter = "IncludeInactiveCustomers" Then
            IncludeInactiveCustomers = Val(sValue)
        End If

        If sParameter = "IncludeInvoices" Then
            IncludeInvoices = Val(sValue)
        End If

        If sParameter = "IncludeMargins" Then
            IncludeMargins = Val(sValue)
        End If

        If sParameter = "IncludeShipVia" Then
            IncludeShipVia = Val(sValue)
        End If

        If sParameter = "IncludeSales" Then
            IncludeSales = Val(sValue)
        End If

        If sParameter = "IncludeSalesPerson" Then
            IncludeSalesPerson = Val(sValue)
        End If

        If sParameter = "IncludeShippingRecords" Then
            IncludeShippingRecords = Val(sValue)
        End If

        If sParameter = "BodyFont" Then
            BodyFont = Val(sValue)
        End If

        ' The last date range is kept as the raw text after "=", with no conversion to a date, so
        ' its format is whatever the settings line holds.
        If sParameter = "LastFromDate" Then
            LastFromDate = sValue
        End If

        If sParameter = "LastToDate" Then
            LastToDate = sValue
        End If

        If sParameter = "LastLabelFormatUsed" Then
            LastLabelFormatUsed = Val(sValue)
        End If

        If sParameter = "LeaveExcelClosed" Then
            LeaveExcelClosed = Val(sValue)
        End If

        If sParameter = "LSLines" Then
            LSLines = Val(sValue)
        End If

        If sParameter = "MYDot" Then
            ' Some settings go into members of Preferences or DataSource instead of module
            ' variables, keyed by the same kind of parameter names.
            Preferences.MyDot = Val(sValue)
        End If
        If sParameter = "MYDotChoice" Then
            Preferences.MyDotChoice = sValue
        End If

        If sParameter = "NewPageFlag" Then
            NewPageFlag = Val(sValue)
        End If

        ' The ODBC connection settings, including ODBCPassword, are stored as plain text exactly
        ' as read, with no Val or Decrypt step.
        If sParameter = "ODBCMode" Then
            DataSource.ODBCMode = sValue
        End If
        If sParameter = "ODBCUserID" Then
            DataSource.ODBCUserID = sValue
        End If
        If sParameter = "ODBCPassword" Then
            DataSource.ODBCPassword = sValue
        End If
        If sParameter = "ODBCDataFile" Then
            DataSource.ODBCDataFile = sValue
        End If
        If sParameter = "ODBCProduct" Then
            DataSource.ODBCProduct = sValue
        End If
        If sParameter = "ODBCDriver" Then
            DataSource.ODBCDriver = sValue
        End If

        If sParameter = "PercentDecimals" Then
            PercentDecimals = Val(sValue)
        End If

        If sParameter = "PTLines" Then
            PTLines = Val(sValue)
        End If

        If sParameter = "PurchaseOrderMethod" Then
            PurchaseOrderMethod = sValue
        End If

        If sParameter = "QtyDecimals" Then
            QtyDecimals = Val(sValue)
        End If
        If sParameter = "RetainPW" Then
            Preferences.RetainPW = Val(sValue)
        End If
        If sParameter = "RunMode" Then
            RunMode = sValue
        End If

        If sParameter = "SalesAreMonthly" Then
            SalesAreMonthly = Val(sValue)
        End If

        If sParameter = "SavedFormat" Then
            SavedFormat = sValue
        End If

        If sParameter = "SavedRange" Then
            SavedRange = sValue
        End If

        If sParameter = "SavedYear" Then
            SavedYear = sValue
        End If

        If sParameter = "SeparateOrderCols" Then
            SeparateOrderCols = Val(sValue)
        End If

        If sParameter = "ShipDirection" Then
            ShipDirection = sValue
        End If

        If sParameter = "ShippingTermIn" Then
            ShippingTermIn = sValue
        End If

        If sParameter = "ShippingTermOut" Then
            ShippingTermOut = sValue
        End If

        If sParameter = "ShowCosts" Then
            ShowCosts = Val(sValue)
        End If

        If sParameter = "ShowNoShipments" Then
            ShowNoShipments = Val(sValue)
        End If

        If sParameter = "ShowSupplierItem" Then
            ShowSupplierItem = Val(sValue)
        End If

        If sParameter = "SortByGroup" Then
            SortByGroup = sValue
        End If

        If sParameter = "SortByItem" Then
            ' The key "SortByItem" fills SortbyItem. Visual Basic names are case-insensitive, so
            ' the differing capital is the same variable.
            SortbyItem = sValue
        End If

        If sParameter = "SortByLocation" Then
            SortByLocation = sValue
        End If

        If sParameter = "SortByLocnItem" Then
            SortbyLocnItem = sValue
        End If

        If sParameter = "SortByJob" Then
            SortbyJob = sValue
        End If

        If sParameter = "SortByName" Then
            SortbyName = sValue
        End If

        If sParameter = "SortByOrder" Then
            SortbyOrder = sValue
        End If

        If sParameter = "SpacesforZeroes" Then
            ' The key is spelled "SpacesforZeroes" while the variable is SpacesforZeros, so a
            ' settings line must use the key spelling.
            SpacesforZeros = Val(sValue)
        End If

        If sParameter = "StockSaleMonths" Then
            StockSaleMonths = Val(sValue)
        End If

        If sParameter = "SummariseByFranchisee" Then
            ' Unlike the other flags, this one becomes a Boolean. Any nonzero number gives True,
            ' and 0 or non-numeric text gives False.
            SummariseByFranchisee = Val(sValue) <> 0
        End If

        If sParameter = "SummaryFormat" Then
            SummaryFormat = Val(sValue)
        End If

        If sParameter = "Underline" Then
            Underline = Val(sValue)
        End If

        If sParameter = "UnitDefinition" Then
            UnitDefinition = sValue
        End If
        If sParameter = "UseInteractive" Then
            UseInteractive = Val(sValue)
        End If
        If sParameter = "UseStatic" Then
            UseStatic = Val(sValue)
        End If
        If sParameter = "UseOneShipRecord" Then
            UseOneShipRecord = Val(sValue)
        End If
        If sParameter = "UseManyShipRecords" Then
            UseManyShipRecords = Val(sValue)
        End If
        If sParameter = "UseMTHValues" Then
            UseMTHValues = Val(sValue)
        End If
        If sParameter = "UseYTDValues" Then
            UseYTDValues = Val(sValue)
        End If
        If sParameter = "UseStockAvailable" Then
            UseStockAvailable = Val(sValue)
        End If
        If sParameter = "UseStockOnHand" Then
            UseStockOnHand = Val(sValue)
        End If
        If sParameter = "UserKey" Then
            UserKey = sValue
        End If
        If sParameter = "UserName" Then
            UserName = sValue
        End If

        If sParameter = "VolumeFieldNbr" Then
            VolumeFieldNbr = Val(sValue)
        End If
        If sParameter = "VolumeListNbr" Then
            VolumeListNbr = Val(sValue)
        End If
        If sParameter = "YearStarts" Then
            YearStarts = sValue
        End If

        If sParameter = "DebugMode" Then
            DebugMode = sValue
        End If

        If sParameter = "ExchangeRateAddress" Then
            ExchangeRateAddress = sValue
        End If

        If sParameter = "PriorSalesPath" Then
            PriorSalesPath = sValue
        End If

        If sParameter = "PriorSalesFile" Then
            PriorSalesFile = sValue
        End If

        If sParameter = "PurchImportPath" Then
            PurchImportPath = sValue
        End If

        If sParameter = "PurchImportFile" Then
            PurchImportFile = sValue
        End If

        If sParameter = "ShippingPath" Then
            ShippingPath = sValue
        End If

        If sParameter = "ShippingFile" Then
            ShippingFile = sValue
        End If

    End Sub


    ''' <summary>
    ''' Loads label format 1 from LabelSettings1.Txt, first creating the file with default lines if
    ''' it is not there.
    ''' </summary>
    Sub ReadLabelFile1()

        ' The existence check adds its own backslash, while the open calls use
        ' FixPath(ProgramDataFolder). Both must name the same file for the create-then-read
        ' sequence to work.
        If Not My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings1.Txt") Then

            Try
                ' OpenMode.Output creates the file. File number 1 is fixed, so no other file may
                ' be open on number 1 when this runs; otherwise FileOpen fails and control goes to
                ' the Catch.
                FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings1.Txt", OpenMode.Output)
                ' LabelFormat is set to 1 before PrintNewLabelSettingLines runs, so it already
                ' holds the format being created during that call.
                LabelFormat = 1
                PrintNewLabelSettingLines()
                FileClose(1)
            Catch e As Exception
                ' Closes file 1 so that a file that opened but failed while being written does not
                ' stay open.
                FileClose(1)
                sX = "Unable to create a file SK2LabelSettings in folder C:\ProgramData" + vbCrLf
                sX = sX + "   Please check that the folder is write enabled - Permissions = Full Control "
                ' MsgBox returns 1 for OK, which carries on with the default settings. Cancel leaves
                ' LabelFileOpen and LabelFormat as they were.
                iMsgR = MsgBox(sX, vbOKCancel, "Program Data folder")
                If iMsgR = 1 Then
                Else
                    Exit Sub
                End If
            End Try
        End If

        ' InitialiseLabelSettings runs before the read, so whatever it sets comes first and the
        ' file's lines are applied after it.
        InitialiseLabelSettings()

        ' The file is checked again because the creation step may have failed and the user may
        ' have pressed OK. In that case there may be no file to read, and only the initialised
        ' values apply.
        If My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings1.Txt") Then
            FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings1.Txt", OpenMode.Input)
            ReadLabelSettingLines()
            FileClose(1)
        End If

        ' These are reached only after the read step, so they record which of the four label files
        ' is now loaded. The Cancel path above leaves before getting here.
        LabelFileOpen = 1
        LabelFormat = 1
    End Sub


    ''' <summary>
    ''' Follows the same sequence as ReadLabelFile1, for label format 2 and LabelSettings2.Txt. The
    ''' number 2 in the file names, LabelFormat and LabelFileOpen must stay in step.
    ''' </summary>
    Sub ReadLabelFile2()

        If Not My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings2.Txt") Then

            Try
                FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings2.Txt", OpenMode.Output)
                ' Set before the default lines are written, so LabelFormat holds 2 during
                ' PrintNewLabelSettingLines.
                LabelFormat = 2
                PrintNewLabelSettingLines()
                FileClose(1)
            Catch e As Exception
                FileClose(1)
                sX = "Unable to create a file SK2LabelSettings in folder C:\ProgramData" + vbCrLf
                sX = sX + "   Please check that the folder is write enabled - Permissions = Full Control "
                ' A result of 1 (OK) carries on without a new file. Any other answer leaves at
                ' once, before InitialiseLabelSettings runs or LabelFileOpen changes.
                iMsgR = MsgBox(sX, vbOKCancel, "Program Data folder")
                If iMsgR = 1 Then
                Else
                    Exit Sub
                End If
            End Try
        End If


        ' Runs before LabelSettings2.Txt is read, so the file's lines are applied after whatever
        ' InitialiseLabelSettings sets.
        InitialiseLabelSettings()

        If My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings2.Txt") Then
            FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings2.Txt", OpenMode.Input)
            ReadLabelSettingLines()
            FileClose(1)
        End If

        ' Both values are set to 2 only once the read step has been reached.
        LabelFileOpen = 2
        LabelFormat = 2
    End Sub


    ''' <summary>
    ''' Follows the same sequence for label format 3 and LabelSettings3.Txt. The file name and the
    ''' three assignments of 3 must match.
    ''' </summary>
    Sub ReadLabelFile3()

        If Not My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings3.Txt") Then

            Try
                ' Uses file number 1, like the other label readers, so they cannot have their
                ' files open at the same time.
                FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings3.Txt", OpenMode.Output)
                ' LabelFormat takes 3 here, before the defaults are written, and is assigned 3
                ' again at the end.
                LabelFormat = 3
                PrintNewLabelSettingLines()
                FileClose(1)
            Catch e As Exception
                FileClose(1)
                sX = "Unable to create a file SK2LabelSettings in folder C:\ProgramData" + vbCrLf
                sX = sX + "   Please check that the folder is write enabled - Permissions = Full Control "
                ' Cancel exits here, leaving LabelFileOpen unchanged from whatever file was loaded
                ' before.
                iMsgR = MsgBox(sX, vbOKCancel, "Program Data folder")
                If iMsgR = 1 Then
                Else
                    Exit Sub
                End If
            End Try
        End If


        ' Runs before the read, so the values from LabelSettings3.Txt are applied after the
        ' initialised ones.
        InitialiseLabelSettings()

        If My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings3.Txt") Then
            FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings3.Txt", OpenMode.Input)
            ReadLabelSettingLines()
            FileClose(1)
        End If

        ' Marks format 3 as the loaded label file once reading has been attempted.
        LabelFileOpen = 3
        LabelFormat = 3
    End Sub


    ''' <summary>
    ''' Follows the same sequence for label format 4 and LabelSettings4.Txt, the last of the four
    ''' label files handled here.
    ''' </summary>
    Sub ReadLabelFile4()

        If Not My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings4.Txt") Then

            Try
                ' Creating the file uses the FixPath form of the folder, while the check above
                ' adds "\" directly.
                FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings4.Txt", OpenMode.Output)
                LabelFormat = 4
                PrintNewLabelSettingLines()
                FileClose(1)
            Catch e As Exception
                FileClose(1)
                sX = "Unable to create a file SK2LabelSettings in folder C:\ProgramData" + vbCrLf
                sX = sX + "   Please check that the folder is write enabled - Permissions = Full Control "
                ' As in the other readers, only a result of 1 continues after a failed create.
                iMsgR = MsgBox(sX, vbOKCancel, "Program Data folder")
                If iMsgR = 1 Then
                Else
                    Exit Sub
                End If
            End Try
        End If


        ' Runs before the read, so LabelSettings4.Txt is applied after whatever
        ' InitialiseLabelSettings sets.
        InitialiseLabelSettings()

        If My.Computer.FileSystem.FileExists(ProgramDataFolder + "\LabelSettings4.Txt") Then
            FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings4.Txt", OpenMode.Input)
            ReadLabelSettingLines()
            FileClose(1)
        End If

        ' LabelFileOpen and LabelFormat both end at 4 on every path that does not leave through
        ' Cancel.
        LabelFileOpen = 4
        LabelFormat = 4
    End Sub

End Module
