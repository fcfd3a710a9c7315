' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) base contracts: the company file entry, the paged result
' of a range read, the base entity and link types, and the custom field and list values on cards and items.

Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Namespace MYOB.AccountRight.SDK.Contracts

    Public Class CompanyFile
        Public Property Id As Guid
        Public Property Name As String
        Public Property Uri As Uri
        Public Property Country As String
        Public Property SerialNumber As String
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Contracts.Version2

    Public Class PagedCollection(Of T)
        Public Property Items As T()
        Public Property Count As Long
        Public Property NextPageLink As Uri
    End Class

    Public Class BaseEntity
        Public Property UID As Guid
        Public Property RowVersion As String
    End Class

    Public Class BaseLink
        Public Property UID As Guid
    End Class

    Public Class SupportMulticurrencyEntity
        Inherits BaseEntity
        Public Property ForeignCurrency As CurrencyLink
    End Class

    Public Class CustomField
        Public Property Label As String
        Public Property Value As String
    End Class

    Public Class CustomListValue
        Public Property Label As String
        Public Property Value As String
    End Class

End Namespace
