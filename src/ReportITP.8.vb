' Turns the lines of an item sales order into invoice-array rows and holds a set of public item
' report arrays. ProcessAPI_Item_Sales_Order_Lines reads module-level state set elsewhere, such as
' ItemSub, XExchRate, SetOrderCOS and the report options. For each kept line it derives the
' tax-exclusive and tax-inclusive amounts, the GST and an optional cost of sale, then passes the
' line to Dt_UpdateInvceArrays. InitialiseITMArray gives all the Itm arrays the same size.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2.Accounts.Generic
Imports System.Security.AccessControl
Imports System.Runtime.CompilerServices
Imports MYOB.AccountRight.SDK.Contracts.Version2.Accounts

Partial Module ReportITP
    ''' <summary>
    ''' Each Itm array is resized together with the others in InitialiseITMArray, so all share one
    ''' upper bound.
    ''' </summary>
    Public ItmCustSub() As Short
    Public ItmItemSub() As Short
    Public ItmShipSub() As Short
    Public ItmShipCustSub() As Short
    Public ItmInvNo() As String
    Public ItmInvDate() As String
    Public ItmJob() As String
    Public ItmSales() As Decimal
    Public ItmCost() As Decimal
    Public ItmProfit() As Decimal
    Public ItmGST() As Decimal
    Public ItmQtySold() As Single
    Public ItmTotalInvTax() As Decimal

    Public ItmCustListCustID() As Short
    Public ItmCustListItemID() As Short
    Public ItmGroupSub() As Short
    Public ItmCustIdent() As String
    Public ItmForeignCode() As String
    Public ItmForeignInclSales() As Decimal
    Public ItmForeignExclSales() As Decimal
    Public ItmLocationUID() As String
    Public ItmMerged() As Short
    Public ItmStatus() As String
    Public ItmCustomerVolume() As Decimal
    Public ItmCatgyDisplayID() As String
    Public ItmSalesPersonSub() As Short

    Public Sub ProcessAPI_Item_Sales_Order_Lines(ByRef APIRec As ItemOrder)

        sInvoiceType = "I"
        For LineNbr = 0 To APIRec.Lines.Count - 1
            ' Only lines whose Type text starts with "T" are processed; every other line type is
            ' skipped.
            If Left(APIRec.Lines(LineNbr).Type.ToString, 1) <> "T" Then Continue For
            XQty = Convert.ToDouble(APIRec.Lines(LineNbr).ShipQuantity)
            ' A line without a job throws on the Number lookup, which leaves the job number empty.
            Try : sxJobNbr = UCase(APIRec.Lines(LineNbr).Job.Number) : Catch : sxJobNbr = "" : End Try
            ' A line is dropped only when its total and its ship quantity are both zero and
            ' IncludeZeroLines is off.
            If APIRec.Lines(LineNbr).Total = 0 Then If XQty = 0.0# And IncludeZeroLines = False Then Continue For
            Try : sCrtItemUID = APIRec.Lines(LineNbr).Item.UID.ToString : Catch ex As Exception : sCrtItemUID = "" : End Try
            GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
            ' For the ITSITM report with a selection array in use, items that are not selected are
            ' skipped.
            If RptNo = "ITSITM" And ItemSub > 0 Then If UseSelectionArray Then If Not DT_SelectedItem(ItemSub) Then Continue For

            sXItemCode = sXItemNbr
            sXItemName = sXItemName

            sXAcCode = sIncomeAcCode
            sXDescr = APIRec.Lines(LineNbr).Description
            XPrice = Convert.ToDouble(APIRec.Lines(LineNbr).UnitPrice)
            XDiscount = APIRec.Lines(LineNbr).DiscountPercent
            Try
                sCrtTaxCode = APIRec.Lines(LineNbr).TaxCode.Code
                ' Any failure here, including a missing tax code, sets the tax rate to 0, so the
                ' inclusive and exclusive amounts come out equal.
                GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0.0#
            End Try
            TotV = APIRec.Lines(LineNbr).UnitPrice
            TrnTotal = APIRec.Lines(LineNbr).Total
            ' Example: a total of 110 at a rate of 10 gives an exclusive amount of 110/110*100 =
            ' 100 and GST of 10. When the total excludes tax, 100 becomes 110 inclusive.
            If APIRec.IsTaxInclusive = True Then
                TrnInclAmt = TrnTotal : TrnExclAmt = TrnTotal / (100 + XTaxRate) * 100
                TotV = TotV / (100 + XTaxRate) * 100 : XPrice = XPrice / (100 + XTaxRate) * 100
            Else
                TrnInclAmt = TrnTotal * (100 + XTaxRate) / 100
                TrnExclAmt = TrnTotal
            End If
            Roundup(TrnInclAmt, 2) : Roundup(TrnExclAmt, 2)
            XGST = TrnInclAmt - TrnExclAmt
            ' The unit cost comes from the last cost first, then the standard cost, then the
            ' average of value over quantity on hand. For example, 50/4 = 12.5, and with a
            ' quantity of 2 the cost is 25. A zero or negative quantity on hand gives a cost of 0,
            ' which avoids dividing by zero.
            If TargetTable = "ORD" And SetOrderCOS Then
                If UseLastCost <> 0 Then
                    TotV = ItemLastCost(ItemSub)
                ElseIf UseStandardCost <> 0 Then
                    TotV = ItemStdCost(ItemSub)
                Else
                    If ItemQtyOH(ItemSub) > 0 Then
                        TotV = ItemValOH(ItemSub) / ItemQtyOH(ItemSub)
                    Else
                        TotV = 0
                    End If
                End If
                XCOS = TotV * XQty
                Roundup(XCOS, 2)
            End If
            ' The cost is converted only when the exchange rate is neither 0 nor 1.
            If XExchRate <> 0.0# And XExchRate <> 1.0# Then CommonRoutines.ConvertCOS(XCOS, XExchRate)

            ' For one specific company, the labour item codes add quantity times HourlyRate to the
            ' cost of sale.
            If Left(UCase(ReportCompany), 9) = "ALSAVIK" Or CompanySerialNumber = "647243218130" Then
                If UCase(sXItemCode) = "LAB" Or UCase(sXItemCode) = "LAB-0" Or UCase(sXItemCode) = "LAB-PS" Then
                    XCOS = XCOS + (XQty * HourlyRate)
                End If
            End If
            sCrtLocnUID = ""
            ForeignCOS = 0
            ' ForeignCOS copies XCOS only when SetOrderCOS is set, and otherwise stays 0.
            If SetOrderCOS <> 0 Then ForeignCOS = XCOS

            ' A missing foreign value throws on .Value, and all three foreign figures then fall
            ' back to zero.
            Try
                ForeignUnitPrice = APIRec.Lines(LineNbr).UnitPriceForeign.Value
                ForeignDiscount = APIRec.Lines(LineNbr).DiscountPercent
                ForeignLineTotal = APIRec.Lines(LineNbr).TotalForeign.Value
            Catch ex As Exception
                ForeignUnitPrice = 0 : ForeignDiscount = 0 : ForeignLineTotal = 0
            End Try
            ' The same inclusive and exclusive split as the base currency, using the same tax
            ' rate.
            If APIRec.IsTaxInclusive = True Then
                ForeignInclAmt = ForeignLineTotal : ForeignExclAmt = ForeignLineTotal / (100 + XTaxRate) * 100
                ForeignUnitPrice = ForeignUnitPrice / (100 + XTaxRate) * 100
            Else
                ForeignInclAmt = ForeignLineTotal * (100 + XTaxRate) / 100
                ForeignExclAmt = ForeignLineTotal
            End If
            Roundup(ForeignInclAmt, 2) : Roundup(ForeignExclAmt, 2) : ForeignGST = ForeignInclAmt - ForeignExclAmt

            Dt_UpdateInvceArrays(sInvoiceType, sCrtStatus, sSaleUID, XExchRate, CustSub, sXDate, sXInvNo, sXPONbr, sXPrmDate, sXComment, sXMemo, sXSalesPerson, XBalance,
                            sXDescr, XSales, XQty, XCOS, sxJobNbr, sXAcCode, sCrtLocnUID)

        Next LineNbr

    End Sub

    ''' <summary>
    ''' ReDim without Preserve gives each array MaxArySub+1 elements and clears any earlier
    ''' contents.
    ''' </summary>
    Private Sub InitialiseITMArray()
        ReDim ItmCustSub(MaxArySub)
        ReDim ItmItemSub(MaxArySub)
        ReDim ItmShipSub(MaxArySub)
        ReDim ItmShipCustSub(MaxArySub)
        ReDim ItmInvNo(MaxArySub)
        ReDim ItmInvDate(MaxArySub)
        ReDim ItmJob(MaxArySub)
        ReDim ItmSales(MaxArySub)
        ReDim ItmCost(MaxArySub)
        ReDim ItmProfit(MaxArySub)
        ReDim ItmGST(MaxArySub)
        ReDim ItmQtySold(MaxArySub)
        ReDim ItmTotalInvTax(MaxArySub)

        ReDim ItmCustListCustID(MaxArySub)
        ReDim ItmCustListItemID(MaxArySub)
        ReDim ItmGroupSub(MaxArySub)
        ReDim ItmCustIdent(MaxArySub)
        ReDim ItmForeignCode(MaxArySub)
        ReDim ItmForeignInclSales(MaxArySub)
        ReDim ItmForeignExclSales(MaxArySub)
        ReDim ItmLocationUID(MaxArySub)
        ReDim ItmMerged(MaxArySub)
        ReDim ItmStatus(MaxArySub)
        ReDim ItmCustomerVolume(MaxArySub)
        ReDim ItmCatgyDisplayID(MaxArySub)
        ReDim ItmSalesPersonSub(MaxArySub)
    End Sub

End Module
