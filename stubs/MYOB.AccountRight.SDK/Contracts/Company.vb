' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) company contracts (custom lists, company information).

Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Company

    Public Enum CustomListKind
        Item
        Customer
        Supplier
        Employee
        Personal
    End Enum

    Public Class CustomList
        Inherits BaseEntity
        Public Property ListIndex As Integer
        Public Property ListName As String
        Public Property ListType As CustomListKind
        Public Property Values As IList(Of CustomListEntry)
    End Class

    Public Class CustomListEntry
        Public Property Value As String
    End Class

    Public Class CompanyInformation
        Public Property CompanyName As String
        Public Property Address As String
        Public Property PhoneNumber As String
        Public Property FaxNumber As String
        Public Property EmailAddress As String
        Public Property SerialNumber As String
        Public Property Country As String
        Public Property UseCategories As Boolean
        Public Property UseMultiCurrency As Boolean
        Public Property ReceivablesAccount As AccountLink
        Public Property ReceivablesFreightAccount As AccountLink
        Public Property PayablesAccount As AccountLink
        Public Property PayablesFreightAccount As AccountLink
    End Class

End Namespace
