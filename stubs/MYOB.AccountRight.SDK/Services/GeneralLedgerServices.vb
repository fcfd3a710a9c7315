' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) general ledger services; each reads (and some write) its records in the
' local JSON company file.

Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Namespace MYOB.AccountRight.SDK.Services.GeneralLedger

    Public Class AccountService
        Inherits ReadableRangeService(Of Account)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class CategoryService
        Inherits ReadableRangeService(Of Category)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class JobService
        Inherits ReadableRangeService(Of Job)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class TaxCodeService
        Inherits ReadableRangeService(Of TaxCode)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class CurrencyService
        Inherits ReadableRangeService(Of Currency)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class GeneralJournalService
        Inherits ReadableRangeService(Of GeneralJournal)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

    Public Class JournalTransactionService
        Inherits ReadableRangeService(Of JournalTransaction)

        Public Sub New(ByVal config As ApiConfiguration, Optional ByVal webRequestFactory As Object = Nothing, Optional ByVal keyService As IOAuthKeyService = Nothing)
            MyBase.New(config, webRequestFactory, keyService)
        End Sub
    End Class

End Namespace
