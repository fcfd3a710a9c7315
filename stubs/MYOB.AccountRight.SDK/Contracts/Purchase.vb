' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) purchase contracts (bills, purchase orders, supplier payments).

Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Purchase

    Public Enum PurchaseOrderStatus
        Open
        Closed
        Debit
        Credit
        ConvertedToBill
    End Enum

    Public Enum BillLayoutType
        Service
        Item
        Professional
        Miscellaneous
    End Enum

    Public Enum PurchaseLineType
        Transaction
        Header
        Subtotal
    End Enum

    ' The header that every bill layout shares; the bill service reads every layout as this.
    Public Class Bill
        Inherits SupportMulticurrencyEntity
        ''' <summary>
        ''' The SDK's bill header also carries a Subtotal and the payment Terms; this stub has
        ''' neither, so the only totals it holds are Freight, TotalTax and TotalAmount.
        ''' </summary>
        Public Property Number As String
        Public Property [Date] As Date
        Public Property SupplierInvoiceNumber As String
        Public Property Supplier As SupplierLink
        Public Property PromisedDate As Date?
        Public Property BalanceDueAmount As Decimal
        Public Property BalanceDueAmountForeign As Decimal?
        Public Property Status As PurchaseOrderStatus
        Public Property BillType As BillLayoutType
        Public Property Comment As String
        Public Property ShipToAddress As String
        Public Property JournalMemo As String
        Public Property IsTaxInclusive As Boolean
        Public Property Category As CategoryLink
        Public Property Freight As Decimal?
        Public Property FreightForeign As Decimal?
        Public Property FreightTaxCode As TaxCodeLink
        Public Property TotalTax As Decimal
        Public Property TotalTaxForeign As Decimal?
        Public Property TotalAmount As Decimal
        Public Property TotalAmountForeign As Decimal?
        Public Property CurrencyExchangeRate As Decimal?
        Public Property LastPaymentDate As Date?
    End Class

    Public Class BillWithLines(Of T)
        Inherits Bill
        Public Property Lines As IList(Of T)
    End Class

    Public Class ItemBill
        Inherits BillWithLines(Of ItemBillLine)
    End Class

    Public Class ItemBillLine
        Public Property RowID As Integer
        Public Property Type As PurchaseLineType
        Public Property Description As String
        Public Property Item As ItemLink
        Public Property Location As LocationLink
        Public Property BillQuantity As Decimal
        Public Property UnitCount As Decimal?
        Public Property UnitPrice As Decimal
        Public Property UnitPriceForeign As Decimal?
        Public Property DiscountPercent As Decimal
        Public Property Total As Decimal
        Public Property TotalForeign As Decimal?
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class ServiceBill
        Inherits BillWithLines(Of ServiceBillLine)
    End Class

    Public Class ServiceBillLine
        Public Property RowID As Integer
        Public Property Type As PurchaseLineType
        Public Property Description As String
        Public Property Account As AccountLink
        Public Property UnitCount As Decimal?
        Public Property Total As Decimal
        Public Property TotalForeign As Decimal?
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class ProfessionalBill
        Inherits BillWithLines(Of ProfessionalBillLine)
    End Class

    Public Class ProfessionalBillLine
        Public Property RowID As Integer
        Public Property Type As PurchaseLineType
        Public Property Description As String
        Public Property Account As AccountLink
        Public Property Total As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class MiscellaneousBill
        Inherits BillWithLines(Of MiscellaneousBillLine)
    End Class

    Public Class MiscellaneousBillLine
        Public Property RowID As Integer
        Public Property Type As PurchaseLineType
        Public Property Description As String
        Public Property Account As AccountLink
        Public Property Total As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class PurchaseOrder
        Inherits SupportMulticurrencyEntity
        Public Property Number As String
        Public Property [Date] As Date
        Public Property SupplierInvoiceNumber As String
        Public Property Supplier As SupplierLink
        Public Property PromisedDate As Date?
        Public Property BalanceDueAmount As Decimal
        Public Property BalanceDueAmountForeign As Decimal?
        Public Property Status As PurchaseOrderStatus
        Public Property Comment As String
        Public Property ShipToAddress As String
        Public Property JournalMemo As String
        Public Property IsTaxInclusive As Boolean
        Public Property Category As CategoryLink
        Public Property Freight As Decimal?
        Public Property FreightForeign As Decimal?
        Public Property FreightTaxCode As TaxCodeLink
        Public Property TotalTax As Decimal
        Public Property TotalTaxForeign As Decimal?
        Public Property TotalAmount As Decimal
        Public Property TotalAmountForeign As Decimal?
    End Class

    Public Class PurchaseOrderWithLines(Of T)
        Inherits PurchaseOrder
        Public Property Lines As IList(Of T)
    End Class

    Public Class ItemPurchaseOrder
        Inherits PurchaseOrderWithLines(Of ItemPurchaseOrderLine)
    End Class

    Public Class ItemPurchaseOrderLine
        Public Property RowID As Integer
        Public Property Type As PurchaseLineType
        Public Property Description As String
        Public Property Item As ItemLink
        Public Property Location As LocationLink
        Public Property BillQuantity As Decimal
        Public Property UnitPrice As Decimal
        Public Property UnitPriceForeign As Decimal?
        Public Property DiscountPercent As Decimal
        Public Property Total As Decimal
        Public Property TotalForeign As Decimal?
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class SupplierPayment
        Inherits BaseEntity
        Public Property PaymentNumber As String
        Public Property [Date] As Date
        Public Property Supplier As SupplierLink
        Public Property Account As AccountLink
        Public Property AmountPaid As Decimal
        Public Property Memo As String
        Public Property Lines As IList(Of SupplierPaymentLine)
    End Class

    Public Class SupplierPaymentLine
        Public Property RowID As Integer
        Public Property Purchase As PurchaseLink
        Public Property AmountApplied As Decimal
    End Class

    Public Class PurchaseLink
        Inherits BaseLink
        Public Property Number As String
    End Class

End Namespace
