' Program globals that the other pieces read but that no piece declared.

Partial Module AllCommonStuff

    ''' <summary>
    ''' One custom-list entry, filled before it is copied into the CustomList arrays.
    ''' </summary>
    Public Structure CustomListEntry
        Public ID As Integer
        Public Text As String
        Public Nbr As Short
        Public Name As String
        Public [Type] As String
    End Structure

    Public CustList As CustomListEntry

    ' Set (-1) when the custom lists read include customer, item or supplier lists; the item and
    ' supplier ones also count the values added from the cards.
    Public CustomListsCustomer, CustomListsItem, CustomListsSupplier As Short

    ' ReadSimpleCustomerSales grows its arrays by this many rows at a time.
    Public TotalArrayLimit As Integer = 500

    Public AryExchAcCode() As String

    ' Prior sales by item and month (re-order reports), and the supplier index of each item.
    Public PriorItemSales(,) As Decimal
    Public SpecialItemSupplierSub() As Short

    ' Imported prior sales by customer, item and month, and units by month (ToolImportSales).
    Public ObdelinItemSales(,,) As Decimal
    Public SalesUnits() As Decimal

End Module
