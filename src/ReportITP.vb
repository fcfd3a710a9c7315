' Builds the item-sales reports chosen by RptNo: "ITSCIT", which lists sales by customer and item,
' and "ITSITM", which lists sales by item. It writes the rows to the Excel worksheet XLWS. Control
' runs from the date-range and filter dialogs, through the customer and item reads and an optional
' customer-address download, to tick-box dialogs that pick customers, ship-to lines, items or
' groups. The sales readers fill the parallel Itm* arrays, one row per sale line. Each kept row
' becomes a fixed-width text key in SortArray whose last five characters hold the row index; after
' QSort the keys are walked in order and that index recovers the row to print. Almost all state is
' module-level and shared with the dialogs, readers and printing helpers, so flags must be settled
' before the readers run and the running totals reset around each subtotal call.
Partial Module ReportITP
    ''' <summary>
    ''' RptNo is only read and selects the layout. A cancelled dialog leaves ExitOkay at 0, which
    ''' ends the routine; most of those exits call MainWrapup before returning.
    ''' </summary>
    Public Sub ITPReportModule(ByRef RptNo As String)

        ' Used from index 0 to 26. Slot 0 stands for customers with no identifier and slots 1 to
        ' 26 for the identifier letters, because a capital letter's character code minus 64 gives
        ' its slot.
        Dim ArygrpGroupSub(26) As Short, ArygrpItemSub(26) As Short
        Dim ARow As Short, ACol As Short, ARowNew As Short, hRow As Short
        Dim ARGN As Short, ALineWdth As Short, ACount As Short, ARGN2 As Short
        Dim ItemDefn As String
        Dim sMsgTest As String
        Dim CreditsFlag As Short, LetterFlag As Short, NonTaxableFlag As Short
        Dim GotAllSales As Boolean
        Dim ItmSeq As Single, DeductQty As Single
        Dim x As Short, XCustID As Short
        Dim TotLinesFlag As Short
        Dim InvNbrSub As Short
        Dim z, XTotSales As Decimal
        Dim SLRoundAdjust As Decimal
        Dim TotAmt, TmpAmt As Decimal
        Dim ix As Short, SNIDX As Short
        Dim TaxNbrFound As Short
        Dim Temporary As String, sTmp As String

        Dim ShipCustFound As Short
        Dim ShipCustSub() As Short

        Dim nn As Integer
        Dim ArraySortField As String
        Dim ZZ As Short, SRoundCredits As String, DupBill As Short, Xuid As String
        Dim ProdIDFound As Short, GroupFlag As Short
        Dim GrandTot1, GrandTot2, LineTotal As Decimal, GrandCalc As Boolean
        Dim GrandTotCredits1, GrandTotCredits2 As Decimal, HlineNoID As Short
        Dim PrtGrandTot1, PrtGrandTot2 As Decimal, ArraySub As Integer
        Dim ExtraHeight As Short, xLeadout As String, ZZMsg As String, ExtraLine As Short, CourierMsg As String
        Dim GotReportHdr As Short, ReportHdr(4) As String, DtlsnPos As Short, AvCostFound As Short, XBkorder As Short
        Dim TotCurrLocal, TotCurrFgn As Decimal, CurrencyUID As String, StartCurr, EndCurr As Short
        Dim LoopCnt As Short, CurrItemID As String, StkGrpUID As String = ""
        Dim sScheduleName As String
        Dim S As Short, S2 As String

        Dim s3, s4 As String

        Dim rh As Object
        Dim ArySales As Object, ArySubTot As Object
        Dim RHSubtotal, TaxRate As Decimal
        Dim AR1X1, AR1Y1, AR1X2, AR1Y2, AR2X1, AR2Y1, AR2X2, AR2Y2 As Integer
        Dim Arx1, Ary1, Arx2 As Object
        Dim APosn As Short, APgeStrt As Short, APgeCount As Short

        'work fields:
        MaxGroupSub = 0
        ' The group, item-group, customer and ship-address arrays are cut back to one element at
        ' the start of every run, so no data from an earlier report survives. Later steps redim
        ' them to the counts actually found.
        ReDim AryGroupID(MaxGroupSub), AryGroupName(MaxGroupSub), AryGroupFound(MaxGroupSub), AryGroupSales(MaxGroupSub), AryGrouptype(MaxGroupSub)

        MaxItemGroupSub = 0
        ReDim AryItemGroupID(MaxItemGroupSub), AryItemGroupName(MaxItemGroupSub)

        MaxCustSub = 0
        ReDim AryCustFound(MaxCustSub), AryCustTickBox(MaxCustSub)
        MaxShipSub = 0
        ReDim ShipLine1(MaxShipSub), ShipLine2(MaxShipSub), ShipLine3(MaxShipSub), ShipLine4(MaxShipSub), ShipLine5(MaxShipSub), ShipPhone(MaxShipSub), ShipContact(MaxShipSub)
        ReDim ShipAddrTotal(MaxShipSub), ShipShipCustSub(MaxShipSub), ShipSaleCustSub(MaxShipSub), ShipLineAdded(MaxShipSub)
        MaxInvNbrSub = 0
        ' InvNbrs starts with the single slot 0. Both sort loops grow it in blocks of 200 (with
        ' Preserve) while they collect each distinct invoice number once.
        Dim InvNbrs(MaxInvNbrSub) As String

        ' Slots 2 to 5 are read when an address has to be shown for a customer that has neither a
        ' ship-to line nor a linked ship customer.
        ReDim FirstShipAddr(5)
        DoubleLine = 0

        GotAllSales = False
        IncludeCardDetails = 0

        ' Flags here hold -1 for on and 0 for off, so the bitwise Not, And and Or act as logical
        ' tests: Not 0 is -1 and Not -1 is 0. A flag set to any other value would break that.
        InclDate = 0 : InclInvNo = 0 : InvoiceTotalsOnly = 0 : DeductionFormat = 0 : UseSelectionArray = 0
        LastCustSub = 0
        MixedGTCurrencies = 0 : NeedHdg = 0 : SalesFound = 0
        SelectIdentifiers = 0 : ShipCustNotFound = 0 : TotalInvoices = 0 : TotInvNbrSub = 0
        TotInvceSub = 0 : TotListBoxSub = 0
        TotGroupSub = 0 : TotLines = 0
        sGroupType = ""
        sLastItemCode = sCrtItemCode
        sLastItemName = sCrtItemName
        sLastName = ""
        sSummaryType = "" : sXItemCode = "" : sXItemName = "" : sXIdentsFound = ""
        UseStandardCost = 0 : GrandTotSales = 0.0 : GrandTotCost = 0.0 : GrandTotProfit = 0.0
        ' NeedHdg ends up as -1 even though it was cleared on the line above. That makes the first
        ' sorted row call DoNewPage, which starts the first page.
        GrandTotUnits = 0.0 : GrandTotGST = 0.0 : MaxItemGroupSub = 0 : NewPage = 0 : NeedHdg = -1 : NoPageNbr = 0
        PageNbr = 0 : PrtCancelled = 0 : PageNbr = 0 : ShowPrtDialog = -1 : SomethingPrinted = 0 : TotItemGroupSub = 0 : TotLines = 0
        ' "Initial" marks that no customer group, item group, location or currency has been seen
        ' yet. The print loop tests for it so that no closing subtotal is printed before the first
        ' heading.
        sLastCustGroup = "Initial" : sLastItemGroup = "Initial" : sLastLocnCode = "Initial" : sLastCurrencyCode = "Initial" : sLastName = ""
        MaxArySub = 0 : TotArySub = 0 : TotShipSub = 0
        TotCustomers = 0 : TotItems = 0

        ' DatefromKeys decides which of the two date dialogs is shown. Both hand back the same
        ' globals: FromDateX, ToDateX and the financial-year bounds.
        If Not DatefromKeys Then
            DateRangeMth.ShowDialog()
            If ExitOkay = 0 Then MainWrapup() : Exit Sub
            sFromDate = FromDateX : sToDate = ToDateX
            sStartFY = StartFinancialYear : sEndFY = EndFinancialYear
            DateRangeMth.Dispose()
        Else
            DateRange.ShowDialog()
            If ExitOkay = 0 Then MainWrapup() : Exit Sub
            sFromDate = FromDateX : sToDate = ToDateX
            sStartFY = StartFinancialYear : sEndFY = EndFinancialYear
            DateRange.Dispose()
        End If
        ' Escape can be seen after the dialog closes, so it is checked again before any data is
        ' read.
        If EscapeKeyPressed Then Exit Sub
        ' Both helpers take their outputs by reference. They must run after the dialog has set
        ' sFromDate, sToDate and the financial-year strings, because every derived date string
        ' comes from those values.
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ' The three list IDs are cleared because ReadCustomersByID takes them by reference and
        ' works from them.
        List1ID = 0 : List2ID = 0 : List3ID = 0

        ' Customers are read only once per session. CustomersHaveBeenReadByID stays set, so a
        ' later report reuses the DT_* customer arrays.
        If CustomersHaveBeenReadByID = 0 Then
            ReadCustomersByID(MaxCustSub, TotCustSub, List1ID, List2ID, List3ID)
            If EscapeKeyPressed Or ExitOkay = 0 Then Exit Sub
        End If

        ' The per-card arrays are sized to TotCardSub so a card index taken from the customer
        ' arrays can address them directly. The redim empties any address, phone or tick data left
        ' from earlier.
        ReDim AryCustAddress(TotCardSub), AryCustContact(TotCardSub), AryCustPhone(TotCardSub), AryCustTaxNbr(TotCardSub)
        ReDim AryCustFound(TotCardSub), AryCustTickBox(TotCardSub), AryCustState(TotCardSub), AryCustGroupSales(TotCardSub), CustomerSalesFound(TotCardSub)

        ' ActiveOnly and InventoryOnly are set before the item read. If the items were already
        ' read, that earlier list is used and these values have no effect.
        ActiveOnly = -1 : InventoryOnly = 0
        If FullItemsHaveBeenRead = 0 Then
            ReadItemsByID(MaxItemSub, TotItemSub)
            If EscapeKeyPressed Or ExitOkay = 0 Then Exit Sub
        End If
        ' With no items nothing can be printed, so the run stops after a message and MainWrapup.
        If TotItemSub = 0 Then
            sTxt = "No Items found in the data file"
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
            MainWrapup() : Exit Sub
        End If

        ReadIdentifiers(IDFDescr)
        ' Slot 0 of IDFDescr is the heading shown for customers that carry no identifier letter;
        ' the filter loop below uses it when a customer's identifier string is empty.
        IDFDescr(0) = " No Identifier specified"

        IDentsExist = 0
        For I = 1 To 26
        Next I


        ' Settings for the customer-and-item report. Several options rule each other out here, and
        ' the order of the assignments decides which one wins.
        If RptNo = "ITSCIT" Then
            FilterITSC.ShowDialog()
            If ExitOkay = 0 Then Exit Sub
            OneLinePerCustomer = 0
            UseLastCost = UseLastCost
            UseStandardCost = UseStandardCost
            ' Average cost is the default whenever neither last cost nor standard cost was chosen.
            ' The closing note about order cost of sales reads UseAverageCost.
            If UseLastCost = 0 And UseStandardCost = 0 Then UseAverageCost = -1 Else UseAverageCost = 0
            IncludeUnitSales = IncludeUnitSales
            UnitSalePeriod = FilterITSC.UnitSalePeriod
            InvoiceTotalsOnly = FilterITSC.InvoiceTotalsOnly
            ' Grouped reports need item detail, so "invoice totals only" is dropped. When totals
            ' only does apply, the invoice number is forced on so each invoice still has a label.
            If ReportByCustGroup Or ReportByItemGroup Then InvoiceTotalsOnly = 0
            If InvoiceTotalsOnly Then IncludeInvNo = -1
            N = IncludeOrders
            N = ConvertToLocal
            If IncludeOrders = 0 Then SetOrderCOS = 0
            ' Invoice number and date are included or left out together. In this branch both
            ' follow IncludeInvNo.
            If IncludeInvNo Then InclInvNo = -1 : InclDate = -1 Else InclInvNo = 0 : InclDate = 0
            NoCostCols = 0 : FilterByItemGroup = 0
            If NoCostCols Then
                If IncludeQty Then InclQty = -1 Else InclQty = 0
                If IncludePrice Then InclPrice = -1 Else InclPrice = 0
                If IncludeSales Then InclSales = -1 Else InclSales = 0
                If InclQty = 0 And InclSales = 0 Then InclSales = -1
            Else
                If SortbyCustItem Then
                End If
            End If
            ' The deduction format replaces cost with quantity times DeductionAmount. It forces
            ' the sales column on and switches off the invoice, date, quantity and price columns;
            ' a blank deduction name becomes "Deduction".
            If FilterITSC.DeductionFormat Then
                DeductionFormat = -1
                DeductionAmount = DefineDeduction.DeductionAmount : sDeductionName = DefineDeduction.DeductionName
                If sDeductionName = "" Then sDeductionName = "Deduction"
                InclSales = -1 : NoCostCols = 0 : InclInvNo = 0 : InclDate = 0 : InclQty = 0 : InclPrice = 0
            End If
            If IncludeCardDetails Then IncludeCardDetails = -1
            ' Selecting by shipping address works per ship-to line, not per customer card, so
            ' customer-group filtering and reporting are switched off.
            If UseShippingAddress Then FilterByCustGroup = 0 : ReportByCustGroup = 0
            If NoCostCols = 0 Then InclQty = 0 : InclPrice = 0
            IncludeDebtor = IncludeDebtor
            If IncludeQty Then InclQty = -1 Else InclQty = 0
            If IncludePrice Then InclPrice = -1 Else InclPrice = 0
            If IncludeSales Then InclSales = -1 Else InclSales = 0
            IncludeUnitSales = IncludeUnitSales
            UnitSalePeriod = FilterITSC.UnitSalePeriod
            FilterITSC.Dispose()

        End If
        ' Settings for the item report. Merging customers and filtering by customer group are
        ' always off for it.
        If RptNo = "ITSITM" Then
            FilterITSM.ShowDialog()
            If ExitOkay = 0 Then Exit Sub
            UseLastCost = UseLastCost
            UseStandardCost = UseStandardCost
            ItemTotalsOnly = ItemTotalsOnly
            MergeCustomers = 0 : FilterByCustGroup = 0
            If NoCostCols Then
                If IncludeInvNo Then InclInvNo = -1 : InclDate = -1 Else InclInvNo = 0 : InclDate = 0
            End If
            If IncludeQty Then InclQty = -1 Else InclQty = 0
            If IncludePrice Then InclPrice = -1 Else InclPrice = 0
            If IncludeSales Then InclSales = -1 Else InclSales = 0
            If IncludeGSTCol Then N = 0
            IncludeUnitSales = IncludeUnitSales
            UnitSalePeriod = FilterITSM.UnitSalePeriod
            ' The deduction set-up is the same as in the customer report: a per-unit amount, a
            ' default name, and only the sales column kept among the optional ones.
            If FilterITSM.DeductionFormat Then
                DeductionFormat = -1
                DeductionAmount = DefineDeduction.DeductionAmount : sDeductionName = DefineDeduction.DeductionName
                If sDeductionName = "" Then sDeductionName = "Deduction"
                InclSales = -1 : NoCostCols = 0 : InclInvNo = 0 : InclDate = 0 : InclQty = 0 : InclPrice = 0
            End If
            SummariseByLocn = FilterITSM.SummariseByLocation
            ' Sorting by location and summarising by location each clear every group option, and
            ' the second line clears SortByLocation when summarising. So if both come back from
            ' the dialog, summarising wins.
            If SortByLocation Then FilterByCustGroup = 0 : FilterByItemGroup = 0 : ReportByCustGroup = 0 : ReportByItemGroup = 0 : SummariseByLocn = 0
            If SummariseByLocn Then SortByLocation = 0 : FilterByCustGroup = 0 : FilterByItemGroup = 0 : ReportByCustGroup = 0 : ReportByItemGroup = 0
            ' Location layouts need separate location lines, so item-totals-only is dropped and
            ' SeparateLocations is set. The location table is read only when not already loaded.
            If SortByLocation Or SummariseByLocn Then ItemTotalsOnly = 0 : SeparateLocations = -1
            If (SortByLocation Or SummariseByLocn) And LocationsHaveBeenRead = False Then GetLocations(TotLocnSub, MaxLocnSub)
            If NoCostCols = 0 Then InclQty = 0 : InclPrice = 0
            FilterITSM.Dispose()
        End If

        ' These lines settle the group options for both reports in a fixed order. Each enabled
        ' option clears the ones it cannot be combined with. Reporting by customer group and by
        ' item group may both stay on for "ITSCIT", but not for "ITSITM".
        If FilterByCustGroup Then SortByLocation = 0 : FilterByItemGroup = 0 : ReportByCustGroup = 0 : ReportByItemGroup = 0 : SummariseByLocn = 0
        If FilterByItemGroup Then SortByLocation = 0 : FilterByCustGroup = 0 : ReportByCustGroup = 0 : ReportByItemGroup = 0 : SummariseByLocn = 0
        If ReportByCustGroup Then
            SortByLocation = 0 : FilterByCustGroup = 0
            FilterByItemGroup = 0 : SummariseByLocn = 0
            If RptNo = "ITSITM" Then ReportByItemGroup = 0
        End If

        If ReportByItemGroup Then
            SortByLocation = 0 : FilterByCustGroup = 0
            FilterByItemGroup = 0 : SummariseByLocn = 0
            If RptNo = "ITSITM" Then ReportByCustGroup = 0
        End If
        ' Item-totals-only collapses item detail, so it is cleared whenever the layout groups by
        ' item group or by customer group.
        If ReportByItemGroup Or FilterByCustGroup Or ReportByCustGroup Then ItemTotalsOnly = 0
        If FilterByCustGroup Or ReportByCustGroup Then SelectIdentifiers = SelectIdentifiers
        N = SelectedList
        ReadEmployeeCardsByID(EmplCardUID, EmplFirstName, EmplLastName, EmplName, TotEmplSub, MaxEmplSub)

        ' Customer addresses, contacts and phones are read from the AccountRight API only when
        ' card details are wanted; the printed customer line needs them.
        If IncludeCardDetails Then
            RecCount = 0
            ReadingDBase.Msg.Text = "Requesting Customer Address details ..."
            ReadingDBase.Show()
            Dim CustomerService = New MYOB.AccountRight.SDK.Services.Contact.CustomerService(APIConfig, Nothing, APITokens)
            Dim CustomerList As New Collection
            Dim Customerresult As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Contact.Customer)
            Try
                sX = ""
                ' An empty filter string asks for the first page of all customers.
                Customerresult = CustomerService.GetRange(APIDataFile, sX, APICredentials) 'sX is either blank or a Filter string, $filter=etc of URI
                For Each Customer In Customerresult.Items
                    CustomerList.Add(Customer)
                Next
                ' Each page's NextPageLink query is passed back to GetRange until no link is left,
                ' so every page ends up in CustomerList before anything is matched.
                While Not Customerresult.NextPageLink Is Nothing
                    Customerresult = CustomerService.GetRange(APIDataFile, Customerresult.NextPageLink.Query, APICredentials)
                    For Each Customer In Customerresult.Items
                        CustomerList.Add(Customer)
                    Next
                End While
            Catch ex As Exception
                ' Any failure during paging shows the interpreted exception and ends the report.
                ' Customers already collected are thrown away.
                sX = "Error while reading Customers: " & vbCrLf
                sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
                System.Windows.Forms.MessageBox.Show(sX, "An Error has occured ")
                Okay = False
                ReadingDBase.Close()
                Exit Sub
            End Try
            ' The progress form is opened on the first customer, and RecCount drives it. Only
            ' customers that match a loaded card advance the count.
            For Each Customer As MYOB.AccountRight.SDK.Contracts.Version2.Contact.Customer In CustomerList
                If RecCount = 0 Then
                    ReadingDBase.Close()
                    Progress.PBar.Minimum = 1
                    Progress.PBar.Maximum = Customerresult.Count
                    Progress.Text = "Reading Customer details"
                    Progress.Show()
                    ProgressShowing = True
                End If
                XCustUID = Customer.UID.ToString
                ' The API UID is looked up in the card UID array. A result below 1 means the
                ' customer has no card in the loaded list, so it is skipped.
                CustSub = BinarySearch(DT_CardUID, XCustUID, TotCustSub)
                If CustSub < 1 Then Continue For
                ReDim sSplitAddr(4) 'assume a max of 4 address lines for a customer
                sX = ""
                Try
                    ' ElementAtOrDefault returns Nothing when UseAddress is beyond the customer's
                    ' address list. Reading Street then raises an exception, and the Catch leaves
                    ' the address blank rather than failing the report.
                    sSplitAddr = Split(Customer.Addresses.ElementAtOrDefault(UseAddress).Street, vbCrLf)
                    ExtractShippingAddress()
                    sX = sShipAddress
                    ' The text is built as the street line set by ExtractShippingAddress followed
                    ' by city, state and postcode. Each part is appended with ", " only when it is
                    ' not empty, so blank parts leave no empty commas.
                    If Customer.Addresses.ElementAtOrDefault(UseAddress).City <> "" Then sX = sX & ", " & Customer.Addresses.ElementAtOrDefault(UseAddress).City
                    If Customer.Addresses.ElementAtOrDefault(UseAddress).State <> "" Then sX = sX & ", " & Customer.Addresses.ElementAtOrDefault(UseAddress).State
                    If Customer.Addresses.ElementAtOrDefault(UseAddress).PostCode <> "" Then sX = sX & ", " & Customer.Addresses.ElementAtOrDefault(UseAddress).PostCode
                Catch
                    sSplitAddr(0) = ""
                End Try
                AryCustAddress(CustSub) = sX

                Try
                    ' Contact and phone each have their own Try, so a missing address blanks just
                    ' that field.
                    AryCustContact(CustSub) = Customer.Addresses.ElementAtOrDefault(UseAddress).ContactName
                Catch
                    AryCustContact(CustSub) = ""
                End Try

                Try
                    AryCustPhone(CustSub) = Customer.Addresses.ElementAtOrDefault(UseAddress).Phone1
                Catch
                    AryCustPhone(CustSub) = ""
                End Try

                RecCount = RecCount + 1
                Progress.PBar.Value = RecCount : Application.DoEvents()
                ' Escape stops the download loop, and the check after the loop ends the report.
                If EscapeKeyPressed Then Exit For
            Next
            If EscapeKeyPressed Then Exit Sub
        End If

        ' Fixed field widths used to build the sort keys. Customer names are cut to 25 characters
        ' and item codes to 15 before they are placed in a key.
        FullCustNameLen = 25
        FullItemCodeLen = 15
        If RptNo = "ITSCIT" Then
            GroupNameLen = 30            'might have to change these to Width/Lsn dependency
            ' Customer-ID keys use a 16-character ID field. The code and name report widths may be
            ' narrowed later to the longest values actually found.
            RptCustNameLen = FullCustNameLen
            CustIDLen = 16
            RptItemCodeLen = 30
            RptItemNameLen = 30
        End If

        If RptNo = "ITSITM" Then
            GroupNameLen = 30            'might have to change these to Width/Lsn dependency
            ' ARGN is the width of the location-code field in the item report's key; location
            ' codes are cut to it.
            ARGN = 10
            RptCustNameLen = FullCustNameLen
            RptItemCodeLen = 30
            RptItemNameLen = 30
            ' Sets the item-report key layout once, before the key loop. Without grouping: SortLen
            ' = 15+10+5 = 30, the item code fills positions 1-15, a date or the first 10
            ' characters of the customer name fills 16-25, and the row index goes at ARGN2 = 26.
            ' With locations: SortLen = 10+15+5 = 30, the location is in 1-10, the code starts at
            ' ACol = 11, and the index is at 26.
            If SortbyItem Then
                If SortByLocation Or SummariseByLocn Then
                    SortLen = ARGN + FullItemCodeLen + 5 : GroupPos = 1 : ACol = ARGN + 1 : ARGN2 = SortLen - 4
                ElseIf FilterByItemGroup Or ReportByItemGroup Then
                    ' Grouped by item group: SortLen = 30+15+5 = 50. The group name fills
                    ' positions 1-30, the item code starts at ACol = 31, and the row index fills
                    ' 46-50.
                    SortLen = GroupNameLen + FullItemCodeLen + 5 : GroupPos = 1 : ACol = GroupNameLen + 1 : ARGN2 = SortLen - 4
                ElseIf ReportByCustGroup Then
                    SortLen = FullItemCodeLen + GroupNameLen + 5 : GroupPos = 1 : ACol = GroupNameLen + 1 : ARGN2 = SortLen - 4
                Else
                    SortLen = FullItemCodeLen + 10 + 5 : ACol = 1 : ARGN2 = SortLen - 4
                End If
            End If
            ' The name-sorted layouts mirror the code-sorted ones, using the 30-character item
            ' name instead of the code. For example, without grouping SortLen = 30+10+5 = 45 and
            ' the index starts at 41.
            If SortbyName Then
                If SortByLocation Or SummariseByLocn Then
                    SortLen = ARGN + RptItemNameLen + 5 : GroupPos = 1 : ACol = ARGN + 1 : ARGN2 = SortLen - 4
                ElseIf FilterByItemGroup Or ReportByItemGroup Then
                    SortLen = GroupNameLen + RptItemNameLen + 5
                    GroupPos = 1 : ACol = GroupNameLen + 1 : ARGN2 = SortLen - 4
                ElseIf ReportByCustGroup Then
                    ' With customer groups the group field starts at position 16 and the item name
                    ' at position 1, each written at its own width.
                    SortLen = GroupNameLen + RptItemNameLen + 5 : ACol = 1 : GroupPos = FullItemCodeLen + 1 : ARGN2 = SortLen - 4
                Else
                    SortLen = RptItemNameLen + 10 + 5 : ACol = 1 : ARGN2 = SortLen - 4
                End If
            End If

        End If

        ' Number columns are 11 characters wide in PrepareFigs. If no body font is set, it
        ' defaults to 9 points.
        NbrWdth = 11
        If BodyFont = 0 Then BodyFont = 9
        ' Saved line counts win; otherwise they come from the font. At 9 points a page takes 66
        ' portrait or 48 landscape lines, and each larger point size removes 3 lines from both, so
        ' 12 points gives 57 and 39.
        If PTLines > 0 Then
            PtrtLines = PTLines
            LscpLines = LSLines
        Else
            If BodyFont = 9 Then PtrtLines = 66 : LscpLines = 48
            If BodyFont = 10 Then PtrtLines = 63 : LscpLines = 45
            If BodyFont = 11 Then PtrtLines = 60 : LscpLines = 42
            If BodyFont = 12 Then PtrtLines = 57 : LscpLines = 39
        End If

        ' The landscape count is used as the page length, together with PrnOrient 2.
        RptLines = LscpLines
        PrnOrient = 2

        Dim custCount As Short = 0
        Dim ItemCount As Short = 0
        ' Counts the custom lists by type, "C" for customer and "I" for item, and picks up the
        ' list numbers whose names match the configured group definitions. XCustListNbr is passed
        ' to the sales readers.
        For I = 1 To TotListSub
            If CustomListType(I) = "C" Then
                custCount += 1
                If CustomListName(I) = GroupDefinitionCustomer Then XCustListNbr = CustomListNbr(I)
            End If
            If CustomListType(I) = "I" Then
                ItemCount += 1
                If CustomListName(I) = GroupDefinitionItem Then XItemListNbr = CustomListNbr(I)
            End If
        Next

        ' Customer grouping needs at least one customer list, unless groups come from identifier
        ' letters, which need no list.
        If (FilterByCustGroup Or ReportByCustGroup) And custCount = 0 Then
            If Not SelectIdentifiers Then
                sTxt = "No Customer Groups found "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Customer Groups")
                MainWrapup() : Exit Sub
            End If
        End If

        ' Item grouping has no identifier fallback, so an empty set of item lists always ends the
        ' run.
        If (FilterByItemGroup Or ReportByItemGroup) And ItemCount = 0 Then
            sTxt = "No Item Groups found "
            iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No Item Groups")
            MainWrapup() : Exit Sub
        End If

        ' Decides whether sales must be read before the tick boxes are built. Group names and
        ' ship-to lines only become known from the sales, so those layouts read early; plain
        ' customer or item selection reads later, after the choice is made.
        Okay = False
        If RptNo = "ITSCIT" Then
            If FilterByCustGroup = 0 And ReportByCustGroup = 0 Then
                If UseShippingAddress Then Okay = True Else Okay = False
            Else
                Okay = True
            End If
        End If
        If RptNo = "ITSITM" Then
            If FilterByItemGroup = 0 And ReportByItemGroup = 0 And SummariseByLocn = 0 Then Okay = False Else Okay = True
        End If
        If Okay Then
            ' LoadingLists is -1 only while the readers run here and in the deferred read below.
            ' The ship-address arrays are reset so the readers start from slot 1.
            TotShipSub = 0 : TotArySub = 0 : MaxArySub = 0 : LoadingLists = -1
            MaxShipSub = 0
            ReDim ShipLine1(MaxShipSub), ShipLine2(MaxShipSub), ShipLine3(MaxShipSub), ShipLine4(MaxShipSub), ShipLine5(MaxShipSub), ShipPhone(MaxShipSub), ShipContact(MaxShipSub)
            ReDim ShipAddrTotal(MaxShipSub), ShipShipCustSub(MaxShipSub), ShipSaleCustSub(MaxShipSub), ShipLineAdded(MaxShipSub)
            ' Invoices and orders are read one after the other into the same Itm* arrays.
            ' TargetTable names the source for each call.
            If IncludeInvoices Then
                TargetTable = "INV"
                ITP_GetSalesInvoices(SelectIdentifiers, InvoiceTotalsOnly, ItemTotalsOnly, XCustListNbr, MergeCustomers, TotShipSub)
            End If

            If IncludeOrders Then
                TargetTable = "ORD"
                ITP_GetSalesOrders(SelectIdentifiers, InvoiceTotalsOnly, ItemTotalsOnly, XCustListNbr, MergeCustomers, TotShipSub)
            End If
            LoadingLists = 0
            ' Either counter at 0 means nothing fell in the date range, so the report stops with a
            ' message.
            If SalesFound = 0 Or TotArySub = 0 Then                   ' no sales found in report period
                sTxt = "Sorry, no sales found in the date range "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
                MainWrapup() : Exit Sub
            End If
            ' GotAllSales keeps the deferred read below from reading the same sales a second time.
            GotAllSales = True
        End If

        ' Builds the selection list for the customer report. What is listed depends on mode:
        ' ship-to lines, customer cards, identifier letters or customer groups. CurrentArray tells
        ' the shared dialog which selection array to fill.
        If RptNo = "ITSCIT" Then
            FilterTickBoxes.LstGroup.Items.Clear()
            If FilterByCustGroup = 0 And ReportByCustGroup = 0 Then
                If UseShippingAddress Then
                    ' The selection arrays are indexed like the source arrays (ship-to index or
                    ' card index), so the dialog's ticks map straight back to sale rows.
                    ReDim AryShipCustSelected(TotShipSub)
                    ReDim TickBoxUID(TotShipSub)
                    FilterTickBoxes.CurrentArray = "ITSCIT-SHIP"
                Else
                    ReDim ArySCItemSelected(TotCardSub)
                    ReDim TickBoxUID(TotCardSub)
                    FilterTickBoxes.CurrentArray = "ITSCIT-SC"
                End If
                FilterTickBoxes.Text = "Customers"
                FilterTickBoxes.LblHeading.Text = "Select your Customers"
                If UseShippingAddress Then
                    ' Duplicate first lines are listed once. For example, if ship-to 3 and ship-to
                    ' 7 share a first line, 3 is added and marked, then the inner loop finds 3
                    ' already added when it reaches 7, so 7 gets no entry of its own and its tick
                    ' slot is not set by the list.
                    For ShipSub = 1 To TotShipSub
                        sX = ShipLine1(ShipSub)
                        Okay = True
                        For N = 1 To TotShipSub
                            If ShipLine1(N) = sX Then If ShipLineAdded(N) Then Okay = False
                        Next N
                        If Okay And Not ShipLineAdded(ShipSub) Then
                            FilterTickBoxes.LstGroup.Items.Add(New CLstItem(ShipLine1(ShipSub), ShipSub))
                            TickBoxUID(ShipSub) = ""
                            ShipLineAdded(ShipSub) = -1
                        End If
                    Next ShipSub
                    FilterTickBoxes.TotTBSub = TotShipSub
                Else
                    For CustSub = 1 To TotCardSub
                        FilterTickBoxes.LstGroup.Items.Add(New CLstItem(DT_CustName(CustSub), CustSub)) : TickBoxUID(CustSub) = DT_CardUID(CustSub)
                    Next CustSub
                    FilterTickBoxes.TotTBSub = TotCardSub
                End If
                ' Every listed entry starts ticked, and TicksTotal records how many there are.
                For I = 0 To FilterTickBoxes.LstGroup.Items.Count() - 1
                    FilterTickBoxes.LstGroup.SetItemChecked(I, True)     'by default, all entries are ticked
                Next
                TicksTotal = CShort(FilterTickBoxes.LstGroup.Items.Count)
            Else
                ' With identifier letters LoadIdentifierList fills the list instead of the
                ' customer-list groups.
                If SelectIdentifiers Then
                    LoadIdentifierList()
                Else
                    ReDim ArySCItemSelected(TotGroupSub)
                    ReDim TickBoxUID(TotGroupSub)
                    FilterTickBoxes.CurrentArray = "ITSCIT-SC"
                    FilterTickBoxes.Text = "Groups"
                    FilterTickBoxes.LblHeading.Text = "Select your Customer Groups"
                    FilterTickBoxes.LstGroup.Items.Clear()
                    For ListSub = 1 To TotGroupSub
                        ' Group slots with a blank name are left out of the list, but their tick
                        ' slots still exist.
                        If AryGroupName(ListSub) <> "" Then
                            FilterTickBoxes.LstGroup.Items.Add(New CLstItem(AryGroupName(ListSub), ListSub))
                        End If
                    Next ListSub
                    For I = 0 To FilterTickBoxes.LstGroup.Items.Count() - 1
                        FilterTickBoxes.LstGroup.SetItemChecked(I, True)     'by default, all entries are ticked
                    Next
                    TicksTotal = CShort(FilterTickBoxes.LstGroup.Items.Count)
                    For I = 1 To TotGroupSub
                        TickBoxUID(I) = ""
                    Next I
                End If
            End If
        End If
        If RptNo = "ITSITM" Then
            FilterTickBoxes.LstGroup.Items.Clear()
            ' The plain item report lists every item for selection. The grouped and location
            ' layouts list groups instead, sized by TotGroupSub.
            If FilterByItemGroup = 0 And ReportByItemGroup = 0 And SummariseByLocn = 0 Then
                ReDim AryTBItemSelected(TotItemSub)
                ReDim TickBoxUID(TotItemSub)
                LoadItemList()
                FilterTickBoxes.CurrentArray = "ITSITM"

            Else
                If ReportByCustGroup And SelectIdentifiers Then
                    LoadIdentifierList()
                Else
                    ReDim AryTBItemSelected(TotGroupSub)
                    ReDim TickBoxUID(TotGroupSub)
                    FilterTickBoxes.CurrentArray = "ITSITM"
                    FilterTickBoxes.Text = "Groups"
                    FilterTickBoxes.LblHeading.Text = "Select your Groups"
                    For ListSub = 1 To TotGroupSub
                        If AryGroupName(ListSub) <> "" Then
                            FilterTickBoxes.LstGroup.Items.Add(New CLstItem(AryGroupName(ListSub), ListSub))
                        End If
                    Next ListSub
                    For I = 0 To FilterTickBoxes.LstGroup.Items.Count() - 1
                        FilterTickBoxes.LstGroup.SetItemChecked(I, True)     'by default, all entries are ticked
                    Next
                    TicksTotal = CShort(FilterTickBoxes.LstGroup.Items.Count)
                    For I = 1 To TotGroupSub
                        TickBoxUID(I) = ""
                    Next I
                End If
            End If
        End If

        ' Grouped customer reports show the dialog as built above, with no preselection. The plain
        ' customer listing reloads the dialog itself and allows preselection.
        If RptNo = "ITSCIT" Then
            If FilterByCustGroup Or ReportByCustGroup Or ReportByItemGroup Then
                FilterTickBoxes.CanPreSelect = 0
                FilterTickBoxes.ShowDialog()
                If ExitOkay = 0 Then MainWrapup() : Exit Sub
            Else                                 'ie As Customer for just single-level listing
                'FilterTickBoxes was intended to be used in re-work of All ITP reports and was used in new ITSCIT Report
                FilterTickBoxes.Text = "Customers"
                FilterTickBoxes.LblHeading.Text = "Select your Customers"
                FilterTickBoxes.CanPreSelect = -1 : FilterTickBoxes.Showing = -1

                ' The Load handler is called directly with the flags already set, so the list is
                ' prepared before ShowDialog displays it.
                FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())

                FilterTickBoxes.ShowDialog()
                If ExitOkay = 0 Then MainWrapup() : Exit Sub
                ' The card ticks are copied into DT_SelectedItem and UseSelectionArray is set.
                ' This happens before the deferred sales read further down. Selection by shipping
                ' address keeps its own array instead.
                If Not UseShippingAddress Then
                    ReDim DT_SelectedItem(TotCustSub)
                    For I = 1 To TotCustSub
                        If ArySCItemSelected(I) Then DT_SelectedItem(I) = -1
                    Next I
                    UseSelectionArray = -1
                End If

            End If

        End If

        If RptNo = "ITSITM" Then
            ' Large item lists show a waiting message while the dialog loads. The later close is
            ' under the same 5000 test, and a cancel closes it too.
            If TotItemSub > 5000 Then
                ReadingDBase.Msg.Text = "Loading Item List ..." : ReadingDBase.Show()
            End If
            If SummariseByLocn Or FilterByItemGroup Or ReportByItemGroup Or ReportByCustGroup Then
                FilterTickBoxes.CanPreSelect = 0
                FilterTickBoxes.ShowDialog()
                If ExitOkay = 0 Then ReadingDBase.Close() : MainWrapup() : Exit Sub
            Else                                 'ie As Customer for just single-level listing
                'FilterTickBoxes was intended to be used in re-work of All ITP reports and was used in new ITSCIT Report
                FilterTickBoxes.Text = "Items"
                FilterTickBoxes.LblHeading.Text = "Select your Items"
                FilterTickBoxes.CanPreSelect = -1 : FilterTickBoxes.Showing = -1
                FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())

                ' CurrentArray is set again after the Load call and before ShowDialog, so the
                ' dialog writes its ticks to AryTBItemSelected.
                FilterTickBoxes.CurrentArray = "ITSITM" 'Key Parameter for FilterTickBoxes Form (one form called from various points)

                FilterTickBoxes.ShowDialog() ' With Filter TickBoxes we call the Form after setting the Currentarray and any other required parameters
                If ExitOkay = 0 Then ReadingDBase.Close() : MainWrapup() : Exit Sub
                ' The item ticks are copied into DT_SelectedItem the same way as customer ticks,
                ' and UseSelectionArray is raised before the deferred read.
                ReDim DT_SelectedItem(TotItemSub)
                For I = 1 To TotItemSub
                    If AryTBItemSelected(I) Then DT_SelectedItem(I) = -1
                Next I
                UseSelectionArray = -1
            End If
            If TotItemSub > 5000 Then ReadingDBase.Close()
        End If

        ' Counts the ticked entries. The closing totals print a grand summary only when more than
        ' one group was ticked.
        TicksSelected = 0

        ' With identifier letters, the ticked letter slots 0 to 26 are copied into ArygrpItemSub.
        ' The customer filter below tests that array.
        If SelectIdentifiers Then
            For I = 0 To 26
                If AryTBItemSelected(I) Then ArygrpItemSub(I) = -1 : TicksSelected += 1
            Next I
        Else
            If RptNo = "ITSCIT" Then
                If FilterByCustGroup = 0 And ReportByCustGroup = 0 Then
                    If UseShippingAddress Then
                        For I = 1 To TotShipSub
                            If AryShipCustSelected(I) Then TicksSelected += 1
                        Next I
                    Else
                        For I = 1 To TotCardSub
                            If ArySCItemSelected(I) Then TicksSelected += 1
                        Next I
                    End If
                Else
                    For I = 1 To TotGroupSub
                        If ArySCItemSelected(I) Then TicksSelected += 1
                    Next I
                End If
            End If
            If RptNo = "ITSITM" Then
                If FilterByItemGroup = 0 And ReportByItemGroup = 0 And SummariseByLocn = 0 Then
                    For I = 1 To TotItemSub
                        If AryTBItemSelected(I) Then TicksSelected += 1
                    Next I
                Else
                    For I = 1 To TotGroupSub
                        If AryTBItemSelected(I) Then TicksSelected += 1
                    Next I
                End If
            End If
        End If
        ' define some fields
        If RptNo = "ITSCIT" And ReportByItemGroup Then NewPageFlag = 0
        If RptNo = "ITSITM" And ReportByCustGroup Then NewPageFlag = 0
        ' The deferred read for plain customer or item selection. The ship arrays start at 200
        ' slots, and the tick results above are already in place when the readers run.
        If GotAllSales = 0 Then
            MaxShipSub = 200              'just to get a start - will be expanded as needed
            ReDim ShipLine1(MaxShipSub), ShipLine2(MaxShipSub), ShipLine3(MaxShipSub), ShipLine4(MaxShipSub), ShipLine5(MaxShipSub), ShipPhone(MaxShipSub), ShipContact(MaxShipSub)
            ReDim ShipAddrTotal(MaxShipSub), ShipShipCustSub(MaxShipSub), ShipSaleCustSub(MaxShipSub), ShipLineAdded(MaxShipSub)
            TotShipSub = 0 : LoadingLists = -1 : TotArySub = 0
            If IncludeInvoices Then
                TargetTable = "INV"
                ITP_GetSalesInvoices(SelectIdentifiers, InvoiceTotalsOnly, ItemTotalsOnly, XCustListNbr, MergeCustomers, TotShipSub)
            End If
            If IncludeOrders Then
                TargetTable = "ORD"
                ITP_GetSalesOrders(SelectIdentifiers, InvoiceTotalsOnly, ItemTotalsOnly, XCustListNbr, MergeCustomers, TotShipSub)
            End If
            LoadingLists = 0
            If SalesFound = 0 Or TotArySub = 0 Then                   ' no sales found in report period
                sTxt = "Sorry, no sales found in the date range "
                iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
                MainWrapup() : Exit Sub
            End If
        End If
        ' A first filter pass over every sale row. A row that fails has its customer, item and
        ' ship indexes set to 0, and both key-building loops skip rows whose item index is 0.
        For ArySub = 1 To TotArySub
            Okay = True
            CustSub = ItmCustSub(ArySub) : ItemSub = ItmItemSub(ArySub) : ShipSub = ItmShipSub(ArySub)
            If FilterByCustGroup Or ReportByCustGroup Then
                If SelectIdentifiers Then                 'filter by the identifiers
                    Okay = False           'then reset, if this cust is within selected groups
                    ' A customer's identifiers are a string of capital letters, each mapped to a
                    ' slot by code minus 64. For the customer report the first ticked letter
                    ' becomes the group: "CB" with only B ticked gives N=3 (not ticked) and then
                    ' N=2, so CustGroupID becomes 2. The item report takes the first letter
                    ' without testing ticks.
                    sXIdents = DT_CustIdents(CustSub) : sXIdentName = ""
                    If sXIdents <> "" Then
                        For I = 1 To Len(sXIdents)
                            sX = Mid(sXIdents, I, 1)
                            N = Asc(sX) - 64
                            If RptNo = "ITSCIT" Then
                                If ArygrpItemSub(N) Then
                                    CustGroupID = N : sXIdentName = IDFDescr(N)
                                    Okay = True : Exit For
                                End If
                            Else
                                CustGroupID = N : sXIdentName = IDFDescr(N)
                                Okay = True : Exit For
                            End If
                        Next I
                    End If
                    ' A customer with no identifiers falls into slot 0, "No Identifier specified".
                    ' The customer report keeps it only if slot 0 was ticked.
                    If sXIdentName = "" And sXIdents = "" Then
                        CustGroupID = 0 : sXIdentName = IDFDescr(0)
                        Okay = True
                        If RptNo = "ITSCIT" And ArygrpItemSub(0) = 0 Then Okay = False
                    End If
                    If Okay = False Then Continue For
                Else
                    ' When grouping by custom lists, the row's group ID is matched against the
                    ' group table, and the row is dropped if that group's tick is off. An ID not
                    ' found in the table keeps the row.
                    If RptNo = "ITSCIT" Or RptNo = "ITSVOL" Then
                        CustGroupID = ItmCustListCustID(ArySub)
                        For I = 1 To TotGroupSub
                            If AryGroupID(I) = CustGroupID Then If Not ArySCItemSelected(I) Then Okay = False
                        Next I
                    Else
                        Okay = True
                    End If
                    If Okay = False Then Continue For
                End If
            End If
            ' Outside group mode, the row is checked against the ship-to ticks or the card ticks,
            ' depending on whether shipping addresses drive the selection. Merged-customer runs
            ' skip this test.
            If (RptNo = "ITSCIT" Or RptNo = "ITSVOL" Or RptNo = "SCSHIP") And CustSub > 0 Then
                If MergeCustomers = 0 Then
                    If FilterByCustGroup = 0 And ReportByCustGroup = 0 Then
                        If UseShippingAddress Then
                            ' ShipCustSub is enlarged in steps of 200 whenever a ship index passes
                            ' its current size.
                            If ShipSub > MaxShipCustSub Then
                                MaxShipCustSub = MaxShipCustSub + 200 : ReDim ShipCustSub(MaxShipCustSub)
                            End If
                            If RptNo = "SCSHIP" Then
                                If SelectDebtor Then
                                    If Not ArySCItemSelected(CustSub) Then Okay = False
                                Else
                                    If Not AryShipCustSelected(ShipSub) Then Okay = False
                                End If

                            Else
                                If Not AryShipCustSelected(ShipSub) Then Okay = False
                            End If
                        Else
                            If Not ArySCItemSelected(CustSub) Then Okay = False
                        End If
                    End If
                End If
            End If
            If RptNo = "ITSITM" Then
                ' The plain item report drops rows for unticked items. The grouped layouts look up
                ' the row's group slot and test that slot's tick.
                If FilterByItemGroup = 0 And ReportByItemGroup = 0 And SummariseByLocn = 0 Then
                    If Not AryTBItemSelected(ItemSub) Then sXItemCode = "" : sXItemName = "" : Okay = False
                Else
                    ' GroupSub stays 0 when the group ID is not in the table, so the tick tested
                    ' is slot 0.
                    GroupSub = 0
                    If FilterByItemGroup Or ReportByItemGroup Then XGroupID = ItmCustListItemID(ArySub)
                    For I = 1 To TotGroupSub
                        If AryGroupID(I) = XGroupID Then GroupSub = I : Exit For
                    Next I
                    If Not AryTBItemSelected(GroupSub) Then sXItemCode = "" : Okay = False
                End If
            End If
            ' Only kept rows update sCrtItemCode. Rejected rows lose all three indexes, which is
            ' how the later loops recognise them.
            If Okay Then
                sCrtItemCode = ItemCode(ItemSub)
            Else
                ItmCustSub(ArySub) = 0 : ItmItemSub(ArySub) = 0 : ItmShipSub(ArySub) = 0
            End If
        Next ArySub
        ' The customer report asks a second question after filtering: which item groups, or which
        ' items actually found in the sales, to include. Its ticks land in AryTBItemSelected,
        ' sized to match.
        If RptNo = "ITSCIT" Then
            If ReportByItemGroup Then
                ReDim TickBoxUID(TotItemGroupSub), AryTBItemSelected(TotItemGroupSub)
                LoadItemGroupList()
                FilterTickBoxes.CurrentArray = "ITSCIT-TB"
                FilterTickBoxes.Text = "Item Groups"
                FilterTickBoxes.LblHeading.Text = "Select your Item Groups"
                FilterTickBoxes.CanPreSelect = 0 : FilterTickBoxes.Showing = -1
                FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())

                FilterTickBoxes.ShowDialog()
                If ExitOkay = 0 Then MainWrapup() : Exit Sub
            Else
                ReDim TickBoxUID(TotItemSub), AryTBItemSelected(TotItemSub)
                LoadFoundItems()
                FilterTickBoxes.CurrentArray = "ITSCIT-TB"
                FilterTickBoxes.Text = "Items"
                FilterTickBoxes.LblHeading.Text = "Select your Items"
                FilterTickBoxes.CanPreSelect = -1 : FilterTickBoxes.Showing = -1
                FilterTickBoxes.FilterTickBoxes_Load(Nothing, New System.EventArgs())

                FilterTickBoxes.ShowDialog()
                If ExitOkay = 0 Then MainWrapup() : Exit Sub
            End If
        End If
        ' The report widths shrink to the longest code and customer name actually present, but
        ' never grow past the configured widths.
        If LongestItemCode < RptItemCodeLen Then RptItemCodeLen = LongestItemCode
        If LongestCustName < RptCustNameLen Then RptCustNameLen = LongestCustName
        If RptNo = "ITSCIT" Then
            ' Excel column letters are handed out left to right from this string, with NextCol as
            ' the cursor. For example, with date and invoice number, item code and name, and cost
            ' columns: name A, date B, invoice C, code D, name E, sales F, cost G, profit H,
            ' percent I, quantity J, average cost K, and sRightCol ends as K.
            sX = "ABCDEFGHIJKLMNOPQR"
            GroupCol = "A"
            CustNameCol = Mid(sX, 1, 1) : NextCol = 2
            ' The deduction format and item-group reporting have no date or invoice columns, so
            ' both flags are cleared here. The print loop reads them too.
            If Not DeductionFormat And Not ReportByItemGroup Then
                If InclDate Then DateCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                If InclInvNo Then InvNoCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
            Else
                InclDate = 0 : InclInvNo = 0
            End If
            If InvoiceTotalsOnly = 0 Then
                If NewPageFlag And (FilterByCustGroup Or ReportByCustGroup) Then
                    ItemCodeCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                    If ReportByItemGroup = 0 Then ItemNameCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                Else
                    ItemCodeCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                    If ReportByItemGroup = 0 Then ItemNameCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                End If
            End If
            ' When item groups are reported without customer groups, the group heading takes the
            ' item-code column and the cursor steps back one.
            If ReportByItemGroup Then
                If ReportByCustGroup = 0 Then GroupCol = ItemCodeCol : NextCol = NextCol - 1
            End If
            If NoCostCols Then
                If InclQty Then QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = QtyCol
                If InclPrice Then RateCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = RateCol
            End If
            ' The cost, profit, percent, quantity and average-cost columns come only when cost
            ' columns are on. The deduction format adds its own set, and unit sales and status are
            ' appended last.
            If NoCostCols = 0 Or InclSales Or DeductionFormat Then SalesCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = SalesCol
            If Not NoCostCols Then
                CostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                ProfitCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                PCentCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                AvCostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = AvCostCol
            End If
            If DeductionFormat Then
                SalesCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                CostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                ProfitCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                AvCostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = AvCostCol
            End If
            If IncludeUnitSales Then
                UnitSalesCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = UnitSalesCol
            End If
            If IncludeOrders Then                     'we may be in the process of sorting, so...
                StatusCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = StatusCol
            End If

        End If
        If RptNo = "ITSITM" Then
            ' Item-report columns: grouped layouts put the group in A and the code and name next
            ' to it, unless only group totals are wanted. The plain layout starts with code in A
            ' and name in B.
            sX = "ABCDEFGHIJKLMNO"
            If SortByLocation Or SummariseByLocn Or FilterByItemGroup Or ReportByItemGroup Or ReportByCustGroup Then
                If GroupTotalsOnly Then
                    GroupCol = "A" : NextCol = 2
                Else
                    GroupCol = "A" : ItemCodeCol = Mid(sX, 2, 1)
                    If FilterByItemGroup Then ItemNameCol = Mid(sX, 2, 1) : NextCol = 3 Else ItemNameCol = Mid(sX, 3, 1) : NextCol = 4
                End If
            Else
                ItemCodeCol = Mid(sX, 1, 1)
                ItemNameCol = Mid(sX, 2, 1) : NextCol = 2
            End If
            ' Date, invoice and customer columns appear only with detail lines. Customer name is
            ' left out when grouping by item or customer group, because the heading already
            ' carries that text.
            If Not GroupTotalsOnly Then
                If NewPageFlag And (FilterByItemGroup Or ReportByItemGroup Or ReportByCustGroup) Then
                    ItemCodeCol = Mid(sX, 1, 1) : ItemNameCol = Mid(sX, 2, 1) : NextCol = 3
                End If
                If InclDate Then DateCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                If InclInvNo Then InvNoCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                If Not ReportByItemGroup And Not ReportByCustGroup Then CustNameCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
            End If
            If NoCostCols Then
                If InclQty Then QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = QtyCol
                If InclPrice Then RateCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = RateCol
            Else
                If InclQty Then QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = QtyCol
            End If
            If NoCostCols = 0 Or InclSales Then SalesCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = SalesCol
            ' A tax column is added only in the no-cost layout with sales and the GST option on.
            If NoCostCols And InclSales And IncludeGSTCol Then GSTCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = GSTCol
            If Not NoCostCols Then
                CostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                ProfitCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                PCentCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                AvCostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = AvCostCol
            End If
            If DeductionFormat Then
                CostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                ProfitCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                QtyCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1
                AvCostCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = AvCostCol
            End If
            If IncludeUnitSales Then
                UnitSalesCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = UnitSalesCol   'this needs to be conditional
            End If
            If IncludeOrders Then                     'we may be in the process of sorting, so...
                StatusCol = Mid(sX, NextCol, 1) : NextCol = NextCol + 1 : sRightCol = StatusCol
            End If
        End If

        ' define work currency code
        If RptNo = "ITSCIT" Then
            ' When foreign-currency sales exist and are not being converted, the user picks one
            ' currency or "ALL". Otherwise everything is treated as local.
            SelectedCurrCode = ""
            If ForeignSalesFound And Not ConvertToLocal Then
                SingleCurrency = 0
                FilterCurrency.ShowDialog()
                If ExitOkay = 0 Then MainWrapup() : Exit Sub
            Else
                ConvertToLocal = -1
            End If
        End If
        If RptNo = "ITSCIT" Then
            ' Builds one sort key per kept sale row for the customer report. SortArray is sized to
            ' all rows and only entries 1 to SortSub are used.
            ReDim SortArray(TotArySub) : SortSub = 0
            For ArySub = 1 To TotArySub
                CustSub = ItmCustSub(ArySub) : ItemSub = ItmItemSub(ArySub) : ShipSub = ItmShipSub(ArySub)

                ' Rows with item index 0 (rejected above) and merged rows get no key.
                If OneLinePerCustomer = 0 And ItemSub = 0 Then Continue For
                If ItmMerged(ArySub) Then Continue For

                ' note that the Customer shown is the Invoice Customer rather than the filter level or Group level

                sCrtItemCode = Left(ItemCode(ItemSub), FullItemCodeLen)
                sXCustName = Left(DT_CustName(CustSub), FullCustNameLen)
                'Sorting is complex and seems very efficient (although max sort length is 255 which may be onerous)
                ' we just want to slot the sales into a Foreign Code-based array which contains as much as possible of the sort phrases
                ' when it comes to printing we get our data again from the Invoice table as we can re-read if Invoice nbr is present
                'Note also that code for ConvertToLocal = 0 only partially built
                sCrtForeignCode = ItmForeignCode(ArySub)
                ' Without conversion, only rows in the selected currency are kept. "ALL" keeps
                ' every row, and an empty selection keeps the local rows with a blank code. Local
                ' rows then get "  LOC", whose leading spaces sort them ahead of lettered currency
                ' codes. With conversion the prefix is five spaces, so currency has no effect on
                ' the order.
                If ForeignSalesFound Then
                    Okay = True
                    If ConvertToLocal = 0 Then
                        Okay = False
                        If SelectedCurrCode = "ALL" Then Okay = True
                        If SelectedCurrCode = "" And RTrim(sCrtForeignCode) = "" Then Okay = True
                        If sCrtForeignCode = SelectedCurrCode Then Okay = True
                    End If
                    If Okay = False Then Continue For
                    If sCrtForeignCode = "" Then sCrtForeignCode = "  LOC"
                    If ConvertToLocal Then sCrtForeignCode = Space(5)
                Else
                    sCrtForeignCode = Space(5)
                End If
                ' In group mode the group name comes from the identifier description or from
                ' GetCustListText, and the loop after it reads sXGroup. Rows whose group name
                ' matches an unticked group are skipped.
                If FilterByCustGroup Or ReportByCustGroup Then
                    If SelectIdentifiers Then
                        N = ItmCustListCustID(ArySub) : sXGroup = IDFDescr(N)
                    Else
                        CustGroupID = ItmCustListCustID(ArySub) : sListType = "C" : GetCustListText()
                    End If
                    For ListSub = 1 To TotGroupSub
                        If AryGroupName(ListSub) = sXGroup Then
                            If Not ArySCItemSelected(ListSub) Then GoTo SkipSortEntry 'skip this entry
                        End If
                    Next ListSub
                Else
                    ' Outside group mode, the ship-to tick or the card tick decides, as in the
                    ' filter pass. Merged runs ignore the card tick.
                    If UseShippingAddress Then
                        If Not AryShipCustSelected(ShipSub) Then Continue For 'skip this entry
                    Else
                        If Not MergeCustomers And Not ArySCItemSelected(CustSub) Then Continue For 'skip this entry
                    End If
                End If
                ' Item-group reporting tests the item-group ticks. Otherwise the item's own tick
                ' from the second dialog must be set.
                If ReportByItemGroup Then
                    XGroupID = ItmCustListItemID(ArySub)
                    sListType = "I" : GetListText(XGroupID, sGroupName, TotListSub, GroupNameLen)
                    sCrtItemGroup = Left(sGroupName, FullItemCodeLen)
                    For I = 1 To TotItemGroupSub
                        If AryItemGroupID(I) = XGroupID And Not AryTBItemSelected(I) Then GoTo SkipSortEntry
                    Next I
                Else
                    If Not AryTBItemSelected(ItemSub) Then Continue For
                End If
                ' With shipping addresses the name in the key is the linked ship customer's, or
                ' else the ship-to first line, or else the invoice customer's. This decides which
                ' heading the row sorts under.
                If UseShippingAddress Then
                    If ItmShipCustSub(ArySub) > 0 Then
                        N = ItmShipCustSub(ArySub) : sXCustName = Left(DT_CustName(N), FullCustNameLen)
                    Else
                        If ItmShipSub(ArySub) > 0 Then
                            ShipSub = ItmShipSub(ArySub)
                            sXCustName = Left(ShipLine1(ShipSub), FullCustNameLen)
                        Else
                            sXCustName = Left(DT_CustName(CustSub), FullCustNameLen)
                        End If
                    End If
                Else
                    sXCustName = Left(DT_CustName(CustSub), FullCustNameLen)
                    sXCustDisplayID = Left(DT_CustDisplayID(CustSub), CustIDLen)
                End If
                ' Numeric codes are left-padded with zeros to 15 characters so they sort by value:
                ' "42" becomes "000000000000042", and its short form, the right 9 characters, is
                ' "000000042". Other codes keep their first 9 characters.
                sCrtItemCode = Left(ItemCode(ItemSub), FullItemCodeLen)
                If IsNumeric_Renamed(sCrtItemCode) Then
                    Do While Len(sCrtItemCode) <> FullItemCodeLen : sCrtItemCode = "0" & sCrtItemCode : Loop
                    sCrtShortItem = Right(sCrtItemCode, FullItemCodeLen - 6)
                Else
                    sCrtShortItem = Left(sCrtItemCode, FullItemCodeLen - 6)
                End If
                ' Sales sorting uses the customer's total sales, or the ship-to total with
                ' shipping addresses, formatted by FixSortValue. In group mode the group's sales
                ' are formatted as well.
                If SortbySales Then
                    If RptNo = "ITSCIT" And UseShippingAddress Then z = ShipAddrTotal(ShipSub) Else z = DT_CustTotSales(CustSub)
                    FixSortValue(z, FmtStr)
                    sCrtSales = FmtStr
                    If FilterByCustGroup Or ReportByCustGroup Then
                        GroupSub = ItmGroupSub(ArySub)
                        z = AryGroupSales(GroupSub)
                        FixSortValue(z, FmtStr)
                        sCrtGroupSales = FmtStr
                    End If
                End If

                ' The date is flipped by FlipDateNZ before it goes into the key. Invoice numbers
                ' are zero-padded to 10 characters, so "123" becomes "0000000123" and sorts by
                ' value.
                If InclDate Or InclInvNo Then
                    sXDate = ItmInvDate(ArySub) : FlipDateNZ(sXDate)
                    sX = ItmInvNo(ArySub) : Do While Len(sX) < 10 : sX = "0" & sX : Loop
                    sCrtInvNo = sX
                End If
                ' The row index is zero-padded to 5 characters, for example 42 becomes "00042". It
                ' is written at the end of every key and read back after the sort.
                sXSub = CStr(ArySub)
                Do While Len(sXSub) <> 5 : sXSub = "0" & sXSub : Loop
                ' A linear search adds each invoice number only once. TotInvNbrSub ends as the
                ' count of distinct invoices among the keyed rows.
                J = 0
                For I = 1 To TotInvNbrSub
                    If InvNbrs(I) = ItmInvNo(ArySub) Then J = I : Exit For
                Next I
                If J = 0 Then
                    TotInvNbrSub = TotInvNbrSub + 1
                    If TotInvNbrSub > MaxInvNbrSub Then
                        MaxInvNbrSub = MaxInvNbrSub + 200 : ReDim Preserve InvNbrs(MaxInvNbrSub)
                    End If
                    InvNbrs(TotInvNbrSub) = ItmInvNo(ArySub)
                End If

                SortSub = SortSub + 1
                ' Plain customer layouts. With name sort and no dates: SortLen = 5+25+15+5 = 50,
                ' currency in 1-5, name in 6-30, item code in 31-45, and index at ARGN2 = 46 for
                ' five characters.
                If FilterByCustGroup = 0 And ReportByCustGroup = 0 And ReportByItemGroup = 0 Then
                    If SortbyName Or SortbyCustItem Then
                        If InclDate Or InclInvNo Then
                            ' With dates and customer-item order, the short item code (15-wide
                            ' field) comes before the date and invoice. Otherwise the date and
                            ' invoice come first, so lines appear in invoice order within the
                            ' customer.
                            If SortbyCustItem Then
                                SortLen = 5 + FullCustNameLen + FullItemCodeLen + 10 + 5 : SortArray(SortSub) = Space(SortLen)
                                Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, FullCustNameLen) = sXCustName
                                Mid(SortArray(SortSub), 5 + FullCustNameLen + 1, FullItemCodeLen) = sCrtShortItem
                                Mid(SortArray(SortSub), 5 + FullCustNameLen + FullItemCodeLen + 1, 6) = sXDate
                                Mid(SortArray(SortSub), 5 + FullCustNameLen + FullItemCodeLen + 6 + 1, 10) = sCrtInvNo
                            Else
                                SortLen = 5 + FullCustNameLen + FullItemCodeLen + 10 + 5 : SortArray(SortSub) = Space(SortLen)
                                Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, FullCustNameLen) = sXCustName
                                Mid(SortArray(SortSub), 5 + FullCustNameLen + 1, 6) = sXDate
                                Mid(SortArray(SortSub), 5 + FullCustNameLen + 6 + 1, 10) = sCrtInvNo
                                Mid(SortArray(SortSub), 5 + FullCustNameLen + 6 + 10 + 1, FullItemCodeLen) = sCrtShortItem
                            End If
                        Else
                            SortLen = 5 + FullCustNameLen + FullItemCodeLen + 5 : SortArray(SortSub) = Space(SortLen)
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, FullCustNameLen) = sXCustName
                            Mid(SortArray(SortSub), 5 + FullCustNameLen + 1, FullItemCodeLen) = sCrtItemCode
                        End If
                        ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                    End If
                    ' Customer-ID order: SortLen = 5+16+25+15+5 = 66. The display ID in 6-21
                    ' decides the order before the name in 22-46.
                    If SortbyCustID Then
                        SortLen = 5 + CustIDLen + FullCustNameLen + FullItemCodeLen + 5 : SortArray(SortSub) = Space(SortLen)
                        Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, CustIDLen) = sXCustDisplayID
                        Mid(SortArray(SortSub), 5 + CustIDLen + 1, FullCustNameLen) = sXCustName
                        If InclDate Or InclInvNo Then
                            Mid(SortArray(SortSub), 5 + CustIDLen + FullCustNameLen + 1, FullItemCodeLen) = sXDate
                        Else
                            Mid(SortArray(SortSub), 5 + CustIDLen + FullCustNameLen + 1, FullItemCodeLen) = sCrtItemCode
                        End If
                        ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                    End If
                    ' Sales order: SortLen = 20+25+15+5 = 65. The formatted sales in 6-20 lead,
                    ' then the name in 21-45, the date or code in 46-60, and the index in 61-65.
                    If SortbySales Then
                        SortLen = 20 + FullCustNameLen + FullItemCodeLen + 5 : SortArray(SortSub) = Space(SortLen)
                        Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, 15) = sCrtSales
                        Mid(SortArray(SortSub), 21, FullCustNameLen) = sXCustName
                        If InclDate Or InclInvNo Then
                            Mid(SortArray(SortSub), 20 + FullCustNameLen + 1, FullItemCodeLen) = sXDate
                        Else
                            Mid(SortArray(SortSub), 20 + FullCustNameLen + 1, FullItemCodeLen) = sCrtItemCode
                        End If
                        ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                    End If
                Else
                    ' Group layouts reserve two 30-character group fields. Name order is
                    ' 5+30+30+25+15+5 = 110 characters.
                    If SortbyName Or SortbyCustItem Then
                        SortLen = 5 + GroupNameLen + GroupNameLen + FullCustNameLen + FullItemCodeLen + 5
                    ElseIf SortbyCustID Then
                        SortLen = 5 + GroupNameLen + GroupNameLen + CustIDLen + FullCustNameLen + FullItemCodeLen + 5
                    ElseIf SortbySales Then
                        SortLen = 5 + GroupNameLen + GroupNameLen + 15 + FullCustNameLen + FullItemCodeLen + 5
                    End If
                    ' GroupPos 6 is where the group field starts, right after the currency prefix.
                    SortArray(SortSub) = Space(SortLen) : GroupPos = 6
                    If SortbyName Or SortbyCustItem Then
                        ' Filtering by customer group with name order: currency 1-5, group 6-35,
                        ' customer 36-60, second group field 61-90, date or code 91-105, index
                        ' 106-110. Assigning "" through Mid replaces nothing, so an unused field
                        ' stays as spaces.
                        If FilterByCustGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode
                            Mid(SortArray(SortSub), 6, GroupNameLen) = sXGroup
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, FullCustNameLen) = sXCustName
                            Mid(SortArray(SortSub), 5 + GroupNameLen + FullCustNameLen + 1, GroupNameLen) = ""
                            If InclDate Or InclInvNo Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + FullCustNameLen + 1, FullItemCodeLen) = sXDate
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + FullCustNameLen + 1, FullItemCodeLen) = sCrtItemCode
                            End If
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub

                        End If
                        ' Reporting by customer group puts the item group, if also reported, in
                        ' the second field. The customer field stays blank, so rows sort by group
                        ' and then by date or item, whatever the customer.
                        If ReportByCustGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sXGroup
                            If ReportByItemGroup Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = sCrtItemGroup
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = ""
                            End If
                            Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, FullCustNameLen) = ""
                            If InclDate Or InclInvNo Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + FullCustNameLen + 1, FullItemCodeLen) = sXDate
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + FullCustNameLen + 1, FullItemCodeLen) = sCrtItemCode
                            End If
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub

                        ElseIf ReportByItemGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sXCustName
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = sCrtItemGroup
                            If InclDate Or InclInvNo Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, FullItemCodeLen) = sXDate
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, FullItemCodeLen) = sCrtItemCode
                            End If
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                        End If
                    End If
                    ' Customer-ID order under groups follows the name layouts, with the
                    ' 16-character ID field in place of the name.
                    If SortbyCustID Then
                        If FilterByCustGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sXGroup
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, CustIDLen) = sXCustDisplayID
                            Mid(SortArray(SortSub), 5 + GroupNameLen + CustIDLen + 1, GroupNameLen) = ""
                            If InclDate Or InclInvNo Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + CustIDLen + GroupNameLen + 1, FullItemCodeLen) = sXDate
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + CustIDLen + GroupNameLen + 1, FullItemCodeLen) = sCrtItemCode
                            End If
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                        End If
                        If ReportByCustGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sXGroup
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = ""
                            Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, CustIDLen) = ""
                            If InclDate Or InclInvNo Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + CustIDLen + 1, FullItemCodeLen) = sXDate
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + CustIDLen + 1, FullItemCodeLen) = sCrtItemCode
                            End If
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                        End If
                        If ReportByItemGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sXCustName
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = sCrtItemGroup
                            If InclDate Or InclInvNo Then
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, FullItemCodeLen) = sXDate
                            Else
                                Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, FullItemCodeLen) = sCrtItemCode
                            End If
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                        End If
                    End If
                    ' Sales order under groups puts the group's formatted sales first (customer
                    ' groups) or the customer's sales first (item groups), so larger formatted
                    ' totals order the groups.
                    If SortbySales Then
                        If FilterByCustGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode
                            Mid(SortArray(SortSub), 6, GroupNameLen) = sCrtGroupSales
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, 15) = sCrtSales
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 15 + 1, FullCustNameLen) = sXCustName
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 15 + FullCustNameLen + 1, GroupNameLen) = sCrtItemGroup
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 15 + FullCustNameLen + GroupNameLen + 1, FullItemCodeLen) = ""
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub

                        End If
                        If ReportByCustGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sCrtGroupSales
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = ""
                            Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, 15) = sCrtSales
                            Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 15 + 1, FullItemCodeLen) = sCrtItemCode
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub

                        End If
                        If ReportByItemGroup Then
                            Mid(SortArray(SortSub), 1, 5) = sCrtForeignCode : Mid(SortArray(SortSub), 6, GroupNameLen) = sCrtSales
                            Mid(SortArray(SortSub), 5 + GroupNameLen + 1, GroupNameLen) = sXCustName
                            Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 1, 15) = sCrtItemGroup
                            Mid(SortArray(SortSub), 5 + GroupNameLen + GroupNameLen + 15 + 1, FullItemCodeLen) = sCrtItemCode
                            ARGN2 = SortLen - 4 : Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                        End If
                    End If
                End If
