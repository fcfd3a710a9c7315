' Totals item purchase orders from the AccountRight API by item and by month, for the inventory
' adjustment month-end report. Orders dated in the report range are fetched page by page into one
' collection before any are processed. A fetch failure leaves Okay False and exits before any
' totals change. Each order not yet converted to a bill then has its item lines matched to the
' item table and added to DataTransfer's quantity and tax-exclusive value arrays, in a bucket
' chosen by the order's month relative to ThisMM.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale

Partial Module CommonRoutines

#Region " INVA / INVAVM Inventory Adjust  (MonthEnd only)  "
    Public Sub INVAVM_PurchaseItemOrders()
        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Purchase Order details ..." : ReadingDBase.Show()
        Dim PurchOrderService As New ItemPurchaseOrderService(APIConfig, Nothing, APITokens)
        Dim PurchOrderPage As PagedCollection(Of ItemPurchaseOrder)
        Dim DataLines As New Collection
        Dim DataLine As ItemPurchaseOrder = New ItemPurchaseOrder
        Try
            ' The filter takes dates on or after the from date and before the day after the to
            ' date, so the whole last day is included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "'" & " and Date lt datetime'" & sAPIToDatePlusOne & "'"
            RecCount = 0
            PurchOrderPage = PurchOrderService.GetRange(APIDataFile, sX, APICredentials, Nothing)
            For Each DataLine In PurchOrderPage.Items
                DataLines.Add(DataLine)
            Next
            ' Follows NextPageLink until it is Nothing, so DataLines ends up holding every
            ' matching order across all pages.
            Do While PurchOrderPage.NextPageLink IsNot Nothing
                PurchOrderPage = PurchOrderService.GetRange(APIDataFile, PurchOrderPage.NextPageLink.Query, APICredentials, Nothing)
                For Each DataLine In PurchOrderPage.Items
                    DataLines.Add(DataLine)
                Next
            Loop
        Catch exc As Exception
            sX = "No Purchase entries found"
            iMsgR = MsgBox(sX)
            Okay = False : ReadingDBase.Close()
            Exit Sub
        End Try
        For Each DataLine In DataLines
            ' RecCount is zero only for the first order, so the progress window replaces the
            ' reading message once. DoEvents then runs every EventInterval orders, where
            ' EventInterval is at least 1.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Maximum = DataLines.Count : Progress.Text = "Reading Item Purchase Orders ..." : Progress.Show() : ProgressShowing = True
                EventInterval = Int(PurchOrderPage.Count / EventItems)
                If EventInterval < 1 Then EventInterval = 1
            End If
            sCrtStatus = DataLine.Status.ToString
            ' Orders already converted to bills are skipped, but the jump to MultiNext still
            ' advances the progress count.
            If sCrtStatus = "ConvertedToBill" Then GoTo MultiNext
            XSourceUID = DataLine.UID.ToString
            sTrnSrce = "PJ"
            sCrtRef = DataLine.Number
            sTrnDate = Left(DataLine.Date, 10)
            sPchDate = Left(DataLine.Date, 10)
            Try
                sPrmDate = Left(DataLine.PromisedDate.Value, 10)
            Catch exc As Exception
                sPrmDate = sTrnDate
            End Try
            sX = sPrmDate : FlipDateNZ(sX) : sPrmDateFlipped = sX
            sXDate = sTrnDate : sDateFlipped = sXDate : FlipDateNZ(sDateFlipped)
            'Find if Cost is for which Inventory Item (FIFO)
            For LineNbr = 0 To DataLine.Lines.Count - 1
                Try
                    XItemUID = DataLine.Lines(LineNbr).Item.UID.ToString
                Catch
                    GoTo MultiNext1
                End Try
                ItemSub = BinarySearch(DataTransfer.ItemUID, XItemUID, ReportINVS.INVSTotItemSub)
                ' An index below 1 means the item is not in the item table, so the line is
                ' ignored.
                If ItemSub < 1 Then GoTo MultiNext1
                sCrtItemCode = DataLine.Lines(LineNbr).Item.Number
                XQty = DataLine.Lines(LineNbr).BillQuantity
                Try
                    sCrtTaxCode = DataLine.Lines(LineNbr).TaxCode.Code : GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch exc As Exception
                    sCrtTaxCode = "" : XTaxRate = 0.0
                End Try
                TrnTotal = DataLine.Lines(LineNbr).Total
                ' With a 15 percent rate, an inclusive total of 115 gives 115 / 115 * 100 = 100
                ' excluding tax. An exclusive total of 100 gives 115 including tax.
                If DataLine.IsTaxInclusive Then
                    TrnInclAmt = TrnTotal : TrnExclAmt = CDbl(TrnInclAmt) / (100 + XTaxRate) * 100
                Else
                    TrnInclAmt = CDbl(TrnTotal) * (100 + XTaxRate) / 100 : TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2) : Roundup(TrnExclAmt, 2)
                ' The month is read from characters 3 and 4 of the flipped date. The bucket is the
                ' month's offset from ThisMM, plus one, wrapped by 12. With ThisMM 11, month 11
                ' gives bucket 1, month 12 gives 2, and month 2 gives 2 - 11 + 1 = -8, plus 12,
                ' which is 4.
                MM = Val(Mid(sDateFlipped, 3, 2))
                If MM = ThisMM Then
                    N = 1
                Else
                    N = MM - ThisMM + 1
                    If N < 1 Then N += 12
                End If
                DataTransfer.AryPurchOrderQty(N, ItemSub) += XQty
                DataTransfer.AryPurchOrderVal(N, ItemSub) += TrnExclAmt
MultiNext1:
            Next LineNbr
MultiNext:
            RecCount = RecCount + 1 : Progress.PBar.Value = RecCount
            If RecCount Mod EventInterval = 0 Then Application.DoEvents()
        Next
        If ProgressShowing Then Progress.Hide() : Progress.Close() : ProgressShowing = False
        ReadingDBase.Close()
    End Sub
#End Region

End Module
