' Declares the program-wide state that the forms and routines elsewhere in the program share. It
' covers report options and flags, date and period strings, selection arrays, scratch totals and
' counters, array subscripts, Excel automation objects, MYOB AccountRight API settings, shipping
' and label layout values, and an entry point into the Windows HTML Help library. Every member is
' Public in a module, so any code in the project can read or write it without qualification, and a
' value set by one method stays in place for the next method that reads it. Apart from the one
' constant, no declaration here gives an initial value: numbers start at zero, Booleans at False,
' and strings, arrays and object references at Nothing until other code assigns them or ReDims
' them.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Strings
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Services.Contact
Imports System.Net.Http
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports Newtonsoft.Json
Imports System.Net.Http.Headers

Partial Module AllCommonStuff
    ''' <summary>
    ''' In a list such as A, B As Short, each name without its own As clause takes the type of the
    ''' next As clause to its right, so a variable's type in these lines comes from reading forward,
    ''' not from its name. BudgetInExcel() has no size and stays Nothing until a ReDim gives it
    ''' elements, so indexing it earlier raises NullReferenceException. BudgetYear is Integer, while
    ''' YearSub, YearValue and BudgetUpdateYear are Short.
    ''' </summary>
    Public AnErrorOccurred As Short, BudgetInExcel() As Short, BudgetAcs As Short, BudgetYear As Integer
    ''' <summary>
    ''' All eight names here are Short, including the ones that read like flags. A test such as If
    ''' CheckOnly Then is therefore true for any non-zero value, not only for -1, which is what True
    ''' becomes when it is converted to Short.
    ''' </summary>
    Public AccountBudgetsFound, AdjustStockOnly, CheckOnly, FirstBgtCol, LastBgtCol, LoadBgtAc, MissingAccount, NbrExcelFields As Short
    Public SelectedMth As String, SelectedMM As Short, UpdateMYOBBudget As Boolean, YearSub, YearValue As Short
    ''' <summary>
    ''' These period boundaries are plain String fields, so nothing here enforces a format. Every
    ''' reader must parse them the same way the writer built them. Comparing them as text orders
    ''' them correctly only when they share a fixed-width layout with the largest unit first; as
    ''' text, "10" sorts before "9".
    ''' </summary>
    Public sBudgetYear, sFirstMonthInYear, sLastMonthInYear, sStartFirstYear, sEndFirstYear, sEndSecondYear, sXFromYYMM, sXToYYMM As String
    ''' <summary>
    ''' CrLf is an ordinary String field, not the vbCrLf constant, so it holds Nothing until some
    ''' code assigns it. The &amp; operator treats Nothing as empty text, so text built with CrLf
    ''' before that assignment gets no line break. ExcelField() stays Nothing until it is ReDim'd.
    ''' </summary>
    Public ExcelField() As String, BgtAcNbrFld, BgtAcNameFld, ItemNbrFld As Short, SheetName As String, SheetStarted, Started As Short, CrLf As String
    Public AbortHits As Short, AccountsLoadedByCode, AccountsLoadedByID As Boolean
    Public AccumulateInvoice, AdjustmentCredit, AlreadyAdded, AllocateValue, AllocateVolume, AnnOkay As Short
    ''' <summary>
    ''' BarCodeFieldNbr takes String from the As clause after BaseCurrency, so it holds text despite
    ''' its name. AnyYearOkay and AutoLogin are Boolean, and AllAccounts is Short.
    ''' </summary>
    Public AnyYearOkay As Boolean, AppDrive As String, AllAccounts As Short, AppHelpFile As String, AutoLogin As Boolean, BarCodeFieldNbr, BaseCurrency As String
    Public BodyFont, BudgetColDiff, BudgetUpdateYear As Short
    Public BudgetVal, BudgetGP, BudgetMthVal, BudgetMthGP, BudgetYtdVal, BudgetYtdGP, BuyPrice As Decimal
    Public CalculatePCSales, CanCombineJobs As Short, CardType, CarrierIn, CarrierOut As String, CashBasis As Short
    Public CatgyFromCode, CatgyToCode, CatgyFromName, CatgyToName, CentsLitreRates As String, CentsLessLimit, CentsOverLimit, CentsLimit As Decimal
    Public CheckFromDate, CheckToDate, CheckToDatePlusOne As String, CheckQtyOH, CheckValOH As Decimal, CheckSaleDates, CheckShippingFile, Lorlaro, Clearwater As Short
    Public ClosedSalesOnly, ClosedSalesOnlyCP, ClosedSalesOnlyITS, ClosedSalesOnlyITP As Boolean
    ''' <summary>
    ''' ColumnYear, ColumnIsMonth, ColumnMthName and ColumnMonth are four separate arrays, each
    ''' sized by its own ReDim. Code that reads them with a single column subscript needs all four
    ''' resized to cover that subscript, because nothing in the declarations keeps their lengths
    ''' equal.
    ''' </summary>
    Public ColumnYear() As String, ColumnIsMonth() As Short, ColumnMthName() As String, ColumnMonth() As Short, CommissionRate, CommissionValue As Decimal
    Public CompanyAddress, CompanyName, CompanyAbbrev, CompanyFileName, CompanyFileNumber, CompanyFileVersion, CompanyFileProduct, CompanySerialNumber, CompanyFileType As String
    Public ComingFromCSL As Short, ConsGroupName, ConsReportName As String, ConvertToLocal As Short, CategoryDefinition As String, COSInclOpBal As Short
    Public COSGroup1Ac, COSGroup2Ac, COSGroup3Ac, COSGroup1Name, COSGroup2Name, COSGroup3Name, COSGroup3Max As String
    ''' <summary>
    ''' CrtCostV and CrtQtyCommittedV are Double, while the neighbouring amounts are Decimal. An
    ''' expression that mixes the two yields Double, whose binary fractions cannot hold most decimal
    ''' amounts exactly: 0.1 + 0.2 gives 0.30000000000000004. Such results need rounding before they
    ''' are compared or displayed.
    ''' </summary>
    Public CrtSupplSub, CreateBill, CreateSummary As Short, CrtAmtV, CrtAvCostv, CrtQtyV As Decimal, CrtCostV As Double, CrtPriceV, CrtValueV As Decimal
    Public CrtQtyCommittedV As Double, CrtQtyOnOrderV, CrtQtyAvailableV As Decimal, CrtNbrItems As Short
    Public CurrencyIsLocal As Boolean, CurrencyPrinted, CurrencyToForeign, CurrencytoLocal As Short, CurrenciesLoaded As Boolean, CurrentMonth, CurrentYear As Short
    Public CustLoadedByID As Boolean, CustomerCustomList1Name, CustomerCustomList2Name, CustomerCustomList3Name As String, CustomerSalesFound() As Short
    Public CustomListsRead, CustomListsFound As Short, CustomersHaveBeenReadByID, CustomListsCustomerLoaded, CustomListsItemLoaded, CustomListsSupplierLoaded As Boolean
    Public CustomListCustomerFound, CustomListItemFound, CustomListSupplierFound As Short, CustomListsLoaded As Boolean
    ''' <summary>
    ''' DataSetFileName and DateSetFlag are String, and DatefromKeys, DetailFormat and DateTypedIn
    ''' are Short. Each group is typed by the As clause that follows it.
    ''' </summary>
    Public DataItems() As String, DataSetFileName, DateSetFlag As String, DatefromKeys, DetailFormat, DateTypedIn As Short
    Public DBaseCountry, DBaseVersion, DBaseFax, DBasePhone, DBaseContact As String, DecimalsForQty, DecimalsForPercent As Short
    Public DefaultPrinter, DefaultSourceAc As String, DiffV As Decimal, DontCombineJobs, DoubleSpacing, EmailTheFile As Short
    Public EscapeKeyPressed As Boolean
    Public EventInterval As Integer
    Public EventItems As Integer
    Public Excel2003 As Boolean
    Public ExcelExtension As String
    Public ExcelFileOpen As Short
    ''' <summary>
    ''' ExcelInputFile and ExcelOutputFile are Boolean, ExcelNotVisible is Short, and ExchAdjAc is
    ''' Boolean. Each takes the As clause that follows it, whatever its name suggests.
    ''' </summary>
    Public ExcelInputFile, ExcelOutputFile As Boolean, ExcelNotVisible As Short, ExchAdjAc As Boolean
    Public ExcludeCustomers, ExcludeSupplierCustomList, ExcludeMonths, ExcludeZeroSales As Short, ExitOkay As Boolean, FileError, FileIsValid, FileNbr As Short
    Public File1Path, File1File, File2Path, File2File, File3Path, File3File, FileType As String, Finished As Short, FirstCatgyCode, FirstLocnCode As String
    Public FirstMonth, FirstMonthCol, FirstMonthForReporting As Short, FirstRow As Integer, FirstYear As Short, FixedPath As String
    Public ForeignV, ForeignAmt, ForeignPmtAmt, ForeignNet, ForeignAmtApplied, ForeignBalanceDue As Decimal, ForeignSalesFound, ForeignPurchFound As Short
    ''' <summary>
    ''' The trailing underscore continues the statement, so ForeignTax through ForeignUnitPrice on
    ''' the next line are also Decimal. Only ForeignCode is String.
    ''' </summary>
    Public ForeignCOS, ForeignDiscount, ForeignExclAmt, ForeignFreight, ForeignGST, ForeignGSTTotal, ForeignInclAmt, ForeignLineTotal, ForeignSubTotal, _
        ForeignTax, ForeignTotal, ForeignTotalAmount, ForeignUnitPrice As Decimal, ForeignCode As String
    Public ForeignTotSales, ForeignTotCost, ForeignTotProfit, ForeignTotUnits, ForeignTotGST As Decimal, FoundForeignCode As Short, FoundIncl As Boolean
    Public FreightExclAmt, FreightInclAmt As Decimal, FromDateX As String
    Public FstMthNbr, FstMthPd, LstMthPd, FstMthYtd, LstMthYtd, FstYear, LstYear, FileOkay, FirstCheck, FoundAddr2, FoundAddr3, FoundAddr4 As Short
    Public FranchiseesOnly As Boolean, FullCustCodeLen, FullCustNameLen, FullItemCodeLen, FullItemNameLen As Short, FullItemsHaveBeenRead As Boolean
    Public GLBudgetFileRqd As Short, GotCompanyInfo, GotLocations As Boolean, GrandTotSales, GrandTotCos As Decimal, GroupByIdent, GroupByList As Short
    Public GroupDefinitionCustomer, GroupDefinitionItem, GroupDefinitionSupplier, GroupType As String
    Public GotError, GroupNameLen, GroupTotalsOnly, GSTInclusive As Short, GSTInclusiveSetting As Boolean, GSTName As String, HeadingFont As Short, HelpFileName As String
    ''' <summary>
    ''' HelpContextID is Short, so it can hold context numbers only up to 32,767. Passing it to the
    ''' Integer dwData parameter of HtmlHelp widens it without loss. EVLELORUserFlag through
    ''' IncludeBudgets are Short as well.
    ''' </summary>
    Public HourlyRate As Double, HelpContextID, EVLELORUserFlag, EVLELOROrdering, IncludeAllItems, IncludeAllTypes, IncludeAverages, IncludeBalances, IncludeBudgets As Short
    Public IncludeBuiltItems As Boolean, IncludeCardDetails, InclDate, InclInvNo, InclQty, InclPrice, InclSales, IncludeDebtor, IncludeDescription, IncludeFeeSummary, _
        IncludeInactiveCustomers, IncludeInvNo, IncludeInvoices, IncludeGrandTots, IncludeGSTCol As Short
    Public IncludeItemOnly As Boolean, IncludeItemsZeroStock, IncludeJobNbr, IncludeJournals, IncludeMargins, IncludeMthCols, IncludeNoSales, IncludeNoSP, IncludeOpBal, IncludeOrders As Short
    Public IncludePercentCols As Boolean, IncludeQty, IncludePrice, IncludeSales, IncludeSalesPerson, IncludeShippingRecords, IncludeShipVia, IncludeStockTurn, _
        IncludeSupplInv, IncludeUnitSales As Short
    ''' <summary>
    ''' IncludeZeroLines is Boolean and IncludeZeroValues is Short. Their names are close, so check
    ''' which one a condition reads, since Short tests true for any non-zero value.
    ''' </summary>
    Public IncludeZeroLines As Boolean, IncludeZeroValues As Short, IncomeAccounts As String, IniFileLinesAssigned As Short, InventoryItemsHaveBeenRead, InventoryOnly As Boolean
    Public InvceSub As Integer, ItemCustomListsLoaded As Boolean, ItemCustomList1Name, ItemCustomList2Name, ItemCustomList3Name, ItemList1, ItemList2, ItemList3 As String
    ''' <summary>
    ''' ItemQtyAvailableV and ItemQtyOnHandV are Integer. A fractional quantity stored in them is
    ''' converted with banker's rounding: 2.5 becomes 2, 3.5 becomes 4, and 2.4 becomes 2. Totals
    ''' built from these fields lose the fraction.
    ''' </summary>
    Public ItemOkay, ItemPriceMatrixHasBeenRead As Boolean, ItemsNotFound As Short, ItemQtyAvailableV, ItemQtyOnHandV As Integer, ItemSalesTotal As Decimal
    Public ItemTotalsOnly As Short, ITSub As Integer, JobBgtFileExists, JobLyrFileExists As Short, JobDefinition As String, JobsRead As Boolean
    Public JnlTransRead, JustTesting, KeepExcelFile, LastCheck, LastCustSub, LastMonthInYear As Short, LastFromDate, LastToDate As String, LastSalesV As Decimal
    Public LeaveExcelClosed, LicenceExpired, LinesBuilt, LinkPurchases As Short, LinkedAccountsRead As Boolean, List1ID, List2ID, List3ID, ListSub As Integer
    Public LocalCurrencyCode, LocationFromCode, LocationFromName, LocationToCode, LocationToName As String, LocnFromSub, LocnToSub As Short, LocationsHaveBeenRead As Boolean
    Public LongestItemCode, LongestItemName As Short, LowestAcLD As String, LSLines As Short, MainCardsHaveBeenRead, MainItemsHaveBeenRead As Boolean
    ''' <summary>
    ''' Max and Tot subscript fields come in different widths across the module. Short ones stop at
    ''' 32,767, and incrementing past that raises OverflowException, because Visual Basic checks
    ''' integer overflow by default. MaxOrderSub, MaxRptSub and MaxShipSub are Integer, while
    ''' MaxRowSub and MaxEmplSub are Short.
    ''' </summary>
    Public MakeChart As Short, MakeNewLogin As Boolean, MaxEmplSub As Short, MaxOrderSub As Integer, MaxRowSub As Short, MaxRptSub, MaxShipSub As Integer
    Public MaxSimpleSub As Short, MaxTrnSub As Integer, MsgTimes, MultiPeriodReport As Short
    Public MYOBInterface, MyobPath, MyobFile, MYOBReport1, MYOBReport2, MYOBReport3 As String, NbrDelimiters, NbrMths As Short, NeedRGB As Boolean
    Public NbrMthsPd, NbrMthsYtd, NbrMonths, NbrPurchases, NbrSelected, NbrYears As Short, NeedInclusiveSales, NeedCustomLists, NeedNewAPIToken As Boolean
    Public NewPageFlag, NextCol, NoCostCols, NoDisplayLoading, NoIniFile, NoPageNbr As Short, NoProgressBar As Boolean, Nototals, NoTotalPercent, ODBCConnected As Short
    Public ODBCDSName As String, Oncloud As Boolean, OnHandFromCol, OnHandToCol As String, OpeningBal As Decimal, OneLinePerCustomer, OrderSub As Short
    Public OutputFileAction, OutputFilePath, OutputFileName, OutputFileType, OutputFileExtension, PageBreakAcs As String, PageBreakFlag, PageNbr As Short
    Public PageTopV, PageSkipV As Integer, PaidPurchasesFlag As String, PartialSelection As Boolean, PdOkay, PercentAbove100, PreLoadCust As Short, ProgramDataFolder As String
    Public Pricefound, PrintAcNbrs, PrintBalance, PrintMonthName, PrintLevel, PrintToFile, PrintToPrinter, PrnCancelled, PrnCopies, PrnOrient, PrnSpacing As Short
    Public ProdCatName As String, ProgressShowing As Boolean, PTLines As Short, PurchaseOrderDate, PurchaseOrderNumber, PurchaseOrderComment, PurchaseOrderMethod As String
    Public QtyDecimals, RGBLG1, RGBLG2, RGBLG3, RGBMG1, RGBMG2, RGBMG3, RGBGR1, RGBGR2, RGBGR3, RankByTurnover As Short
    Public RebateRate As Decimal, RebateGLCode As String, RebateValue As Decimal, RecCount As Integer, RegisteredToName As String, RegOkay, RepeatHeadings As Short
    Public ReportBasis As String, ReportbyCustomer, ReportbySupplier, ReportRequired As Short, ReportIsValid As Boolean, ReportZone As Short
    Public RequestedCurrency As String, RetainAPIToken As Boolean, RetainCurrency As Short, RoyaltyOnly As Boolean
    ''' <summary>
    ''' RptNames() and RptNameSub() are separate arrays with no size. Each stays Nothing until its
    ''' own ReDim, and indexing it before then raises NullReferenceException. The Pos fields on this
    ''' line are Short scalars.
    ''' </summary>
    Public RptNbr As Short, RptNames() As String, RptNameSub() As Short, RptSub As Integer, RptODBC, RptNbrPos, RptODBCPos, RptFavPos, RptSellaraPos, RptNamePos As Short
    Public SeparateLocations As Boolean, SKReport1, SKReport2 As Short, SKVersionNbr As Single, SalesFound, SalesPersonSub, SampleContextID, SavedRow As Short
    Public SearchNames() As String, SearchRptNbrPos, SearchRptSellaraPos, SearchRptNamePos As Short, SecondCatgyCode As String, SelectedCatgySub As Short
    Public SelectedCatgyCode, SelectedCurrCode As String, SelectedSPSub As Short, SelectDebtor As Integer
    Public SelectIdentifiers, SelectJobs, SelectSupplier, SelectedCategoryNbr, SelectedGroupNbr As Short, SelectedCardID As Integer, SelectedCardUID As String
    Public SelectedCardSub As Integer, SelectedGroup As String, SelectedList As Short, SelectedListID As Integer, SelectedLocnCode As String, SelectedLocnSub As Short
    Public SelectedSupplier As String, SelectedSupplierSub, SelectedYear, SelectedMonth, SelectedWeek, SetOrderCOS, SeparateOrderCols, SeparateOutputFiles As Short
    Public ShippingTermIn, ShippingTermOut, ShippingTerm As String, ShipSub As Integer, ShowAvailable As Short, ShowBelowReOrder As Boolean
    Public ShowCosts, ShowCurrentStock, ShowAverageCost, ShowLastCost, ShowList As Short, ShowListID As Integer, ShowMargins As Short, ShowNegativeonly As Boolean
    Public ShowNoShipments, ShowSupplierItem, SimpleSub, SingleCurrency, SortList As Short, SortListID As Integer, SortListName As String, SideKickMode As Short
    ''' <summary>
    ''' SortbyAvailable through SortbyCustomer are Boolean, but SortbyCustomerName is String because
    ''' its own As clause follows it. A test written as If SortbyCustomerName Then converts text,
    ''' not a flag.
    ''' </summary>
    Public SingleJobDefinition As String, SortArray() As String, SortbyAvailable, SortbyAverage, SortByCurrency, SortbyCustomer As Boolean, SortbyCustomerName As String
    ''' <summary>
    ''' All twenty-five sort flags are Boolean through the final As. Each is a separate variable,
    ''' and nothing in these declarations stops several from being True at once.
    ''' The Sort flags are Boolean while most Include and Use flags are Short. AssignValue converts
    ''' the two kinds differently, so changing a flag's type changes which saved text it accepts.
    ''' </summary>
    Public SortbyCustID, SortbyCustItem, SortbyDate, SortbyDueDate, SortbyPrmDate, SortByProfit, SortByGroup, SortbyIncrease, SortByInvoice, SortbyItem, _
        SortbyItemCode, SortbyItemName, SortbyJob, SortByLocation, SortbyLocnItem, SortByMargin, SortbyName, SortbyOrder, SortbyReference, SortbySales, _
        SortBySalesPerson, SortByState, SortBySupplier, SortByTurnover, SortbyVolume As Boolean
    ''' <summary>
    ''' SortOption is Short while SubSortOption is String, so the two sort settings cannot be
    ''' compared or assigned to each other without conversion.
    ''' </summary>
    Public SortOption, SpacesforZeros As Short, StartingUp As Boolean, StepFlag, StockSaleMonths As Short, SubSortOption As String, SubTotalsOnly As Short
    Public SummariseByFranchisee As Boolean, SummaryFormat, SupplSub As Short, SuppliersAreSelected As Boolean, SupplierTerm As String, SupplierTotalsonly As Short
    Public SupplierCustomListsLoaded, SuppliersHaveBeenReadByID As Boolean, SupplierCustomList1Name, SupplierCustomList2Name, SupplierCustomList3Name, TabComma As String
    Public TableError As Boolean, TargetPath, TargetFile, TargetType, TargetTable As String, TaxCodesRead, Testing As Boolean
    ''' <summary>
    ''' TickBoxID() holds Integer identifiers and TickBoxUID() holds String identifiers. They are
    ''' sized independently, so code that pairs them by index needs both resized to at least
    ''' TickBoxEntries elements.
    ''' </summary>
    Public TickBoxID() As Integer, TickBoxUID() As String, TickBoxEntries, TimeOutError, TimesRound As Short, TitleforDateRange, TodayFlipped, ToolAction As String
    Public ToolRptNbrPos, ToolRptSellaraPos, ToolRptNamePos As Short, ToolNames() As String, ToolNameSub() As Short, TransferReqd As Short, TrnCOS, TrnMargin As Decimal
    Public TotalGroups, TotalReports, TotalSearchs, TotalTools As Short, TotAmtV As Decimal, TotCustSales() As Decimal, TotQty, TotAvailableV As Decimal
    ''' <summary>
    ''' TotInvSub is Decimal, as is MaxInvSub further down. Using either as an array subscript needs
    ''' a conversion to Integer, which rounds half to even, so 2.5 becomes 2.
    ''' </summary>
    Public TotCurrencySub, TotEmplSub As Short, TotInvSub As Decimal, TotLines, TotListSub As Short, TotOnHandQty, TotOnHandVal As Decimal, TotOrderSub As Integer
    Public TotRowSub As Short, TotRptSub, TotShipSub As Integer, TotSimpleSub As Short, TotSortSub, TotTrnSub As Integer, TotV1, TotV2 As Decimal, TMLines As Short, TrnSub As Integer
    Public Underline As Short, UniqueFileID As String, Updated, UpdateMYOB, UseAddress, UseAverageCost, UseBuiltItems, UseCategories As Short, UseExcelColour As Boolean
    Public UseFormPrice, UseInvoices, UseInteractive, UseLocations, UseStatic, UseOneShipRecord, UseManyShipRecords, UseOrders, UseJobBalance, UseJobDetail, _
        UseJobHeader, UseJobLevel, UseItmNbr, UseItmDescr, UseItmBoth, UseInvDescr, UseLastCost As Short
    Public UseLoadFactor As Boolean, UseSales As Short, UseSelectionArray As Boolean
    Public UseStandardCost, UseStockAvailable, UseStockOnHand, UseMTHValues, UseYTDValues, UsingCustGroup, UsingItemGroup, UseOnlyFromDate, UseOnlyToDate As Short
    Public UserAccessActive As Boolean, UserCountry, UserLockNbr, UserKey, UserName As String, UserSub, UseShippingAddress, UsingForeignCurrency As Short
    Public UsingProgramDataFolder As Boolean, VarianceCol As String, VolumeFieldNbr, VolumeListNbr As Short, VolumeMultiplier As Double, AccountGroup() As String
    Public WarnNoListSelected As Short, WinDateFormat, WindowsVersion As String, YearNbr As Short, YearStarts As String, YearToDateOnly As Boolean, YtdOkay, ZeroValue As Short

    Public I, J, K, L, M, N, O As Integer, DD, MM, YY, AnyDateRange, AnyTwelveMonths, OnlyFromNeeded, OnlyToNeeded, FirstMthIndex, LastMthIndex, LastMth As Short
    Public ToDateX, StartFinancialYear, EndFinancialYear As String
    ''' <summary>
    ''' Every Col field is String, not a number. Moving a column left or right needs the value
    ''' converted first, and arithmetic on the raw text raises InvalidCastException.
    ''' </summary>
    Public AmtCol, AvCostCol, AvailableCol, CommittedCol, COSCol, CreditCol, CustCol, CustIDCol, CustNameCol, DateCol, DebitCol, DescrCol, DiffCol, DiscCol, _
        IdentifierCol, InvNoCol, ItemCodeCol, ItemNameCol, JobCol, LocnCol, MarginCol, MemoCol, OrderCol, PriceCol, PercentCol, ProfitCol, ProfitPCCol, QtyCol, _
        RateCol, RefCol, SalesCol, SalesPersonCol, ShipViaCol, SrcCol, StatusCol, SupplierCol, TotalCol, UnitCol As String
    Public BudgetPath, BudgetFile As String, BGTFileOkay As Short, CPSPDPath, CPSPDFile As String, CPSFileOkay As Short
    Public Decimals, PCDecimals As Integer, PurchasesFrom, PurchasesTo As String, PercentDecimals, CrtMthPeriod, CrtYtdPeriod As Integer, FoodFrom, FoodTo As String
    Public ListNbr, NeedItemDetails As Short, RptPeriod As Integer, Percentage As Double, PeriodNbr As Integer, PeriodRange As String, PreviousYear As Integer
    Public ReportFormat, RunMode, SalesFrom, SalesTo, SavedFormat, SavedRange, SavedYear As String, SheetNbr As Short, ThisID As Integer, ValidJob As Short
    Public V1, V2, V3, V4, V5 As Integer, WagesFrom, WagesTo As String

    Public SortedItemCode() As String, SortItemArray() As String, SortedCustCode() As String, SortCustArray() As String
    Public CustomListID() As Integer, CustomListText() As String, CustomListNbr() As Short, CustomListName() As String, CustomListType() As String
    ''' <summary>
    ''' The GST tax code identifier is kept both as a Guid in LinkedGSTCodeGUID() and as text in
    ''' LinkedGSTCodeUID(). Each array is ReDim'd on its own, so code that changes one entry must
    ''' change the matching entry in the other to keep lookups by either form consistent.
    ''' </summary>
    Public TotLinkedTaxSub, MaxLinkedTaxSub, LinkedGSTCodes As Short, LinkedGSTCodeGUID() As Guid, LinkedGSTCodeUID() As String, LinkedGSTCode() As String
    Public LinkedGSTCollectedID() As Integer, LinkedGSTCollectedAcCode() As String, LinkedGSTPaidID() As Integer, LinkedGSTPaidAcCode() As String, LinkedGSTRate() As Double
    ''' <summary>
    ''' The currency arrays are sized independently, and CurrencySub, MaxCurrencySub and
    ''' LinkedCurrCodes are Short. CurrencyRate() is Double, so conversions using it carry binary
    ''' rounding and need rounding before they are shown as money.
    ''' </summary>
    Public LinkedCurrCodes, CurrencySub, MaxCurrencySub As Short, CurrencyUID() As String, CurrencyCode() As String, CurrencyName() As String, CurrencyRate() As Double
    Public CurrencySymbol() As String, CurrencyDtrsAcUID() As String, CurrencyDtrsAdjAcUID() As String, CurrencyCtrsAcUID() As String, CurrencyCtrsAdjAcUID() As String

    Public iFound, iMsgR, iMth, iNbr, DDV, MMV, YYV As Short, AcExchID As Integer, AcNameLen, AcNbr, AcSub As Short, ActivitiesRead As Boolean, ActiveOnly As Short
    Public AmtV As Decimal, ArySub As Integer, AryTBoxName() As String, BadDate As Short, BPFlag As String, BSAcsLoaded As Boolean, DebitEntry, CreditEntry, CardSub As Short
    Public CatgySub As Integer, CategoryTracking As String, ColNbr, ColumnsWeekly, Coms, Consolidate As Short, CreditV, CrtAmt As Decimal, CrtSub, CrtAccountID As Integer
    ''' <summary>
    ''' cX takes Decimal from the As clause after DebitV. DontNeedSP and EmplSub are Short.
    ''' </summary>
    Public CrtAcLevel As Short, CrtJobID As Integer, CSVFile As Boolean, Currsn As String, CustListItems, CustSub As Short, cX, DebitV As Decimal, DontNeedSP, EmplSub As Short
    Public EmployeeCardsRead As Boolean, FilterByCustGroup, FilterByItemGroup, FmtBrktFound, FmtDecimals, FmtDlsn, FmtLen As Short, FullItemsRead As Boolean
    Public GetActualsforLastYear As Integer, GroupSub, HdgTabs As Short, HdgText, HdgText2 As String, iListIndex As Integer, IncludeItemsOnOrder As Short
    Public IsCreditValue, isEnterprise As Boolean, iSub As Integer, IncludeClosedInvoices, InventoryReqd, InvTypeNbr As Short, IssuingAcID As Integer, IssuingAcCode As String
    Public ItemSub, JobSub As Integer, JnlRecNbr, LastCol, LastRow, LastArySub As Short, LastSourceID As Integer, LastSourceUID As String, LeftXLCol, Level As Short
    Public XLineID As Integer, LineNbr As Short, LinkedTaxSub As Integer, LHS, LHS1, LHS2, RHS, RHS1, RHS2, LocnSub, LongestCustName, LongestJobCode, LscpLines As Short
    Public MainAccountsRead, MainActivitysRead, MainCardsRead, MainItemsRead, MainJobsRead As Boolean, MaxCommentLen As Short, MaxInvSub As Decimal
    Public MaxDispenserSub, MaxINDPItemSub, MaxINDPJobSub, MaxLocnSub, MaxLocnArySub, MaxMainAcSub, MaxMainActSub, MaxMainCrdSub As Short, MaxMainItemSub As Integer
    Public MaxMainJobSub, MaxPriceSub, MaxPurchSub, MaxSaleLineSub, MaxSPSub, MaxSupplSub, MaxTaxSub, MaxTBItems As Short, MaxUserSub As Integer
    Public MergeCols As String, MergeCustomers As Short, MthAmt As Decimal, MthNbr As Short, MultipleLocations As Boolean, N1, N2, N3, NbrWdth, NeedHdg As Short
    Public NewDataSource As Boolean, NewPage, NoDateStamp, NoMore, NShort As Short, Okay As Boolean, PercentV As Decimal, PriceLevel, PriceSub As Short, ProfitV As Decimal
    Public PrtCancelled, PtrtLines, Purchsub As Short, QtyV, QtyFromV As Decimal, RecNbr As Short, RecipientAcID As Integer, RecipientAcCode As String
    ''' <summary>
    ''' The underscore continues the list, so RowNbr through SalesAreMonthly on the next line are
    ''' Short, along with ReportByCustGroup through RightXLCol.
    ''' </summary>
    Public ReportByCustGroup, ReportByCategory, ReportByDate, ReportByItem, ReportByItemGroup, ReportByJob, ReqdPriceLevel, RGBC1, RGBC2, RGBC3, RightXLCol, _
        RowNbr, RowFields, RptCustNameLen, RptItemCodeLen, RptItemNameLen, RptLines, SalesAreMonthly As Short
    Public SalesByDate, SalesBySource As Boolean, SaleLineSub As Short, SalesV, SalesFromV As Decimal
    Public SelectedPriceLevel, SeparateItems, ShowFiles, ShowLastYearAsBGT, ShowLastYearCol, ShowLastYearVar, ShowLastYearBoth, ShowLastYearMth, ShowLastYearYTD, _
        ShowVarLastYear, ShowOnRight, ShowSelectedYTD, ShowPrtDialog, SomethingPrinted, SortLen, SortListNbr, SortSub, SPSub, SPMaxSub As Short
    Public StockByLocationHaveBeenRead As Boolean, Tabs As Short, TBItemSub As Integer, TempTot, TempV As Decimal, ThisMM As Short
    ''' <summary>
    ''' TotalBuy, TotalSell and TotalInventory are Short despite being totals. They hold whole
    ''' numbers up to 32,767, and assigning a larger or fractional value either overflows or rounds.
    ''' </summary>
    Public TotalExclTot, TotalForeignExclTot, TotalForeignGSTTot, TotalForeignAmount As Decimal, TotalBuy, TotalSell, TotalInventory As Short
    Public TotalQtyOH, TotalValOH, TotalCost, TotalSales, TotalCostYtd, TotalSalesYtd, TotalValue As Decimal, TotAcSub, TotDispenserSub, TotINDPItemSub, TotINDPJobSub As Short
    ''' <summary>
    ''' TotQtySold is Double while TotSales, TotGST and the other money totals are Decimal, so any
    ''' sum that mixes quantity and amount is computed in Double.
    ''' </summary>
    Public TotPercent, TotProfit As Decimal, TotQtySold As Double, TotGST As Decimal, TotSaleLineSub As Short, TotSales As Decimal
    Public TotSalesPersons, TotSPSub, TotSupplSub, TotTaxSub, TotTBItems As Short, TotUnits As Decimal, TotUserSub As Integer, TotV, TotFromV, TotForeignV As Decimal
    Public SrcSub, TotInvTrnSub, TotIncTrnSub, TotCOSTrnSub, TotalGSTTot As Short, TotalAmount, TotalApplied, TotalToApply As Decimal, TotSrcSub As Short
    Public TrnBalance, TrnGST As Decimal, TrnTaxCode As String, TrnExclAmt, TrnInclAmt As Decimal, TrnPurchaseUID As String, TrnTotal As Decimal, UnitDefinition As String
    Public UseTaxNumber As Short, VolumeV As Decimal

    ''' <summary>
    ''' GSTCollectedID and GSTPaidID are Long (64-bit), while the elements of LinkedGSTCollectedID()
    ''' and LinkedGSTPaidID() are Integer. Copying a value outside the Integer range from one into
    ''' the other raises OverflowException.
    ''' </summary>
    Public GSTCollectedID, GSTPaidID As Long, sCollUID, sPaidUID, sTaxCode, sTaxDescr, sCrtBuyTaxCode, sCollectedCode, sPaidCode As String

    ''' <summary>
    ''' XPrice and XQty are Double while BasePrice through XAmt are Decimal. Multiplying price by
    ''' quantity in Double gives a binary approximation, which needs rounding before it is stored
    ''' back into a Decimal amount.
    ''' </summary>
    Public BasePrice, AvCost, LastCost, StdCost, XFreight, XFreightForeign, XAmt As Decimal, XPrice, XQty As Double
    Public XQtyCommittedV, XQtyOnOrderV, XQtyAvailableV As Decimal
    Public XFinYr, XPeriod As Short
    Public XDefaultReOrderV, XMinLevelV As Integer
    Public sDD As String
    Public sYY As String
    Public sBusinessName, sAcInDent, sBaseDate, sCallingForm, sCardUID, sCrtAcUID, sCrtAcCode, sCrtAcNbr, sCrtAcName, sCrtAcType, sCrtAddress, sCrtAddr1, sCrtAddr2, sCrtAddr3, sCrtAddr4, sCrtAddr5 As String
    ''' <summary>
    ''' sCrtAcLevel is Short even though it carries the s prefix. Other exceptions to the
    ''' mostly-String s fields are sRW and sRV (Integer), sXQty (Double) and sXRate (Decimal), so
    ''' the prefix is not a reliable guide to type.
    ''' </summary>
    Public sCrtAcLevel As Short
    Public sCrtAmount, sCrtBuyUnitMeasure, sCategoryCode, sCrtCardID, sCrtCatgyCode, sCrtCode, sCrtContact, sCrtCost, sCrtCustName, sCrtDate, sCrtDescr, sCrtDisplayID, sCrtEmail, sCrtField1, sCrtField2, sCrtField3 As String
    Public sCrtGroup, sCrtIdent, sCrtIdentifiers, sCrtInvNo, sCrtInvSuppinv, sCrtItemAc, sCrtItemCode, sCrtItemName, sCrtItemDescr As String, sCrtGuid As Guid
    Public sCrtJobName, sCrtJobDescr, sCrtJobUID, sCrtLD, sCrtList1, sCrtList2, sCrtList3, sCrtLastName, sCrtFirstName, sCrtLineMemo, sCrtLocnCode, sCrtLocnName, _
        sCrtLocationIdent, sCrtLocationName, sCrtLocnUID, sCrtLocation As String
    Public sCrtMemo, sCrtMonth, sCrtName, sCrtNotes, sCrtCountry, sCrtCity, sCrtState, sCrtPostCode As String
    Public sCrtPrice, sCrtFax1, sCrtPhone1, sCrtPhone2, sCrtPhone3, sCrtOnHOld, sCrtOrderNo, sCrtPurchNo, sCrtRate, sCrtRegion, sCrtSales, sCrtMargin, sCrtSalutation, _
        sCrtSellUnitMeasure, sCrtStreet, sCrtSPersonName, sCrtSupplItem, sCrtSupplUID, sCrtSuburb, sCrtSupplName, sCrtVolume, sCrtYear As String
    Public sCardRecUID, sCrtPriceLevel, sCrtRef, sCrtQty, sCrtSalesPersonUID, sCrtStatus, sCrtSupplInvNo, sCrtTaxCodeUID, sCrtTaxNumber, sCrtTBName, sCrtUID, sCrtID As String
    Public sCurrencyUID, sCurrencyText, sCeasePrinting, sChr, sBalDueDate, sDateFlipped, sDueDate, sEndFY, sEndMYOBYearYMD, sEndYMD, sEntryType, sExchAcCode, sFirstDigit As String
    Public sFromDate, sFromYMD, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear, sFlippedLastMonth, sHdg, sIncomeAcCode, sExpenseAcCode, sInclusive As String
    Public sInvComment, sInventoryAcCode, sInvoiceStatus, sInvoiceType, sIsIndividual, sJournalMemo, sJournalType, sLastDigit, sLeftCol, sLastAcCode, sLastDate, sLastCurrencyCode, sLastCurrencyText As String
    Public sLastDatePaid, sLastDisplayID, sLastGSTCode, sLastIdentifiers, sLastInvNo, sLastItemCode, sLastItemName, sLastJobCode, sLastLD, sLastMemo, sLastName, sLastLineMemo, sLastCardName, sLastOrderNo, sLastRef As String
    Public sLastShipNbr, sLastSplit, sLastSrce, sLastSPersonName, sLastSupplName As String
    Public sList1Text, sList2Text, sList3Text, sListType, sMemo, sMergeLeftCol, sMergeRightCol, sPriceLevelID, sPrmDate, sPurchaseUID As String
    Public sODBCStartDate, sAPIFromDate, sAPIToDate, sParameter, sPeriodType As String
    Public sAPIFromDateLessOne, sAPIToDatePlusOne As String
    Public sOrderComment, sOrderDate, sOrderPONbr As String
    Public sPchDate, sPercent, sPrmDateFlipped, sPromisedDate, sPurchasetype, sQtrFromYMD, sQtrLYFromYMD, sQtrLYToYMD As String
    ''' <summary>
    ''' sSplitAddr() is a String array with no size, Nothing until assigned or ReDim'd. The fields
    ''' after it on this line are scalar Strings.
    ''' </summary>
    Public sRightCol, sSaleUID, sShipAddress, sShipCust, sShippingMethod As String, sSplitAddr() As String, sSupplOrdNbr, sTodaysDate, sTrnStatus, sValue, sVolumeMultiplierBase As String
    Public SelectedList1Text, SelectedList2Text, SelectedList3Text, ShowListText, SortListText As String
    Public sRW, sRV As Integer, sSQL, sStartFY, sSortOrder, sSupplierUID, sToDate, sToYM, sToYMD, sTotalType As String
    Public sTrnCardName, sTrnDate, sTrnJob, sTrnMemo, sTrnLineMemo, sTrnRef, sTrnSrce, sTxt, sTransType, sStartMYOBYearYMD, sStartYMD As String
    Public sXDatePaid, sXDateYMD, sXDescr, sXCustDisplayID, sXGroup, sXInvDate, sXInvNo, sXInvTypeID, sXItemNbr, sXItemCode, sXItemName, sXItemGroup As String, XItemSub As Integer
    Public sXJob, sxJobNbr, sXLineMemo, sXLocnIdent, sXLocnName, sXMemo, sXMonth, sXName, sXPONbr, sXPrmDate As String, sXQty As Double, sXRate As Decimal
    Public sXRef, sXSrc, sXTypeID, sXSalesPerson, sXStatus, sXSupplInv, sXSub, sXTRnRef, sXThisDate, sXFromDate, sXToDate, sXYear, sLastUID As String
    Public sXBought, sXInventory, sXSold As String
    Public XAmount, XAmtApplied As Decimal
    ''' <summary>
    ''' XLRow and XL2Row are Integer and XLCol is Short. A worksheet row number can exceed 32,767,
    ''' but a column number stays within Short, so widening XLCol is needed only if it ever holds
    ''' something other than a column.
    ''' </summary>
    Public XAcLevel As Short, XBalance, XBalanceForeign As Decimal, XCardSub As Integer, XCrtUID As String, XLCol As Short, XLRow, XL2Row As Integer
    ''' <summary>
    ''' These four fields hold Excel COM objects shared by the whole program, and XLWS2 allows a
    ''' second sheet to be addressed alongside XLWS. While any of them references a live object, the
    ''' Excel process behind it stays running. Setting them to Nothing, or releasing them through
    ''' System.Runtime.InteropServices.Marshal, lets that process exit.
    ''' </summary>
    Public XLAPP As Microsoft.Office.Interop.Excel.Application, XLWB As Microsoft.Office.Interop.Excel.Workbook, XLWS As Microsoft.Office.Interop.Excel.Worksheet, XLWS2 As Microsoft.Office.Interop.Excel.Worksheet
    Public XExpenseAcCode, XCostofSalesAcCode, XIncomeAcCode, XInventoryAcCode As String
    Public XAccountUID As String, XCrtCatgyGUID As Guid, XCrtAcGuid As Guid, XCrtBuyPerUnit As Decimal, XCrtGuid As Guid, XCrtSellPerUnit As Decimal
    ''' <summary>
    ''' XDouble, XExchRate and XCurrRate are Double, while XCOS, XGST and XCreditLimit are Decimal.
    ''' A rate applied to an amount therefore produces a Double that needs converting back.
    ''' </summary>
    Public XCardUID, XCatgyUID As String, XCatgyGuid, XCurrencyGuid As Guid, XCOS, XGST, XCreditLimit As Decimal, XCustUID As String, XDouble As Double, XExchRate As Double
    Public XGroupID As Short, XGSTAmt As Decimal, XExclAmt, XInclAmt As Decimal, XInclTot As Decimal, XItemUID As String, XItemGuid As Guid, XJobUID As String, XJobLevel As Short, XJobParentID As Integer, XLDescr, XLFile, XLPath As String
    Public XListID, XList1ID, XList2ID, XList3ID As Integer, XLocnGuid As Guid, XLong As Integer, XMth As Short, XPercent As Double, XRoyalty As Decimal, XSaleUID As String, XSales As Decimal
    Public XSalespersonID As Integer, XSalespersonUID As String, XSourceUID As String, XSupplierID As Integer, XSupplierUID As String, XTaxCodeGUID As Guid
    Public XTaxRate As Double, XTotalAmount, XTotalLines, XTotalTax, XTotalTaxForeign As Decimal, XUnitPrice As Double, XYear As Short, XDiscount As Decimal, XCurrRate As Double
    ''' <summary>
    ''' Both names have their own parentheses, so UserIDName() and UserIDReport() are each String
    ''' arrays, sized separately.
    ''' </summary>
    Public UserIDName(), UserIDReport() As String
    ''' <summary>
    ''' AryTBItemSelected(), AryTBListSelected() and AryTBSupplierSelected() are Short arrays, while
    ''' AryShipCustSelected() and ArySCItemSelected() are Integer arrays. Each takes the As clause
    ''' after its group.
    ''' </summary>
    Public MaxShipCustSub, MaxSCItemSub As Integer, AryTBItemSelected(), AryTBListSelected(), AryTBSupplierSelected() As Short, AryShipCustSelected(), ArySCItemSelected() As Integer
    Public sFirstCol, sLastCol, sFirstRow, sLastRow, sRange As String

    Public AllowAPI, APIDriver As Boolean, APISub As Integer
    ''' <summary>
    ''' These API connection values are plain module Strings, readable and writable by any code in
    ''' the program. APICloud is Boolean.
    ''' </summary>
    Public APIKey, APISecret, APIUsername, APIUserID, APIPassword, APIRemote, APIConfigText, APILocation, APIAccessToken As String, APICloud As Boolean
    Public APIClientID, APICLientSecret, APIRefreshToken, APIScope, APIServerName, APITokenURL, APIUserURL, APIWebAddress As String
    ''' <summary>
    ''' APIConfig, APIDataFile and APIFile are MYOB SDK object references. They are Nothing until
    ''' assigned, so any SDK call made through them before setup raises NullReferenceException.
    ''' </summary>
    Public APIConfig As MYOB.AccountRight.SDK.ApiConfiguration, APIDataFile As MYOB.AccountRight.SDK.Contracts.CompanyFile, APIFile As MYOB.AccountRight.SDK.Contracts.CompanyFile
    Public APIFileUID, APIBuild, APIFromVersion, APIToVersion As String
    ''' <summary>
    ''' The five sales-read markers are Short, so If tests treat any non-zero value as set.
    ''' APITableTransRead is Boolean.
    ''' </summary>
    Public API_Item_Sales_Read, API_Service_Sales_Read, API_Prof_Sales_Read, API_TimeBilling_Sales_Read, API_Misc_Sales_Read As Short, APITableTransRead As Boolean

    Public BoxWidth, BoxDepth As Double, CrtXPos, CrtYPos, LHTXPos, LHTYPos, RHTXPos, RHTYPos, LHBXPos, LHBYPos, RHBXPos, RHBYPos As Short
    Public PriorSalesPath, PriorSalesFile, PurchImportPath, PurchImportFile, ReorderInputPath, ReorderInputFile, ShippingPath, ShippingFile, _
        SupplOrderPath, SupplOrderFile, TransferPath, TransferFile As String

    Public AryItemBuyDate() As String, AryItemBuyPrice() As Decimal
    Public TotMthSalesSub, MaxMthSalesSub As Integer, MonthSalesMth() As Short, MonthSalesItemSub() As Integer
    Public MonthSalesLocnIdent() As String, MonthSalesQty() As Decimal, MonthSalesAmt() As Decimal, MonthBuiltQty() As Decimal, MonthBuiltAmt() As Decimal
    ''' <summary>
    ''' LocnSalesMthQty(,) and LocnBuiltMthQty(,) hold quantities as Short, so a cell that
    ''' accumulates past 32,767 raises OverflowException. The matching Amt arrays are Decimal. Each
    ''' two-dimensional array needs its own ReDim with both bounds before use.
    ''' </summary>
    Public LocnSalesMthQty(,) As Short, LocnSalesMthAmt(,) As Decimal, LocnBuiltMthQty(,) As Short, LocnBuiltMthAmt(,) As Decimal
    ''' <summary>
    ''' TotalItemSales is Integer, so any fractional sales amount placed in it is rounded half to
    ''' even, for example 10.5 becomes 10.
    ''' </summary>
    Public TotalItemUnits() As Integer, TotalUnits() As Integer, TotalItemSales As Integer
    ''' <summary>
    ''' The lead-time and cover fields are Short whole numbers, while LeadTimeCover() and, on the
    ''' next line, OneDayCover and QtyMthCover are Decimal. Results that mix them keep fractions
    ''' only in the Decimal fields.
    ''' </summary>
    Public DaysinMth, DaysOfCoverRqd, ItemsperBuyUnit, LeadTimeSuppl, LeadTimeShip, LeadTimeTotal As Short, LeadTimeCover() As Decimal, LeadTimeDays As Short
    Public OneDayCover As Decimal, ReOrderQty, TotalLeadTimeCover As Short, QtyMthCover As Decimal
    ''' <summary>
    ''' The continuation lines extend one declaration, so sShipNbr through sLastChange are all
    ''' String, and ShipRecordRead() is a String array with no size.
    ''' </summary>
    Public ShipRecordRead() As String, sShipNbr, sShipCompany, sShipStatus, _
           sVesselName, sDeparturePort, sDepartureDate, sArrivalPort, sArrivalDate, sConsignNo, sDateStarted, sSupplier, sStaffName, sStatus, _
           sWeight, sReceiveWhouse, sReceiveDate, sInwardsNo, sValueIn, sValueEuros, sInvoiceAmount, sLastChange As String

    ''' <summary>
    ''' Label counts, gaps and font settings are Short, including LblFontBold. The As Single on the
    ''' next line types the margins and sizes, which can hold fractional measurements.
    ''' </summary>
    Public LblsPerRow, LblsPerCol, LblFontSize, LblFontBold, LblNameTab, LblCodeGap, LblNameGap As Short
    Public LblTopMargin, LblLeftMargin, LblHeight, LblWidth As Single, LblAlignment As String, LblHeadingWidth, LblLineHeight As Single
    Public LblConvertPrice As Short, LblEject As String, LblLineSpaces, LinesPerLabel, LabelsToSkip, LabelsPerItem As Short
    Public LabelLineDetail1, LabelLineDetail2, LabelLineDetail3, LabelLineDetail4, LabelLineDetail5, LabelLineDetail6, LabelText1, LabelText2, LabelBarCodeSource As String
    ''' <summary>
    ''' LabelFileOpen, LabelFormat and LabelPriceInclusive are Short. LabelXLColumnWidth and
    ''' LabelXLRowHeight are Single, which matches the fractional widths and heights that Excel
    ''' uses.
    ''' </summary>
    Public LabelFileOpen, LabelFormat As Short, LabelFormatName As String, LabelPriceInclusive As Short, LabelXLColumnWidth, LabelXLRowHeight As Single
    Public LabelXLRowIncrement, LabelXLLineIncrement, LastLabelFormatUsed, SettingUpLabelValues, LabelSetupValuesChecked As Short

    ''' <summary>
    ''' In the HTML Help API, command 15 asks HtmlHelp to open the topic whose numeric context ID is
    ''' passed in dwData.
    ''' </summary>
    Public Const HH_HELP_CONTEXT As Integer = 15

    ''' <summary>
    ''' The Declare binds to HtmlHelpA in hhctrl.ocx, and Ansi marshals pszFile as single-byte text,
    ''' so characters outside the system code page cannot be passed in the help file path. The
    ''' integer returned comes straight from the library.
    ''' </summary>
    Public Declare Ansi Function HtmlHelp Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

End Module
