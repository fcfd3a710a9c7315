' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) inventory services; each reads (and some write) its records in the
' local JSON company file.

Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory

Namespace MYOB.AccountRight.SDK.Services.Inventory

    ''' <summary>
    ''' Only reads in this stub, unlike the SDK's ItemService, which is a MutableRangeService and
    ''' can also insert, update and delete items.
    ''' </summary>
    Public Class ItemService
        Inherits ReadableRangeService(Of Item)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class LocationService
        Inherits ReadableRangeService(Of Location)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class InventoryAdjustmentService
        Inherits MutableRangeService(Of InventoryAdjustment)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class ItemPriceMatrixService
        Inherits ReadableRangeService(Of ItemPriceMatrix)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class InventoryBuildService
        Inherits ReadableRangeService(Of InventoryBuild)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

End Namespace
