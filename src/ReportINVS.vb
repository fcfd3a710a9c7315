Imports System.IO

Partial Module ReportINVS
    ''' <summary>
    ''' Public module members are single shared copies that last for the whole program. A value left
    ''' from an earlier report run stays until it is overwritten.
    ''' </summary>
    Public AmtRcvdV As Decimal         'working var to calculate Tran payment amount
    ''' <summary>
    ''' Short caps this count at 32767. Assigning a larger value raises OverflowException while
    ''' overflow checks are on.
    ''' </summary>
    Public INVS_ItemsRead As Short     'Set by GetCustItems() and CustItems..Write()
    Public INVSMaxItemSub As Integer   'holds number of items selected for report
    Public INVSTotItemSub As Integer   'working index for accumulating totals

    ''' <summary>
    ''' These fields are private to ReportINVS but visible in every partial file of it. Each array
    ''' here is Nothing until ReDim sizes it, and indexing it before that throws
    ''' NullReferenceException. A ReDim without Preserve also clears whatever the array held.
    ''' </summary>
    Dim AryItemUID() As String         'UIDs of items selected for report
    Dim AryItemSub() As Integer        'working index for above
    Dim AryItemCode() As String        'Item Codes of items selected for report
    Dim AryItemName() As String        'Names of items selected for report
    Dim AryBuySellInv() As String      'BUYITEM, SELLITEM, INVITEM of items
    Dim AryItemSupplierUID() As String 'UIDs of item primary suppliers
    Dim AryInvType() As String         'inventory tracking method - UNITS, AMOUNT, NONE
    Dim AryQtyOnHand() As Double       'Units/Hours this Location
    Dim AryValOnHand() As Double       'Monetary value each Item this Location
    Dim AryAvCost() As Decimal         'Average unit Cost of Item this Location
    Dim AryAvStockValue() As Decimal   'Average stock Cost for Items
    Dim AryLastUnitCost() As Decimal   'Last Cost of Item
    Dim AryMonthlyQty() As Decimal     'calc'd UNITS sold each month
    Dim ArySupply() As Double          'months of inventory at current sales
    Dim AryMinimumLevel() As Decimal   'minimum stock at location
    Dim AryDefaultOrder() As Decimal   'default purchase order quantity
    ''' <summary>
    ''' Short limits these sort positions to 32767.
    ''' </summary>
    Dim AryList1ID() As Short          'sort order of this field
    Dim AryList2ID() As Short          'sort order of this field
    Dim AryList3ID() As Short          'sort order of this field
    Dim ArySelectGroup() As String     'Selection Group - multiple comma separated 
    Dim ArySortGroup() As String       'Sort Group
    Dim AryShowGroup() As String       'Show Group - multiple comma separated
    Dim AryBuyUnitQty() As Double      'equivilant Qty supplied at this cost
    Dim ArySellUnitQty() As Double     'Selling Unit Qty to buying unit Qty
    ''' <summary>
    ''' Short limits supplier subscripts to 32767, whatever the size of AryAllSupplUID.
    ''' </summary>
    Dim ArySupplSub() As Short         'index for SupplUID in AryAllSupplUID
    Dim ArySupplItemNo() As String     'Supplier Item Number for the Item
    Dim AryLastPurchDate() As String   'Date (as string) of last purchase
    Dim AryRequired() As Integer       'minimum required for this location
    Dim ArySalesValue() As Double      'Sales Amount for Item this Location
    Dim ArySalesQty() As Double        'Sales Quantity for Item this Location
    Dim ArySalesOrderQty() As Double   'Sales Order Quantity for Item this Location
    Dim AryPurchaseOrderQty() As Double 'Purchase Order Quantity for Item this Location

    'Transaction arrays
    Dim AryCatgyFound() As Short       'Catgy Index exists if Value not zero
    Dim TranMaxSalesSub As Integer     'subscript number of last element in this array
    Dim TranTotSalesSub As Integer     'Working subscript for placement of totals
    ''' <summary>
    ''' Short holds at most 32767, while INVSMaxItemSub is an Integer. An item subscript above 32767
    ''' cannot be stored here, and the assignment raises OverflowException while overflow checks are
    ''' on.
    ''' </summary>
    Dim TranItemSub() As Short         'Item number in appropriate array
    Dim TranCatgySub() As Short        'Catgy number in AryCatgyName
    Dim TranSalesValue() As Decimal    'Profit or Value
    Dim TranCosCost() As Decimal       'Cost of goods sold
    Dim TranProfit() As Decimal        'Always calc'd as TranSalesValue - TranCosCost
    Dim TranSalesQty() As Decimal      'Sales quantity
    Dim TranSalesOrderQty() As Double 'Sales Order Quantity for Item this Location
    Dim TranPurchaseOrderQty() As Double 'Purchase Order Quantity for Item this Location

    'Inventory quantity building arrays
    Dim QtyOnHand1() As Double     'On-hand quantity at FirstLocnCode 
    Dim QtyOnHand2() As Double     'On-hand quantity at SecondLocnCode

    Dim INVItemUID() As String     '*** USED? ShowCustomListX() in PrintInvList
    Dim INVItemCode() As String    '*** USED? ShowCustomListX() in PrintInvList
    Dim CustItemLines As Integer                 'no of lines in ListCustItem 

    'Report Selection control vars/arrays 
    Dim FirstLocnCode As String         '1st location, derived from SecondLocnCode
    Dim ForecastSales As Decimal        '*** USED? ShowCustomListX() in PrintInvList
    Dim FoundBalance As Boolean         'when income account used to balance group
    Dim IncludeJobCol As Short          'Include the Job column on report
    Dim IncludeOrders As Short          '*** USED? Build2QtyOnHandArrays()
    Dim SalesInvoiceQtyV As Decimal     'working var to calculate qty sold
    Dim PurchaseOrderQtyV As Decimal    'working var to calculate purchase qty
    Dim SalesOrderQtyV As Decimal       'working var to calculate sales return qty
    Dim SecondLocnCode As String        '*** USED? ShowCustomListX() in PrintInvList
    Dim ShowCustomList As Short         'absolute prime. Can be over-ridden
    Dim ShowItem As String              '*** USED? ShowCustomListX() in PrintInvList
    Dim STVal As Single                 '*** USED? UpDateStkValue() in modReportINVS10
    Dim SupplNameLen As Short           'set by GetItemSupplNames() 

    'Working variables for Expanded file
    Dim UnitsLeft As Decimal         '*** USED? GetSupplsCost() in modReportINVS05
    Dim TotCost As Decimal           'Holds average cost of goods sold
    Dim TotMargin As Decimal         '*** USED? GetStockTurnEtc() in modReportINVS05
    Dim TotMthlySales As Decimal     'holds monthly sales
    Dim TotOnHand As Single          '*** USED? GetStockTurnEtc() in modReportINVS05
    ''' <summary>
    ''' Single keeps about seven significant digits. Large unit totals lose their lower digits when
    ''' summed here.
    ''' </summary>
    Dim TotOnHand1 As Single         'holds total units on hand
    Dim TotOnHand2 As Single         '*** USED? GetInvTotals() in modReportINVS05
    Dim TotSOHValue As Decimal       'Holds total SOH value
    Dim TotSupply As Decimal         'Holds average weeks supply left
    'these detail variables use in bulding arrays
    Dim TotalUnits As Single     'totals of units on hand all locations
    Dim TotalOnHand As Single    '*** USED? Dead in UpdateSupplStock() in modReportINVS08
    Dim TotalOnHand2 As Single   '*** Only Set/Cleared here in  modReportINVS05
    Dim TotalSOHValue As Decimal 'hold total SOH value
    ''' <summary>
    ''' These are three levels of running totals: group, supplier, and grand. Being module fields,
    ''' they keep their sums until explicitly zeroed, so a level not cleared at its break carries
    ''' its amounts into the next group or supplier.
    ''' </summary>
    Dim GroupTotSales As Decimal
    Dim GroupTotCost As Decimal
    Dim GroupTotUnits As Decimal
    Dim GroupTotOnHand As Decimal
    Dim GroupTotOnHand2 As Decimal
    Dim GroupSOHValue As Decimal
    Dim SupplTotSales As Decimal
    Dim SupplTotCost As Decimal
    Dim SupplTotUnits As Decimal
    Dim SupplTotOnHand As Decimal
    Dim SupplTotOnHand2 As Decimal
    Dim SupplSOHValue As Decimal
    Dim GrTotSales As Decimal
    Dim GrTotCost As Decimal
    Dim GrTotUnits As Decimal
    Dim GrTotOnHand As Decimal
    Dim GrTotOnHand2 As Decimal
    Dim GrTotSOHValue As Decimal
    Dim GrTotProfit As Decimal

    ''' <summary>
    ''' This starts as Nothing until the first item sets it, and so do the two UIDs below.
    ''' </summary>
    Dim sCrtBuySellInv As String    'Current BUYITEM, SELLITEM or INVITEM
    Dim sItemIncAcUID As String     'UID for Income account code for current item
    Dim sItemCOSAcUID As String     'UID for Cost of Sales account code for current item
    ''' <summary>
    ''' Starting as "" lets string members be called on these before the first item sets them.
    ''' </summary>
    Dim sSortGroup As String = ""   'holds SortGroup for current item
    Dim sXSelectGrp As String = ""  'holds SelectGroup for current item
    Dim sXShowGrp As String = ""    'holds ShowGroup for current item
    Dim sXSortGrp As String = ""    'holds SortGroup for current item
    ''' <summary>
    ''' With no initializer this starts as Nothing. The = operator treats that as equal to "", but
    ''' calling a member such as Length on it throws.
    ''' </summary>
    Dim sRequired As String         'holds YES or NO value for current item's required at this location
    Dim sStockSales As String = ""  'holds YES  No value for current item's tracking stock
    Dim sSupplItemNo As String      'holds Supplier Item number for current item  
    Dim sXSupply As String = ""     'holds YES or NO for current item supply
    Dim sXTRNOver As String = ""    'holds YES or NO for current item Transaction over flow
    Dim sXStartDate As String = ""  'holds YES or NO for current item date range of transaction
    Dim sShowGroup As String        'holds ShowGroup to drive various 

    ''' <summary>
    ''' These hold the current item's values only until the next assignment. An item that skips an
    ''' assignment sees the previous item's value.
    ''' </summary>
    Dim XAvCost As Decimal         'working variable to build arrays
    Dim XLastCost As Decimal       'working variable to build arrays
    Dim XBuyQty As Double          'working variable to build arrays
    Dim XPurchID As Integer        'Record ID in tbItemSuppliers
    Dim XPurchaseOrders As Decimal 'Purchase orders pending for current item and location
    ''' <summary>
    ''' A Double from AryQtyOnHand or AryValOnHand stored here keeps only about seven significant
    ''' digits, so 12345678.9 becomes 12345679.
    ''' </summary>
    Dim XQtyOH As Single           'working variable to update stock arrays
    Dim XValOH As Single           'working variable to update stock arrays
    Dim XMinimumLevel As Decimal   'working variable for Minimum Units required
    Dim XDefaultOrder As Decimal   'working variable for Minimum Units Order Default
    Dim XRequired As Decimal       'working variable for Minimum Units Shortfall
    Dim XSalesOrders As Decimal    '*** Only Set/Cleared here in  modReportINVS05
    Dim XSellQty As Double         'working variable to build arrays
    Dim XSupplID As Integer        'Index of Supplier in AryAllSupplName
    Dim XSupplUID As String        'supplier to be added to list of primary suppliers 

    'Column headings for various reports
    Dim ShowListCol As String       'ShowList code to select columns on Report heading
    Dim CostCol As String           'List Price heading text
    Dim UnitsCol As String          'Units heading text
    Dim OnHandCol As String         'OnHand heading text
    Dim OnHand2Col As String        'OnHand2 heading text
    Dim AverageCol As String        'average Cost heading text
    Dim SOHCol As String            'SOH heading text
    Dim TurnCol As String           'stock turn heading text
    Dim SupplyCol As String         'Item Supply remaining heading text
    Dim SalesOrderCol As String     'Sales Order heading text
    Dim PurchOrderCol As String     'Purchase Order heading text
    Dim AvailableCol As String      'Units Available heading text
    Dim ReOrderCol As String        'Minimum Re-Order heading text
    Dim DefaultOrderCol As String   'Minimum Re-Order Standard Level heading text
    Dim RequiredCol As String       'Minimum Re-Order Short Units heading text
    Dim UnitCostCol As String       'Unit Cost heading text
    Dim SupplItemCol As String      'Supplier Item Number column heading
    Dim NetOrderCol As String       'Item Net Order to maintain stock
    Dim LastPurchCol As String      'Last Purchase date column heading

End Module
