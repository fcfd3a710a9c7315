' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) general ledger contracts (accounts, categories, jobs, tax codes,
' currencies, journals) and their links.

Imports MYOB.AccountRight.SDK.Contracts.Version2

Namespace MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

    Public Enum GSTReportingMethod
        Sale
        Purchase
    End Enum

    Public Enum JournalKind
        General
        Sale
        Purchase
        CashPayment
        CashReceipt
        Inventory
    End Enum

    Public Class AccountLink
        Inherits BaseLink
        Public Property DisplayID As String
        Public Property Name As String
    End Class

    Public Class CategoryLink
        Inherits BaseLink
        Public Property DisplayID As String
        Public Property Name As String
    End Class

    Public Class TaxCodeLink
        Inherits BaseLink
        Public Property Code As String
    End Class

    Public Class CurrencyLink
        Inherits BaseLink
        Public Property Code As String
        Public Property CurrencyName As String
    End Class

    Public Class JobLink
        Inherits BaseLink
        Public Property Number As String
        Public Property Name As String
    End Class

    ''' <summary>
    ''' The SDK's Account also exposes the account's classification and type; this stub has neither,
    ''' so code that groups or filters accounts by them cannot be run against it.
    ''' </summary>
    Public Class Account
        Inherits BaseEntity
        Public Property DisplayID As String
        Public Property Name As String
        Public Property Description As String
        Public Property IsHeader As Boolean
        Public Property Level As Integer
        Public Property OpeningBalance As Decimal
        Public Property ParentAccount As AccountLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class Category
        Inherits BaseEntity
        Public Property DisplayID As String
        Public Property Name As String
        Public Property Description As String
        Public Property IsActive As Boolean
    End Class

    Public Class Job
        Inherits BaseEntity
        Public Property Number As String
        Public Property Name As String
        Public Property Description As String
        Public Property IsHeader As Boolean
        Public Property IsActive As Boolean
        Public Property StartDate As Date?
        Public Property Manager As String
    End Class

    Public Class TaxCode
        Inherits BaseEntity
        Public Property Code As String
        Public Property Description As String
        Public Property Rate As Decimal
        Public Property TaxCollectedAccount As AccountLink
        Public Property TaxPaidAccount As AccountLink
    End Class

    Public Class Currency
        Inherits BaseEntity
        Public Property Code As String
        Public Property CurrencyName As String
        Public Property ExchangeRate As Decimal
        Public Property CurrencySymbol As String
    End Class

    Public Class GeneralJournal
        Inherits BaseEntity
        Public Property DisplayID As String
        Public Property DateOccurred As Date
        Public Property IsTaxInclusive As Boolean
        Public Property Memo As String
        Public Property GSTReportingMethod As GSTReportingMethod
        Public Property Category As CategoryLink
        Public Property Lines As IList(Of GeneralJournalLine)
    End Class

    Public Class GeneralJournalLine
        Public Property RowID As Integer
        Public Property Account As AccountLink
        Public Property Job As JobLink
        Public Property Memo As String
        Public Property TaxCode As TaxCodeLink
        Public Property Amount As Decimal
        Public Property IsCredit As Boolean
        Public Property TaxAmount As Decimal
    End Class

    Public Class JournalTransaction
        Inherits BaseEntity
        Public Property DisplayID As String
        Public Property JournalType As JournalKind
        Public Property SourceTransaction As SourceTransaction
        Public Property DateOccurred As Date
        Public Property Lines As IList(Of JournalTransactionLine)
    End Class

    Public Class SourceTransaction
        Public Property UID As Guid
        Public Property TransactionType As String
    End Class

    Public Class JournalTransactionLine
        Public Property Account As AccountLink
        Public Property Job As JobLink
        Public Property Amount As Decimal
        Public Property IsCredit As Boolean
    End Class

End Namespace
