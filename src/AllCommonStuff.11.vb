' Saves the program's current preferences to CargoSettings.Ini in ProgramDataFolder as one
' Key=Value line per setting, and defines a currency enumeration. WriteSystemFile reads
' module-level settings, DataSource ODBC values and properties of the Preferences form, so these
' must hold their current values before it is called. Passwords go into the file only when the
' form's RetainPW is set, and then only as returned by MYOBODBC.Encrypt. The file is rewritten
' from scratch on each call, so any key not written here is lost.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO


Partial Module AllCommonStuff
    ''' <summary>
    ''' Uses the legacy file-number I/O with the fixed number 1. The argument-less FileClose first
    ''' closes every file opened through FileOpen, so no other FileOpen file should be in use when
    ''' this runs.
    ''' </summary>
    Public Sub WriteSystemFile()

        'writes to the system file whenever prefs are changed
        Dim APIPWnew As String = ""
        ' Both locals start empty, so when passwords are not retained the file gets blank
        ' APIPassword and ODBCPassword values.
        Dim ODBCPWnew As String = ""


        FileClose()
        ' When passwords are not retained, the live passwords are wiped as well as the file
        ' copies, so the values are gone for the rest of the session too.
        If Not My.Forms.Preferences.RetainPW Then
            APIPassword = ""
            DataSource.ODBCPassword = ""
        Else
            ' Only the copies written to file go through Encrypt, so DataSource.ODBCPassword and
            ' APIPassword stay unchanged in memory.
            ODBCPWnew = MYOBODBC.Encrypt(DataSource.ODBCPassword)
            APIPWnew = MYOBODBC.Encrypt(APIPassword)

        End If
        ' Rebuilt from its three parts on every save. For example, CentsLessLimit 5, CentsLimit
        ' 100 and CentsOverLimit 3 give "5,100,3".
        CentsLitreRates = CentsLessLimit & "," & CentsLimit & "," & CentsOverLimit

        ' OpenMode.Output creates the file or truncates an existing one, and each PrintLine then
        ' adds one line ending in a newline.
        FileOpen(1, ProgramDataFolder & "\CargoSettings.Ini", OpenMode.Output)

        ' The key spellings written here define the file format. Some differ from their variables,
        ' such as SpacesforZeroes for SpacesforZeros, so renaming a key changes what is stored.
        PrintLine(1, "AllocateValue=" & CStr(AllocateValue))
        PrintLine(1, "AllocateVolume=" & CStr(AllocateVolume))
        PrintLine(1, "APILocation=" & APILocation)
        PrintLine(1, "APIFileUID=" & APIFileUID)
        PrintLine(1, "APIUserName=" & APIUsername)
        PrintLine(1, "APIUserID=" & APIUserID)
        PrintLine(1, "APIPassword=" & APIPWnew)
        PrintLine(1, "APIRemote=" & APIRemote)
        PrintLine(1, "APIServerName=" & APIServerName)
        PrintLine(1, "BudgetColDiff=" & BudgetColDiff)
        PrintLine(1, "CalculatePCSales=" & CalculatePCSales)
        PrintLine(1, "CarrierIn=" & CarrierIn)
        PrintLine(1, "CarrierOut=" & CarrierOut)
        PrintLine(1, "CentsLitreRates=" & CentsLitreRates)
        PrintLine(1, "CompanyName=" & CompanyName)
        PrintLine(1, "CompanyAbbrev=" & CompanyAbbrev)
        PrintLine(1, "DateFromKeys=" & DatefromKeys)
        PrintLine(1, "DetailFormat=" & DetailFormat)
        PrintLine(1, "BudgetPath=" & BudgetPath)
        PrintLine(1, "BudgetFile=" & BudgetFile)
        PrintLine(1, "CPSPDPath=" & CPSPDPath)
        PrintLine(1, "CPSPDFile=" & CPSPDFile)
        PrintLine(1, "OutputFilePath=" & OutputFilePath)
        PrintLine(1, "OutputFileName=" & OutputFileName)
        PrintLine(1, "CurrentYear=" & CStr(CurrentYear))

        PrintLine(1, "ExcelFile=" & CStr(ExcelFile))

        PrintLine(1, "FirstMonth=" & CStr(FirstMonth))
        PrintLine(1, "HeadingFont=" & CStr(HeadingFont))
        PrintLine(1, "IncomeAccounts=" & IncomeAccounts)
        PrintLine(1, "IncludeAverages=" & CStr(IncludeAverages))
        PrintLine(1, "IncludeInactiveCustomers=" & CStr(IncludeInactiveCustomers))
        PrintLine(1, "IncludeInvoices=" & CStr(IncludeInvoices))
        PrintLine(1, "IncludeMargins=" & CStr(IncludeMargins))
        PrintLine(1, "IncludeShipVia=" & CStr(IncludeShipVia))
        PrintLine(1, "IncludeSales=" & CStr(IncludeSales))
        PrintLine(1, "IncludeSalesPerson=" & CStr(IncludeSalesPerson))
        PrintLine(1, "IncludeShippingRecords=" & CStr(IncludeShippingRecords))
        PrintLine(1, "BodyFont=" & CStr(BodyFont))
        PrintLine(1, "LastFromDate=" & CStr(LastFromDate))
        PrintLine(1, "LastToDate=" & CStr(LastToDate))
        PrintLine(1, "LastLabelFormatUsed=" & CStr(LastLabelFormatUsed))
        PrintLine(1, "LeaveExcelClosed=" & CStr(LeaveExcelClosed))
        PrintLine(1, "LSLines=" & CStr(LSLines))
        ' MYDot, MYDotChoice and RetainPW come from the Preferences form's default instance rather
        ' than module fields, and My.Forms creates that instance if none exists yet.
        PrintLine(1, "MYDot=" & CStr(My.Forms.Preferences.MyDot))
        PrintLine(1, "MYDotChoice=" & My.Forms.Preferences.MyDotChoice)
        PrintLine(1, "NewPageFlag=" & CStr(NewPageFlag))
        PrintLine(1, "ODBCMode=" & DataSource.ODBCMode)
        PrintLine(1, "ODBCUserID=" & DataSource.ODBCUserID)
        ' Holds the encrypted or empty value from above, not DataSource.ODBCPassword itself.
        PrintLine(1, "ODBCPassword=" & ODBCPWnew)
        PrintLine(1, "ODBCDataFile=" & DataSource.ODBCDataFile)
        PrintLine(1, "ODBCProduct=" & DataSource.ODBCProduct)
        PrintLine(1, "ODBCDriver=" & DataSource.ODBCDriver)
        PrintLine(1, "PercentDecimals=" & PercentDecimals)
        PrintLine(1, "PTLines=" & CStr(PTLines))
        PrintLine(1, "PurchaseOrderMethod=" & PurchaseOrderMethod)
        PrintLine(1, "QtyDecimals=" & CStr(QtyDecimals))
        PrintLine(1, "RetainPW=" & CStr(My.Forms.Preferences.RetainPW))
        PrintLine(1, "RunMode=" & RunMode)
        PrintLine(1, "SalesAreMonthly=" & CStr(SalesAreMonthly))
        PrintLine(1, "SavedFormat=" & CStr(SavedFormat))
        PrintLine(1, "SavedRange=" & CStr(SavedRange))
        PrintLine(1, "SavedYear=" & CStr(SavedYear))
        PrintLine(1, "SeparateOrderCols=" & CStr(SeparateOrderCols))
        PrintLine(1, "ShipDirection=" & CStr(ShipDirection))
        PrintLine(1, "ShippingTermIn=" & CStr(ShippingTermIn))
        PrintLine(1, "ShippingTermOut=" & CStr(ShippingTermOut))
        PrintLine(1, "ShowCosts=" & CStr(ShowCosts))
        PrintLine(1, "ShowNoShipments=" & CStr(ShowNoShipments))
        PrintLine(1, "ShowSupplierItem=" & CStr(ShowSupplierItem))
        PrintLine(1, "SortByGroup=" & CStr(SortByGroup))
        PrintLine(1, "SortByItem=" & CStr(SortbyItem))
        PrintLine(1, "SortByLocation=" & CStr(SortByLocation))
        PrintLine(1, "SortByLocnItem=" & CStr(SortbyLocnItem))
        PrintLine(1, "SortByJob=" & CStr(SortbyJob))
        PrintLine(1, "SortByName=" & CStr(SortbyName))
        PrintLine(1, "SortByOrder=" & CStr(SortbyOrder))
        PrintLine(1, "SpacesforZeroes=" & CStr(SpacesforZeros))
        PrintLine(1, "StockSaleMonths=" & CStr(StockSaleMonths))
        PrintLine(1, "SummariseByFranchisee=" & SummariseByFranchisee)
        PrintLine(1, "SummaryFormat=" & CStr(SummaryFormat))
        PrintLine(1, "Underline=" & CStr(Underline))
        PrintLine(1, "UnitDefinition=" & UnitDefinition)
        PrintLine(1, "UseInteractive=" & CStr(UseInteractive))
        PrintLine(1, "UseStatic=" & CStr(UseStatic))
        PrintLine(1, "UseOneShipRecord=" & CStr(UseOneShipRecord))
        PrintLine(1, "UseManyShipRecords=" & CStr(UseManyShipRecords))
        PrintLine(1, "UseMTHValues=" & CStr(UseMTHValues))
        PrintLine(1, "UseYTDValues=" & CStr(UseYTDValues))
        PrintLine(1, "UseStockAvailable=" & CStr(UseStockAvailable))
        PrintLine(1, "UseStockOnHand=" & CStr(UseStockOnHand))
        PrintLine(1, "UserKey=" & UserKey)
        PrintLine(1, "UserName=" & UserName)
        PrintLine(1, "VolumeFieldNbr=" & CStr(VolumeFieldNbr))
        PrintLine(1, "VolumeListNbr=" & CStr(VolumeListNbr))
        PrintLine(1, "YearStarts=" & YearStarts)
        PrintLine(1, "DebugMode=" & DebugMode)
        PrintLine(1, "ExchangeRateAddress=" & ExchangeRateAddress)
        PrintLine(1, "PriorSalesPath=" & PriorSalesPath)
        PrintLine(1, "PriorSalesFile=" & PriorSalesFile)
        PrintLine(1, "PurchImportPath=" & PurchImportPath)
        PrintLine(1, "PurchImportFile=" & PurchImportFile)
        PrintLine(1, "ShippingPath=" & ShippingPath)
        PrintLine(1, "ShippingFile=" & ShippingFile)
        ' Closing flushes buffered output to disk and frees file number 1 for the next FileOpen.
        FileClose(1)
    End Sub

    ''' <summary>
    ''' The values are explicit and not alphabetical (GBP is 1, USD is 12), so changing a number
    ''' changes the meaning of any integer already stored or compared.
    ''' </summary>
    Public Enum ECurrency As Integer
        AUD = 0
        GBP = 1
        CAD = 2
        CNY = 3
        EUR = 4
        FJD = 5
        HKD = 6
        JPY = 7
        NZD = 8
        WST = 9
        SGD = 10
        CHF = 11
        USD = 12
        VND = 13
    End Enum

End Module
