' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) card contracts (customers, suppliers, employees) and card links.

Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Contact

    Public Enum TermsPaymentType
        CashOnDelivery
        PrePaid
        InAGivenNumberOfDays
        OnADayOfTheMonth
        NumberOfDaysAfterEOM
        DayOfMonthAfterEOM
    End Enum

    ' What every card holds.
    Public Class CardBase
        Inherits BaseEntity
        Public Property DisplayID As String
        Public Property CompanyName As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property IsIndividual As Boolean
        Public Property IsActive As Boolean
        Public Property Addresses As IList(Of Address)
        Public Property Notes As String
        Public Property Identifiers As IList(Of Identifier)
        Public Property CustomList1 As CustomListValue
        Public Property CustomList2 As CustomListValue
        Public Property CustomList3 As CustomListValue
        Public Property CustomField1 As CustomField
        Public Property CustomField2 As CustomField
        Public Property CustomField3 As CustomField
        Public Property CurrentBalance As Decimal
    End Class

    Public Class Customer
        Inherits CardBase
        Public Property SellingDetails As CustomerSellingDetails
        Public Property ForeignCurrency As CurrencyLink
    End Class

    Public Class Supplier
        Inherits CardBase
        Public Property BuyingDetails As SupplierBuyingDetails
        Public Property ForeignCurrency As CurrencyLink
    End Class

    Public Class Employee
        Inherits CardBase
    End Class

    Public Class Address
        Public Property Location As Integer
        Public Property Street As String
        Public Property City As String
        Public Property State As String
        Public Property PostCode As String
        Public Property Country As String
        Public Property Phone1 As String
        Public Property Fax As String
        Public Property Email As String
        Public Property Salutation As String
        Public Property ContactName As String
    End Class

    Public Class Identifier
        Public Property Label As String
        Public Property Value As String
    End Class

    Public Class CustomerSellingDetails
        Public Property SalesPerson As EmployeeLink
        Public Property ItemPriceLevel As String
        Public Property TaxIdNumber As String
        Public Property Credit As CustomerCredit
    End Class

    Public Class CustomerCredit
        Public Property Limit As Decimal
        Public Property OnHold As Boolean
    End Class

    Public Class SupplierBuyingDetails
        Public Property Terms As SupplierTerms
    End Class

    Public Class SupplierTerms
        Public Property PaymentIsDue As TermsPaymentType
        Public Property VolumeDiscount As Decimal
    End Class

    Public Class CardLink
        Inherits BaseLink
        Public Property DisplayID As String
        Public Property Name As String
    End Class

    Public Class SupplierLink
        Inherits CardLink
    End Class

    Public Class EmployeeLink
        Inherits CardLink
    End Class

End Namespace
