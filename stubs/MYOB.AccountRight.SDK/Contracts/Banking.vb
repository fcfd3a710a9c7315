' Stands in for the accounting SDK's (MYOB.AccountRight.SDK) banking contracts (receive money, spend money).

Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Namespace MYOB.AccountRight.SDK.Contracts.Version2.Banking

    Public Class ReceiveMoneyTxn
        Inherits BaseEntity
        Public Property ReceiptNumber As String
        Public Property [Date] As Date
        Public Property Account As AccountLink
        Public Property Contact As CardLink
        Public Property AmountReceived As Decimal?
        Public Property IsTaxInclusive As Boolean
        Public Property Memo As String
        Public Property Category As CategoryLink
        Public Property Lines As IList(Of ReceiveMoneyTxnLine)
    End Class

    Public Class ReceiveMoneyTxnLine
        Public Property RowID As Integer
        Public Property Account As AccountLink
        Public Property Amount As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

    Public Class SpendMoneyTxn
        Inherits BaseEntity
        Public Property PaymentNumber As String
        Public Property [Date] As Date
        Public Property Account As AccountLink
        Public Property Contact As CardLink
        Public Property AmountPaid As Decimal
        Public Property IsTaxInclusive As Boolean
        Public Property Memo As String
        Public Property Category As CategoryLink
        Public Property Lines As IList(Of SpendMoneyTxnLine)
    End Class

    Public Class SpendMoneyTxnLine
        Public Property RowID As Integer
        Public Property Account As AccountLink
        Public Property Amount As Decimal
        Public Property Job As JobLink
        Public Property TaxCode As TaxCodeLink
    End Class

End Namespace
