' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) sale contracts (invoices, orders, customer payments).

Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Sale

    Public Enum SaleStatus
        Open
        Closed
        Credit
        ConvertedToInvoice
    End Enum

    Public Enum InvoiceLayoutType
        Service
        Item
        Professional
        TimeBilling
        Miscellaneous
    End Enum

    Public Enum SaleLineType
        Transaction
        Header
        Subtotal
    End Enum

    ' The header that every invoice layout shares; the invoice service reads every layout as this.
    Public Class Invoice
        Inherits SupportMulticurrencyEntity
        ''' <summary>
        ''' The SDK's invoice header also carries a Subtotal and the payment Terms; this stub has
        ''' neither, so the only totals it holds are Freight, TotalTax and TotalAmount.
        ''' </summary>
        Public Property Number As String
        Public Property [Date] As Date
        Public Property CustomerPurchaseOrderNumber As String
        Public Property Customer As CardLink
        Public Property PromisedDate As Date?
        Public Property BalanceDueAmount As Decimal
        Public Property BalanceDueAmountForeign As Decimal?
        Public Property Status As SaleStatus
        Public Property InvoiceType As InvoiceLayoutType
        Public Property Salesperson As EmployeeLink
        Public Property Comment As String
        Public Property ShippingMethod As String
        Public Property ShipToAddress As String
        Public Property JournalMemo As String
        Public Property IsTaxInclusive As Boolean
        Public Property Category As CategoryLink
        Public Property Freight As Decimal
        Public Property FreightForeign As Decimal?
        Public Property FreightTaxCode As TaxCodeLink
        Public Property TotalTax As Decimal
        Public Property TotalTaxForeign As Decimal?
        Public Property TotalAmount As Decimal
        Public Property TotalAmountForeign As Decimal?
        Public Property CurrencyExchangeRate As Decimal?
        Public Property LastPaymentDate As Date?
    End Class

    Public Class InvoiceWithLines(Of T)
        Inherits Invoice
        Public Property Lines As IList(Of T)
    End Class

    Public Class ItemInvoice
        Inherits InvoiceWithLines(Of ItemInvoiceLine)
    End Class

    Public Class ItemInvoiceLine
        Public Property RowID As Integer
        Public Property Type As SaleLineType
        Public Property Description As String
        Public Property Item As ItemLink
        Public Property Location As LocationLink
        Public Property ShipQuantity As Decimal
        Public Property UnitPrice As Decimal
        Public Property UnitPriceForeign As Decimal?
        Public Property DiscountPercent As Decimal
        Public Property CostOfGoodsSold As Decimal
        Public Property Total As Decimal
        Public Property TotalForeign As Decimal?
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class ServiceInvoice
        Inherits InvoiceWithLines(Of ServiceInvoiceLine)
    End Class

    Public Class ServiceInvoiceLine
        Public Property RowID As Integer
        Public Property Type As SaleLineType
        Public Property Description As String
        Public Property Account As AccountLink
        Public Property Total As Decimal
        Public Property TotalForeign As Decimal?
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class ProfessionalInvoice
        Inherits InvoiceWithLines(Of ProfessionalInvoiceLine)
    End Class

    Public Class ProfessionalInvoiceLine
        Public Property RowID As Integer
        Public Property Type As SaleLineType
        Public Property Description As String
        Public Property Account As AccountLink
        Public Property Total As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class TimeBillingInvoice
        Inherits InvoiceWithLines(Of TimeBillingInvoiceLine)
    End Class

    Public Class TimeBillingInvoiceLine
        Public Property RowID As Integer
        Public Property Type As SaleLineType
        Public Property Description As String
        Public Property Total As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class MiscellaneousInvoice
        Inherits InvoiceWithLines(Of MiscellaneousInvoiceLine)
    End Class

    Public Class MiscellaneousInvoiceLine
        Public Property RowID As Integer
        Public Property Type As SaleLineType
        Public Property Description As String
        Public Property Account As AccountLink
        Public Property Total As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class Order
        Inherits SupportMulticurrencyEntity
        Public Property Number As String
        Public Property [Date] As Date
        Public Property CustomerPurchaseOrderNumber As String
        Public Property Customer As CardLink
        Public Property PromisedDate As Date?
        Public Property BalanceDueAmount As Decimal
        Public Property BalanceDueAmountForeign As Decimal?
        Public Property Status As SaleStatus
        Public Property Salesperson As EmployeeLink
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
        Public Property LastPaymentDate As Date?
    End Class

    Public Class OrderWithLines(Of T)
        Inherits Order
        Public Property Lines As IList(Of T)
    End Class

    Public Class ItemOrder
        Inherits OrderWithLines(Of ItemOrderLine)
    End Class

    Public Class ItemOrderLine
        Public Property RowID As Integer
        Public Property Type As SaleLineType
        Public Property Description As String
        Public Property Item As ItemLink
        Public Property Location As LocationLink
        Public Property ShipQuantity As Decimal
        Public Property UnitPrice As Decimal
        Public Property UnitPriceForeign As Decimal?
        Public Property DiscountPercent As Decimal
        Public Property Total As Decimal
        Public Property TotalForeign As Decimal?
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class CustomerPayment
        Inherits BaseEntity
        Public Property ReceiptNumber As String
        Public Property [Date] As Date
        Public Property Customer As CardLink
        Public Property Account As AccountLink
        Public Property AmountReceived As Decimal
        Public Property Memo As String
        Public Property Invoices As IList(Of CustomerPaymentLine)
    End Class

    Public Class CustomerPaymentLine
        Public Property RowID As Integer
        Public Property UID As Guid
        Public Property Number As String
        Public Property AmountApplied As Decimal
    End Class

End Namespace
