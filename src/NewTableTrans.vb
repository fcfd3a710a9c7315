' Reads transactions from an MYOB AccountRight company file through the SDK and adds them into
' per-account report arrays. ReadAPITableTrans calls a fixed series of source readers, choosing
' the series by CashBasis, and advances one shared progress bar after each reader.
' ReadAPIJournalTransactions fetches every page of journal transactions for a date filter and then
' posts each qualifying line through UpdateAccountActuals. UpdateAccountActuals tests the line's
' date against period, year-to-date and annual windows and adds the amount at the slot that
' New_FindArrayPosition finds or creates. Progress, Okay, TotRptSub, MaxRptSub, AcSub and N are
' shared state that these routines read and overwrite.
Option Strict Off
Option Explicit On

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchases
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.Generic
Imports MYOB.AccountRight.SDK.Services.Inventory

Partial Module NewTableTrans

  Dim TranInv_GSTAmt() As Decimal
  Dim TranInv_JobCode() As String

  Dim TranInc_Amt() As Decimal
  Dim TranInc_ItemUID() As String
  Dim TranInc_Code() As String
  Dim TranInc_GSTAmt() As Decimal
  Dim TranInc_JobCode() As String

  Dim TranCOS_Amt() As Decimal
  Dim TranCOS_ItemUID() As String
  Dim TranCOS_Code() As String
  Dim TranCOS_GSTAmt() As Decimal
  Dim TranCOS_JobCode() As String

  Dim AmountApplied As Decimal
  Dim BSAccountUID As String
  Dim BSAmt As Decimal

  Dim CanConvert As Short
  Dim CreditEntry As Short
  Dim DebitEntry As Short
  Dim DontAddJob As Boolean
  Dim FromCustPayment As Boolean
  Dim FromSupplPayment As Boolean
  Dim GotCOSValue As Boolean
  Dim GotIncValue As Boolean
  Dim GotInvValue As Boolean

  Dim iCount As Short
  Dim ItemisCOS As Short
  Dim LinesPosted As Short
  Dim MaxSrcSub As Short
  Dim MaxIncTrnSub As Short
  Dim MaxCOSTrnSub As Short
  Dim OpBalOkay As Short
  Dim PerCentPaid As Double
  Dim Update As Short

  Dim sChqFlag As String
  Dim sGSTAcType As String
  Dim sSrcRef As String
  Dim XAmtApplied As Decimal
  Dim XAmountpaid As Decimal
  Dim XAmtExcl As Decimal
  Dim XAmtPaid As Decimal
  Dim XAmtReceived As Decimal
  Dim XJobCatID As Integer
  Dim XLastID As Integer
  Dim XPurchID As Integer
  Dim XPurchaseID As Integer
  Dim XRcvdID As Integer
  Dim XSPID As Integer
  Dim XStatusID As String
  Dim XTax As Decimal
  Dim XTrnAcID As Integer
  Dim XInvAmt As Decimal
  Dim XIncAmt As Decimal
  Dim XCOSAmt As Decimal

  ''' <summary>
  ''' Passes the arrays on ByRef, so any ReDim Preserve made further down reaches the caller's
  ''' variables.
  ''' </summary>
  Public Sub ReadAPIJournalTrans(ByRef RptLastMth() As Decimal, ByRef RptLastYtd() As Decimal, ByRef RptLastAnn() As Decimal, ByRef RptActPd() As Decimal, ByRef RptActYtd() As Decimal, ByRef RptAct12Mths(,) As Decimal)
    ReadAPIJournalTransactions(RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths)
  End Sub

  ''' <summary>
  ''' Items, tax codes and linked accounts are each loaded only when their flag shows they have not
  ''' been read yet. An escape press during the item read ends the sub before any transaction reader
  ''' runs.
  ''' </summary>
  Public Sub ReadAPITableTrans(ByRef TotArySub As Integer)

    AllCommonStuff.InventoryOnly = False
    If Not AllCommonStuff.FullItemsHaveBeenRead Then
      ReadItemsByID(AllCommonStuff.MaxItemSub, AllCommonStuff.TotItemSub)
    End If

    If EscapeKeyPressed Then Exit Sub
    If Not TaxCodesRead Then ReadTaxCodes(TotLinkedTaxSub)
    If Not LinkedAccountsRead Then
      ReadLinkedAccounts()
    End If

    ' This is a string comparison, so an empty sFirstDigit or any value that sorts below "1" is
    ' raised to "1".
    If sFirstDigit < "1" Then sFirstDigit = "1"
    TargetTable = "INV"

    DontAddJob = False
    ' The accrual path calls 16 readers, and the bar maximum of 16 matches that count. TotArySub,
    ' MaxArySub and XSourceUID are reset first so every run starts from zero. The invoice readers
    ' are given XSourceUID.
    If Not CashBasis Then
      Progress.PBar.Maximum = 16
      Progress.Show()
      ProgressShowing = True
      RecCount = 0
      iCount = 0
      TotArySub = 0
      MaxArySub = 0
      XSourceUID = ""

      ReadGeneralJournal()                   'AC Only but not Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      ' DoEvents lets the progress form repaint between readers, which can take a long time.
      System.Windows.Forms.Application.DoEvents()

      ReadSpendMoney()                       'AP & Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadReceiveMoney()                     'AR & Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadTransferMoney()                    'AP, AR & Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSaleServiceInvoices(XSourceUID)            'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSaleItemInvoices(XSourceUID)               'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSaleProfessionalInvoices(XSourceUID)    'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSaleTimeBillingInvoices(XSourceUID)     'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSaleMiscellaneousInvoices(XSourceUID)    'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadPurchServiceInvoices(XSourceUID)         'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadPurchItemInvoices(XSourceUID)            'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadPurchProfessionalInvoices(XSourceUID)    'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadPurchMiscellaneousInvoices(XSourceUID)   'AC Only by accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSupplierPayments()                      'Cash only
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadCustomerPayments()                      'Cash only
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadInventoryAdjustment()                   'Cash & Accrual
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ' The form is closed before the cash block below can open it again.
      If ProgressShowing Then
        Progress.Hide()
        Progress.Close()
        ProgressShowing = False
      End If
    End If

    ' CashBasis is tested again on its own rather than through Else. The cash path calls five
    ' readers, plus the general journal when IncludeJournals is set, which is why the maximum is 6
    ' or 5. Customer payments are read before supplier payments here, the reverse of the accrual
    ' order.
    If CashBasis Then
      If IncludeJournals Then
        Progress.PBar.Maximum = 6
      Else
        Progress.PBar.Maximum = 5
      End If
      Progress.Show()
      ProgressShowing = True
      iCount = 0
      TotArySub = 0
      MaxArySub = 0
      XSourceUID = ""
      N = TotRptSub

      If IncludeJournals Then
        ReadGeneralJournal()                   'AC Only but not Cash
        iCount = iCount + 1
        Progress.PBar.Value = iCount
        System.Windows.Forms.Application.DoEvents()
      End If

      ReadSpendMoney()                       'AP & Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadReceiveMoney()                     'AR & Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadTransferMoney()                    'AP, AR & Cash
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadCustomerPayments()                      'Cash only
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      ReadSupplierPayments()                      'Cash only
      iCount = iCount + 1
      Progress.PBar.Value = iCount
      System.Windows.Forms.Application.DoEvents()

      If ProgressShowing Then
        Progress.Hide()
        Progress.Close()
        ProgressShowing = False
      End If
    End If

    ' When the array type is "A", the caller's total becomes the report-slot count the readers
    ' left in TotRptSub.
    If sArrayType = "A" Then TotArySub = TotRptSub

    APITableTransRead = True
  End Sub

  ''' <summary>
  ''' Works in two phases: every page is gathered into one Collection first, then each transaction
  ''' is posted. Okay comes back True only if at least one line passed the balance-sheet or
  ''' profit-and-loss filter.
  ''' </summary>
  Public Sub ReadAPIJournalTransactions(ByRef RptLastMth() As Decimal, ByRef RptLastYtd() As Decimal, ByRef RptLastAnn() As Decimal, ByRef RptActPd() As Decimal, ByRef RptActYtd() As Decimal, ByRef RptAct12Mths(,) As Decimal)
    Dim JnlLinesFound As Short

    ReadingDBase.Msg.Text = "Requesting transactions ..."
    ReadingDBase.Show()

    ' authentication set-up info:
    Dim transactionsService As New JournalTransactionService(APIConfig, Nothing, APITokens)
    Dim pagedTransactions As PagedCollection(Of JournalTransaction)

    Dim aTransaction As New JournalTransaction
    Dim aTransactionColl As New Collection

    Dim iLineNbr As Short


    Try
      ' OData filter on DateOccurred. It uses "lt" the day after the end date so that times on the
      ' last day are still included; for example, an end of the 30th is sent as "lt" the 31st's
      ' successor day.
      sX = "?$filter=DateOccurred ge datetime'" & sAPIFromDate & "' and DateOccurred lt datetime'" & sAPIToDatePlusOne & "'"
      pagedTransactions = transactionsService.GetRange(APIDataFile, sX, APICredentials)

      For Each aTransaction In pagedTransactions.Items
        aTransactionColl.Add(aTransaction)
      Next

      ' Follows NextPageLink until it is Nothing, passing each link's query back to GetRange for
      ' the next page.
      While pagedTransactions.NextPageLink IsNot Nothing
        pagedTransactions = transactionsService.GetRange(APIDataFile, pagedTransactions.NextPageLink.Query, APICredentials)
        RecCount = 0

        For Each aTransaction In pagedTransactions.Items
          aTransactionColl.Add(aTransaction)
        Next

        If ProgressShowing Then
          Progress.Hide()
          Progress.Close()
          ProgressShowing = False
        End If
      End While

    Catch exc As Exception
      ' Any failure during fetching, whether network, authentication or filter, is reported as "No
      ' transactions found". Okay is set False so the caller can tell.
      ReadingDBase.Close()
      sX = "No transactions found"
      iMsgR = MsgBox(sX)
      ReadingDBase.Close()
      Okay = False
      Exit Sub

    End Try

    iMth = 0
    iLineNbr = 0

    For Each aTransaction In aTransactionColl

      ' The progress bar is set up on the first transaction only. Its maximum of count + 1 keeps
      ' the last increment within range.
      If iLineNbr = 0 Then
        ReadingDBase.Close()
        Progress.PBar.Minimum = 0
        Progress.PBar.Maximum = aTransactionColl.Count + 1
        Progress.Show()
        Progress.Text = "Reading transactions ..."
        ProgressShowing = True
        ' The interval is based on the count of the last page fetched, not on the whole
        ' collection, and is never allowed below 1.
        EventInterval = Int(pagedTransactions.Count / EventItems)
        If EventInterval < 1 Then EventInterval = 1
      End If

      N = pagedTransactions.Items.Count()
      sCrtAcCode = ""

      ' With Option Strict Off, the DateOccurred value is turned into text using the current
      ' culture, so the first ten characters are the date part in dd/mm/yyyy or mm/dd/yyyy form.
      sXDatePaid = Left(aTransaction.DateOccurred, 10)
      sXDate = sXDatePaid
      ' This reorders the first ten characters into yyyymmdd, for comparison with sFromYMD and
      ' sToYMD. DMY takes dd/mm/yyyy, and any other format takes mm/dd/yyyy.
      If WinDateFormat = "DMY" Then
        sXDateYMD = Mid(sXDatePaid, 7, 4) & Mid(sXDatePaid, 4, 2) & Mid(sXDatePaid, 1, 2)
      Else
        sXDateYMD = Mid(sXDatePaid, 7, 4) & Mid(sXDatePaid, 1, 2) & Mid(sXDatePaid, 4, 2)
      End If
      sXRef = aTransaction.DisplayID
      GSTAccount = 0

      sJournalType = aTransaction.JournalType.ToString
      ' When a journal has no SourceTransaction, the access throws. The type and UID are then left
      ' blank and ConvertAPIJournalTypeID receives an empty transaction type.
      Try
        sTransType = aTransaction.SourceTransaction.TransactionType.ToString
        XSourceUID = aTransaction.SourceTransaction.UID.ToString
      Catch ex As Exception
        sTransType = ""
        XSourceUID = ""
      End Try
      ConvertAPIJournalTypeID(sJournalType, sTransType, sXTypeID)

      ' Both sides are yyyymmdd strings, so a plain string comparison orders them by date. The
      ' range comes from sFromYMD and sToYMD rather than the API filter dates.
      If sXDateYMD >= sFromYMD And sXDateYMD <= sToYMD Then
        For JnlRecNbr = 0 To aTransaction.Lines.Count - 1 Step +1

          Okay = True
          sXSrc = sXTypeID
          XGSTAmt = 0
          sCrtAcCode = aTransaction.Lines(JnlRecNbr).Account.DisplayID
          sCrtLD = Left(sCrtAcCode, 1)
          ' Filters on the first character of the account code. "B" keeps codes starting at "3" or
          ' below, and "P" keeps "4" and above; for example, code 4-1000 is dropped under "B" and
          ' kept under "P".
          If BPFlag = "B" And sCrtLD > "3" Then Okay = False
          If BPFlag = "P" And sCrtLD < "4" Then Okay = False

          If Okay Then
            ' JnlLinesFound is a Short, so True is stored as -1, which still tests as nonzero at
            ' the end.
            JnlLinesFound = True
            XAmt = aTransaction.Lines(JnlRecNbr).Amount
            ' Credits are negated, so debits post as positive and credits as negative before the
            ' sign rule in UpdateAccountActuals is applied.
            If aTransaction.Lines(JnlRecNbr).IsCredit Then
              IsCreditValue = True
              XAmt = -XAmt
            End If

            If Okay And XAmt <> 0 Then
              UpdateAccountActuals(sCrtAcCode, XAmt, sXDate, sStartYMD, sQtrFromYMD, sToYMD, sEndYMD, RptLastMth, RptLastYtd, RptLastAnn, RptActPd, RptActYtd, RptAct12Mths)
            End If
          End If

        Next JnlRecNbr
      End If

      iLineNbr = iLineNbr + 1
      Progress.PBar.Value = iLineNbr
      System.Windows.Forms.Application.DoEvents()

      ' Escape stops the loop after the current transaction has been posted. The sub then returns
      ' before Okay is recomputed.
      If EscapeKeyPressed Then Exit For

    Next

    If ProgressShowing Then
      Progress.Hide()
      Progress.Close()
      ProgressShowing = False
    End If
    If EscapeKeyPressed Then Exit Sub

    ReadingDBase.Close()
    If JnlLinesFound Then
      Okay = True
    Else
      Okay = False
    End If

  End Sub

  ''' <summary>
  ''' Rounds the amount to two places and rebuilds the date as yyyymmdd. It then sets up to three
  ''' window flags, with -1 meaning true, and adds the amount to each array whose window matches.
  ''' </summary>
  Public Sub UpdateAccountActuals(ByRef sCrtAcCode As String, ByRef XAmt As Decimal, ByRef sXDate As String, ByRef sStartYMD As String, ByRef sQtrFromYMD As String, ByRef sToYMD As String, ByRef sEndYMD As String, ByRef RptLastMth() As Decimal, ByRef RptLastYtd() As Decimal, ByRef RptLastAnn() As Decimal, ByRef RptActPd() As Decimal, ByRef RptActYtd() As Decimal, ByRef RptAct12Mths(,) As Decimal)
    sX = sCrtAcCode
    Call Roundup(XAmt, 2)
    sX = sXDate
    If WinDateFormat = "DMY" Then
      sXThisDate = Mid(sX, 7, 4) & Mid(sX, 4, 2) & Left(sX, 2)
    Else
      sXThisDate = Mid(sX, 7, 4) & Mid(sX, 1, 2) & Mid(sX, 4, 2)
    End If
    PdOkay = 0
    YtdOkay = 0
    AnnOkay = 0

    ' With a quarter start, any month from the quarter's month through the To month counts as the
    ' period; for example, start month yyyy04 and To month yyyy06 accept months 04 to 06. Without
    ' a quarter start, only the To month counts.
    If sQtrFromYMD <> "" Then
      If Left(sXThisDate, 6) >= Left(sQtrFromYMD, 6) And Left(sXThisDate, 6) <= Left(sToYMD, 6) Then PdOkay = -1
    Else
      If Left(sXThisDate, 6) = Left(sToYMD, 6) Then PdOkay = -1
    End If

    If sXThisDate >= sStartYMD And sXThisDate <= sToYMD Then YtdOkay = -1

    ' The annual window, which runs through sEndYMD, is used only when last year's actuals are
    ' being gathered.
    If GetActualsforLastYear Then
      If sXThisDate >= sStartYMD And sXThisDate <= sEndYMD Then AnnOkay = -1
    End If

    ' The flags are Shorts of 0 or -1, so Or works bitwise and is true when any window matched.
    If XAmt <> 0 And (PdOkay Or YtdOkay Or AnnOkay) Then

      FindAccountFromCode(sCrtAcCode, sCrtAcName)
      ' An account code that FindAccountFromCode cannot resolve leaves AcSub below 1, and the line
      ' is skipped.
      If AcSub < 1 Or sCrtAcCode = "" Then GoTo SkipAccount
      sCrtLD = Left(sCrtAcCode, 1)
      If sCrtLD < "4" And BPFlag = "P" Then
        If sCrtAcCode = "" Then GoTo SkipAccount
      End If

      New_FindArrayPosition(AcSub, RptAcSub, RptSub, TotRptSub)
      sCrtLD = Left(AcCode(AcSub), 1)
      ' Codes starting with 2, 3, 4 or 8 have their sign reversed. For example, a credit of 100 to
      ' a 4-series account arrives as -100 and is added as +100.
      If sCrtLD = "2" Or sCrtLD = "3" Or sCrtLD = "4" Or sCrtLD = "8" Then
        XAmt = -XAmt
      End If

      If GetActualsforLastYear Then
        ' Slots can pass an array's bound after New_FindArrayPosition raises MaxRptSub, so the
        ' arrays are grown to that size first.
        If RptSub > UBound(RptLastMth) Then
          ReDim Preserve RptLastMth(MaxRptSub)
          ReDim Preserve RptLastYtd(MaxRptSub)
          ReDim Preserve RptLastAnn(MaxRptSub)
        End If
        If PdOkay Then RptLastMth(RptSub) += XAmt
        If YtdOkay Then RptLastYtd(RptSub) += XAmt
        If AnnOkay Then RptLastAnn(RptSub) += XAmt
      Else
        ' Characters 5–6 of yyyymmdd give the calendar month, 1 to 12; for example, "07" selects
        ' row 7 of RptAct12Mths.
        N = Val(Mid(sXThisDate, 5, 2))
        If RptSub > UBound(RptActPd) Then
          ReDim Preserve RptActPd(MaxRptSub)
          ReDim Preserve RptActYtd(MaxRptSub)
          ' ReDim Preserve can resize only the last dimension, so the month dimension is kept and
          ' only the slot dimension grows.
          ReDim Preserve RptAct12Mths(UBound(RptAct12Mths, 1), MaxRptSub)
        End If
        RptAct12Mths(N, RptSub) += XAmt
        If PdOkay Then RptActPd(RptSub) += XAmt
        If YtdOkay Then RptActYtd(RptSub) += XAmt
      End If
    End If
SkipAccount:
  End Sub

  ''' <summary>
  ''' Searches slots 1..TotRptSub for AcSub, leaving slot 0 unused as the "not found" marker. A
  ''' lookup that throws counts as no match, and the search carries on.
  ''' </summary>
  Public Sub New_FindArrayPosition(ByRef AcSub As Short, ByRef RptAcSub() As Short, ByRef RptSub As Short, ByRef TotRptSub As Short)
    RptSub = 0
    For I = 1 To TotRptSub
      Try
        If RptAcSub(I) = AcSub Then
          RptSub = I
          Exit For
        End If
      Catch ex As Exception
        RptSub = 0
      End Try
    Next I

    ' Appends a new slot and grows RptAcSub in steps of 200. For example, with TotRptSub at 200
    ' and MaxRptSub at 200, the new slot is 201 and the array is resized to 400.
    If RptSub = 0 Then
      TotRptSub = TotRptSub + 1
      If TotRptSub > MaxRptSub Then
        MaxRptSub = MaxRptSub + 200
        ReDim Preserve RptAcSub(MaxRptSub)
      End If
      RptSub = TotRptSub
      RptAcSub(RptSub) = AcSub
    End If
  End Sub

End Module
