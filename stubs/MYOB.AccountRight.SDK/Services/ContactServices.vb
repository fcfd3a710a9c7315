' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) card services; each reads (and some write) its records in the
' local JSON company file.

Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact

Namespace MYOB.AccountRight.SDK.Services.Contact

    Public Class CustomerService
        Inherits ReadableRangeService(Of Customer)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class SupplierService
        Inherits ReadableRangeService(Of Supplier)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class EmployeeService
        Inherits ReadableRangeService(Of Employee)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

End Namespace
