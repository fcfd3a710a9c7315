' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) sale services; each reads (and some write) its records in the
' local JSON company file.

Imports Newtonsoft.Json.Linq
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale

Namespace MYOB.AccountRight.SDK.Services.Sale

    Public Class ItemInvoiceService
        Inherits MutableRangeService(Of ItemInvoice)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class InvoiceService
        Inherits ReadableRangeService(Of Invoice)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub

        ' Every invoice layout, each record marked with its InvoiceType.
        Friend Overrides Function ReadRecords(ByVal file As StoredCompanyFile) As IEnumerable(Of JObject)
            Dim all As New List(Of JObject)
            For Each kind In {"Item", "Service", "Professional", "TimeBilling", "Miscellaneous"}
                For Each record In file.Records(kind & "Invoice").OfType(Of JObject)()
                    Dim copy = CType(record.DeepClone(), JObject)
                    copy("InvoiceType") = kind
                    all.Add(copy)
                Next
            Next
            Return all
        End Function
    End Class

    ''' <summary>
    ''' Only reads in this stub, unlike the SDK's ServiceInvoiceService, which is a
    ''' MutableRangeService and can also insert, update and delete invoices.
    ''' </summary>
    Public Class ServiceInvoiceService
        Inherits ReadableRangeService(Of ServiceInvoice)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    ''' <summary>
    ''' Only reads in this stub, unlike the SDK's ItemOrderService, which is a MutableRangeService
    ''' and can also insert, update and delete orders.
    ''' </summary>
    Public Class ItemOrderService
        Inherits ReadableRangeService(Of ItemOrder)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class CustomerPaymentService
        Inherits ReadableRangeService(Of CustomerPayment)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class ProfessionalInvoiceService
        Inherits ReadableRangeService(Of ProfessionalInvoice)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class TimeBillingInvoiceService
        Inherits ReadableRangeService(Of TimeBillingInvoice)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class MiscellaneousInvoiceService
        Inherits ReadableRangeService(Of MiscellaneousInvoice)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

End Namespace
