' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) inventory contracts (items, locations, adjustments, builds,
' price matrices). Stock per location is kept on the item, in LocationDetails.

Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Inventory

    Public Class ItemLink
        Inherits BaseLink
        Public Property Number As String
        Public Property Name As String
    End Class

    Public Class LocationLink
        Inherits BaseLink
        Public Property Identifier As String
        Public Property Name As String
    End Class

    Public Class Item
        Inherits BaseEntity
        Public Property Number As String
        Public Property Name As String
        Public Property Description As String
        Public Property IsActive As Boolean
        Public Property IsInventoried As Boolean
        Public Property IsBought As Boolean
        Public Property IsSold As Boolean
        Public Property BaseSellingPrice As Decimal
        Public Property QuantityOnHand As Decimal
        Public Property QuantityCommitted As Decimal
        Public Property QuantityOnOrder As Decimal
        Public Property QuantityAvailable As Decimal
        Public Property AverageCost As Decimal?
        Public Property CurrentValue As Decimal
        Public Property CostOfSalesAccount As AccountLink
        Public Property IncomeAccount As AccountLink
        Public Property ExpenseAccount As AccountLink
        Public Property AssetAccount As AccountLink
        Public Property BuyingDetails As ItemBuyingDetails
        Public Property SellingDetails As ItemSellingDetails
        Public Property CustomList1 As CustomListValue
        Public Property CustomList2 As CustomListValue
        Public Property CustomList3 As CustomListValue
        Public Property CustomField1 As CustomField
        Public Property CustomField2 As CustomField
        Public Property CustomField3 As CustomField
        Public Property LocationDetails As IList(Of ItemLocationDetail)
    End Class

    ' The stock of an item at one location.
    Public Class ItemLocationDetail
        Public Property Location As LocationLink
        Public Property QuantityOnHand As Decimal
        Public Property QuantityCommitted As Decimal
        Public Property QuantityOnOrder As Decimal
        Public Property QuantityAvailable As Decimal
    End Class

    Public Class ItemBuyingDetails
        Public Property LastPurchasePrice As Decimal
        Public Property StandardCost As Decimal
        Public Property BuyingUnitOfMeasure As String
        Public Property ItemsPerBuyingUnit As Decimal
        Public Property TaxCode As TaxCodeLink
        Public Property RestockingInformation As RestockingInformation
    End Class

    Public Class RestockingInformation
        Public Property MinimumLevelForRestockingAlert As Decimal
        Public Property Supplier As SupplierLink
        Public Property SupplierItemNumber As String
        Public Property DefaultOrderQuantity As Decimal
    End Class

    Public Class ItemSellingDetails
        Public Property SellingUnitOfMeasure As String
        Public Property ItemsPerSellingUnit As Decimal
        Public Property TaxCode As TaxCodeLink
        Public Property IsTaxInclusive As Boolean
    End Class

    Public Class Location
        Inherits BaseEntity
        Public Property Identifier As String
        Public Property Name As String
        Public Property Notes As String
        Public Property IsActive As Boolean
    End Class

    Public Class InventoryAdjustment
        Inherits BaseEntity
        Public Property InventoryJournalNumber As String
        Public Property [Date] As Date
        Public Property Memo As String
        Public Property Category As CategoryLink
        Public Property Lines As IList(Of InventoryAdjustmentLine)
    End Class

    Public Class InventoryAdjustmentLine
        Public Property RowID As Integer
        Public Property Item As ItemLink
        Public Property Location As LocationLink
        Public Property Quantity As Decimal
        Public Property UnitCost As Decimal
        Public Property Amount As Decimal
        Public Property Account As AccountLink
        Public Property Job As JobLink
        Public Property Memo As String
    End Class

    Public Class InventoryBuild
        Inherits BaseEntity
        Public Property InventoryJournalNumber As String
        Public Property [Date] As Date
        Public Property Memo As String
        Public Property Lines As IList(Of InventoryBuildLine)
    End Class

    Public Class InventoryBuildLine
        Public Property RowID As Integer
        Public Property Item As ItemLink
        Public Property Location As LocationLink
        Public Property Quantity As Decimal
        Public Property UnitCost As Decimal?
        Public Property Amount As Decimal?
    End Class

    Public Class ItemPriceMatrix
        Inherits BaseEntity
        Public Property Item As ItemLink
        Public Property SellingPrices As IList(Of ItemPriceBreak)
    End Class

    Public Class ItemPriceBreak
        Public Property QuantityOver As Decimal
        Public Property Levels As ItemPriceLevels
    End Class

    Public Class ItemPriceLevels
        Public Property LevelA As Decimal
        Public Property LevelB As Decimal
        Public Property LevelC As Decimal
        Public Property LevelD As Decimal
        Public Property LevelE As Decimal
        Public Property LevelF As Decimal
    End Class

End Namespace
