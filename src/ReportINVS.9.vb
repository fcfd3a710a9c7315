Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Purchase

Partial Module ReportINVS

    ' The bills of the period by layout (Get_API_Purchases reads all four), one purchase-array line
    ' per transaction line: PurchType is the layout, PurchAmt the line amount excluding tax.

    ''' <summary>
    ''' Item bills; they come first, so the purchase arrays are started afresh.
    ''' </summary>
    Friend Sub INDP_API_PurchaseItem()
        DT_ResetPurchArrays()
        For Each OneBill In INDP_ReadBills(New ItemBillService(APIConfig, Nothing, APITokens))
            For Each OneLine In OneBill.Lines
                sCrtItemUID = If(OneLine.Item Is Nothing, "", OneLine.Item.UID.ToString)
                GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                INDP_AddPurchaseLine(OneBill, "Item", OneLine.Type.ToString, OneLine.Description, OneLine.BillQuantity, OneLine.UnitPrice, OneLine.Total,
                                     OneLine.TaxCode, If(OneLine.Location Is Nothing, "", OneLine.Location.Identifier))
            Next
        Next
    End Sub

    Friend Sub INDP_API_PurchaseService()
        For Each OneBill In INDP_ReadBills(New ServiceBillService(APIConfig, Nothing, APITokens))
            For Each OneLine In OneBill.Lines
                ItemSub = 0
                INDP_AddPurchaseLine(OneBill, "Service", OneLine.Type.ToString, OneLine.Description, 0, 0, OneLine.Total, OneLine.TaxCode, "")
            Next
        Next
    End Sub

    Friend Sub INDP_API_PurchaseProfessional()
        For Each OneBill In INDP_ReadBills(New ProfessionalBillService(APIConfig, Nothing, APITokens))
            For Each OneLine In OneBill.Lines
                ItemSub = 0
                INDP_AddPurchaseLine(OneBill, "Professional", OneLine.Type.ToString, OneLine.Description, 0, 0, OneLine.Total, OneLine.TaxCode, "")
            Next
        Next
    End Sub

    Friend Sub INDP_API_PurchaseMiscellaneous()
        For Each OneBill In INDP_ReadBills(New MiscellaneousBillService(APIConfig, Nothing, APITokens))
            For Each OneLine In OneBill.Lines
                ItemSub = 0
                INDP_AddPurchaseLine(OneBill, "Miscellaneous", OneLine.Type.ToString, OneLine.Description, 0, 0, OneLine.Total, OneLine.TaxCode, "")
            Next
        Next
    End Sub

    ''' <summary>
    ''' The bills of the period dated from sAPIFromDate up to sAPIToDate; none when the read fails.
    ''' </summary>
    Private Function INDP_ReadBills(Of T)(ByVal Service As ReadableRangeService(Of T)) As List(Of T)
        ReadingDBase.Msg.Text = "Requesting Purchase Bills ..."
        ReadingDBase.Show()
        Try
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            Return ReadAllPages(Service, sX)
        Catch ex As Exception
            iMsgR = MsgBox("No Purchase Bills found")
            Okay = False
            Return New List(Of T)
        Finally
            ReadingDBase.Close()
        End Try
    End Function

    ''' <summary>
    ''' Appends one transaction line of the bill (item in ItemSub, 0 for none) to the purchase
    ''' arrays; other line types (headers, subtotals) are left out.
    ''' </summary>
    Private Sub INDP_AddPurchaseLine(ByVal Bill As Bill, ByVal sLayout As String, ByVal sLineType As String, ByVal sDescr As String,
                                     ByVal Qty As Decimal, ByVal Price As Decimal, ByVal LineTotal As Decimal, ByVal Tax As TaxCodeLink,
                                     ByVal sLocation As String)
        If Left(sLineType, 1) <> "T" Then Exit Sub
        If ItemSub < 1 Then ItemSub = 0
        sPurchasetype = sLayout
        sCrtRef = Bill.Number
        sXDate = Left(Bill.Date, 10)
        sPromisedDate = If(Bill.PromisedDate.HasValue, Left(Bill.PromisedDate.Value, 10), "")
        CardSub = BinarySearch(ArySupplUID, Bill.Supplier.UID.ToString, TotSupplSub)
        If CardSub < 1 Then CardSub = 0
        ForeignCode = If(Bill.ForeignCurrency Is Nothing, "", Bill.ForeignCurrency.Code)
        sXDescr = sDescr
        sCrtLocationIdent = sLocation
        XQty = Qty
        Try
            sCrtTaxCode = Tax.Code
            GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
        Catch ex As Exception
            sCrtTaxCode = ""
            XTaxRate = 0
        End Try
        ' Inclusive bills give their amounts with tax: 115 at 15% is 100 excluding tax.
        If Bill.IsTaxInclusive Then
            XAmount = LineTotal / (100 + XTaxRate) * 100
            XPrice = Price / (100 + XTaxRate) * 100
        Else
            XAmount = LineTotal
            XPrice = Price
        End If
        Roundup(XAmount, 2)
        Roundup(XPrice, 2)
        DT_UpdatePurchaseArrays()
    End Sub

End Module
