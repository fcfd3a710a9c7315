' Shared, program-wide state (parallel currency-link arrays, list and record counters, report
' settings, API connection objects) plus the startup sequence that fills it. AMod1_Startup picks
' where data files live, then calls ReadINIFile and LoadSystemDetails in that order.
' LoadSystemDetails mostly applies defaults only where a setting is still empty or out of range,
' so values loaded from the settings file before it keep precedence. It also builds the month
' tables and the report and tool name lists, configures the AccountRight API, and probes for
' Excel.
Imports System
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Communication
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2


Partial Module AllCommonStuff

    ''' <summary>
    ''' Upper bound 6, so seven slots (0 to 6).
    ''' </summary>
    Public Address(6) As String         'Customer Address Array
    Public ColumnType As String = ""
    Public CurrencyCodeFound(30) As String
    Public DebugMode As String = ""
    Public ExchangeRateAddress As String = "" ' settings key: another address for the exchange-rate service
    Public sBgtAcNbr As String = ""
    ''' <summary>
    ''' Bound 26 gives slots 0 to 26, so flags can be indexed 1 to 26 directly.
    ''' </summary>
    Public IDFDescr(26) As String 'Descriptions of up to 26 ID Flags
    ''' <summary>
    ''' Month tables are indexed 1 to 12; slot 0 is left unused.
    ''' </summary>
    Public MthDays(12) As Int16
    Public Months(12) As String 'Month names
    Public Mths(12) As String 'Month names
    Public Printer As New Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6.Printer
    Public ReportCompany As String = ""
    Public ReportDate As String = ""
    Public ReportFile As String = "" ' for the name of the report
    Public ReportMonth As String = "" ' for the name of the report (bank)
    Public ReportOrientation As String = "" ' for the report orientation
    Public ReportPath As String = "" ' for the name of the report
    Public RptNo As String = ""
    Public RptName As String = ""
    Public SalesPersonJob As String = ""
    Public SelectedListName As String = ""
    Public SelectedListText As String = ""
    Public ShipDirection As String = ""

    Public APITokens As MYOBCloudTokens = Nothing
    Public APICredentials As New CompanyFileCredentials("", "")
    ''' <summary>
    ''' Created when the module is first initialized, so it takes APIConfig as it is then and
    ''' APITokens while still Nothing; LoadSystemDetails later assigns APIConfig but never rebuilds
    ''' this service.
    ''' </summary>
    Public APICompanyFileService As CompanyFileService = New CompanyFileService(APIConfig, Nothing, APITokens)

    Public AccountTypeNbr As Int16 = 0
    Public ActivitySub As Int16 = 0
    Public AllEntries As Int16 = 0
    Public FmtStr As String = ""
    Public FranchiseeSub As Int16 = 0
    Public iRslt As Int16 = 0
    ''' <summary>
    ''' The LinkedCurr arrays are parallel: one index (0 to 20, 21 slots) describes one currency
    ''' across code, name, rate, symbol and its linked debtor/creditor accounts by ID and UID.
    ''' </summary>
    Public LinkedCurrID(20) As Int32
    Public LinkedCurrCode(20) As String
    Public LinkedCurrName(20) As String
    Public LinkedCurrRate(20) As Double
    Public LinkedCurrSymbol(20) As String
    Public LinkedCurrDtrsAcID(20) As Int32
    Public LinkedCurrDtrsAcUID(20) As String
    Public LinkedCurrCtrsAcID(20) As Int32
    Public LinkedCurrCtrsAcUID(20) As String
    Public LinkedCurrDtrsAdjAcID(20) As Int32
    Public LinkedCurrDtrsAdjAcUID(20) As String
    Public LinkedCurrCtrsAdjAcID(20) As Int32
    Public LinkedCurrCtrsAdjAcUID(20) As String
    ''' <summary>
    ''' Max counters are Int16, so they cap at 32767; the item and array counters use Int32.
    ''' </summary>
    Public MaxAcSub As Int16 = 0
    Public MaxActivitySub As Int16 = 0
    Public MaxArySub As Int32 = 0
    Public MaxCardSub As Int16 = 0
    Public MaxCashSub As Int16 = 0
    Public MaxCatgySub As Int16 = 0
    Public MaxCustSub As Int16 = 0
    Public MaxDescr As Int16 = 0
    Public MaxPersSub As Int16 = 0
    Public MaxExchSub As Int16 = 0
    Public MaxFranchiseeSub As Int16 = 0
    Public MaxGroupSub As Int16 = 0
    Public MaxInvceSub As Int16 = 0
    Public MaxItemSub As Int32 = 0
    Public MaxJobSub As Int16 = 0
    Public MaxListSub As Int16 = 0
    Public MaxCustListSub1 As Int16 = 0
    Public MaxCustListSub2 As Int16 = 0
    Public MaxCustListSub3 As Int16 = 0
    Public MaxSupplListSub1 As Int16 = 0
    Public MaxSupplListSub2 As Int16 = 0
    Public MaxSupplListSub3 As Int16 = 0
    Public MaxItemListSub1 As Int16 = 0
    Public MaxItemListSub2 As Int16 = 0
    Public MaxItemListSub3 As Int16 = 0
    Public MaxServiceSub As Int16 = 0
    Public sArrayType As String = ""
    Public sCrtItemUID As String = "" 'Allows for item reference in autofill fields
    Public sCrtJobCode As String = ""
    Public sCrtTaxCode As String = ""
    Public sCrtForeignCode As String = ""
    Public sFlipFrom As String = ""
    Public sFlipTo As String = ""
    Public sFromYM As String = ""
    Public sFromYYMM As String = ""
    Public sToYYMM As String = ""
    Public sInDate As String = ""
    Public sJobCatFlag As String = ""
    Public sOutDate As String = ""
    Public sReportType As String = ""
    Public sWeekEnded As String = ""
    Public sRegKey As String = ""
    Public sX As String = ""
    Public sX1 As String = ""
    Public sX2 As String = ""
    Public sX3 As String = ""
    Public sXA1 As String = ""
    Public sXA2 As String = ""
    Public sXA3 As String = ""
    Public sXAcCode As String = ""
    Public sXCardName As String = ""
    Public sXCatgyCode As String = ""
    Public sXCust As String = ""
    Public sXComment As String = ""
    Public sXCustName As String = ""
    Public sXCustFirstName As String = ""
    Public sXCustSurName As String = ""
    Public sXCustList As String = ""
    Public sXCurrCode As String = ""
    Public sXCurrName As String = ""
    Public sXCurrSymbol As String = ""
    Public sXDate As String = ""
    Public sXDay As String = ""
    ''' <summary>
    ''' Tot counters hold how many entries are currently loaded in the matching arrays; items and
    ''' invoices use Int32 to allow larger counts.
    ''' </summary>
    Public TotArySub As Int32 = 0
    Public TotActivitySub As Int16 = 0
    Public TotCardSub As Int16 = 0
    Public TotCashSub As Int16 = 0
    Public TotCatgySub As Int16 = 0
    Public TotCustSub As Int16 = 0
    Public TotInvItems As Int16 = 0
    Public TotItems As Int16 = 0
    Public TotJobs As Int16 = 0
    Public TotJobSub As Int16 = 0
    Public TotLocnSub As Int16 = 0
    Public TotLocnArySub As Int16 = 0
    Public TotFranchiseeSub As Int16 = 0
    Public TotGroupSub As Int16 = 0
    Public TotInvceSub As Int32 = 0
    Public TotItemSub As Int32 = 0
    Public TotMainAcSub As Int16 = 0
    Public TotMainActSub As Int16 = 0
    Public TotMainCrdSub As Int16 = 0
    Public TotMainItemSub As Int32 = 0
    Public TotMainJobSub As Int16 = 0
    Public TotPersSub As Int16 = 0
    Public TotPriceSub As Int16 = 0
    Public TotPurchSub As Int16 = 0
    Public TotCost As Decimal = 0
    Public TotExchSub As Int16 = 0
    Public TotServiceSub As Int16 = 0



    Public Sub AMod1_Startup()
        ' Errors go to GError: "R" retries the failing line, "RN" skips it, and any other answer
        ' falls through to End Sub, ending startup.
        On Error GoTo ErrHandler
        WindowsVersion = WinVer()
        ' The XP and Vista checks run before the prefix strip, so those versions collapse to a
        ' short name first.
        If InStr(WindowsVersion, "XP") > 0 Then
            WindowsVersion = "XP"
        End If
        If InStr(WindowsVersion, "Vista") > 0 Then
            WindowsVersion = "Vista"
        End If
        ' Drops the leading word, e.g. "Microsoft Windows 10" becomes " Windows 10" (Mid from
        ' position 10 keeps the space).
        If Left(WindowsVersion, 9) = "Microsoft" Then
            WindowsVersion = Mid(WindowsVersion, 10)
        End If
        ' sX is shared by many routines, so it is cleared before being used as a flag here.
        sX = ""
        ' A CPNotes.txt beside the executable forces the data files to stay in the application
        ' folder.
        If FileExists(FixPath(My.Application.Info.DirectoryPath) & "CPNotes.txt", GotError) Then
            sX = "Use AppFolder"
        End If
        ' XP, Vista or the marker file keep data in the application folder; otherwise a fixed
        ' ProgramData subfolder is used and created only if it does not exist yet.
        If WindowsVersion = "XP" Or WindowsVersion = "Vista" Or sX = "Use AppFolder" Then
            ProgramDataFolder = My.Application.Info.DirectoryPath
            UsingProgramDataFolder = False
        Else
            ProgramDataFolder = "C:\ProgramData\CargoManager"
            UsingProgramDataFolder = True
        End If
        If UsingProgramDataFolder Then
            If Not DirExists(ProgramDataFolder) Then
                MkDir(ProgramDataFolder)
            End If
        End If
        ' Settings must be read first, because LoadSystemDetails only fills in values the settings
        ' left blank.
        ReadINIFile()
        LoadSystemDetails()
        SideKickMode = -1
        sX = ShippingFile
        Exit Sub
ErrHandler:
        sTxt = GError(Err.Number)
        If sTxt = "R" Then
            Resume
        End If
        If sTxt = "RN" Then
            Resume Next
        End If
    End Sub

    Public Sub LoadSystemDetails()
        RunMode = "Demo"
        ' Date order comes from the first letter of the culture's short date pattern: "dd/MM/yyyy"
        ' gives "DMY", while "M/d/yyyy" (or any pattern not starting with "d") gives "MDY".
        WinDateFormat = If(Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.StartsWith("d"), "DMY", "MDY")
        CrLf = vbCrLf
        Mths(1) = "Jan"
        Mths(2) = "Feb"
        Mths(3) = "Mar"
        Mths(4) = "Apr"
        Mths(5) = "May"
        Mths(6) = "Jun"
        Mths(7) = "Jul"
        Mths(8) = "Aug"
        Mths(9) = "Sep"
        Mths(10) = "Oct"
        Mths(11) = "Nov"
        Mths(12) = "Dec"
        Months(1) = "January"
        Months(2) = "February"
        Months(3) = "March"
        Months(4) = "April"
        Months(5) = "May"
        Months(6) = "June"
        Months(7) = "July"
        Months(8) = "August"
        Months(9) = "September"
        Months(10) = "October"
        Months(11) = "November"
        Months(12) = "December"
        MthDays(1) = 31
        MthDays(2) = 28
        MthDays(3) = 31
        MthDays(4) = 30
        MthDays(5) = 31
        MthDays(6) = 30
        MthDays(7) = 31
        MthDays(8) = 31
        MthDays(9) = 30
        MthDays(10) = 31
        MthDays(11) = 30
        MthDays(12) = 31
        ' February gets 29 days only when the current year is a leap year, so the table matches
        ' the year at load time.
        YY = CShort(Now.Year)
        If DateTime.IsLeapYear(YY) Then MthDays(2) = 29

        ' Bound 18 gives exactly 19 slots for the 19 entries below; adding a report needs a larger
        ' bound. Each entry is fixed-width: the code starts at column 1, the number at column 10
        ' (RptNbrPos) and the title at column 15 (RptNamePos), e.g. "INVAVL" plus three spaces
        ' puts "008" at 10.
        ReDim RptNames(18)
        RptNbrPos = 10
        RptNamePos = 15
        TotalReports = 0
        N = -1
        N = N + 1
        RptNames(N) = "INVAVL   008  Inventory Availability"
        N = N + 1
        RptNames(N) = "INVDTL   009  Inventory Item Details"
        N = N + 1
        RptNames(N) = "LNDCOST  002  Inventory Landed Costs"
        N = N + 1
        RptNames(N) = "INVLCN   015  Inventory Locations"
        N = N + 1
        RptNames(N) = "REORDER  001  Inventory ReOrders"
        N = N + 1
        RptNames(N) = "INVTFR   018  Inventory Transfer Summary"
        N = N + 1
        RptNames(N) = "PRCHCRY  005  Purchases by Currency"
        N = N + 1
        RptNames(N) = "PRCHITM  006  Purchases by Item"
        N = N + 1
        RptNames(N) = "PRCHDTL  010  Purchases Details"
        N = N + 1
        RptNames(N) = "PRCHSUM  011  Purchases Summary"
        N = N + 1
        RptNames(N) = "SALECRY  004  Sales by Currency"
        N = N + 1
        RptNames(N) = "ITSCIT   012  Sales by Customer (With Item)"
        N = N + 1
        RptNames(N) = "SALECSP  016  Sales by Customer (With Salesperson)"
        N = N + 1
        RptNames(N) = "SALEITM  007  Sales by Item"
        N = N + 1
        RptNames(N) = "ITSITM   013  Sales by Item (With Customer)"
        N = N + 1
        RptNames(N) = "ITSVOL   014  Sales by Item (With Volumes)"
        N = N + 1
        RptNames(N) = "SALEORD  017  Sales Order Status"
        N = N + 1
        RptNames(N) = "SHIPITEM 019  Shipping Item Status"
        N = N + 1
        RptNames(N) = "SHIPRCD  003  Shipping Record Status"
        ' N ends at 18, so TotalReports is 19.
        TotalReports = CShort(N + 1)

        ' Bound 4 gives five slots for the five tools, laid out in the same columns as the report
        ' names.
        ReDim ToolNames(4)
        ToolRptNbrPos = 10
        ToolRptNamePos = 15
        TotalTools = 0
        N = -1
        N = N + 1
        ToolNames(N) = "CONVERT  001  Conversions"
        N = N + 1
        ToolNames(N) = "CRYRATE  002  Convert Foreign Values"
        N = N + 1
        ToolNames(N) = "PRCHIMP  003  Create a Purchase Order"
        N = N + 1
        ToolNames(N) = "IMPSALE  004  Import Prior Sales"
        N = N + 1
        ToolNames(N) = "ITMLBLS  005  Inventory Item Labels"
        TotalTools = CShort(N + 1)

        AllowAPI = True
        If MYOBInterface = "" Then MYOBInterface = "API"
        If APILocation = "" Then APILocation = "L"
        ' "L" uses the local AccountRight server; "N" uses the configured text and swaps
        ' "localhost" in the data file URI for APIServerName, ignoring any failure (for example,
        ' no data file yet); any other value is forced to "C" and the cloud setup runs on the
        ' DataSource form.
        If APILocation = "L" Then
            APIConfig = New ApiConfiguration("http://localhost:8080/accountright")
        ElseIf APILocation = "N" Then
            APIConfig = New ApiConfiguration(APIConfigText)
            Try
                APIDataFile.Uri = New Uri(APIDataFile.Uri.AbsoluteUri.Replace("localhost", APIServerName))
            Catch ex As Exception
            End Try
        Else
            APILocation = "C"
            My.Forms.DataSource.DS_SetupCloudAPIConfig()
        End If
        If APIUserID = "" Then APIUserID = "Administrator"
        APIUserID = APIUserID
        APIPassword = APIPassword
        ' Replaces the blank credentials built at declaration with the current user, which
        ' defaults to Administrator.
        APICredentials = New CompanyFileCredentials(APIUserID, APIPassword)
        APIKey = "YOUR_API_KEY"
        APISecret = "YOUR_API_SECRET"

        ' With DebugMode "ON", message boxes mark each stage of startup.
        If DebugMode = "ON" Then MsgBox("Checking settings")
        sX = ReportCompany
        sX1 = UserKey
        sX = MYOBInterface
        N = IniFileLinesAssigned
        N = ShowFiles
        ' A first month outside 1 to 12 falls back to 4.
        If FirstMonth < 1 Or FirstMonth > 12 Then FirstMonth = 4
        If JobDefinition = "" Then JobDefinition = "Jobs"
        ' The singular form drops a trailing S in either case, e.g. "Jobs" gives "Job"; a
        ' definition not ending in S leaves SingleJobDefinition unchanged.
        sX = UCase(Right(JobDefinition, 1))
        If sX = "S" Then SingleJobDefinition = Left(JobDefinition, Len(JobDefinition) - 1)
        If Underline < 1 Then Underline = 2
        If My.Forms.Preferences.LabelOrientation = "" Then My.Forms.Preferences.LabelOrientation = "P"
        SubTotalsOnly = 0
        TaxCodesRead = False
        SupplierTerm = "Supplier "
        ' Countries not listed here keep whatever GSTName already held; only USA also switches the
        ' supplier term to "Vendor ".
        If UserCountry = "NZ" Or UserCountry = "AUS" Or UserCountry = "MY" Or UserCountry = "SG" Then GSTName = "GST"
        If UserCountry = "UK" Then GSTName = "VAT"
        If UserCountry = "USA" Then
            GSTName = "TAX"
            SupplierTerm = "Vendor "
        End If
        AppHelpFile = FixPath(My.Application.Info.DirectoryPath) & "CargoHelp.CHM"
        sCeasePrinting = "Printing ceased for unregistered version"
        If CarrierIn = "" Then CarrierIn = "Vessel"
        If CarrierOut = "" Then CarrierOut = "Truck"
        If ShippingTermIn = "" Then ShippingTermIn = "Shipping"
        If ShippingTermOut = "" Then ShippingTermOut = "Shipping"
        ' These three values are the red, green and blue parts of a colour.
        RGBC1 = 215
        RGBC2 = 238
        RGBC3 = 238
        ' The loaded flags and list counters are reset so custom lists, items and balance-sheet
        ' accounts are read afresh after this call.
        CustomListsCustomerLoaded = False
        CustomListsSupplierLoaded = False
        CustomListsItemLoaded = False
        CustomListsLoaded = False
        FullItemsHaveBeenRead = False
        ShowFiles = 0
        TotListSub = 0
        MaxListSub = 0
        MaxCustListSub1 = 0
        MaxCustListSub2 = 0
        MaxCustListSub3 = 0
        MaxSupplListSub1 = 0
        MaxSupplListSub2 = 0
        MaxSupplListSub3 = 0
        MaxItemListSub1 = 0
        MaxItemListSub2 = 0
        MaxItemListSub3 = 0
        BSAcsLoaded = False
        EventItems = 20
        FullItemsRead = False
        isEnterprise = False
        If ShipDirection = "" Then ShipDirection = "IN"
        ' When neither mode is chosen, static mode is switched on (-1 is True in VB).
        If UseInteractive = 0 And UseStatic = 0 Then UseStatic = -1
        RegNbr.LockTest = 0

        If DebugMode = "ON" Then MsgBox("Testing Excel")
        Okay = True
        Try
            N = 12345
            ' Excel2003 starts True, so it stays True if Excel cannot be started; the major
            ' version decides otherwise, e.g. "16.0" gives Val("16") = 16, which clears it, while
            ' "11.0" keeps it set.
            Excel2003 = True
            XLAPP = New Microsoft.Office.Interop.Excel.Application
            sX = XLAPP.Version
            If Val(Left(sX, 2)) >= 12 Then Excel2003 = False
            XLAPP.Quit()
            XLAPP = Nothing
        Catch ex As Exception
            MsgBox("An error has occurred when testing Excel")
            Okay = False
        End Try
        ' Maximum display widths for full customer names, item codes and item names.
        FullCustNameLen = 52
        FullItemCodeLen = 30
        FullItemNameLen = 30
        If DebugMode = "ON" Then MsgBox("Going to Main Form")
    End Sub
End Module