' The label sits just before Next, so GoTo from the group checks skips the row before SortSub is
' incremented, the same as Continue For.
SkipSortEntry:
            Next ArySub
            ' TotSortSub is the number of keys built, which can be fewer than TotArySub.
            TotSortSub = SortSub
        End If
        ' note that the Customer shown is the Invoice Customer rather than the filter level or Group level
        If RptNo = "ITSITM" Then
            ' Builds the keys for the item report, using the SortLen, ACol, GroupPos and ARGN2
            ' values fixed before the tick dialogs.
            ReDim SortArray(TotArySub) : SortSub = 0
            For ArySub = 1 To TotArySub
                CustSub = ItmCustSub(ArySub) : ItemSub = ItmItemSub(ArySub)
                If ItemSub = 0 Then Continue For

                ' do the custcode and Shiptocode resets before sorting
                sCrtItemCode = Left(ItemCode(ItemSub), FullItemCodeLen)
                If IsNumeric_Renamed(sCrtItemCode) Then
                    Do While Len(sCrtItemCode) <> LongestItemCode : sCrtItemCode = "0" & sCrtItemCode : Loop
                End If
                sCrtItemName = Left(ItemName(ItemSub), RptItemNameLen)
                If UseShippingAddress Then
                    If ItmShipSub(ArySub) > 0 Then
                        ShipSub = ItmShipSub(ArySub) : sXCustName = Left(ShipLine1(ShipSub), FullCustNameLen)
                    Else
                        sXCustName = Left(DT_CustName(CustSub), FullCustNameLen)
                    End If
                Else
                    sXCustName = Left(DT_CustName(CustSub), FullCustNameLen) : sXCustDisplayID = DT_CustDisplayID(CustSub)
                End If
                ' Item-group and location layouts look up the row's item group and skip rows whose
                ' group is unticked. The plain layout tests the item's own tick.
                If FilterByItemGroup Or ReportByItemGroup Or SummariseByLocn Then
                    XGroupID = ItmCustListItemID(ArySub)
                    sListType = "I" : GetListText(XGroupID, sGroupName, TotListSub, GroupNameLen)
                    sCrtItemGroup = Left(sGroupName, GroupNameLen)
                    For I = 1 To TotItemGroupSub
                        If AryItemGroupID(I) = XGroupID And Not AryTBItemSelected(I) Then GoTo SkipItemEntry
                    Next I
                Else
                    If Not AryTBItemSelected(ItemSub) Then Continue For
                End If
                ' When reporting by customer group, the group text is found the same way as in the
                ' customer report and kept in sCrtGroup for the key.
                If ReportByCustGroup Then
                    If SelectIdentifiers Then
                        N = ItmCustListCustID(ArySub) : sXGroup = IDFDescr(N)
                    Else
                        CustGroupID = ItmCustListCustID(ArySub) : sListType = "C" : GetCustListText()
                    End If
                    sCrtGroup = sXGroup
                End If
                ' The location code is found by UID and cut to ARGN characters. A row with no
                ' matching location keeps an empty code, which sorts first.
                If SortByLocation Or SummariseByLocn Then
                    sCrtLocnCode = ""
                    XLocationUID = ItmLocationUID(ArySub)
                    For I = 1 To TotLocnSub
                        If Locn_UID(I) = XLocationUID Then
                            sCrtLocnCode = Left(Locn_Code(I), ARGN) : Exit For
                        End If
                    Next I
                End If
                sXDate = ""
                If InclDate Or InclInvNo Then sXDate = ItmInvDate(ArySub) : FlipDateNZ(sXDate)
                ' The index is not padded here. Written at ARGN2 into a key of spaces, "42"
                ' becomes "42   ", and Val still reads it back as 42.
                sXSub = CStr(ArySub)
                J = 0
                For I = 1 To TotInvNbrSub
                    If InvNbrs(I) = ItmInvNo(ArySub) Then J = I : Exit For
                Next I
                If J = 0 Then
                    TotInvNbrSub = TotInvNbrSub + 1
                    If TotInvNbrSub > MaxInvNbrSub Then
                        MaxInvNbrSub = MaxInvNbrSub + 200 : ReDim Preserve InvNbrs(MaxInvNbrSub)
                    End If
                    InvNbrs(TotInvNbrSub) = ItmInvNo(ArySub)
                End If

                SortSub = SortSub + 1
                ' Every key starts as SortLen spaces. Each Mid assignment replaces characters in
                ' place and never changes the key's length.
                SortArray(SortSub) = Space(SortLen)
                If SortbyItem Then
                    If SortByLocation Or SummariseByLocn Then
                        Mid(SortArray(SortSub), 1, ARGN) = sCrtLocnCode
                        Mid(SortArray(SortSub), ACol, FullItemCodeLen) = sCrtItemCode
                    Else
                        If FilterByItemGroup Or ReportByItemGroup Then
                            Mid(SortArray(SortSub), GroupPos, GroupNameLen) = sCrtItemGroup
                            Mid(SortArray(SortSub), ACol, FullItemCodeLen) = sCrtItemCode
                        ElseIf ReportByCustGroup Then
                            Mid(SortArray(SortSub), GroupPos, GroupNameLen) = sCrtGroup
                            Mid(SortArray(SortSub), ACol, FullItemCodeLen) = sCrtItemCode
                        Else
                            Mid(SortArray(SortSub), ACol, FullItemCodeLen) = sCrtItemCode
                            If InclDate Then
                                ' Without grouping, positions after the code hold the date if
                                ' dates are shown, otherwise the first 10 characters of the
                                ' customer name, so rows for one item are ordered by date or
                                ' customer.
                                Mid(SortArray(SortSub), FullItemCodeLen + 1, 10) = sXDate
                            Else
                                Mid(SortArray(SortSub), FullItemCodeLen + 1, 10) = Left(sXCustName, 10)
                            End If
                        End If
                    End If
                    Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                End If
                If SortbyName Then
                    If SortByLocation Or SummariseByLocn Then
                        Mid(SortArray(SortSub), 1, ARGN) = sCrtLocnCode
                        Mid(SortArray(SortSub), ACol, RptItemNameLen) = sCrtItemName
                    Else
                        If FilterByItemGroup Or ReportByItemGroup Then
                            Mid(SortArray(SortSub), GroupPos, GroupNameLen) = sCrtItemGroup
                            Mid(SortArray(SortSub), ACol, RptItemNameLen) = sCrtItemName
                        ElseIf ReportByCustGroup Then
                            Mid(SortArray(SortSub), GroupPos, GroupNameLen) = sCrtGroup
                            Mid(SortArray(SortSub), ACol, RptItemNameLen) = sCrtItemName
                        Else
                            Mid(SortArray(SortSub), ACol, RptItemNameLen) = sCrtItemName
                            If InclDate Then
                                Mid(SortArray(SortSub), RptItemNameLen + 1, 10) = sXDate
                            Else
                                Mid(SortArray(SortSub), RptItemNameLen + 1, 10) = Left(sXCustName, 10)
                            End If
                        End If
                    End If
                    Mid(SortArray(SortSub), ARGN2, 5) = sXSub
                End If

