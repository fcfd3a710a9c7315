Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Services.Sale

Partial Module CommonRoutines

    ''' <summary>
    ''' The sale-order sibling of ReadAPI_Item_Sales_Invoices: reads the item orders of the period
    ''' (or the one order sSaleUID when SalesBySource), keeps the header values and hands each order
    ''' to ProcessAPI_Item_Sales_Order_Lines.
    ''' </summary>
    Public Sub ReadAPI_Item_Sales_Orders(ByRef SalesBySource As Boolean, ByRef SalesByDate As Boolean, ByRef sSaleUID As String, _
                        ByRef sInvoiceType As String, ByRef sInvoiceStatus As String, ByRef XExchRate As Decimal, ByRef CustSub As Short, ByRef sXDate As String, _
                        ByRef sXInvNo As String, ByRef sXPONbr As String, ByRef sXPrmDate As String, ByRef sXComment As String, ByRef sXMemo As String, _
                        ByRef XSalespersonID As Integer, ByRef sXSalesPerson As String, ByRef XBalance As Decimal)

        Dim OrderSrv As New ItemOrderService(APIConfig, Nothing, APITokens)
        Dim AllOrders As List(Of ItemOrder)

        If SalesByDate Then ReadingDBase.Msg.Text = "Requesting Item Sales Orders ..." : ReadingDBase.Show()
        Try
            If SalesBySource Then
                ' By source, only the one order with that UID is asked for.
                sX = "?$filter=UID eq guid'" & sSaleUID & "'"
            Else
                ' The upper bound is exclusive at the day after the end date, so orders on the
                ' last day are all included.
                sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            End If
            AllOrders = ReadAllPages(OrderSrv, sX)
        Catch ex As Exception
            ReadingDBase.Close()
            MessageBox.Show("Error when reading Item Sales Orders - " & vbNewLine & SelreliaExceptionInterpreter.InterpretMYOBException(ex), "An Error has occured ")
            ' EscapeKeyPressed tells the caller to stop as well as this loop.
            Okay = False : EscapeKeyPressed = True
            Exit Sub
        End Try
        ReadingDBase.Close()

        For Each APIRec As ItemOrder In AllOrders
            Okay = True
            ' Any status other than Closed counts as open; closed orders are skipped unless
            ' IncludeClosedInvoices is nonzero.
            sCrtStatus = If(APIRec.Status.ToString = "Closed", "C", "O")
            sInvoiceStatus = sCrtStatus
            If sCrtStatus = "C" And IncludeClosedInvoices = 0 Then Continue For
            sCardUID = APIRec.Customer.UID.ToString
            ' With customers loaded by UID the index is looked up here; otherwise CustSub keeps
            ' the value passed in, and a result below 1 skips the order.
            If CustLoadedByID Then CustSub = BinarySearch(DT_CardUID, sCardUID, TotCustSub)
            If CustSub < 1 Then Continue For
            ' An order passes only if it matches the selected card, when one is set, and is ticked
            ' in DT_SelectedItem when the selection array is in use.
            If SelectedCardUID <> "" And sCardUID <> SelectedCardUID Then Continue For
            If UseSelectionArray Then If Not DT_SelectedItem(CustSub) Then Continue For
            sXDate = Strings.Left(APIRec.Date, 10)
            sSaleUID = APIRec.UID.ToString
            sXInvNo = APIRec.Number
            sXPONbr = APIRec.CustomerPurchaseOrderNumber
            sXPrmDate = If(APIRec.PromisedDate.HasValue, CStr(APIRec.PromisedDate.Value), "")
            sXComment = APIRec.Comment
            sXMemo = APIRec.JournalMemo
            ' Orders are always taken at an exchange rate of 1.
            XExchRate = 1
            XBalance = APIRec.BalanceDueAmount
            ' The header values above reach the caller through the ByRef parameters.
            ProcessAPI_Item_Sales_Order_Lines(APIRec)
            If EscapeKeyPressed Then Exit Sub
        Next

    End Sub

End Module
