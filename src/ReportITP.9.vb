' The report state of ReportITP (sales by customer and item) that its other pieces share: the
' running totals, the current and last group values, the print flags and the per-customer arrays.

Partial Module ReportITP

    ' Per-customer details gathered for the report, and the item groups met
    Public AryCustAddress(), AryCustState(), AryCustTaxNbr() As String
    Public AryCustGroupSales() As Decimal
    Public AryCustTickBox() As Short
    Public AryItemGroupID() As Short
    Public MaxItemGroupSub As Short
    Public ItemGroupID As Short
    Public XItemListNbr As Short
    Public ItmShippingMethod() As String
    Public IDFSelected(26) As Boolean

    ' Running totals by customer, item and group
    Public CustTotSales, CustTotCost, CustTotProfit, CustTotGST As Decimal, CustTotUnits As Double
    Public ItemTotSales, ItemTotCost, ItemTotProfit, ItemTotGST As Decimal, ItemTotUnits As Double
    Public GroupTotSales, GroupTotCost, GroupTotProfit, GroupTotGST As Decimal, GroupTotUnits As Double
    Public TotAvCost As Decimal
    Public CustLinesPrinted, LinesPrinted, TotCustomers, TicksSelected, TotalInvoices As Integer
    Public TotInvNbrSub, MaxInvNbrSub, TotListBoxSub, GroupPos As Integer
    Public CustIDLen, ShipCustNotFound, IDentsExist As Short

    ' Current and last values that start a new heading or subtotal
    Public sCrtCustGroup, sCrtItemGroup, sCrtLocnGroup, sCrtCustIdent, sCrtCurrCode, sCrtShortItem, sCrtGroupSales As String
    Public sCrtUnits, sCrtUnitsPeriod, sCrtAvCost, sCrtProfit, sCrtPercent, sCrtGST As String
    Public sLastCustGroup, sLastItemGroup, sLastGroup, sLastGroupCurr, sLastCustCurr, sLastLocnCode As String
    Public FirstGTCurrUID, FirstGroupCurrUID, FirstItemCurrUID, XLocationUID As String
    Public MixedGroupCurrencies, MixedItemCurrencies As Short
    Public HdgCol, sHdgType, sGroupType, sAddress As String
    Public ShipAddr2, ShipAddr3, ShipAddr4, ShipAddr5 As String

    ' Print flags (-1 set, 0 clear) and options
    Public DelayGroupHeading, NoUnderline, NoDeduction, QtyPrinted, RatePrinted, SummariseByLocn As Short
    Public DeductionAmount As Single

End Module
