' The transaction arrays of NewTableTrans: the rows UpdateTransActuals builds, the report columns
' that UpdateAccountActuals and UpdateTransActuals add to, and the per-line values of a
' spend or receive money entry.

Partial Module NewTableTrans

    ' Transaction rows (UpdateTransActuals)
    Public AryAcSub() As Short
    Public AryCardUID(), AryAcSrcID(), AryRef(), ArySrc(), AryDate(), AryDatePaid(), AryMemo(), AryLineMemo() As String
    Public AryGSTCode(), AryGSTCheque(), AryIsCredit(), AryItemUID(), AryCatgyUID(), AryCatgyCode() As String
    Public AryJobUID(), AryJobCode(), AryTaxCode(), AryTaxReportingMthd(), AryCurrencyUID() As String
    Public AryInvAmt(), AryAmtAlloc(), AryGSTAmt(), AryAmtPaid(), AryPrePeriod() As Decimal
    Public AryGJSignChanged() As Boolean

    ' Report columns by account
    Public RptAcSub() As Short
    Public RptLastMth(), RptLastYtd(), RptLastAnn(), RptActPd(), RptActYtd(), RptBgtTot() As Decimal
    Public RptAct12Mths(,) As Decimal

    ' The split of each line of a spend or receive money entry (GLD_GetValuesForThisLine)
    Public TrnInclValue(), TrnExclValue(), TrnGSTValue() As Decimal
    Public TrnLineVal(,) As Decimal
    Public TrnTotal4Digs As Decimal
    Public TotalIsInclusive As Boolean

End Module