SkipItemEntry:
            Next ArySub
            TotSortSub = SortSub
        End If
        ' No keys means nothing matched the selections. The message's reply is not used.
        If TotSortSub = 0 Then
            N = MsgBox("No entries found matching the selection details", MsgBoxStyle.OkCancel, "No entries found")
            MainWrapup()
        Else
            ' QSort orders entries 1 to TotSortSub; the trailing unused entries are not touched.
            QSort(SortArray, 1, TotSortSub, sSortOrder)
            ' File output asks for the Excel file name first. Cancelling ends the run, otherwise
            ' the workbook is opened and writing starts at row 1.
            If PrintToFile Then
                OutputFileType = "EXCEL"
                GetOutputFileName(ExitOkay, OutputFileType)
                If ExitOkay Then
                    PrintToPrinter = 0 : PrintToFile = -1
                    ExcelFile = -1
                    ExcelOutputFile = True
                Else
                    MainWrapup() : Exit Sub
                End If
                OpenExcelFile(XLAPP, XLWB, XLWS, "L")
                XLRow = 1
                ExcelFile = -1
                ShowPrtDialog = 0
            End If
            ' define the print position and datafields and extract the Items sold and print
            sLastItemCode = "" : sLastItemName = "" : sLastName = ""

            ' One pass over the sorted keys. Each key yields one detail line plus any headings and
            ' subtotals that its change of customer, group, item or currency calls for.
            For SortSub = 1 To TotSortSub

                If PrintToFile And SortSub = 1 Then
                    Progress.PBar.Minimum = 0 : Progress.PBar.Maximum = TotSortSub
                    Progress.Text = "Writing to Excel ..."
                    Progress.Show()
                    ProgressShowing = True
                End If
                ' The index is read from the last five characters. With SortLen 50, Mid from
                ' position 46 gives "00042", Val makes it 42, and that row's arrays are used.
                ITSub = CInt(Val(Mid(SortArray(SortSub), SortLen - 4)))
                ItemSub = ItmItemSub(ITSub) : CustSub = ItmCustSub(ITSub)
                ' The heading name follows the same choice as when the key was built (ship
                ' customer, then ship-to first line, then invoice customer), so consecutive rows
                ' with the same name group together.
                If UseShippingAddress Then
                    If ItmShipCustSub(ITSub) > 0 Then
                        N = ItmShipCustSub(ITSub) : sCrtCustName = DT_CustName(N)
                        ShipSub = ItmShipSub(ITSub)
                    Else
                        If ItmShipSub(ITSub) > 0 Then
                            ShipSub = ItmShipSub(ITSub)
                            sCrtCustName = ShipLine1(ShipSub)
                        Else
                            sCrtCustName = DT_CustName(CustSub)
                        End If
                    End If
                Else
                    sCrtCustName = DT_CustName(CustSub)
                End If
                sCrtCustIdent = DT_CustDisplayID(CustSub)
                sCrtItemCode = ItemCode(ItemSub) : sCrtItemName = ItemName(ItemSub)
                sX = ItmInvNo(ITSub) : Do While Len(sX) < 6 : sX = "0" & sX : Loop
                sCrtInvNo = sX
                sCrtForeignCode = ItmForeignCode(ITSub)

                ' A page break is due once the line count reaches the page length. With card
                ' details it comes 6 lines earlier, to leave room for the longer customer line.
                If TotLines >= RptLines Then NewPage = -1 : NeedHdg = 0
                If IncludeCardDetails And TotLines >= RptLines - 6 Then NewPage = -1 : NeedHdg = 0
                If NeedHdg Or NewPage Then
                    DoNewPage()
                    ' x counts detail rows since the last customer heading. After a page break in
                    ' the middle of a customer's rows, the customer name is written again.
                    If UseShippingAddress And x > 1 Then
                        XLWS.Cells(XLRow, CustNameCol).Value = sCrtCustName : XLRow = XLRow + 1
                    End If
                End If
                If PrtCancelled Then Exit For
                ' Demo runs stop after 30 lines unless Lorlaro is set: sCeasePrinting is written,
                ' and PrtCancelled suppresses the closing totals.
                If RunMode = "Demo" And TotLines > 30 And Not Lorlaro Then
                    XLRow = XLRow + 1 : XLWS.Cells(XLRow, "A").Value = sCeasePrinting : PrtCancelled = -1 : Exit For
                End If
                If 0 And UsingForeignCurrency Then
                    sCrtUID = ItmForeignCode(ITSub) : sCrtCurr = ""
                    If sCrtUID <> FirstGTCurrUID Then
                        If FirstGTCurrUID > 0 Then MixedGTCurrencies = -1 Else FirstGTCurrUID = sCrtUID
                    End If
                    If sCrtUID <> FirstGroupCurrUID Then
                        If FirstGroupCurrUID > 0 Then MixedGroupCurrencies = -1 Else FirstGroupCurrUID = sCrtUID
                    End If
                    If sCrtUID <> FirstItemCurrUID Then
                        If FirstItemCurrUID > 0 Then MixedItemCurrencies = -1 Else FirstItemCurrUID = sCrtUID
                    End If
                End If
                ' For the customer report the current customer group and item group are worked out
                ' per row, using the same lookups as in the sort, and compared with the last
                ' values seen.
                If RptNo = "ITSCIT" Then
                    If FilterByCustGroup Then
                        If SelectIdentifiers Then
                            N = ItmCustListCustID(ITSub) : sXGroup = IDFDescr(N)
                        Else
                            CustGroupID = ItmCustListCustID(ITSub) : sListType = "C" : GetCustListText()
                        End If
                        sCrtCustGroup = LTrim(sXGroup)
                    ElseIf ReportByCustGroup Then
                        If SelectIdentifiers Then
                            N = ItmCustListCustID(ITSub) : sXGroup = IDFDescr(N)
                        Else
                            CustGroupID = ItmCustListCustID(ITSub) : sListType = "C" : GetCustListText()
                        End If
                        sCrtCustGroup = LTrim(sXGroup)
                        If ReportByItemGroup Then
                            XGroupID = ItmCustListItemID(ITSub)
                            sListType = "I" : GetListText(XGroupID, sGroupName, TotListSub, GroupNameLen)
                            sCrtItemGroup = LTrim(sGroupName)

                        End If
                    ElseIf ReportByItemGroup Then
                        XGroupID = ItmCustListItemID(ITSub)
                        sListType = "I" : GetListText(XGroupID, sGroupName, TotListSub, GroupNameLen)
                        sCrtItemGroup = LTrim(sGroupName)
                    End If
                    If FilterByCustGroup Or ReportByCustGroup Then
                        If 0 And ReportByCustGroup And ReportByItemGroup Then
                            If sCrtItemGroup <> sLastItemGroup Then
                                If sLastItemGroup <> "Initial" Then
                                    NoUnderline = -1 : sTotalType = "I" : sLastGroup = sLastItemGroup
                                    PrintSubTotals()
                                End If
                            End If
                        End If
                        ' A new customer group closes the previous one. The last customer's
                        ' subtotal is printed when not reporting by group and not merging, then
                        ' the group summary, then a blank row.
                        If sCrtCustGroup <> sLastCustGroup Then
                            If sLastCustGroup <> "Initial" Then
                                If LinesPrinted > 0 And ReportByCustGroup = 0 Then
                                    sCrtCurr = sLastCustCurr : sLastGroup = sLastCustGroup
                                    If Not MergeCustomers Then PrintSubTotals()
                                End If
                                sCrtCurr = sLastGroupCurr : sLastGroup = sLastCustGroup
                                PrintGroupSummary()
                                XLRow = XLRow + 1
                            End If
                            sCrtGroup = sCrtCustGroup : HdgCol = GroupCol : sHdgType = "Cust" : sGroupType = ""
                            '* ITP check this change to print the fgn currency against a Customer
                            If CurrencyCodeFound(1) <> "" And Not ConvertToLocal Then
                                ' While foreign currencies are shown unconverted, the group
                                ' heading waits until after the currency banner has been written.
                                DelayGroupHeading = -1
                            Else
                                PrintGroupHeading() : sLastCustGroup = sCrtCustGroup : If PrtCancelled Then Exit For
                            End If
                        End If
                        If ReportByItemGroup Then
                            If sCrtItemGroup <> sLastItemGroup Then
                                sCrtGroup = sCrtItemGroup : HdgCol = ItemCodeCol : sHdgType = "Item" : sGroupType = "S"
                                '* ITP check this change to print the fgn currency against an Item
                                If CurrencyCodeFound(1) <> "" And Not ConvertToLocal Then
                                    DelayGroupHeading = -1
                                Else
                                    PrintGroupHeading() : sLastItemGroup = sCrtItemGroup
                                End If
                            End If
                        End If
                        '* ITP check this change too to print the fgn currency
                        If CurrencyCodeFound(1) <> "" And Not ConvertToLocal Then
                            ' A blank code means local currency. Other codes take their
                            ' description from the currency table, as code and name joined by " -
                            ' ".
                            If sCrtForeignCode = "" Then
                                sCrtForeignCode = "LOCAL" : sCurrencyText = "Local Currency"
                            Else
                                For J = 1 To TotCurrencySub
                                    If CurrencyCode(J) = sCrtForeignCode Then sCurrencyText = CurrencyCode(J) & " - " & CurrencyName(J) : Exit For
                                Next J
                            End If
                            ' A change of currency prints the foreign-currency subtotal of the
                            ' previous one, writes a bold dark-blue banner, and resets the
                            ' Foreign* totals.
                            If (sCrtForeignCode <> sLastCurrencyCode) Then
                                If sLastCurrencyCode <> "Initial" Then
                                    sTotalType = "FC" : sSummaryType = "FC" : DoubleLine = -1 : Underline = -1 : PrintSubTotals()
                                End If
                                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = True : XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkBlue) : XLWS.Cells(XLRow, "A").Value = sCurrencyText : XLRow = XLRow + 1
                                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = False
                                ForeignTotSales = 0.0 : ForeignTotCost = 0.0 : ForeignTotProfit = 0.0 : ForeignTotUnits = 0.0 : ForeignTotGST = 0.0 : sLastCurrencyText = sCurrencyText
                            End If
                            sLastCurrencyCode = sCrtForeignCode
                            ' Any heading held back above is printed now, beneath the banner.
                            If DelayGroupHeading Then
                                If sHdgType = "Cust" Then PrintGroupHeading() : sLastCustGroup = sCrtCustGroup
                                If sHdgType = "Item" Then PrintGroupHeading() : sLastItemGroup = sCrtItemGroup
                            End If
                        End If
                    End If

                    If ReportByCustGroup = 0 Then
                        'many Old Customers get named the same. But only new Cust should get a new Customer Ticket
                        'So if Stricton, we check that the Customer name on the Sale is same as current value
                        'if Strictoff, we check that the Custname is same as current value AND the sales Cust.CardSub is also same
                        'yes the sCrtCustName is originally ItmCustSub in the Array but skips if Link to Shipping address
                        Okay = True
                        ' For example, two cards both named the same follow one another in the
                        ' sort. Without IncludeDebtor they share one heading; with it, the changed
                        ' card index starts a new heading.
                        If IncludeDebtor Then
                            If sCrtCustName <> sLastName Or CustSub <> LastCustSub Then Okay = False
                        Else
                            If sCrtCustName <> sLastName Then Okay = False
                        End If
                        If Okay = False Then
                            ' Closing the previous customer: in customer-item order the last item
                            ' subtotal is printed first, then the customer subtotal if that
                            ' customer printed lines, then a blank row.
                            If sLastName <> "" Then
                                If SortbyCustItem Then
                                    If LinesPrinted > 0 Then
                                        sTotalType = "I" : PrintSubTotals()
                                    End If
                                    LinesPrinted = 0 : ItemTotUnits = 0.0 : ItemTotSales = 0.0 : ItemTotCost = 0.0 : ItemTotProfit = 0.0 : ItemTotGST = 0.0
                                End If
                                If CustLinesPrinted > 0 Or ReportByItemGroup Then
                                    If 0 And ReportByItemGroup Then NoUnderline = -1 : sTotalType = "G" : PrintSubTotals()
                                    sCrtCurr = sLastCustCurr
                                    PrintSubTotals()
                                    If ReportByItemGroup Then sLastGroup = "Initial"
                                End If
                                XLRow = XLRow + 1
                            End If

                            ' The currency check is repeated at customer level, so a change of
                            ' currency between customers also gets its subtotal and banner.
                            If CurrencyCodeFound(1) <> "" And Not ConvertToLocal Then
                                If sCrtForeignCode = "" Then
                                    sCrtForeignCode = "LOCAL" : sCurrencyText = "Local Currency"
                                Else
                                    For J = 1 To TotCurrencySub
                                        If CurrencyCode(J) = sCrtForeignCode Then sCurrencyText = CurrencyCode(J) & " - " & CurrencyName(J) : Exit For
                                    Next J
                                End If
                                If sCrtForeignCode <> sLastCurrencyCode Then
                                    If sLastCurrencyCode <> "Initial" Then
                                        sTotalType = "FC" : sSummaryType = "FC" : DoubleLine = -1 : Underline = -1 : PrintSubTotals()
                                    End If
                                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = True : XLWS.Cells(XLRow, "A").Font.Color = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.DarkBlue) : XLWS.Cells(XLRow, "A").Value = sCurrencyText : XLRow = XLRow + 1
                                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "A")).Font.Bold = False
                                    ForeignTotSales = 0.0 : ForeignTotCost = 0.0 : ForeignTotProfit = 0.0 : ForeignTotUnits = 0.0 : ForeignTotGST = 0.0 : sLastCurrencyText = sCurrencyText
                                End If
                                sLastCurrencyCode = sCrtForeignCode
                            End If

                            ' A new customer may have triggered a page break, so DoNewPage runs
                            ' before the name is written.
                            If NeedHdg Or NewPage Then DoNewPage()
                            If Not PrtCancelled Then
                                If SortbyCustID And Not ReportByCustGroup Then
                                    If sCrtCustIdent <> "" Then sX = sCrtCustIdent & " - "
                                    sX = sX & sCrtCustName : XLWS.Cells(XLRow, CustNameCol).Value = sX
                                Else
                                    XLWS.Cells(XLRow, CustNameCol).Value = sCrtCustName
                                End If
                                ' When the company serial number equals the one fixed value here,
                                ' the customer row is shaded from CustNameCol to sRightCol with
                                ' RGBGR1 to RGBGR3.
                                If CompanySerialNumber = "649325105092" Then XLWS.Range(XLWS.Cells(XLRow, CustNameCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = RGB(RGBGR1, RGBGR2, RGBGR3)

                                ' If a Customer has a Group, then we only print the Group Name at Customer Total Line
                                ' otherwise we print the Group name and the Ship to Address
                                ' If a Customer has no Group then a Ship Address is put together, excluding
                                ' a new Contact value; These Address details can come from a) an Attached Cust (1st Sale Add record)
                                '                                                      b) or first sale Customer of cust dataset
                                ' It appears that the Customer Name should possibly be a dynamic column word wrapped rather than
                                ' being displayed in a column of fixed width.

                                If SortbyCustID Or UseShippingAddress Or IncludeCardDetails Then
                                    ' The address text starts with ", " and is appended after the
                                    ' name, for example "Name, Phone: 123, Contact: ...". Ship-to
                                    ' lines, the linked ship customer or the first-sale ship
                                    ' address supply it, in that order of preference.
                                    sAddress = ""
                                    If IncludeCardDetails Then
                                        If Not UseShippingAddress Then
                                            sX = ""
                                            If AryCustPhone(CustSub) <> "" Then sX = ", Phone: " & AryCustPhone(CustSub)
                                            If AryCustContact(CustSub) <> "" Then sX = sX & ", Contact: " & AryCustContact(CustSub)
                                            If AryCustAddress(CustSub) <> "" Then sX = sX & ", " & AryCustAddress(CustSub)
                                            sAddress = sX
                                        Else
                                            If UseShippingAddress Then 'added to cover specifc occasion of Shipping as Selection Crit, but no validcustomer avail
                                                If ItmShipSub(ITSub) > 0 Then
                                                    ShipSub = ItmShipSub(ITSub)
                                                    sX = ""
                                                    If ShipPhone(ShipSub) <> "" Then sX = ", Phone: " & ShipPhone(ShipSub)
                                                    If ShipContact(ShipSub) <> "" Then sX = sX & ", Contact: " & ShipContact(ShipSub)
                                                    If ShipLine2(ShipSub) <> "" Then sX = sX & ", " & ShipLine2(ShipSub)
                                                    If ShipLine3(ShipSub) <> "" Then sX = sX & ", " & ShipLine3(ShipSub)
                                                    If ShipLine4(ShipSub) <> "" Then sX = sX & ", " & ShipLine4(ShipSub)
                                                    If ShipLine5(ShipSub) <> "" Then sX = sX & ", " & ShipLine5(ShipSub)
                                                    sAddress = sX
                                                ElseIf ItmShipCustSub(ITSub) > 0 Then
                                                    N = ItmShipCustSub(ITSub)
                                                    sX = ", Phone: " & AryCustPhone(N)
                                                    If AryCustContact(N) <> "" Then sX = sX & ", Contact: " & AryCustContact(N)
                                                    If AryCustAddress(N) <> "" Then sX = sX & ", " & AryCustAddress(N)
                                                    sAddress = sX
                                                Else ' This hack to try to show an address when Selection is by Shipto
                                                    ' but no linked customer address and not embedded ship address
                                                    ' this same issue should be able to be fixed in the Sales section
                                                    XSaleUID = DT_CustFirstSaleUID(CustSub)
                                                    ' FirstShipAddr is read only when the customer has a
                                                    ' first-sale UID; otherwise sX keeps whatever it
                                                    ' last held.
                                                    If XSaleUID > 0 Then
                                                        ShipAddr2 = FirstShipAddr(2) : ShipAddr3 = FirstShipAddr(3)
                                                        ShipAddr4 = FirstShipAddr(4) : ShipAddr5 = FirstShipAddr(5)
                                                        sX = ""
                                                        If ShipAddr2 <> "" Then sX = sX & ", " & ShipAddr2
                                                        If ShipAddr3 <> "" Then sX = sX & ", " & ShipAddr3
                                                        If ShipAddr4 <> "" Then sX = sX & ", " & ShipAddr4
                                                        If ShipAddr5 <> "" Then sX = sX & ", " & ShipAddr5
                                                    End If
                                                    sAddress = sX

                                                End If
                                            End If
                                        End If
                                    End If

                                    ' The name cell is rewritten with the address appended, which
                                    ' replaces the plain name written above.
                                    If SortbyCustID And Not ReportByCustGroup Then
                                        XLWS.Cells(XLRow, CustNameCol).Value = sCrtCustIdent & "  " & sCrtCustName & sAddress
                                    Else
                                        XLWS.Cells(XLRow, CustNameCol).Value = sCrtCustName & sAddress
                                    End If
                                    If IncludeDebtor Then XLWS.Cells(XLRow, "H").Value = "Invoice Customer:  " & DT_CustName(CustSub)
                                End If
                                ' Reports grouped on their own dimension keep the customer name on
                                ' the same row as the first detail line; all others move down a
                                ' row first.
                                Okay = True
                                If RptNo = "ITSCIT" And ReportByCustGroup Then Okay = False
                                If RptNo = "ITSITM" And ReportByItemGroup Then Okay = False
                                If Okay Then XLRow = XLRow + 1
                                ' The customer's running totals and the item totals start again
                                ' from zero, and sLastName and LastCustSub record the new customer
                                ' for the break test.
                                x = 0
                                CustTotSales = 0.0 : CustTotCost = 0.0 : CustTotProfit = 0.0 : CustTotUnits = 0.0 : CustTotGST = 0.0 : CustLinesPrinted = 0
                                ItemTotUnits = 0.0 : ItemTotSales = 0.0 : ItemTotCost = 0.0 : ItemTotProfit = 0.0 : ItemTotGST = 0.0
                                LinesPrinted = 0
                                sLastItemCode = "" : sLastItemGroup = ""
                                TotCustomers = TotCustomers + 1 : sLastName = (sCrtCustName) : LastCustSub = CustSub : sCrtCurrCode = ItmForeignCode(ITSub)
                                sLastCustCurr = sCrtCurrCode
                            End If
                            If PrtCancelled Then Exit For

                            If DeductionFormat Then
                                NoDeduction = 0
                                ' Both tests use UCase, so case does not matter. A customer whose
                                ' name contains "OVERSEAS" gets no deduction when the deduction
                                ' name contains "EXCISE".
                                If InStr(UCase(sDeductionName), "EXCISE") > 0 Then If InStr(UCase(sCrtCustName), "OVERSEAS") > 0 Then NoDeduction = -1
                            End If
                        End If

                        ' In customer-item order a change of item within a customer prints the
                        ' item subtotal. When dates or invoices are shown, a blank row is added
                        ' after it.
                        If SortbyCustItem Then
                            If sCrtItemCode <> sLastItemCode Then
                                If sLastItemCode <> "" Then
                                    If LinesPrinted > 0 Then
                                        sTotalType = "I" : PrintSubTotals()
                                    End If
                                    If InclDate Or InclInvNo Then
                                        XLRow = XLRow + 1
                                    End If
                                End If
                                LinesPrinted = 0 : ItemTotUnits = 0.0 : ItemTotSales = 0.0 : ItemTotCost = 0.0 : ItemTotProfit = 0.0 : ItemTotGST = 0.0
                            End If
                            sLastItemCode = sCrtItemCode
                        End If
                    End If

                    ' When item groups are reported without customer groups, each new item group
                    ' gets its own heading in column A.
                    If ReportByItemGroup And ReportByCustGroup = 0 Then
                        If sCrtItemGroup <> sLastItemGroup Then
                            If 0 And sLastItemGroup <> "Initial" Then
                                NoUnderline = True : sTotalType = "G" : sLastGroup = sLastItemGroup : PrintSubTotals()
                            End If
                            sCrtGroup = sCrtItemGroup : HdgCol = "A" : sHdgType = "Item" : PrintGroupHeading() : sLastItemGroup = sCrtItemGroup
                            If PrtCancelled Then Exit For
                        End If
                    End If

                    x = x + 1 'so that we print a 2nd cust name after the Name for a Shiptocust sortoption
                End If

                If RptNo = "ITSITM" Then
                    ' Location layouts use the location name as the group text. A row with no
                    ' location gets "No Location allocated".
                    If SortByLocation Or SummariseByLocn Then
                        XLocationUID = ItmLocationUID(ITSub)
                        sCrtLocnCode = ""
                        For I = 1 To TotLocnSub
                            If Locn_UID(I) = XLocationUID Then
                                sCrtLocnCode = Locn_Code(I)
                                sCrtLocnName = Locn_Name(I)
                                Exit For
                            End If
                        Next I
                        If sCrtLocnCode = "" Then sCrtLocnName = "No Location allocated"
                        sCrtItemGroup = LTrim(sCrtLocnName)
                    End If
                    If FilterByItemGroup Or ReportByItemGroup Then
                        XGroupID = ItmCustListItemID(ITSub)
                        sListType = "I" : GetListText(XGroupID, sGroupName, TotListSub, GroupNameLen)
                        sCrtItemGroup = sGroupName
                    ElseIf ReportByCustGroup Then
                        If SelectIdentifiers Then
                            N = ItmCustListCustID(ITSub) : sXGroup = IDFDescr(N)
                        Else
                            CustGroupID = ItmCustListCustID(ITSub) : sListType = "C" : GetCustListText()
                        End If
                        sCrtCustGroup = LTrim(sXGroup)
                    End If
                    ' A new group or location closes the previous one. The item subtotal is
                    ' printed only in layouts that show item lines, then the group summary, then
                    ' the new heading.
                    If SortByLocation Or SummariseByLocn Or FilterByItemGroup Or ReportByItemGroup Then
                        If sCrtItemGroup <> sLastItemGroup Then
                            If sLastItemGroup <> "Initial" Then
                                If LinesPrinted > 0 Then
                                    If SummariseByLocn = 0 And ReportByItemGroup = 0 Then PrintSubTotals()
                                End If
                                PrintGroupSummary()
                                If Not GroupTotalsOnly Then XLRow = XLRow + 1
                            End If
                            sCrtGroup = sCrtItemGroup : HdgCol = GroupCol : PrintGroupHeading() : sLastItemGroup = sCrtItemGroup
                            If PrtCancelled Then Exit For
                        End If
                    End If
                    ' Customer-group headings in the item report follow the same close-then-open
                    ' order.
                    If ReportByCustGroup Then
                        If sCrtCustGroup <> sLastCustGroup Then
                            If sLastCustGroup <> "Initial" Then
                                PrintGroupSummary()
                                XLRow = XLRow + 1
                            End If
                            sCrtGroup = sCrtCustGroup : HdgCol = GroupCol : PrintGroupHeading() : sLastCustGroup = sCrtCustGroup
                            If PrtCancelled Then Exit For
                        End If
                    End If

                    If SummariseByLocn = 0 And ReportByItemGroup = 0 And ReportByCustGroup = 0 Then
                        ' And binds tighter than Or: a new item starts when sorting by code and
                        ' the code changed, or when sorting by name and the name changed.
                        If SortbyItem And sCrtItemCode <> sLastItemCode Or SortbyName And sCrtItemName <> sLastItemName Then
                            If sLastItemCode <> "" Then
                                If Not ItemTotalsOnly Then
                                    If LinesPrinted > 0 Or ReportByCustGroup Then
                                        If 0 And ReportByCustGroup Then NoUnderline = True : sTotalType = "G" : PrintSubTotals()
                                        PrintSubTotals()
                                    End If
                                    XLRow = XLRow + 1
                                End If
                            End If
                            ' A new item heading needs room for its lines, so the page breaks 6
                            ' lines early.
                            If TotLines >= RptLines - 6 Then NewPage = -1 : NeedHdg = 0
                            If NeedHdg Or NewPage Then DoNewPage()
                            If PrtCancelled Then Exit For
                            ' The leading apostrophe makes Excel store the code as text, so
                            ' leading zeros are kept.
                            XLWS.Cells(XLRow, ItemCodeCol).Value = "'" & sCrtItemCode : XLWS.Cells(XLRow, ItemNameCol).Value = sCrtItemName
                            If CompanySerialNumber = "649325105092" Then XLWS.Range(XLWS.Cells(XLRow, ItemCodeCol), XLWS.Cells(XLRow, sRightCol)).Interior.Color = RGB(RGBGR1, RGBGR2, RGBGR3)

                            If ReportByItemGroup Then
                            Else
                                If Not ItemTotalsOnly Then XLRow = XLRow + 1
                            End If
                            ' The per-item figures (held in the Cust* totals here) restart for
                            ' each new item, and TotItems counts the items printed.
                            CustTotSales = 0.0 : CustTotCost = 0.0 : CustTotProfit = 0.0 : CustTotUnits = 0.0 : CustTotGST = 0.0 : LinesPrinted = 0
                            TotItems = TotItems + 1 : sLastItemCode = sCrtItemCode : sLastItemName = sCrtItemName : Currsn = ""
                            FirstItemCurrUID = sCrtUID : MixedItemCurrencies = 0
                        End If
                    End If
                    If DeductionFormat Then
                        NoDeduction = 0
                        If InStr(UCase(sDeductionName), "EXCISE") > 0 Then If InStr(UCase(DT_CustName(CustSub)), "OVERSEAS") > 0 Then NoDeduction = -1
                    End If
                End If

                If PrtCancelled Then Exit For

                sCrtForeignCode = ItmForeignCode(ITSub) : sCrtDate = ItmInvDate(ITSub)
                'these should reset depending on print choice.
                'convert to local or include both, or just includeforeign

                If ItmForeignCode(ITSub) = "" Or ConvertToLocal Then
                    ' Local rows, and every row when converting, use the stored sales and GST.
                    TotSales = ItmSales(ITSub)
                    FmtStr = TotSales : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, S)
                    sCrtSales = FmtStr

                    XGSTAmt = ItmGST(ITSub)
                    FmtStr = XGSTAmt : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, S)
                    sCrtGST = FmtStr
                End If

                ' Unconverted foreign rows use the foreign ex-tax sales. Their GST is the
                ' difference between the foreign tax-inclusive and ex-tax amounts, so 115 and 100
                ' give 15.
                If ItmForeignCode(ITSub) <> "" And Not ConvertToLocal Then
                    TotSales = ItmForeignExclSales(ITSub)
                    FmtStr = TotSales : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, S)
                    sCrtSales = FmtStr
                    XGSTAmt = ItmForeignInclSales(ITSub) - ItmForeignExclSales(ITSub)
                    FmtStr = XGSTAmt : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, S)
                    sCrtGST = FmtStr
                End If

                ' Cost comes from the deduction (rounded quantity times DeductionAmount, or 0 when
                ' exempt), from last cost or standard cost times quantity, or from the stored line
                ' cost.
                If DeductionFormat Then
                    If Not NoDeduction Then
                        DeductQty = ItmQtySold(ITSub)
                        Roundup(DeductQty, DecimalsForQty)
                        TotCost = CDec(DeductQty * DeductionAmount)
                    Else
                        TotCost = 0
                    End If
                Else
                    If UseLastCost Then
                        TotV = ItemLastCost(ItemSub)
                        TotCost = CDec(ItmQtySold(ITSub) * TotV)
                    ElseIf UseStandardCost Then
                        TotV = ItemStdCost(ItemSub)
                        TotCost = CDec(ItmQtySold(ITSub) * TotV)
                    Else
                        TotCost = ItmCost(ITSub)
                    End If
                End If

                ' Lines with status "O" carry no cost, so their profit equals their sales when
                ' profit is recomputed.
                If ItmStatus(ITSub) = "O" Then TotCost = 0
                FmtStr = TotCost : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, sCrtCurr, FmtBrktFound)
                ' Costs below 1000 get two trailing spaces.
                If Math.Abs(TotCost) < 1000 Then
                    FmtStr = FmtStr & "  " 'trying to push Decimal point out a bit w/o compromising columns
                End If
                sCrtCost = FmtStr
                ' Profit is recomputed from sales and cost only for deduction format, standard
                ' cost or last cost. Otherwise the stored profit of the sale line is used.
                If DeductionFormat Or UseStandardCost Or UseLastCost Then TotProfit = TotSales - TotCost Else TotProfit = ItmProfit(ITSub)
                If TotProfit < 0 Then N = 1 Else N = 2
                FmtStr = TotProfit : PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sCrtProfit = FmtStr
                ' The margin is profit over sales when CalculatePCSales is set, otherwise profit
                ' over cost. A zero on either side gives 0, which avoids division by zero. For
                ' example, profit 25 on sales 100 gives 0.25 and a percent of 25.
                AmtV = 0.0
                If CalculatePCSales Then 'assume that user wants Profit Percent of Sales, not of Costs
                    If TotProfit <> 0 And TotSales <> 0 Then AmtV = CDec(TotProfit / TotSales)
                Else
                    If TotProfit <> 0 And TotCost <> 0 Then AmtV = CDec(TotProfit / TotCost)
                End If

                Roundup(AmtV, 2)
                TotPercent = CDec(AmtV * 100)
                If TotPercent < 0 Then N = 1 Else N = 2
                ' Str puts a space before non-negative numbers, so N=2 drops it. A negative result
                ' starts with "-", so N=1 keeps the sign.
                FmtStr = Mid(Str(TotPercent), N)
                FmtDecimals = -1 : FmtLen = 4
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sCrtPercent = FmtStr
                ' The " %" sign is added only when the percent is not zero, so zero margins print
                ' as a bare figure.
                If TotPercent <> 0 Then sCrtPercent = sCrtPercent & " %"

                TotQtySold = ItmQtySold(ITSub)
                FmtStr = TotQtySold
                If DecimalsForQty = 0 Then FmtDecimals = -1 Else FmtDecimals = DecimalsForQty 'this needs to check System_profile value for decimals
                FmtLen = 6
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sCrtUnits = FmtStr
                ' The unit rate is sales over quantity; sales 150 for 12 units gives 12.5. Zero
                ' sales or zero quantity gives 0.
                If TotSales <> 0 And TotQtySold <> 0 Then AmtV = CDbl(TotSales) / TotQtySold Else AmtV = 0.0
                Roundup(AmtV, 2)
                FmtStr = AmtV
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sCrtRate = FmtStr
                ' now stock Units and take into account Period value if user wants periodic stock unit stuff
                ' also note the recalc of AvCost
                AmtV = 0.0

                ' Average cost is cost per unit. In the deduction format it is sales minus
                ' deduction per unit instead.
                If DeductionFormat Then
                    If TotSales <> 0 And TotQtySold <> 0 Then AmtV = CDbl(TotSales - TotCost) / TotQtySold

                Else
                    If TotCost <> 0 And TotQtySold <> 0 Then AmtV = CDbl(TotCost) / TotQtySold
                End If
                Roundup(AmtV, 2)
                TotAvCost = AmtV

                FmtStr = TotAvCost
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, Currsn, FmtBrktFound)
                sCrtAvCost = FmtStr
                ' sCrtAvCost has already been formatted, so TotAvCost can be reused for units per
                ' period. The month count is DateDiff in months plus 1, so a range ending two
                ' calendar months after it starts gives N=3 and 120 units becomes 40.
                If IncludeUnitSales Then
                    If UnitSalePeriod = "M" Then
                        N = DateDiff(DateInterval.Month, CDate(sFromDate), CDate(sToDate)) + 1
                        TotAvCost = CDec(TotQtySold / N)
                    Else
                        ' DateDiff with Weekday counts whole weeks, so a range of 89 days gives 12
                        ' and N=13.
                        N = DateDiff(DateInterval.Weekday, CDate(sFromDate), CDate(sToDate)) + 1
                        TotAvCost = CDec(TotQtySold / N)
                    End If
                End If
                FmtStr = TotAvCost
                If DecimalsForQty = 0 Then FmtDecimals = -1 Else FmtDecimals = DecimalsForQty 'this needs to check System_profile value for decimals
                FmtLen = 6
                PrepareFigs(FmtStr, FmtDecimals, FmtLen, NbrWdth, FmtDlsn, "", FmtBrktFound)
                sCrtUnitsPeriod = FmtStr
                ' These flags record that quantity or rate was already written, so the shared
                ' block below does not write them a second time.
                QtyPrinted = 0 : RatePrinted = 0
                If RptNo = "ITSCIT" Then
                    ' With item groups the customer report writes no per-line item cells. Only the
                    ' shared blocks below fill figures.
                    If ReportByItemGroup Then
                    ElseIf DeductionFormat Then
                        If InvoiceTotalsOnly = 0 Then
                            XLWS.Cells(XLRow, ItemCodeCol).Value = "'" & sCrtItemCode : XLWS.Cells(XLRow, ItemNameCol) = sCrtItemName
                        End If

                        XLWS.Cells(XLRow, SalesCol) = sCrtSales : XLWS.Cells(XLRow, CostCol) = sCrtCost : XLWS.Cells(XLRow, ProfitCol) = sCrtProfit
                        XLWS.Cells(XLRow, QtyCol) = sCrtUnits : XLWS.Cells(XLRow, AvCostCol) = sCrtAvCost
                    Else
                        If InclDate Then XLWS.Cells(XLRow, DateCol) = "'" & sCrtDate
                        If InclInvNo Then XLWS.Cells(XLRow, InvNoCol) = sCrtInvNo
                        If InvoiceTotalsOnly = 0 Then
                            XLWS.Cells(XLRow, ItemCodeCol) = "'" & sCrtItemCode
                            XLWS.Cells(XLRow, ItemNameCol) = sCrtItemName
                        End If
                        If InclQty Then XLWS.Cells(XLRow, QtyCol) = sCrtUnits : QtyPrinted = -1
                        If InclPrice Then XLWS.Cells(XLRow, RateCol) = sCrtRate : RatePrinted = -1
                    End If
                End If
                ' The item report writes code and name on each line in grouped layouts, and date,
                ' invoice and customer in the plain layout. Nothing is written when only item
                ' totals are wanted.
                If RptNo = "ITSITM" Then
                    If ItemTotalsOnly Then

                    ElseIf Not GroupTotalsOnly Then
                        If SummariseByLocn Or ReportByItemGroup Or ReportByCustGroup Then
                            XLWS.Cells(XLRow, ItemCodeCol) = "'" & sCrtItemCode : XLWS.Cells(XLRow, ItemNameCol) = sCrtItemName
                        End If
                        If SummariseByLocn = 0 And ReportByItemGroup = 0 And ReportByCustGroup = 0 Then
                            If InclDate Then XLWS.Cells(XLRow, DateCol) = "'" & sCrtDate
                            If InclInvNo Then XLWS.Cells(XLRow, InvNoCol) = sCrtInvNo
                            XLWS.Cells(XLRow, CustNameCol) = sCrtCustName
                        End If
                        If DeductionFormat Then
                            If InclQty Then XLWS.Cells(XLRow, QtyCol) = sCrtUnits
                            If InclPrice Then XLWS.Cells(XLRow, RateCol) = sCrtRate
                            XLWS.Cells(XLRow, SalesCol) = sCrtSales : XLWS.Cells(XLRow, CostCol) = sCrtCost : XLWS.Cells(XLRow, ProfitCol) = sCrtProfit
                            XLWS.Cells(XLRow, QtyCol) = sCrtUnits : XLWS.Cells(XLRow, AvCostCol) = sCrtAvCost
                        End If
                    End If
                End If

                ' And binds tighter than Or: the sales and cost block runs for non-deduction
                ' detail lines, or whenever only item totals are shown.
                If DeductionFormat = 0 And Not GroupTotalsOnly Or ItemTotalsOnly Then
                    If InclQty And QtyPrinted = 0 Then XLWS.Cells(XLRow, QtyCol) = sCrtUnits : QtyPrinted = -1
                    If InclPrice And RatePrinted = 0 Then XLWS.Cells(XLRow, RateCol) = sCrtRate : RatePrinted = -1
                    If NoCostCols = 0 Or InclSales Then XLWS.Cells(XLRow, SalesCol) = sCrtSales
                    If RptNo = "ITSITM" And NoCostCols And InclSales And IncludeGSTCol Then XLWS.Cells(XLRow, GSTCol) = sCrtGST
                    ' Cost, profit and the rest are written with cost columns on, or for deduction
                    ' output with item totals only. The percent is left out in the deduction
                    ' format.
                    If NoCostCols = 0 Or DeductionFormat And ItemTotalsOnly Then
                        XLWS.Cells(XLRow, CostCol) = sCrtCost : XLWS.Cells(XLRow, ProfitCol) = sCrtProfit
                        If DeductionFormat = 0 Then XLWS.Cells(XLRow, PCentCol) = sCrtPercent
                        XLWS.Cells(XLRow, QtyCol) = sCrtUnits : XLWS.Cells(XLRow, AvCostCol) = sCrtAvCost
                    End If
                End If
                If Not GroupTotalsOnly Then
                    If IncludeUnitSales Then XLWS.Cells(XLRow, UnitSalesCol) = sCrtUnitsPeriod
                    sX = ""
                    ' The status column tells sources apart. With invoices included, "I" shows
                    ' "Invoice" and anything else "Order"; with orders only, "O-I" shows
                    ' "Invoiced" and anything else "Ordered".
                    If IncludeOrders Then
                        If IncludeInvoices Then
                            If ItmStatus(ITSub) = "I" Then sX = "Invoice" Else sX = "Order"
                        Else
                            sX = "Ordered"
                            If ItmStatus(ITSub) = "O-I" Then sX = "Invoiced"
                        End If
                        XLWS.Cells(XLRow, StatusCol) = sX
                    End If
                    ' Only detail lines move the row and the page line count, so group-totals-only
                    ' output does not use up page space.
                    XLRow = XLRow + 1 : LinesPrinted = LinesPrinted + 1 : TotLines = TotLines + 1

                End If
                SomethingPrinted = -1
                ' Each line is added to the customer, currency, item and grand totals. The
                ' subtotal routines print these, and the headings above reset them.
                CustTotSales += TotSales : CustTotCost += TotCost : CustTotProfit += TotProfit : CustTotUnits += TotQtySold : CustLinesPrinted += 1 : CustTotGST += XGSTAmt
                ForeignTotSales += TotSales : ForeignTotCost += TotCost : ForeignTotProfit += TotProfit : ForeignTotUnits += TotQtySold : ForeignTotGST += XGSTAmt
                ItemTotSales += TotSales : ItemTotCost += TotCost : ItemTotProfit += TotProfit : ItemTotUnits += TotQtySold : ItemTotGST += XGSTAmt
                ' Group totals build up only in layouts that have groups or locations.
                If SortByLocation Or SummariseByLocn Or FilterByCustGroup Or FilterByItemGroup Or ReportByItemGroup Or ReportByCustGroup Then
                    GroupTotSales += TotSales : GroupTotCost += TotCost : GroupTotProfit += TotProfit : GroupTotUnits += TotQtySold : GroupTotGST += XGSTAmt
                End If
                GrandTotSales += TotSales : GrandTotCost += TotCost : GrandTotProfit += TotProfit : GrandTotUnits += TotQtySold : GrandTotGST += XGSTAmt
                If PrintToFile Then Progress.PBar.Value = SortSub : System.Windows.Forms.Application.DoEvents()
            Next SortSub
            ' After the last key the open customer, item, currency and group totals are closed,
            ' since no later change of key will trigger them.
            If Not PrtCancelled Then
                If SomethingPrinted Then
                    If RptNo = "ITSCIT" Then
                        If FilterByCustGroup = 0 And ReportByCustGroup = 0 And ReportByItemGroup = 0 Then
                            If SortbyCustItem Then
                                If LinesPrinted > 0 Then
                                    sTotalType = "I" : PrintSubTotals()
                                End If
                                XLRow = XLRow + 1
                            End If
                            If LinesPrinted > 0 Then PrintSubTotals()
                            If ForeignSalesFound And sLastCurrencyCode <> "Initial" And Not ConvertToLocal Then sTotalType = "FC" : sSummaryType = "FC" : DoubleLine = -1 : Underline = -1 : PrintSubTotals()
                            ' The grand summary follows only when more than one customer was
                            ' printed and all figures are in a single currency.
                            If TotCustomers > 1 And (ForeignSalesFound = 0 Or ConvertToLocal) Then XLRow = XLRow + 1 : GrandSummary()
                            ' When orders were included and their cost of sales was set, a note
                            ' names the cost basis: average, last or standard.
                            If IncludeOrders And SetOrderCOS Then
                                sTxt = "Cost of Sales for Orders have been set to: "
                                If UseAverageCost Then
                                    sTxt = sTxt & " Average Cost"
                                ElseIf UseLastCost Then
                                    sTxt = sTxt & " Last Cost"
                                Else
                                    sTxt = sTxt & " Standard Cost"
                                End If
                                XLWS.Cells(XLRow, "A") = sTxt : XLRow = XLRow + 1
                            End If
                        Else
                            'handle group grand totals
                            If FilterByCustGroup Or ReportByCustGroup Then
                                ' Group runs close the last customer's subtotal, then the last
                                ' group summary. A grand summary follows only without
                                ' page-per-group output, with more than one group ticked, and in a
                                ' single currency.
                                If LinesPrinted > 0 And ReportByCustGroup = 0 Then
                                    sLastGroup = sLastCustGroup
                                    If Not MergeCustomers Then PrintSubTotals()
                                    XLRow = XLRow + 1
                                End If
                                If ReportByCustGroup And ReportByItemGroup Then
                                End If
                                sLastGroup = sLastCustGroup : PrintGroupSummary()
                                '* ITP sum all groups together and not just for the Reporting Currency
                                If Not NewPageFlag And TicksSelected > 1 And (ForeignSalesFound = 0 Or ConvertToLocal) Then
                                    XLRow = XLRow + 1 : GrandSummary()
                                End If

                            End If
                            ' Item-group-only customer reports close with the last item group's
                            ' subtotal.
                            If ReportByItemGroup And ReportByCustGroup = 0 Then
                                sLastGroup = sLastItemGroup : PrintSubTotals()
                                If Not NewPageFlag And TicksSelected > 1 And (ForeignSalesFound = 0 Or ConvertToLocal) Then
                                    XLRow = XLRow + 1 : GrandSummary()
                                End If
                            End If
                        End If
                    End If
                    If RptNo = "ITSITM" Then
                        ' The plain item report closes the last item's subtotal when lines were
                        ' printed, and prints a grand summary only for more than one item.
                        If FilterByItemGroup = 0 And ReportByItemGroup = 0 And ReportByCustGroup = 0 And SortByLocation = 0 And SummariseByLocn = 0 Then
                            If LinesPrinted > 0 Then If ItemTotalsOnly = 0 Then PrintSubTotals() : XLRow = XLRow + 1
                            If TotItems > 1 Then GrandSummary()
                        End If
                        ' Location and item-group layouts print the last item subtotal when item
                        ' lines were shown, then the last group summary, then the grand summary.
                        If SortByLocation Or SummariseByLocn Or FilterByItemGroup Or ReportByItemGroup Then
                            If LinesPrinted > 0 And ReportByItemGroup = 0 And SummariseByLocn = 0 Then sLastGroup = sLastItemGroup : PrintSubTotals()
                            If Not GroupTotalsOnly Then XLRow = XLRow + 1
                            PrintGroupSummary()
                            If Not NewPageFlag And TicksSelected > 1 And Not GroupTotalsOnly Then XLRow = XLRow + 1
                            GrandSummary()
                        End If
                        ' Item reports grouped by customer group close with that group's subtotal,
                        ' and a grand summary when more than one group was ticked.
                        If ReportByCustGroup Then
                            sLastGroup = sLastCustGroup : PrintSubTotals()
                            If Not NewPageFlag And TicksSelected > 1 Then XLRow = XLRow + 1 : GrandSummary()
                        End If
                    End If
                Else
                    ' Reached when keys existed but every row was passed over during printing, so
                    ' SomethingPrinted stayed 0.
                    sTxt = "No output to print for Report "
                    iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, "No data for report")
                End If
            End If

            MainWrapup()                                'close the cursor files and exit the report calling module
        End If

    End Sub

End Module
