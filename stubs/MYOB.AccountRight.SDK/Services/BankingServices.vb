' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) banking services; each reads (and some write) its records in the
' local JSON company file.

Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking

Namespace MYOB.AccountRight.SDK.Services.Banking

    Public Class ReceiveMoneyTxnService
        Inherits ReadableRangeService(Of ReceiveMoneyTxn)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class SpendMoneyTxnService
        Inherits ReadableRangeService(Of SpendMoneyTxn)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

End Namespace
