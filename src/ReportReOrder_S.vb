' Module-level variables holding Short row positions, per-location stock and demand arrays, item
' lead-time and carton figures, and string column markers; because these are module fields, each
' keeps its value between calls until code resets it.
Partial Module ReportReOrder_S
    ''' <summary>
    ''' In VB.NET each name in a list that ends with As Short is typed Short, so these row values
    ''' must stay within -32768 to 32767.
    ''' </summary>
    Dim ItemRow, ItemDetailsRow, WarehouseHdgsRow, WareHouseMthsRow As Short
    Dim WareHouseMthsTotalRow, WareHouseTotalRow, SalesRow As Short
    Dim ReorderHdgRow, CartQtyRow, CartTotalRow, CartVaryRow, CartFinalRow As Short
    Dim TotalLitresRow, OrderHdgRow As Short
    ''' <summary>
    ''' Arrays declared without bounds stay Nothing until ReDim sizes them, so indexing one earlier
    ''' throws.
    ''' </summary>
    Dim ShipRecordRead() As String
    Dim ItemSales1Year, ItemSales2Year As Integer
    Dim ItemSales1Col, ItemSales2Col As Integer
    Dim ItemFinalQty() As Integer
    Dim XLFstRow(), XLLstRow() As Short
    ''' <summary>
    ''' Days and lead-time values here are Short, so any sum of them must also fit in a Short.
    ''' </summary>
    Dim CalcTotal, DaysinMth, ItemDaysOfCoverRqd, ItemLeadTimeSuppl, ItemLeadTimeShip As Short
    Dim ItemLeadTimeTotal As Short
    Dim ItemReOrderQty, ItemCartQty As Integer
    Dim ItemCartVariation As Decimal
    Dim ItemCartVolume As Decimal
    Dim ItemFinalTotal As Integer
    Dim ItemTotalLitres As Integer
    Dim LocnAvailStock() As Integer
    Dim LocnAvgDemand() As Decimal
    Dim LocnCurrentDoc() As Integer
    Dim LocnLeadTimeCover() As Decimal
    Dim LocnOneDOC() As Decimal
    Dim LocnOrders As Short
    Dim LocnQtyRquired() As Decimal
    Dim LocnReorderQty() As Decimal
    Dim Locn12MthSales() As Decimal
    Dim LocnTwelveMthDemand() As Decimal
    Dim LocnSixMthDemand() As Decimal
    Dim LocnThreeMthDemand() As Decimal
    Dim LocnQtyOH() As Integer
    Dim LocnQtyCommitted() As Integer
    Dim LocnQtyOnOrder() As Integer
    Dim LocnQtyAvailable() As Integer
    Dim LocnFinalTotal As Integer
    Dim TotalQtyRquired As Decimal
    Dim SixMthsTot() As Decimal
    Dim ThreeMthsTot() As Decimal
    Dim DontShowItem, XRow, GotConsumed As Short
    Dim JnlRecsRead, LastMonth, LastMthSalesSub As Short
    Dim LinesPerItem, LinesLastOrders, LinesSaleItems As Short
    Dim LinesBuiltItems, NbrActuals, NextAc, PrintAccount, ShowItem As Short
    Dim SubTotLine, TotallingLevel, TotalLine, TotSortRecs As Short
    Dim StartMonth, XAcLevel As Short
    Dim YTDTotalQty, YTDTotalCost As Decimal
    ''' <summary>
    ''' String fields start as Nothing, not as empty strings.
    ''' </summary>
    Dim sAcSubClass, sFullTotalCol As String
    Dim sHdgCol, sLastLocnCol, sVertTotCol, sInDent, sLastSortFlag As String
    Dim sReOrderCols, sSortFlag, sXArySub, sXCode, sAlpha, sBuyDate As String
    Dim sColLetters, sColType, sCrtTotName, sLastAcNbr, sLastAcType As String
    Dim sLocnCol, sLeftLocnCol, sRightLocnCol, sMthLtr, sMonthTypes As String
    Dim sThisCol, sThisMth, sTotalCol As String
    ''' <summary>
    ''' A bound of 13 gives fourteen elements, indexes 0 through 13, each starting at zero.
    ''' </summary>
    Dim ColumnTotal(13) As Decimal
End Module
