' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) purchase services; each reads (and some write) its records in the
' local JSON company file.

Imports Newtonsoft.Json.Linq
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase

Namespace MYOB.AccountRight.SDK.Services.Purchase

    Public Class BillService
        Inherits ReadableRangeService(Of Bill)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub

        ' Every bill layout, each record marked with its BillType.
        Friend Overrides Function ReadRecords(ByVal file As StoredCompanyFile) As IEnumerable(Of JObject)
            Dim all As New List(Of JObject)
            For Each kind In {"Item", "Service", "Professional", "Miscellaneous"}
                For Each record In file.Records(kind & "Bill").OfType(Of JObject)()
                    Dim copy = CType(record.DeepClone(), JObject)
                    copy("BillType") = kind
                    all.Add(copy)
                Next
            Next
            Return all
        End Function
    End Class

    Public Class ItemBillService
        Inherits MutableRangeService(Of ItemBill)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class ServiceBillService
        Inherits MutableRangeService(Of ServiceBill)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    ''' <summary>
    ''' Only reads in this stub, unlike the SDK's ProfessionalBillService, which is a
    ''' MutableRangeService and can also insert, update and delete bills.
    ''' </summary>
    Public Class ProfessionalBillService
        Inherits ReadableRangeService(Of ProfessionalBill)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    ''' <summary>
    ''' Only reads in this stub, unlike the SDK's MiscellaneousBillService, which is a
    ''' MutableRangeService and can also insert, update and delete bills.
    ''' </summary>
    Public Class MiscellaneousBillService
        Inherits ReadableRangeService(Of MiscellaneousBill)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class ItemPurchaseOrderService
        Inherits MutableRangeService(Of ItemPurchaseOrder)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class SupplierPaymentService
        Inherits ReadableRangeService(Of SupplierPayment)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

End Namespace
