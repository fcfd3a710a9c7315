' Walks each line of an item sale invoice from the AccountRight API and hands it on, one line at a
' time, to Dt_UpdateInvceArrays. For each line it reads the quantity, job and item, looks up the
' item's accounts and applies the report's line filters. It then works out tax-inclusive and
' tax-exclusive amounts in both local and foreign currency, and sets the cost of sales. Header
' values such as sSaleUID, CustSub, sXDate and sXInvNo are passed on but never set here, so they
' carry whatever the caller stored before the call.
Imports System.Reflection
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.Account
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Extensions
Imports Newtonsoft.Json
Imports System
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports com.google.zxing
Imports com.google.zxing.client.j2se
Imports com.google.zxing.common
Imports System.Drawing.Printing
Imports System.Int32
Imports System.Drawing.Imaging
Imports System.Security.Cryptography

Partial Module CommonRoutines


    Public Sub ProcessAPI_Item_Sales_Invoice_Lines(ByRef APIRec As ItemInvoice)
        sInvoiceType = "I"
        ' With no lines this is -1, so the loop body never runs.
        Dim ApiLineMax As Short = APIRec.Lines.Count - 1
        For LineNbr = 0 To ApiLineMax
            XQty = APIRec.Lines.ElementAt(LineNbr).ShipQuantity
            ' A line with no job raises on the null Job reference and falls back to a blank job
            ' number.
            Try
                sxJobNbr = UCase(APIRec.Lines.ElementAt(LineNbr).Job.Number)
            Catch
                sxJobNbr = ""
            End Try

            ' A line is dropped only when its total and its quantity are both zero and
            ' IncludeZeroLines is off.
            If APIRec.Lines.ElementAt(LineNbr).Total = 0 Then
                If XQty = 0 And IncludeZeroLines = False Then Continue For
            End If

            Try
                sCrtItemUID = APIRec.Lines.ElementAt(LineNbr).Item.UID.ToString
            Catch Ex As Exception
                sCrtItemUID = ""
            End Try

            ' Fills the income, expense and inventory account codes for this item; a blank UID is
            ' passed through when the line has no item.
            GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)

            ' For the ITSITM report with a selection array in use, items not ticked in
            ' DT_SelectedItem are skipped.
            If RptNo = "ITSITM" And ItemSub > 0 Then
                If UseSelectionArray Then If DT_SelectedItem(ItemSub) = False Then Continue For
            End If

            sXItemCode = sXItemNbr
            sXItemName = sXItemName
            sXAcCode = sIncomeAcCode
            sXDescr = APIRec.Lines.ElementAt(LineNbr).Description
            XPrice = APIRec.Lines.ElementAt(LineNbr).UnitPrice
            XDiscount = APIRec.Lines.ElementAt(LineNbr).DiscountPercent

            Try
                sXLocnIdent = APIRec.Lines.ElementAt(LineNbr).Location.Identifier
                sXLocnName = APIRec.Lines.ElementAt(LineNbr).Location.Name
            Catch ex As Exception
                sXLocnIdent = ""
                sXLocnName = ""
            End Try

            Try
                sCrtTaxCode = APIRec.Lines.ElementAt(LineNbr).TaxCode.Code
                ' GetTaxRate sets XTaxRate by reference; a missing tax code falls to the Catch and
                ' gives a zero rate.
                GetTaxRate(sCrtTaxCode, XTaxRate, sCrtTaxCode)
            Catch ex As Exception
                sCrtTaxCode = ""
                XTaxRate = 0
            End Try

            TrnTotal = APIRec.Lines.ElementAt(LineNbr).Total
            ' Example: an inclusive total of 110 at a 10% rate gives 110/110*100 = 100 exclusive
            ' and 10 GST. An exclusive total of 100 gives 110 inclusive.
            If APIRec.IsTaxInclusive = True Then
                TrnInclAmt = TrnTotal
                TrnExclAmt = (TrnTotal / (100 + XTaxRate)) * 100
                XPrice = (XPrice / (100 + XTaxRate)) * 100
            Else
                TrnInclAmt = (TrnTotal * (100 + XTaxRate)) / 100
                TrnExclAmt = TrnTotal
            End If
            ' Both amounts are rounded before subtracting, so XGST is the difference of the two
            ' rounded figures.
            Roundup(TrnInclAmt, 2)
            Roundup(TrnExclAmt, 2)
            XGST = TrnInclAmt - TrnExclAmt

            If RptNo = "SALINV" And LinkPurchases Then
                If ItemInventory(ItemSub) = "Y" Then XCOS = 0
            Else
                XCOS = APIRec.Lines.ElementAt(LineNbr).CostOfGoodsSold
            End If

            ' For one specific company name or serial number, labour item codes add quantity times
            ' HourlyRate to the cost of sales.
            If Left(UCase(ReportCompany), 9) = "ALSAVIK" Or CompanySerialNumber = "647243218130" Then
                If UCase(sXItemCode) = "LAB" Or UCase(sXItemCode) = "LAB-0" Or UCase(sXItemCode) = "LAB-PS" Then XCOS += XQty * HourlyRate
            End If

            sCrtLocnUID = ""

            ForeignCOS = APIRec.Lines.ElementAt(LineNbr).CostOfGoodsSold
            Try
                ForeignUnitPrice = APIRec.Lines.ElementAt(LineNbr).UnitPriceForeign
                ForeignDiscount = APIRec.Lines.ElementAt(LineNbr).DiscountPercent
                ForeignLineTotal = APIRec.Lines.ElementAt(LineNbr).TotalForeign
            Catch ex As Exception
                ForeignUnitPrice = 0
                ForeignDiscount = 0
                ForeignLineTotal = 0
            End Try
            ForeignLineTotal = ForeignLineTotal
            ' The foreign amounts are split with the same local tax rate, as in the local
            ' calculation above.
            If APIRec.IsTaxInclusive = True Then
                ForeignInclAmt = ForeignLineTotal
                ForeignExclAmt = (ForeignLineTotal / (100 + XTaxRate)) * 100
                ForeignUnitPrice = (ForeignUnitPrice / (100 + XTaxRate)) * 100
            Else
                ForeignInclAmt = (ForeignLineTotal * (100 + XTaxRate)) / 100
                ForeignExclAmt = ForeignLineTotal
            End If
            Roundup(ForeignInclAmt, 2)
            Roundup(ForeignExclAmt, 2)
            ForeignGST = ForeignInclAmt - ForeignExclAmt

            Dt_UpdateInvceArrays(sInvoiceType, sCrtStatus, sSaleUID, XExchRate, CustSub, sXDate, sXInvNo, sXPONbr, sXPrmDate, sXComment, sXMemo, sXSalesPerson, XBalance, sXDescr, XSales, XQty, XCOS, sxJobNbr, sXAcCode, sCrtLocnUID)
        Next

    End Sub

End Module
