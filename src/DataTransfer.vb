' The shared data module: the arrays that the readers in CommonRoutines fill from the company file
' and that the reports read, the list and combo item class CLstItem, and the DT_ routines that
' append one record to a group of arrays. Index 0 of every array is left empty; records run from 1
' to the Tot counter, and the arrays grow in steps with ReDim Preserve, as Dt_UpdateEmployeeCards
' and DT_UpdateSimpleArrays in CommonRoutines do.

Module DataTransfer

    ''' <summary>
    ''' An entry of a ComboBox or CheckedListBox: the text shown and the index it stands for.
    ''' </summary>
    Public Class CLstItem
        ''' <summary>
        ''' Public fields rather than properties, so callers read and set them directly; a control
        ''' that shows this object displays Text through the ToString override below.
        ''' </summary>
        Public Text As String
        Public ItemID As Integer

        ''' <summary>
        ''' ItemID 0 falls on the empty slot at index 0 of the arrays, so an item built this way
        ''' refers to no record.
        ''' </summary>
        Public Sub New()
            Text = ""
            ItemID = 0
        End Sub

        ''' <summary>
        ''' Both values are stored as given, with no check that iItemID lies between 1 and any Tot
        ''' counter.
        ''' </summary>
        Public Sub New(ByVal sText As String, ByVal iItemID As Integer)
            Text = sText
            ItemID = iItemID
        End Sub

        ''' <summary>
        ''' ComboBox and CheckedListBox show an object's ToString result, so this override makes the
        ''' list show Text; without it each entry would show the type name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' The account being read by ReadAccountsByID, before Dt_UpdateAccounts stores it.
    ''' </summary>
    Public Structure AccountRecord
        ''' <summary>
        ''' Dt_UpdateAccounts copies every string field here except UID-independent ParentID, which
        ''' has no matching array, so only ParentCode links an account to its parent once stored.
        ''' </summary>
        Public UID, Code, Name, Descr, Type, ParentCode, GSTCode As String
        Public Level As Short
        Public ParentID As Integer
    End Structure

    ''' <summary>
    ''' A single shared reference to an item; as a module field of a class type it is Nothing until
    ''' a caller assigns an instance.
    ''' </summary>
    Public sItem As CLstItem

    ' Accounts (ReadAccountsByID, Dt_UpdateAccounts)
    Public Ac As AccountRecord
    ''' <summary>
    ''' Declared without bounds, so these are Nothing until the first Dt_UpdateAccounts call; ReDim
    ''' Preserve on a Nothing array creates it, so no separate ReDim is needed beforehand.
    ''' </summary>
    Public AcCode(), AcName(), AcType(), AcSubType(), AcUID(), AcDescr(), AcParentCode(), AcGSTCode() As String
    ''' <summary>
    ''' Filled from Ac.Level for each stored account.
    ''' </summary>
    Public AcLevel() As Short
    ''' <summary>
    ''' Filled from the module-level sCrtGuid, not from the Ac structure, so it must be set together
    ''' with Ac.
    ''' </summary>
    Public AcGuid() As Guid
    ''' <summary>
    ''' Filled from the module-level XBalance at the time of each Dt_UpdateAccounts call.
    ''' </summary>
    Public AcOpBal() As Decimal

    ' Tax codes (GetTaxCodes, Dt_UpdateTaxCodes)
    Public DT_TaxUID(), DT_TaxCode(), DT_TaxDescr() As String
    ''' <summary>
    ''' Holds the rate exactly as passed to Dt_UpdateTaxCodes, as a Double.
    ''' </summary>
    Public DT_TaxRate() As Double

    ' Items (ReadItemsByID, Dt_UpdateItemsByID)
    Public ItemUID(), ItemCode(), ItemName(), ItemDescr(), ItemBuy(), ItemSell(), ItemInventory() As String
    Public ItemGUID() As Guid
    ''' <summary>
    ''' Short values taken from XCrtBuyPerUnit and XCrtSellPerUnit.
    ''' </summary>
    Public ItemBuyPerUnit(), ItemSellPerUnit() As Short
    ''' <summary>
    ''' ItemSellPrice is the price passed in; the Excl and Incl prices come from TrnExclAmt and
    ''' TrnInclAmt.
    ''' </summary>
    Public ItemBuyPrice(), ItemSellPrice(), ItemSellPriceExcl(), ItemSellPriceIncl() As Decimal
    Public ItemBuyTaxCode(), ItemBuyUnitMeasure(), ItemSellTaxCode(), ItemSellUnitMeasure(), ItemSellIsIncl() As String
    ''' <summary>
    ''' ItemQtyOH is Decimal while Dt_UpdateItemsByID receives XQtyOH as a Double, so the quantity
    ''' is converted to Decimal when stored.
    ''' </summary>
    Public ItemQtyOH(), ItemValOH(), ItemQtyCommitted(), ItemQtyOnOrder(), ItemQtyAvailable() As Decimal
    Public ItemAvCost(), ItemLastCost(), ItemStdCost() As Decimal
    Public ItemInvAcCode(), ItemIncAcCode(), ItemCOSAcCode(), ItemExpAcCode() As String
    ''' <summary>
    ''' The List IDs are the numbers passed in; the matching texts in the next line come from the
    ''' module-level sList1Text to sList3Text.
    ''' </summary>
    Public ItemList1ID(), ItemList2ID(), ItemList3ID() As Integer
    Public ItemList1Text(), ItemList2Text(), ItemList3Text(), ItemField1(), ItemField2(), ItemField3() As String
    Public ItemLocation(), ItemSupplierUID(), ItemSupplierItem() As String
    ''' <summary>
    ''' Integer values filled from XMinLevelV and XDefaultReOrderV.
    ''' </summary>
    Public ItemMinimumLevel(), ItemDefaultReOrder() As Integer
    ''' <summary>
    ''' Dt_UpdateItemsByID sets each new entry to False, and ItemSalesQty and ItemBuiltQty to 0, so
    ''' these start cleared for every appended item.
    ''' </summary>
    Public ItemFound() As Boolean
    Public ItemSalesQty(), ItemBuiltQty() As Decimal

    ' Item price matrix (ReadItemPriceMatrix) and price level names
    Public ItemPriceItemCode() As String
    ''' <summary>
    ''' Two-dimensional, unlike the record arrays; none of the DT_ routines here grow them, and
    ''' ReDim Preserve on them could only change their last dimension.
    ''' </summary>
    Public ItemPriceQtyOver(,) As Decimal
    Public ItemPriceLevelA(,), ItemPriceLevelB(,), ItemPriceLevelC(,), ItemPriceLevelD(,), ItemPriceLevelE(,), ItemPriceLevelF(,) As Double
    ''' <summary>
    ''' Names for the price levels held in the six ItemPriceLevel arrays above.
    ''' </summary>
    Public PriceLevelName() As String

    ' Categories (ReadCategoriesByID)
    Public CatgyGUID() As Guid
    ''' <summary>
    ''' CatgyIsInactive is kept as a string, not a Boolean.
    ''' </summary>
    Public CatgyUID(), CatgyCode(), CatgyName(), CatgyDescr(), CatgyIsInactive() As String

    ' Locations (GetLocations) and stock on hand by location (ReadStockbyLocation)
    Public Locn_GUID() As Guid
    ''' <summary>
    ''' Location records, kept apart from the stock-by-location arrays that follow.
    ''' </summary>
    Public Locn_UID(), Locn_Code(), Locn_Name(), Locn_Notes() As String
    ''' <summary>
    ''' Each entry pairs an item code with a location identifier; LocnItemSub and LocnLocnSub hold
    ''' the matching indexes into the item and location arrays.
    ''' </summary>
    Public LocnItemCode(), LocnLocnIDent() As String
    Public LocnItemSub() As Integer
    Public LocnLocnSub() As Short
    ''' <summary>
    ''' Quantity on hand for the item and location pair at the same index.
    ''' </summary>
    Public LocnQtyOnHand() As Decimal

    ' Suppliers (ReadSuppliersByID)
    Public ArySupplGUID(), ArySupplCurrencyGUID() As Guid
    ''' <summary>
    ''' Supplier strings; the currency appears both as a Guid in ArySupplCurrencyGUID and as a code
    ''' here.
    ''' </summary>
    Public ArySupplUID(), ArySupplDisplayID(), ArySupplName(), ArySupplEmail(), ArySupplIdentifiers(), ArySupplCurrencyCode() As String
    Public ArySupplCustList1(), ArySupplCustList2(), ArySupplCustList3() As String
    Public ArySupplCustField1(), ArySupplCustField2(), ArySupplCustField3() As String
    ''' <summary>
    ''' Decimal discount value per supplier.
    ''' </summary>
    Public ArySupplVolumeDisc() As Decimal
    ''' <summary>
    ''' Boolean flag per supplier, parallel to the other Suppl arrays.
    ''' </summary>
    Public SupplierActive() As Boolean

    ' Customers (ReadCustomersByID, DT_UpdateCustomer)
    Public DT_CardUID(), DT_CustDisplayID(), DT_CustFirstName(), DT_CustSurName(), DT_CustName(), DT_CustIndividual() As String
    ''' <summary>
    ''' Filled from sCrtGuid, the same module-level value Dt_UpdateAccounts reads for accounts.
    ''' </summary>
    Public DT_CardGUID() As Guid
    Public DT_CustFirstSaleUID() As String
    ''' <summary>
    ''' DT_UpdateCustomer sets this True for every customer it appends.
    ''' </summary>
    Public DT_CustLoaded() As Boolean
    Public DT_CustList1ID(), DT_CustList2ID(), DT_CustList3ID() As Integer
    Public DT_CustField1(), DT_CustField2(), DT_CustField3() As String
    ''' <summary>
    ''' These totals are Decimal and Double, but DT_UpdateCustomer takes its starting totals as
    ''' Short, so a starting value must be a whole number from -32768 to 32767.
    ''' </summary>
    Public DT_CustTotSales(), DT_CustTotGST() As Decimal
    Public DT_CustTotUnits() As Double
    Public DT_CustIdents(), DT_CustPhone1(), DT_CustFax1(), DT_CustState(), DT_CustTaxNumber(), DT_CustCurrencyUID(), DT_CustSalesPerson(), DT_CustNotes() As String
    ''' <summary>
    ''' DT_UpdateCustomer neither grows nor sets this array, so its length can differ from the
    ''' customer arrays.
    ''' </summary>
    Public DT_SelectedItem() As Boolean

    ' Purchases by supplier and GL code (UpdatePurchArray)
    Public DT_AryPurchUID(), DT_AryIDNo(), DT_AryStatus(), DT_AryDate(), DT_AryDueDate(), DT_AryPrmDate(), DT_AryDatePaid() As String
    Public DT_AryItemCode(), DT_AryItemDescr(), DT_AryGSTCode(), DT_ArySupplInv(), DT_AryComment(), DT_AryJob(), DT_AryForeignCode() As String
    ''' <summary>
    ''' Short index into a supplier array for each purchase line.
    ''' </summary>
    Public DT_ArySupplSub() As Short
    Public DT_AryQty() As Double
    ''' <summary>
    ''' Local-currency amounts; the foreign amounts are kept in the Foreign arrays that follow.
    ''' </summary>
    Public DT_AryAmt(), DT_AryGSTAmt(), DT_AryCrtBal(), DT_AryTotalExcltot(), DT_AryTotalAmount() As Decimal
    Public DT_AryTotalGSTTot() As Short
    Public DT_AryTotalForeignExcltot(), DT_AryTotalForeignGSTTot(), DT_AryTotalForeignAmount() As Decimal
    Public DT_AryForeignPrice(), DT_AryForeignInclAmt(), DT_AryForeignExclAmt(), DT_AryForeignCOS(), DT_AryForeignBalance(), DT_AryForeignFreight(), DT_AryForeignGST() As Decimal

    ' Invoice lines of the sale being read (Dt_UpdateInvceArrays, ITP_UpdateSalesInfo)
    Public InvceType(), InvceStatus(), InvceSaleUID(), InvceDate(), InvceInvNo(), InvcePONbr(), InvcePrmDate(), InvceComment(), InvceMemo() As String
    Public InvceSalesPerson(), InvceDescr(), InvceJob(), InvceAcCode(), InvceLocnUID(), InvceShipVia() As String
    Public InvceItemCode(), InvceItemName(), InvceItemUID() As String
    ''' <summary>
    ''' Exchange rate as passed for the line, stored as a Double.
    ''' </summary>
    Public InvceExchRate() As Double
    ''' <summary>
    ''' Short index into the customer arrays for the line's customer.
    ''' </summary>
    Public InvceCustSub() As Short
    ''' <summary>
    ''' InvceTotal holds XSales as passed, while InvceExclSales and InvceGST come from the
    ''' module-level TrnExclAmt and XGST.
    ''' </summary>
    Public InvceBalance(), InvceTotal(), InvceExclSales(), InvceCOS(), InvceGST(), InvceForeignInclAmt(), InvceForeignExclAmt() As Decimal
    ''' <summary>
    ''' Quantity as a Double, stored as passed.
    ''' </summary>
    Public InvceQty() As Double

    ' Main cards (ReadMainCards, Dt_UpdateMainCards)
    Public MainCrdUID(), MainCrdIdentifiers(), MainCrdName(), MainCrdLastName(), MainCrdFirstName(), MainCrdSalutation() As String
    Public MainCrdStreet(), MainCrdAddr1(), MainCrdAddr2(), MainCrdAddr3(), MainCrdAddr4(), MainCrdCity(), MainCrdState(), MainCrdPostCode(), MainCrdCountry() As String
    Public MainCrdPhone1(), MainCrdEmail(), MainCrdContact(), MainCrdNotes() As String
    ''' <summary>
    ''' List IDs as passed; the texts come from sList1Text to sList3Text.
    ''' </summary>
    Public MainCrdList1ID(), MainCrdList2ID(), MainCrdList3ID() As Integer
    Public MainCrdList1Text(), MainCrdList2Text(), MainCrdList3Text(), MainCrdField1(), MainCrdField2(), MainCrdField3() As String

    ' Employees (ReadEmployeeCardsByID, Dt_UpdateEmployeeCards)
    Public EmplGUID() As Guid
    Public EmplCardUID(), EmplDisplayID(), EmplFirstName(), EmplLastName(), EmplName() As String
    ''' <summary>
    ''' Boolean per employee, parallel to the card arrays.
    ''' </summary>
    Public EmplAdded() As Boolean
    Public EmplList1(), EmplList2(), EmplList3(), EmplField1(), EmplField2(), EmplField3() As String

    ' Jobs (ReadJobs) and the jobs met in purchases (UpdateJobArray)
    Public JobUID(), JobParentUID(), JobCustomerUID(), JobCode(), JobName(), JobDescr(), JobHeader() As String
    Public JobLevel() As Integer
    Public JobStart(), JobManager(), JobIsInactive(), JobStatus() As String
    ''' <summary>
    ''' Opening balance per job.
    ''' </summary>
    Public JobOpBal() As Decimal
    Public JobFlag() As Short
    ''' <summary>
    ''' A second, separate set of job arrays with its own indexes.
    ''' </summary>
    Public Indp_JobUID(), Indp_JobCode(), Indp_JobName() As String

    ' Identifier and job tick boxes (FilterTickBoxes)
    Public TBIdentifier(), TBJobSelect() As Integer

    ' Customer and item groups (LoadIdentifierList, ITPReportModule)
    Public AryGroupID() As Short
    ''' <summary>
    ''' Name and type strings per group, parallel to AryGroupID.
    ''' </summary>
    Public AryGroupName(), AryGrouptype() As String
    ''' <summary>
    ''' Sales total per group as a Decimal.
    ''' </summary>
    Public AryGroupSales() As Decimal
    Public AryGroupFound() As Short

    ' Sale and purchase order quantities and values by month and item (INVAVL)
    Public ArySaleOrderQty(,), AryPurchOrderQty(,) As Double
    Public ArySaleOrderVal(,), AryPurchOrderVal(,) As Decimal

    ' Purchase and sale lines (DT_UpdatePurchaseArrays), with the shipping details found for them
    Public PurchType(), PurchRef(), PurchDate(), PurchPromisedDate(), PurchItemCode(), PurchDescr(), PurchLocation(), PurchForeignCode() As String
    ''' <summary>
    ''' Integer index into the item arrays; DT_UpdatePurchaseArrays also copies the item code into
    ''' PurchItemCode.
    ''' </summary>
    Public PurchItemSub() As Integer
    ''' <summary>
    ''' Short index into a card array for the line.
    ''' </summary>
    Public PurchCardSub() As Short
    Public PurchQty(), PurchPrice(), PurchAmt() As Decimal
    ''' <summary>
    ''' DT_UpdatePurchaseArrays sets all of these to empty strings for each new line.
    ''' </summary>
    Public PurchShipNo(), PurchCompany(), PurchVessel(), PurchArrivalPort(), PurchArrivalDate(), PurchConsignNo(), PurchStatus() As String

    ' Sale order lines (ReadSalesOrders, UpdateSaleLineArray)
    Public SaleLineType(), SaleLineLocation() As String
    ''' <summary>
    ''' Integer index into the item arrays for each sale order line.
    ''' </summary>
    Public SaleLineItemSub() As Integer
    Public SaleLineQty() As Decimal

    ' Customer sales (ReadSimpleCustomerSales)
    Public SaleType(), SaleSrc(), SaleDate(), SaleRef(), SaleMemo(), SaleCurrCode() As String
    ''' <summary>
    ''' Short indexes into the job, account and card arrays for each sale.
    ''' </summary>
    Public SaleJobSub(), SaleAcSub(), SaleCardSub() As Short
    ''' <summary>
    ''' Local and foreign amounts with the rate between them, per sale.
    ''' </summary>
    Public SaleLocalAmount(), SaleForeignAmount(), SaleCurrRate() As Decimal

    ' Simple sales and purchases (DT_UpdateSimpleArrays)
    Public SmplType(), SmplCatgyCode(), SmplSrc(), SmplDate(), SmplRef(), SmplMemo(), SmplSupplInv(), SmplStatus() As String
    ''' <summary>
    ''' Integer indexes into the item and job arrays; the location, account and card indexes on the
    ''' next line are Short.
    ''' </summary>
    Public SmplItemSub(), SmplJobSub() As Integer
    Public SmplLocnSub(), SmplAcSub(), SmplCardSub() As Short
    Public SmplQty(), SmplCos(), SmplAmount() As Decimal
    ''' <summary>
    ''' Price is a Double while quantity, cost and amount are Decimal.
    ''' </summary>
    Public SmplPrice() As Double

    ' Supplier purchases (ReadSimpleSupplierPurchases)
    Public SmplPurchJobSub() As Integer
    ''' <summary>
    ''' Short indexes into the account and card arrays for each purchase.
    ''' </summary>
    Public SmplPurchAcSub(), SmplPurchCardSub() As Short
    Public SmplPurchSrc(), SmplPurchDate(), SmplPurchRef(), SmplPurchMemo(), SmplPurchCurrCode() As String
    ''' <summary>
    ''' Local and foreign amounts with the rate between them, per purchase.
    ''' </summary>
    Public SmplPurchLocalAmount(), SmplPurchForeignAmount(), SmplPurchCurrRate() As Decimal

    ' Shipping records read from the shipping Excel sheet, and the sheet's column numbers
    Public ShipFileName(), ShipFileDate(), ShipFileBillType(), ShipRecordType(), ShipShipmentNo(), ShipOrderNo() As String
    Public ShipFileNo() As Integer
    Public ShipArrivalPort(), ShipArrivalDate(), ShipConsignNo(), ShipContainerNo(), ShipDateStarted(), ShipDeparturePort(), ShipDepartureDate() As String
    Public ShipInwardsNo(), ShipInvoiceAmount(), ShipInvoiceNo(), ShipLastChange(), ShipNotes(), ShipReceiveWareHouse(), ShipReceiveDate() As String
    Public ShipStatus(), ShipStaffName(), ShipSupplier(), ShipShipCompany(), ShipVoyageNo(), ShipWeight(), ShipValueIn(), ShipValueInEuros(), ShipVesselName() As String
    ''' <summary>
    ''' Decimal total per shipping record.
    ''' </summary>
    Public ShipTotal() As Decimal
    ''' <summary>
    ''' Scalar column numbers for the shipping sheet; as Short module fields they are 0 until set.
    ''' </summary>
    Public ShipRecordTypeCol, ShipShipmentNoCol, ShipOrderNoCol, ShipStatusCol, ShipContainerNoCol, ShipArrivalPortCol, ShipArrivalDateCol As Short
    Public ShipConsignNoCol, ShipDateStartedCol, ShipDeparturePortCol, ShipDepartureDateCol, ShipInvoiceNoCol, ShipInvoiceAmountCol, ShipInwardsNoCol As Short
    Public ShipLastChangeCol, ShipNotesCol, ShipReceiveWareHouseCol, ShipReceiveDateCol, ShipShipCompanyCol, ShipStaffNameCol, ShipSupplierCol As Short
    Public ShipTotalCol, ShipValueInCol, ShipValueInEurosCol, ShipVesselNameCol, ShipVoyageNoCol, ShipWeightCol As Short

    ''' <summary>
    ''' Appends the account held in Ac, with the opening balance in XBalance and the Guid in
    ''' sCrtGuid, growing the account arrays by 100 when they are full.
    ''' </summary>
    Public Sub Dt_UpdateAccounts(ByRef TotAcSub As Short, ByRef MaxAcSub As Short)
        ' The counter rises before the size check, so the first account goes to index 1; being
        ' ByRef, the caller's counter advances too.
        TotAcSub = TotAcSub + 1
        ' Example: with TotAcSub and MaxAcSub both 100, TotAcSub becomes 101, so MaxAcSub becomes
        ' 200 and each array's upper bound becomes 200; both counters are Short, so growth is
        ' possible only while MaxAcSub + 100 stays within 32767.
        If TotAcSub > MaxAcSub Then
            MaxAcSub = MaxAcSub + 100
            ' All eleven account arrays grow together so every index up to MaxAcSub exists in each
            ' one; leaving one out would make its write below go past its upper bound.
            ReDim Preserve AcGuid(MaxAcSub), AcUID(MaxAcSub), AcCode(MaxAcSub), AcName(MaxAcSub), AcDescr(MaxAcSub)
            ReDim Preserve AcType(MaxAcSub), AcSubType(MaxAcSub), AcLevel(MaxAcSub), AcParentCode(MaxAcSub)
            ReDim Preserve AcGSTCode(MaxAcSub), AcOpBal(MaxAcSub)
        End If

        ' sCrtGuid and XBalance are not parameters, so the caller must set them with Ac before
        ' each call or the values from the previous account are stored again.
        AcGuid(TotAcSub) = sCrtGuid
        AcUID(TotAcSub) = Ac.UID
        AcCode(TotAcSub) = Ac.Code
        AcName(TotAcSub) = Ac.Name
        AcDescr(TotAcSub) = Ac.Descr
        AcType(TotAcSub) = Ac.Type
        ' The sub-type is always stored empty here.
        AcSubType(TotAcSub) = ""
        AcLevel(TotAcSub) = Ac.Level
        AcParentCode(TotAcSub) = Ac.ParentCode
        AcGSTCode(TotAcSub) = Ac.GSTCode
        ' Ac itself is not cleared after storing, so fields the caller does not reset carry over
        ' to the next account.
        AcOpBal(TotAcSub) = XBalance
    End Sub

    ''' <summary>
    ''' Appends one tax code, growing the tax arrays by 20 when they are full.
    ''' </summary>
    Public Sub Dt_UpdateTaxCodes(ByVal sUID As String, ByVal XRate As Double, ByVal sCode As String, ByVal sDescr As String,
                                 ByRef TotTaxSub As Integer, ByRef MaxTaxSub As Integer)
        ' These counters are Integer; growth is by 20, e.g. TotTaxSub 20 and MaxTaxSub 20 give
        ' TotTaxSub 21, so MaxTaxSub becomes 40.
        TotTaxSub = TotTaxSub + 1
        If TotTaxSub > MaxTaxSub Then
            MaxTaxSub = MaxTaxSub + 20
            ' The four tax arrays grow together so they keep the same upper bound.
            ReDim Preserve DT_TaxUID(MaxTaxSub), DT_TaxRate(MaxTaxSub), DT_TaxCode(MaxTaxSub), DT_TaxDescr(MaxTaxSub)
        End If

        ' No check for an existing UID or code, so passing the same tax code twice gives two
        ' entries.
        DT_TaxUID(TotTaxSub) = sUID
        DT_TaxRate(TotTaxSub) = XRate
        DT_TaxCode(TotTaxSub) = sCode
        DT_TaxDescr(TotTaxSub) = sDescr
    End Sub

    ''' <summary>
    ''' Appends one customer card. The other card details (names, custom fields, address, tax
    ''' number, currency, salesperson, notes and identifiers) come from the module-level values
    ''' that ReadCustomersByID sets before the call. The three totals start at the values given.
    ''' </summary>
    Public Sub DT_UpdateCustomer(ByVal sCardUID As String, ByVal sCustName As String, ByVal sCustDisplayID As String,
                                 ByVal sFirstSaleUID As String, ByVal List1ID As Integer, ByVal List2ID As Integer,
                                 ByVal List3ID As Integer, ByVal TotSales As Short, ByVal TotUnits As Short,
                                 ByVal TotGST As Short, ByRef TotCustSub As Short, ByRef MaxCustSub As Short)
        ' Short counters, as for accounts; with both at 0 on the first call, TotCustSub becomes 1,
        ' so MaxCustSub becomes 100.
        TotCustSub = TotCustSub + 1
        If TotCustSub > MaxCustSub Then
            MaxCustSub = MaxCustSub + 100
            ' Every DT_Card and DT_Cust array grows in this block so all writes below stay within
            ' bounds.
            ReDim Preserve DT_CardUID(MaxCustSub), DT_CardGUID(MaxCustSub), DT_CustDisplayID(MaxCustSub), DT_CustFirstName(MaxCustSub)
            ReDim Preserve DT_CustSurName(MaxCustSub), DT_CustName(MaxCustSub), DT_CustIndividual(MaxCustSub), DT_CustFirstSaleUID(MaxCustSub)
            ReDim Preserve DT_CustLoaded(MaxCustSub), DT_CustList1ID(MaxCustSub), DT_CustList2ID(MaxCustSub), DT_CustList3ID(MaxCustSub)
            ReDim Preserve DT_CustField1(MaxCustSub), DT_CustField2(MaxCustSub), DT_CustField3(MaxCustSub)
            ReDim Preserve DT_CustTotSales(MaxCustSub), DT_CustTotUnits(MaxCustSub), DT_CustTotGST(MaxCustSub)
            ReDim Preserve DT_CustIdents(MaxCustSub), DT_CustPhone1(MaxCustSub), DT_CustFax1(MaxCustSub), DT_CustState(MaxCustSub)
            ReDim Preserve DT_CustTaxNumber(MaxCustSub), DT_CustCurrencyUID(MaxCustSub), DT_CustSalesPerson(MaxCustSub), DT_CustNotes(MaxCustSub)
        End If

        DT_CardUID(TotCustSub) = sCardUID
        ' The Guid comes from module-level sCrtGuid, the same value Dt_UpdateAccounts reads, so it
        ' must be set for this customer before the call.
        DT_CardGUID(TotCustSub) = sCrtGuid
        DT_CustDisplayID(TotCustSub) = sCustDisplayID
        ' First name, surname and individual flag come from module-level values, while DT_CustName
        ' takes the sCustName parameter.
        DT_CustFirstName(TotCustSub) = sXCustFirstName
        DT_CustSurName(TotCustSub) = sXCustSurName
        DT_CustName(TotCustSub) = sCustName
        DT_CustIndividual(TotCustSub) = sIsIndividual
        DT_CustFirstSaleUID(TotCustSub) = sFirstSaleUID
        ' Set True on every append.
        DT_CustLoaded(TotCustSub) = True
        DT_CustList1ID(TotCustSub) = List1ID
        DT_CustList2ID(TotCustSub) = List2ID
        DT_CustList3ID(TotCustSub) = List3ID
        DT_CustField1(TotCustSub) = sCrtField1
        DT_CustField2(TotCustSub) = sCrtField2
        DT_CustField3(TotCustSub) = sCrtField3
        ' The Short totals widen to Decimal and Double here, so the starting values are whole
        ' numbers.
        DT_CustTotSales(TotCustSub) = TotSales
        DT_CustTotUnits(TotCustSub) = TotUnits
        DT_CustTotGST(TotCustSub) = TotGST
        ' Identifiers, phone, fax, state, tax number, currency, salesperson and notes all come
        ' from module-level values set by the reader.
        DT_CustIdents(TotCustSub) = sCrtIdentifiers
        DT_CustPhone1(TotCustSub) = sCrtPhone1
        DT_CustFax1(TotCustSub) = sCrtFax1
        DT_CustState(TotCustSub) = sCrtState
        DT_CustTaxNumber(TotCustSub) = sCrtTaxNumber
        ' The currency UID is read from sCurrencyUID, not from a sCrt value.
        DT_CustCurrencyUID(TotCustSub) = sCurrencyUID
        DT_CustSalesPerson(TotCustSub) = sCrtSPersonName
        DT_CustNotes(TotCustSub) = sCrtNotes
    End Sub

    ''' <summary>
    ''' Appends one item, growing the item arrays by 500 when they are full. The values not passed
    ''' (UID, description, buying and selling details, accounts, supplier, restocking levels) come
    ''' from the module-level values that ReadItemsByID sets for the item before the call.
    ''' </summary>
    Public Sub Dt_UpdateItemsByID(ByVal sItemCode As String, ByVal sItemName As String, ByVal sBuy As String,
                                  ByVal sSell As String, ByVal sInventoried As String, ByVal sBadItemUID As String,
                                  ByVal XQtyOH As Double, ByVal XValOH As Decimal, ByVal XSellPrice As Decimal,
                                  ByVal XAvCost As Decimal, ByVal XLastCost As Decimal, ByVal XStdCost As Decimal,
                                  ByVal List1ID As Integer, ByVal List2ID As Integer, ByVal List3ID As Integer,
                                  ByVal sField1 As String, ByVal sField2 As String, ByVal sField3 As String,
                                  ByVal sBadItemCode As String, ByRef TotItemSub As Integer, ByRef MaxItemSub As Integer)
        ' Integer counters growing by 500; e.g. TotItemSub 500 and MaxItemSub 500 give TotItemSub
        ' 501, so MaxItemSub becomes 1000.
        TotItemSub = TotItemSub + 1
        If TotItemSub > MaxItemSub Then
            MaxItemSub = MaxItemSub + 500
            ' Every Item array, including ItemFound, ItemSalesQty and ItemBuiltQty, grows in this
            ' block so all writes below stay within bounds.
            ReDim Preserve ItemUID(MaxItemSub), ItemGUID(MaxItemSub), ItemCode(MaxItemSub), ItemName(MaxItemSub), ItemDescr(MaxItemSub)
            ReDim Preserve ItemBuy(MaxItemSub), ItemSell(MaxItemSub), ItemInventory(MaxItemSub)
            ReDim Preserve ItemBuyPrice(MaxItemSub), ItemBuyPerUnit(MaxItemSub), ItemBuyTaxCode(MaxItemSub), ItemBuyUnitMeasure(MaxItemSub)
            ReDim Preserve ItemSellPerUnit(MaxItemSub), ItemSellTaxCode(MaxItemSub), ItemSellUnitMeasure(MaxItemSub), ItemSellPrice(MaxItemSub)
            ReDim Preserve ItemSellIsIncl(MaxItemSub), ItemSellPriceExcl(MaxItemSub), ItemSellPriceIncl(MaxItemSub)
            ReDim Preserve ItemQtyOH(MaxItemSub), ItemValOH(MaxItemSub), ItemQtyCommitted(MaxItemSub), ItemQtyOnOrder(MaxItemSub), ItemQtyAvailable(MaxItemSub)
            ReDim Preserve ItemAvCost(MaxItemSub), ItemLastCost(MaxItemSub), ItemStdCost(MaxItemSub)
            ReDim Preserve ItemInvAcCode(MaxItemSub), ItemIncAcCode(MaxItemSub), ItemCOSAcCode(MaxItemSub), ItemExpAcCode(MaxItemSub)
            ReDim Preserve ItemList1ID(MaxItemSub), ItemList2ID(MaxItemSub), ItemList3ID(MaxItemSub)
            ReDim Preserve ItemList1Text(MaxItemSub), ItemList2Text(MaxItemSub), ItemList3Text(MaxItemSub)
            ReDim Preserve ItemField1(MaxItemSub), ItemField2(MaxItemSub), ItemField3(MaxItemSub)
            ReDim Preserve ItemLocation(MaxItemSub), ItemSupplierUID(MaxItemSub), ItemSupplierItem(MaxItemSub)
            ReDim Preserve ItemMinimumLevel(MaxItemSub), ItemDefaultReOrder(MaxItemSub), ItemFound(MaxItemSub)
            ReDim Preserve ItemSalesQty(MaxItemSub), ItemBuiltQty(MaxItemSub)
        End If

        ' The item's Guid comes from XCrtGuid, while accounts and customers read sCrtGuid, so the
        ' two must each be set for the record they belong to.
        ItemUID(TotItemSub) = sCrtUID
        ItemGUID(TotItemSub) = XCrtGuid
        ItemCode(TotItemSub) = sItemCode
        ItemName(TotItemSub) = sItemName
        ItemDescr(TotItemSub) = sCrtDescr
        ItemBuy(TotItemSub) = sBuy
        ItemSell(TotItemSub) = sSell
        ItemInventory(TotItemSub) = sInventoried

        ' Buying details come from module-level BuyPrice and the XCrt and sCrt buy values.
        ItemBuyPrice(TotItemSub) = BuyPrice
        ItemBuyPerUnit(TotItemSub) = XCrtBuyPerUnit
        ItemBuyTaxCode(TotItemSub) = sCrtBuyTaxCode
        ItemBuyUnitMeasure(TotItemSub) = sCrtBuyUnitMeasure
        ItemSellPerUnit(TotItemSub) = XCrtSellPerUnit
        ' The selling tax code comes from sTaxCode, not from a sCrt value.
        ItemSellTaxCode(TotItemSub) = sTaxCode
        ItemSellUnitMeasure(TotItemSub) = sCrtSellUnitMeasure
        ' The passed sell price is stored beside the Excl and Incl prices from TrnExclAmt and
        ' TrnInclAmt, which Dt_UpdateInvceArrays also reads, so they must be set for this item
        ' before the call.
        ItemSellPrice(TotItemSub) = XSellPrice
        ' The inclusive flag is stored as the string in sInclusive.
        ItemSellIsIncl(TotItemSub) = sInclusive
        ItemSellPriceExcl(TotItemSub) = TrnExclAmt
        ItemSellPriceIncl(TotItemSub) = TrnInclAmt

        ' The Double quantity is converted to Decimal on assignment.
        ItemQtyOH(TotItemSub) = XQtyOH
        ItemValOH(TotItemSub) = XValOH
        ' Committed, on-order and available quantities come from the module-level XQtyCommittedV,
        ' XQtyOnOrderV and XQtyAvailableV.
        ItemQtyCommitted(TotItemSub) = XQtyCommittedV
        ItemQtyOnOrder(TotItemSub) = XQtyOnOrderV
        ItemQtyAvailable(TotItemSub) = XQtyAvailableV
        ItemAvCost(TotItemSub) = XAvCost
        ItemLastCost(TotItemSub) = XLastCost
        ItemStdCost(TotItemSub) = XStdCost

        ' The four account codes come from module-level values, not parameters.
        ItemInvAcCode(TotItemSub) = XInventoryAcCode
        ItemIncAcCode(TotItemSub) = XIncomeAcCode
        ItemCOSAcCode(TotItemSub) = XCostofSalesAcCode
        ItemExpAcCode(TotItemSub) = XExpenseAcCode

        ItemList1ID(TotItemSub) = List1ID
        ItemList2ID(TotItemSub) = List2ID
        ItemList3ID(TotItemSub) = List3ID
        ' sList1Text to sList3Text are also read by Dt_UpdateMainCards, so each reader must set
        ' them before its own call.
        ItemList1Text(TotItemSub) = sList1Text
        ItemList2Text(TotItemSub) = sList2Text
        ItemList3Text(TotItemSub) = sList3Text
        ItemField1(TotItemSub) = sField1
        ItemField2(TotItemSub) = sField2
        ItemField3(TotItemSub) = sField3

        ' The location starts empty for every appended item.
        ItemLocation(TotItemSub) = ""
        ItemSupplierUID(TotItemSub) = sCrtSupplUID
        ItemSupplierItem(TotItemSub) = sCrtSupplItem
        ItemMinimumLevel(TotItemSub) = XMinLevelV
        ItemDefaultReOrder(TotItemSub) = XDefaultReOrderV
        ' ItemFound and both quantities are cleared on every append, so an item never starts out
        ' marked or with counts.
        ItemFound(TotItemSub) = False
        ItemSalesQty(TotItemSub) = 0
        ItemBuiltQty(TotItemSub) = 0
    End Sub

    ''' <summary>
    ''' Appends one active customer card, growing the card arrays by 100 when they are full. The
    ''' address, contact and notes come from the module-level values ReadMainCards sets.
    ''' </summary>
    Public Sub Dt_UpdateMainCards(ByVal sIdent As String, ByVal sName As String, ByVal sLastName As String,
                                  ByVal sFirstName As String, ByVal sUID As String, ByVal sIdentifiers As String,
                                  ByVal List1ID As Integer, ByVal List2ID As Integer, ByVal List3ID As Integer,
                                  ByVal sField1 As String, ByVal sField2 As String, ByVal sField3 As String,
                                  ByRef TotMainCrdSub As Short, ByRef MaxMainCrdSub As Short, ByRef K As Short)
        ' Short counters, growing by 100 like the customer arrays.
        TotMainCrdSub = TotMainCrdSub + 1
        If TotMainCrdSub > MaxMainCrdSub Then
            MaxMainCrdSub = MaxMainCrdSub + 100
            ' Every MainCrd array grows in this block so the writes below stay within bounds.
            ReDim Preserve MainCrdUID(MaxMainCrdSub), MainCrdIdentifiers(MaxMainCrdSub), MainCrdName(MaxMainCrdSub)
            ReDim Preserve MainCrdLastName(MaxMainCrdSub), MainCrdFirstName(MaxMainCrdSub), MainCrdSalutation(MaxMainCrdSub)
            ReDim Preserve MainCrdStreet(MaxMainCrdSub), MainCrdAddr1(MaxMainCrdSub), MainCrdAddr2(MaxMainCrdSub)
            ReDim Preserve MainCrdAddr3(MaxMainCrdSub), MainCrdAddr4(MaxMainCrdSub), MainCrdCity(MaxMainCrdSub)
            ReDim Preserve MainCrdState(MaxMainCrdSub), MainCrdPostCode(MaxMainCrdSub), MainCrdCountry(MaxMainCrdSub)
            ReDim Preserve MainCrdPhone1(MaxMainCrdSub), MainCrdEmail(MaxMainCrdSub), MainCrdContact(MaxMainCrdSub)
            ReDim Preserve MainCrdList1ID(MaxMainCrdSub), MainCrdList2ID(MaxMainCrdSub), MainCrdList3ID(MaxMainCrdSub)
            ReDim Preserve MainCrdList1Text(MaxMainCrdSub), MainCrdList2Text(MaxMainCrdSub), MainCrdList3Text(MaxMainCrdSub)
            ReDim Preserve MainCrdField1(MaxMainCrdSub), MainCrdField2(MaxMainCrdSub), MainCrdField3(MaxMainCrdSub)
            ReDim Preserve MainCrdNotes(MaxMainCrdSub)
        End If

        ' UID, identifiers and name parts come from the parameters.
        MainCrdUID(TotMainCrdSub) = sUID
        MainCrdIdentifiers(TotMainCrdSub) = sIdentifiers
        MainCrdName(TotMainCrdSub) = sName
        MainCrdLastName(TotMainCrdSub) = sLastName
        MainCrdFirstName(TotMainCrdSub) = sFirstName
        ' Salutation through contact come from module-level sCrt values; sCrtState, sCrtPhone1 and
        ' sCrtNotes are also read by DT_UpdateCustomer.
        MainCrdSalutation(TotMainCrdSub) = sCrtSalutation
        MainCrdStreet(TotMainCrdSub) = sCrtStreet
        MainCrdAddr1(TotMainCrdSub) = sCrtAddr1
        MainCrdAddr2(TotMainCrdSub) = sCrtAddr2
        MainCrdAddr3(TotMainCrdSub) = sCrtAddr3
        MainCrdAddr4(TotMainCrdSub) = sCrtAddr4
        MainCrdCity(TotMainCrdSub) = sCrtCity
        MainCrdState(TotMainCrdSub) = sCrtState
        MainCrdPostCode(TotMainCrdSub) = sCrtPostCode
        MainCrdCountry(TotMainCrdSub) = sCrtCountry
        MainCrdPhone1(TotMainCrdSub) = sCrtPhone1
        MainCrdEmail(TotMainCrdSub) = sCrtEmail
        MainCrdContact(TotMainCrdSub) = sCrtContact
        ' List IDs as passed; the texts on the following lines come from the shared sList1Text to
        ' sList3Text.
        MainCrdList1ID(TotMainCrdSub) = List1ID
        MainCrdList2ID(TotMainCrdSub) = List2ID
        MainCrdList3ID(TotMainCrdSub) = List3ID
        MainCrdList1Text(TotMainCrdSub) = sList1Text
        MainCrdList2Text(TotMainCrdSub) = sList2Text
        MainCrdList3Text(TotMainCrdSub) = sList3Text
        MainCrdField1(TotMainCrdSub) = sField1
        MainCrdField2(TotMainCrdSub) = sField2
        MainCrdField3(TotMainCrdSub) = sField3
        ' Notes come from the module-level sCrtNotes.
        MainCrdNotes(TotMainCrdSub) = sCrtNotes
    End Sub

    ''' <summary>
    ''' Appends one sale line to the Invce arrays at TotInvceSub + 1, growing them by 100 when they
    ''' are full. The item, the line's exclusive sales, GST, foreign amounts and shipping method
    ''' come from the module-level values the reader sets for the line.
    ''' </summary>
    Public Sub Dt_UpdateInvceArrays(ByVal sInvoiceType As String, ByVal sStatus As String, ByVal sSaleUID As String,
                                    ByVal XExchRate As Double, ByVal CustSub As Short, ByVal sDate As String,
                                    ByVal sInvNo As String, ByVal sPONbr As String, ByVal sPrmDate As String,
                                    ByVal sComment As String, ByVal sMemo As String, ByVal sSalesPerson As String,
                                    ByVal XBalance As Decimal, ByVal sDescr As String, ByVal XSales As Decimal,
                                    ByVal XQty As Double, ByVal XCOS As Decimal, ByVal sJobNbr As String,
                                    ByVal sAcCode As String, ByVal sLocnUID As String)
        ' TotInvceSub and MaxInvceSub are not parameters, so the same shared counters carry from
        ' call to call and the caller does not pass them.
        TotInvceSub = TotInvceSub + 1
        If TotInvceSub > MaxInvceSub Then
            ' Example: with TotInvceSub and MaxInvceSub both 100, TotInvceSub becomes 101, so
            ' MaxInvceSub becomes 200.
            MaxInvceSub = MaxInvceSub + 100
            ' All Invce arrays grow together so every write below has an index up to MaxInvceSub.
            ReDim Preserve InvceType(MaxInvceSub), InvceStatus(MaxInvceSub), InvceSaleUID(MaxInvceSub), InvceExchRate(MaxInvceSub)
            ReDim Preserve InvceCustSub(MaxInvceSub), InvceDate(MaxInvceSub), InvceInvNo(MaxInvceSub), InvcePONbr(MaxInvceSub)
            ReDim Preserve InvcePrmDate(MaxInvceSub), InvceComment(MaxInvceSub), InvceMemo(MaxInvceSub), InvceSalesPerson(MaxInvceSub)
            ReDim Preserve InvceBalance(MaxInvceSub), InvceDescr(MaxInvceSub), InvceTotal(MaxInvceSub), InvceQty(MaxInvceSub)
            ReDim Preserve InvceCOS(MaxInvceSub), InvceJob(MaxInvceSub), InvceAcCode(MaxInvceSub), InvceLocnUID(MaxInvceSub)
            ReDim Preserve InvceItemCode(MaxInvceSub), InvceItemName(MaxInvceSub), InvceItemUID(MaxInvceSub), InvceExclSales(MaxInvceSub)
            ReDim Preserve InvceGST(MaxInvceSub), InvceForeignInclAmt(MaxInvceSub), InvceForeignExclAmt(MaxInvceSub), InvceShipVia(MaxInvceSub)
        End If

        InvceType(TotInvceSub) = sInvoiceType
        InvceStatus(TotInvceSub) = sStatus
        InvceSaleUID(TotInvceSub) = sSaleUID
        ' Exchange rate stored as passed, as a Double.
        InvceExchRate(TotInvceSub) = XExchRate
        InvceCustSub(TotInvceSub) = CustSub
        InvceDate(TotInvceSub) = sDate
        InvceInvNo(TotInvceSub) = sInvNo
        InvcePONbr(TotInvceSub) = sPONbr
        InvcePrmDate(TotInvceSub) = sPrmDate
        InvceComment(TotInvceSub) = sComment
        InvceMemo(TotInvceSub) = sMemo
        InvceSalesPerson(TotInvceSub) = sSalesPerson
        ' The XBalance parameter hides any module-level XBalance inside this routine, so the value
        ' stored is the one passed in.
        InvceBalance(TotInvceSub) = XBalance
        InvceDescr(TotInvceSub) = sDescr
        ' InvceTotal holds the XSales argument; the exclusive amount is stored separately below.
        InvceTotal(TotInvceSub) = XSales
        InvceQty(TotInvceSub) = XQty
        InvceCOS(TotInvceSub) = XCOS
        InvceJob(TotInvceSub) = sJobNbr
        InvceAcCode(TotInvceSub) = sAcCode
        InvceLocnUID(TotInvceSub) = sLocnUID

        ' Item code, name and UID come from module-level values set for the line's item.
        InvceItemCode(TotInvceSub) = sXItemCode
        InvceItemName(TotInvceSub) = sXItemName
        InvceItemUID(TotInvceSub) = sCrtItemUID
        ' TrnExclAmt is the same value Dt_UpdateItemsByID stores as the exclusive sell price, so
        ' it must be set for this line before the call.
        InvceExclSales(TotInvceSub) = TrnExclAmt
        InvceGST(TotInvceSub) = XGST
        InvceForeignInclAmt(TotInvceSub) = ForeignInclAmt
        InvceForeignExclAmt(TotInvceSub) = ForeignExclAmt
        ' The shipping method comes from module-level sShippingMethod.
        InvceShipVia(TotInvceSub) = sShippingMethod
    End Sub

    ''' <summary>
    ''' Empties the purchase arrays and their counters before a new read.
    ''' </summary>
    Public Sub DT_ResetPurchArrays()
        ' Setting MaxPurchSub to 0 makes the next DT_UpdatePurchaseArrays call raise TotPurchSub
        ' to 1, exceed 0 and grow the arrays to 500.
        TotPurchSub = 0
        MaxPurchSub = 0
        ' ReDim without Preserve discards earlier contents and leaves each array with only index
        ' 0.
        ReDim PurchType(MaxPurchSub), PurchRef(MaxPurchSub), PurchDate(MaxPurchSub), PurchPromisedDate(MaxPurchSub)
        ReDim PurchItemSub(MaxPurchSub), PurchItemCode(MaxPurchSub), PurchDescr(MaxPurchSub), PurchCardSub(MaxPurchSub)
        ReDim PurchLocation(MaxPurchSub), PurchQty(MaxPurchSub), PurchPrice(MaxPurchSub), PurchAmt(MaxPurchSub)
        ReDim PurchForeignCode(MaxPurchSub), PurchShipNo(MaxPurchSub), PurchCompany(MaxPurchSub), PurchVessel(MaxPurchSub)
        ReDim PurchArrivalPort(MaxPurchSub), PurchArrivalDate(MaxPurchSub), PurchConsignNo(MaxPurchSub), PurchStatus(MaxPurchSub)
    End Sub

    ''' <summary>
    ''' Appends the current line (type sPurchasetype, reference sCrtRef, date sXDate, item ItemSub,
    ''' card CardSub, location sCrtLocationIdent, quantity XQty, unit price XPrice, amount XAmount)
    ''' at TotPurchSub + 1, growing the purchase arrays by 500 when they are full. The shipping
    ''' details start empty; the shipping-record routines fill them.
    ''' </summary>
    Public Sub DT_UpdatePurchaseArrays()
        ' There are no parameters: every value and both counters come from module-level state,
        ' which must be set for the line before the call.
        TotPurchSub = TotPurchSub + 1
        If TotPurchSub > MaxPurchSub Then
            ' Example: TotPurchSub 500 and MaxPurchSub 500 give TotPurchSub 501, so MaxPurchSub
            ' becomes 1000.
            MaxPurchSub = MaxPurchSub + 500
            ' All purchase arrays grow together, including the shipping arrays, so every write
            ' below stays in bounds.
            ReDim Preserve PurchType(MaxPurchSub), PurchRef(MaxPurchSub), PurchDate(MaxPurchSub), PurchPromisedDate(MaxPurchSub)
            ReDim Preserve PurchItemSub(MaxPurchSub), PurchItemCode(MaxPurchSub), PurchDescr(MaxPurchSub), PurchCardSub(MaxPurchSub)
            ReDim Preserve PurchLocation(MaxPurchSub), PurchQty(MaxPurchSub), PurchPrice(MaxPurchSub), PurchAmt(MaxPurchSub)
            ReDim Preserve PurchForeignCode(MaxPurchSub), PurchShipNo(MaxPurchSub), PurchCompany(MaxPurchSub), PurchVessel(MaxPurchSub)
            ReDim Preserve PurchArrivalPort(MaxPurchSub), PurchArrivalDate(MaxPurchSub), PurchConsignNo(MaxPurchSub), PurchStatus(MaxPurchSub)
        End If

        ' Type, reference and dates come from module-level values.
        PurchType(TotPurchSub) = sPurchasetype
        PurchRef(TotPurchSub) = sCrtRef
        PurchDate(TotPurchSub) = sXDate
        PurchPromisedDate(TotPurchSub) = sPromisedDate
        ' The item index is stored even when the code lookup below finds no item.
        PurchItemSub(TotPurchSub) = ItemSub
        ' ItemSub 0 or less, item arrays still Nothing, or ItemSub past the last item all give an
        ' empty code instead of an exception; AndAlso stops before UBound is called on Nothing.
        If ItemSub > 0 AndAlso ItemCode IsNot Nothing AndAlso ItemSub <= UBound(ItemCode) Then
            ' The code is copied when the line is appended, so later changes to ItemCode do not
            ' reach this entry.
            PurchItemCode(TotPurchSub) = ItemCode(ItemSub)
        Else
            PurchItemCode(TotPurchSub) = ""
        End If
        ' Description, card index and location come from module-level values.
        PurchDescr(TotPurchSub) = sXDescr
        PurchCardSub(TotPurchSub) = CardSub
        PurchLocation(TotPurchSub) = sCrtLocationIdent
        ' Quantity, price and amount come from XQty, XPrice and XAmount at the time of the call.
        PurchQty(TotPurchSub) = XQty
        PurchPrice(TotPurchSub) = XPrice
        PurchAmt(TotPurchSub) = XAmount
        ' The foreign currency code comes from the module-level ForeignCode.
        PurchForeignCode(TotPurchSub) = ForeignCode

        ' Shipping fields start empty on every line; a line with no shipping record keeps these
        ' empty strings.
        PurchShipNo(TotPurchSub) = ""
        PurchCompany(TotPurchSub) = ""
        PurchVessel(TotPurchSub) = ""
        PurchArrivalPort(TotPurchSub) = ""
        PurchArrivalDate(TotPurchSub) = ""
        PurchConsignNo(TotPurchSub) = ""
        PurchStatus(TotPurchSub) = ""
    End Sub

    ''' <summary>
    ''' Appends the current sale order line (type sTransType, item ItemSub, quantity XQty,
    ''' location sXLocnIdent) at TotSaleLineSub + 1, growing the arrays by 100 when they are full.
    ''' </summary>
    Public Sub UpdateSaleLineArray()
        ' Counters are module-level, as in Dt_UpdateInvceArrays, so nothing is passed in.
        TotSaleLineSub = TotSaleLineSub + 1
        If TotSaleLineSub > MaxSaleLineSub Then
            ' Example: TotSaleLineSub and MaxSaleLineSub both 100 give TotSaleLineSub 101, so
            ' MaxSaleLineSub becomes 200.
            MaxSaleLineSub = MaxSaleLineSub + 100
            ' All four sale-line arrays grow together so they keep the same upper bound.
            ReDim Preserve SaleLineType(MaxSaleLineSub), SaleLineItemSub(MaxSaleLineSub), SaleLineQty(MaxSaleLineSub), SaleLineLocation(MaxSaleLineSub)
        End If

        ' The type, item index, quantity and location come from module-level values set for the
        ' line.
        SaleLineType(TotSaleLineSub) = sTransType
        ' The item index is stored as given, with no check that it lies within the item arrays.
        SaleLineItemSub(TotSaleLineSub) = ItemSub
        SaleLineQty(TotSaleLineSub) = XQty
        ' The location identifier comes from sXLocnIdent, not from sCrtLocationIdent as used for
        ' purchase lines.
        SaleLineLocation(TotSaleLineSub) = sXLocnIdent
    End Sub

End Module
