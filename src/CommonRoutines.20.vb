' Pulls purchase bills and item sale orders for the date window from an AccountRight company file
' through the MYOB SDK, and loads them into module-level arrays that the rest of CommonRoutines
' shares. Both routines follow the same path: show the ReadingDBase form, page through GetRange
' results into a Collection by following NextPageLink, then walk that collection behind the
' Progress bar. They rely on sAPIFromDate, sAPIToDatePlusOne, APIConfig, APITokens, APICredentials
' and APIDataFile being set first, and on BinarySearch returning a subscript below 1 when a UID is
' not found. If a request fails, they show a message, set Okay to False and return.
Imports System
Imports System.IO

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Model
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Banking

Imports System.Data.OleDb              'for SQL

Partial Module CommonRoutines

#Region "Read Simple Purchase Data File --------------------------------"

    ''' <summary>
    ''' Fills the eleven parallel SmplPurch arrays with one entry per bill whose supplier is known,
    ''' holding local and foreign net goods value, currency code and exchange rate. TotArySub ends
    ''' as the count of entries stored.
    ''' </summary>
    Public Sub ReadSimpleSupplierPurchases()

        ' Capacity starts at zero, so the first stored bill grows the arrays to 500. Slot 0 is
        ' never written, because TotArySub is incremented before each store.
        MaxArySub = 0               ' start with a small array
        TotArySub = 0

        ReDim SmplPurchJobSub(MaxArySub)
        ReDim SmplPurchAcSub(MaxArySub)
        ReDim SmplPurchCardSub(MaxArySub)
        ReDim SmplPurchSrc(MaxArySub)
        ReDim SmplPurchDate(MaxArySub)
        ReDim SmplPurchRef(MaxArySub)
        ReDim SmplPurchMemo(MaxArySub)
        ReDim SmplPurchLocalAmount(MaxArySub)
        ReDim SmplPurchForeignAmount(MaxArySub)
        ReDim SmplPurchCurrCode(MaxArySub)
        ReDim SmplPurchCurrRate(MaxArySub)

        Dim aPages As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Purchase.Bill)
        Dim aSerE As BillService = New BillService(APIConfig, Nothing, APITokens)
        Dim aColl As Collection = New Collection
        Dim aCrd As MYOB.AccountRight.SDK.Contracts.Version2.Purchase.Bill = New MYOB.AccountRight.SDK.Contracts.Version2.Purchase.Bill

        ReadingDBase.Msg.Text = "Requesting Purchase Bills ..."
        ReadingDBase.Show()
        RecCount = 0

        Try
            ' Date ge From and lt the day after To, so bills dated on the To day are included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            aPages = aSerE.GetRange(APIDataFile, sX, APICredentials)

            For Each aCrd In aPages.Items
                aColl.Add(aCrd)
            Next

            ' Every page is gathered before any is processed, so aColl.Count can set the progress
            ' bar maximum.
            While Not (aPages.NextPageLink Is Nothing)
                aPages = aSerE.GetRange(APIDataFile, aPages.NextPageLink.Query, APICredentials)
                For Each aCrd In aPages.Items
                    aColl.Add(aCrd)
                Next
            End While

        Catch ex As Exception
            ' Any exception while paging drops the pages already gathered and ends the routine.
            ReadingDBase.Close()
            sX = "No Purchase Bills found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each aCrd In aColl
            ' The progress bar replaces the waiting form on the first bill only.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = aColl.Count
                Progress.Text = "Reading Purchase Bills ..."
                Progress.Show()
                ProgressShowing = True
            End If

            XCardUID = aCrd.Supplier.UID.ToString()
            CardSub = BinarySearch(ArySupplUID, XCardUID, TotSupplSub)
            ' Bills from suppliers missing from ArySupplUID are not stored but still advance
            ' RecCount, so the bar still reaches its maximum.
            If CardSub < 1 Then GoTo BypassCrd

            sXSrc = "PJS"
            sXDate = Left((aCrd.Date), 10)
            sXRef = aCrd.Number                     ' invoice number
            sXComment = aCrd.Comment                ' comment
            sXMemo = aCrd.JournalMemo               ' journal memo
            sXStatus = aCrd.Status.ToString()        ' status
            JobSub = 0                              ' no job code here

            TotV = aCrd.TotalAmount                 ' incl Tax & Freight
            ' A missing tax or freight value throws here and is treated as zero.
            Try
                XTotalTax = aCrd.TotalTax           ' Total Tax Amount
            Catch ex As Exception
                XTotalTax = 0
            End Try
            Try
                XFreight = aCrd.Freight.Value       ' Total Freight Amount
            Catch ex As Exception
                XFreight = 0
            End Try

            ' Example: TotalAmount 115, tax 15, freight 10 gives XTotalLines 100 and AmtV 90.
            XTotalLines = TotV - XTotalTax  ' get incl freight value
            AmtV = TotV - XTotalTax - XFreight      ' nett Value of goods supplied (local currency)

            ' get foreign amount
            Try
                ' A bill with no ForeignCurrency throws here, and the outer Catch then treats the
                ' bill as home currency.
                sCrtForeignCode = aCrd.ForeignCurrency.Code
                Try
                    XExchRate = aCrd.CurrencyExchangeRate.Value     ' bill exchange rate
                Catch ex As Exception
                    XExchRate = 0
                End Try
                Try
                    TotForeignV = aCrd.TotalAmountForeign.Value        ' incl Tax & Freight
                Catch ex As Exception
                    TotForeignV = 0
                End Try
                Try
                    XTotalTaxForeign = aCrd.TotalTaxForeign.Value   ' Total Tax in foreign amount
                Catch ex As Exception
                    XTotalTaxForeign = 0
                End Try
                Try
                    XFreightForeign = aCrd.FreightForeign.Value     ' Total Freight Amount
                Catch ex As Exception
                    XFreightForeign = 0
                End Try

                ' ForeignV = nett Value of goods supplied (foreign currency)
                ForeignV = TotForeignV - XTotalTaxForeign - XFreightForeign
            Catch ex As Exception  ' no foreign currency data
                XExchRate = 1
                ' Home-currency bills get rate 1, the code AUD or NZD from UserCountry, and a
                ' foreign amount equal to the local one.
                If UserCountry = "AU" Then sCrtForeignCode = "AUD" Else sCrtForeignCode = "NZD"
                ForeignV = AmtV
            End Try

            ' A missing rate, stored as 0, becomes 1 so that the local and foreign amounts read as
            ' the same currency.
            If XExchRate = 0 Then XExchRate = 1     ' local = foreign

            TotArySub = TotArySub + 1
            ' All eleven arrays must grow together to stay parallel. Preserve keeps the entries
            ' already stored.
            If TotArySub > MaxArySub Then           ' only increase by 500 if not big enough
                MaxArySub = MaxArySub + 500
                ReDim Preserve SmplPurchJobSub(MaxArySub)
                ReDim Preserve SmplPurchAcSub(MaxArySub)
                ReDim Preserve SmplPurchCardSub(MaxArySub)
                ReDim Preserve SmplPurchSrc(MaxArySub)
                ReDim Preserve SmplPurchDate(MaxArySub)
                ReDim Preserve SmplPurchRef(MaxArySub)
                ReDim Preserve SmplPurchMemo(MaxArySub)
                ReDim Preserve SmplPurchLocalAmount(MaxArySub)
                ReDim Preserve SmplPurchForeignAmount(MaxArySub)
                ReDim Preserve SmplPurchCurrCode(MaxArySub)
                ReDim Preserve SmplPurchCurrRate(MaxArySub)
            End If

            SmplPurchJobSub(TotArySub) = JobSub
            ' AcSub is not assigned in this routine, so every entry takes the module-level value
            ' current at the time.
            SmplPurchAcSub(TotArySub) = AcSub
            SmplPurchCardSub(TotArySub) = CardSub
            SmplPurchSrc(TotArySub) = sXSrc
            SmplPurchDate(TotArySub) = sXDate
            SmplPurchRef(TotArySub) = sXRef
            SmplPurchMemo(TotArySub) = sXMemo
            SmplPurchLocalAmount(TotArySub) = CDec(AmtV)
            SmplPurchForeignAmount(TotArySub) = CDec(ForeignV)
            SmplPurchCurrCode(TotArySub) = sCrtForeignCode
            SmplPurchCurrRate(TotArySub) = CDec(XExchRate)

BypassCrd:

            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            ' Yielding on each bill lets the form repaint and lets a key press set
            ' EscapeKeyPressed.
            Application.DoEvents()

            ' Escape stops early and keeps the bills stored so far.
            If EscapeKeyPressed Then Exit For
        Next

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()                ' close progress bar that has been repeated used
            ProgressShowing = False
        End If

    End Sub

#End Region

#Region "INVA - Item InvoicesSales (sale -billed) --------------------------"

    ''' <summary>
    ''' Adds each open item sale order line's ship quantity and tax-exclusive value into
    ''' ArySaleOrderQty and ArySaleOrderVal, indexed by month column and item subscript. The totals
    ''' accumulate onto whatever the arrays already hold.
    ''' </summary>
    Public Sub INVAVM_SaleItemOrders()

        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Sale Order details ..."
        ReadingDBase.Show()

        Dim aPages As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder)
        Dim aSerE As ItemOrderService = New ItemOrderService(APIConfig, Nothing, APITokens)
        Dim aColl As Collection = New Collection
        Dim aIOV As MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder = New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemOrder

        Try
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            aPages = aSerE.GetRange(APIDataFile, sX, APICredentials)
            For Each aIOV In aPages.Items
                aColl.Add(aIOV)
            Next
            While Not (aPages.NextPageLink Is Nothing)
                aPages = aSerE.GetRange(APIDataFile, aPages.NextPageLink.Query, APICredentials)
                For Each aIOV In aPages.Items
                    aColl.Add(aIOV)
                Next
            End While

        Catch ex As Exception
            sX = "No Item Sales Orders found"
            iMsgR = MsgBox(sX)
            ReadingDBase.Close()
            Okay = False
            Exit Sub
        End Try

        For Each aIOV In aColl

            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Maximum = aColl.Count
                Progress.Text = "Reading Item Sale Orders ..."
                Progress.Show()
                ProgressShowing = True

                ' DoEvents runs once every EventInterval orders rather than on each one. For
                ' example, a Count of 1000 and EventItems of 50 gives 20, and the value never
                ' drops below 1.
                EventInterval = CInt(Int(aPages.Count / EventItems))
                If EventInterval < 1 Then EventInterval = 1
            End If

            sX = aIOV.Number
            sCrtStatus = aIOV.Status.ToString()

            ' Converted orders are skipped before RecCount advances. The bar then stops short of
            ' its maximum, and this setup block repeats until one order is counted.
            If sCrtStatus = "ConvertedToInvoice" Then Continue For

            XSourceUID = aIOV.UID.ToString()
            sTrnSrce = "SJ"
            sTrnRef = aIOV.Number                           ' invoice number
            sTrnDate = Left((aIOV.Date), 10)                ' transaction date

            Try
                ' An order with no promised date throws on Value and falls back to the transaction
                ' date.
                sPrmDate = Left(aIOV.PromisedDate.Value, 10)      ' promised shipping date
            Catch ex As Exception
                sPrmDate = sTrnDate                         ' in case no promised date
            End Try
            sX = sPrmDate
            ' The flipped promised date is kept in sPrmDateFlipped, and the month column below
            ' uses the transaction date.
            FlipDateNZ(sX)                              ' convert date from dd/mm/yyyy to yymmdd
            sPrmDateFlipped = sX

            ' sDateFlipped is used for month of data plus last year exclusive option
            sXDate = sTrnDate
            sDateFlipped = sXDate                           ' convert date from dd/mm/yyyy to yymmdd
            FlipDateNZ(sDateFlipped)

            For LineNbr = 0 To aIOV.Lines.Count - 1

                Try
                    XItemUID = aIOV.Lines(LineNbr).Item.UID.ToString()
                Catch ex As Exception
                    ' Lines with no Item, such as text lines, throw on the UID and are skipped.
                    Continue For                            ' ignore reminder & error messages
                End Try

                ' Items missing from ItemUID have no array column and are ignored.
                ItemSub = BinarySearch(ItemUID, XItemUID, INVSTotItemSub)
                If ItemSub < 1 Then Continue For

                sCrtItemCode = aIOV.Lines(LineNbr).Item.Number
                XQty = CDbl(aIOV.Lines(LineNbr).ShipQuantity)

                ' ignore if tax code not found or field blank
                Try
                    sCrtTaxCode = aIOV.Lines(LineNbr).TaxCode.Code
                    ' GetTaxRate sets XTaxRate as a percentage. A blank or unknown code falls to
                    ' the Catch and gives a rate of 0.
                    GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception
                    sCrtTaxCode = ""
                    XTaxRate = 0
                End Try

                ' get order shipped value (total includes tax

                TrnTotal = aIOV.Lines(LineNbr).Total
                ' Example at 15%: a tax-inclusive line of 115 gives 100 exclusive, and an
                ' exclusive line of 100 gives 115 inclusive.
                If aIOV.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal
                    TrnExclAmt = CDec(TrnInclAmt / (100 + XTaxRate) * 100)
                Else
                    TrnInclAmt = CDec(TrnTotal * (100 + XTaxRate) / 100)
                    TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2)
                Roundup(TrnExclAmt, 2)

                ' get column to be updated (month), save calling method

                MM = Val(Mid(sDateFlipped, 3, 2))
                ' The column counts months forward from ThisMM and wraps at 12. With ThisMM 3,
                ' month 5 maps to column 3, and month 1 gives -1 and wraps to 11.
                If MM = ThisMM Then
                    N = 1
                Else
                    N = MM - ThisMM + 1
                    If N < 1 Then N = N + 12
                End If

                ArySaleOrderQty(N, ItemSub) = ArySaleOrderQty(N, ItemSub) + XQty
                ' Only the tax-exclusive value is accumulated.
                ArySaleOrderVal(N, ItemSub) = ArySaleOrderVal(N, ItemSub) + TrnExclAmt
            Next

            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount
            If RecCount Mod EventInterval = 0 Then Application.DoEvents()
        Next

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()                ' close progress bar that has been repeated used
            ProgressShowing = False
        End If
        ' The waiting form is closed again, covering the case where the setup block never ran.
        ReadingDBase.Close()

    End Sub

#End Region

End Module
