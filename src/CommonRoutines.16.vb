' Reads MYOB AccountRight item sale orders dated within the report's date range, page by page, and
' turns each qualifying order line into tax-inclusive and tax-exclusive amounts for the report
' arrays. The API settings, the date strings, the customer and account lookup tables and RptNo
' must all be set before the call. All pages are collected first, and only then are the orders
' filtered and their lines written one at a time through DT_UpdateSimpleArrays. Data moves between
' the steps in module-level variables rather than parameters, and Okay is left False if the orders
' cannot be fetched.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Contact
Imports myobdLL
Imports myobRW
Imports Newtonsoft.Json
Imports ProductNameSpace
Imports ZXing
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports System.Runtime.Remoting.Channels
Imports System.Security.Policy
Imports System.Net.NetworkInformation
Imports CargoManager.MYOBClassLibrary
Imports Microsoft.VisualBasic.Logging
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Company

#If cSECUPDDEBUG Then
Imports System.Net.Mail
#End If
#If cUNC = 0 Then
Imports System.Globalization   ' replace for NetCF
#End If
Imports System.Windows.Forms.Form
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Linq
Imports System.Web.UI.WebControls
Imports System.Runtime.CompilerServices
Imports System.Web.UI
Imports System.Web
Imports System.Web.Mail
Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Web.UI.WebControls.Expressions
Imports System.ComponentModel
Imports System.Windows.Forms.LinkLabel
Imports System.Web.UI.HtmlControls
Imports Microsoft.Win32
Imports CargoManager.StartUp
Imports System.Management
Imports System.Web.Script.Serialization
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Windows.Forms
Imports System.DirectoryServices.ActiveDirectory
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services.Tax
Imports System.Windows.Media.Animation
Imports System.Web.UI.WebControls.WebParts
Imports Microsoft.VisualBasic.Devices
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Validation
Imports MYOB.AccountRight.SDK.Services.GeneralLedger.Ledger
Imports MYOB.AccountRight.SDK.Services.Sale.SaleOrder

Imports System.Web.UI.WebControls.DataControlFieldCell

Partial Module CommonRoutines


    ''' <summary>
    ''' Nothing is returned; each kept line is passed on through shared variables, and the progress
    ''' form, the EscapeKeyPressed flag and the lookup tables are shared with the rest of the
    ''' module.
    ''' </summary>
    Public Sub ReadSimpleSaleItemOrders()

        Dim myPagItemOrders As PagedCollection(Of ItemOrder)
        Dim myItemOrders As ItemOrderService
        myItemOrders = New ItemOrderService(APIConfig, Nothing, APITokens)
        Dim MYOBOrders As New Collection
        Dim myItemOrder As New ItemOrder()

        ReadingDBase.Msg.Text = "Requesting Item Order details ..."
        ReadingDBase.Show()
        Try
            ' The OData filter takes Date on or after the from-date and strictly before the day
            ' after the to-date, so orders dated anywhere on the last day are still included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            myPagItemOrders = myItemOrders.GetRange(APIDataFile, sX, APICredentials)
            For Each myItemOrder In myPagItemOrders.Items
                MYOBOrders.Add(myItemOrder)
            Next

            ' NextPageLink is Nothing on the last page, so this loop gathers every page into
            ' MYOBOrders before any order is processed.
            While Not myPagItemOrders.NextPageLink Is Nothing
                myPagItemOrders = myItemOrders.GetRange(APIDataFile, myPagItemOrders.NextPageLink.Query, APICredentials)
                For Each myItemOrder In myPagItemOrders.Items
                    MYOBOrders.Add(myItemOrder)
                Next

            End While
        Catch ex As Exception
            ' If any page request throws, everything read so far is discarded and the sub exits
            ' with Okay False, so the caller can tell a failed read from an empty one.
            ReadingDBase.Close()
            sX = "No Item Orders found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try
        RecCount = 0
        ReadingDBase.Close()
        For Each myItemOrder In MYOBOrders
            If RecCount = 0 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = MYOBOrders.Count
                Progress.Text = "Reading Service Sales Orders ..."
                Progress.Show()
                ProgressShowing = True
                ' Int floors the ratio and the floor is then raised to at least 1; for example,
                ' 250 orders with EventItems 100 give 2, and 30 orders give 0, which becomes 1.
                EventInterval = Int(myPagItemOrders.Count / EventItems)
                If EventInterval < 1 Then
                    EventInterval = 1
                End If
            End If

            Okay = True

            ' Orders already converted to an invoice are skipped here, but they still advance the
            ' progress count at SkipReportWrite.
            If myItemOrder.Status.ToString = "ConvertedToInvoice" Then
                GoTo SkipReportWrite
            End If

            ' For RptNo "INVLCN" the customer check is bypassed. Otherwise the customer UID must
            ' be found in the sorted DT_CardUID table, and if CustLoadedByID is False, CardSub
            ' stays 0 and every order is skipped.
            If RptNo = "INVLCN" Then
            Else
                sCardUID = myItemOrder.Customer.UID.ToString()
                CardSub = 0
                If CustLoadedByID Then
                    CardSub = BinarySearch(DT_CardUID, sCardUID, TotCustSub)
                End If
                If CardSub < 1 Then GoTo SkipReportWrite
            End If
            sXDate = CDate(myItemOrder.Date)
            sXPONbr = myItemOrder.CustomerPurchaseOrderNumber
            sXRef = myItemOrder.Number
            sXComment = myItemOrder.Comment
            sXMemo = myItemOrder.JournalMemo
            sXTypeID = "SO"
            sXSrc = "SJIO"
            sXStatus = myItemOrder.Status.ToString
            ' The exchange rate is fixed at 1, so the foreign amounts below equal the local ones.
            XExchRate = 1
            If XExchRate = 0 Then XExchRate = 1.0#
            TotV = myItemOrder.TotalAmount
            XTotalLines = myItemOrder.TotalAmount - myItemOrder.TotalTax
            XTotalTax = myItemOrder.TotalTax

            ' Locations are loaded only on first use, and the flag keeps later calls from
            ' reloading them.
            If LocationsHaveBeenRead = False Then
                GetLocations(TotLocnSub, MaxLocnSub)
            End If

            For LineNbr = 0 To myItemOrder.Lines.Count - 1

                If myItemOrder.Lines(LineNbr).Total = 0 Then GoTo SkipLineWrite  ' skip lines with 0 value items, typically item freight codes added via the app
                If Microsoft.VisualBasic.Left(myItemOrder.Lines(LineNbr).Type.ToString, 1) <> "T" Then GoTo SkipLineWrite  ' only process transaction lines
                ' Any exception here, such as a line with no item, skips the line rather than the
                ' whole order.
                Try
                    sCrtItemUID = myItemOrder.Lines(LineNbr).Item.UID.ToString
                    GLD_GetItemAccount(sCrtItemUID, sIncomeAcCode, sExpenseAcCode, sInventoryAcCode)
                    sX = ItemCode(ItemSub)
                Catch ex As Exception
                    GoTo SkipLineWrite
                End Try
                Try
                    ' A missing or unconvertible ShipQuantity gives a quantity of 0 and does not
                    ' skip the line.
                    XQty = CDbl(myItemOrder.Lines(LineNbr).ShipQuantity)
                Catch ex As Exception
                    XQty = 0
                End Try
                Try
                    ' This is a linear search over Locn_Code(1..TotLocnSub), and LocnSub 0 means
                    ' no location or no match.
                    sX = myItemOrder.Lines(LineNbr).Location.Identifier
                    LocnSub = 0
                    For I = 1 To TotLocnSub
                        If Locn_Code(I) = sX Then
                            LocnSub = I
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    LocnSub = 0
                End Try
                ' These are reset for each line so that, under "INVLCN", values from the previous
                ' line cannot reach DT_UpdateSimpleArrays.
                AcSub = 0
                sCrtJobCode = ""
                TrnInclAmt = 0
                TrnExclAmt = 0
                If RptNo = "INVLCN" Then
                Else
                    Try
                        ' The job number is upper-cased before the linear search, and a line
                        ' without a job throws and falls back to an empty code with JobSub 0.
                        sCrtJobCode = UCase(myItemOrder.Lines(LineNbr).Job.Number)
                        JobSub = 0
                        For I = 1 To TotJobSub
                            If sCrtJobCode = JobCode(I) Then
                                JobSub = I
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        sCrtJobCode = ""
                        JobSub = 0
                    End Try


                    ' For "JBTRN", only lines whose job is found in JobCode are written.
                    If RptNo = "JBTRN" And (sCrtJobCode = "" Or JobSub = 0) Then GoTo SkipLineWrite


                    Try
                        sCrtAcCode = sIncomeAcCode
                        ' BinarySearch needs AcCode sorted over 1..TotAcSub, and a result of 0
                        ' means the income account was not found.
                        AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)

                    Catch ex As Exception
                        AcSub = 0
                    End Try

                    ' ************* use the order line description as the memo if there is one, otherwise keep the journal memo
                    sXDescr = myItemOrder.Lines(LineNbr).Description
                    ' The Else branch restores the journal memo, so a description from an earlier
                    ' line does not carry over to a line without one.
                    If sXDescr <> "" Then sXMemo = sXDescr Else sXMemo = myItemOrder.JournalMemo

                    Try
                        ' A line without a tax code is treated as 0%, which makes the inclusive
                        ' and exclusive amounts equal.
                        sCrtTaxCode = myItemOrder.Lines(LineNbr).TaxCode.Code
                        GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                    Catch ex As Exception
                        sCrtTaxCode = ""
                        XTaxRate = 0.0#
                    End Try

                    TrnTotal = myItemOrder.Lines(LineNbr).Total
                    ' XTaxRate is a percentage. For example, an inclusive total of 110 at 10 gives
                    ' 110 / 110 * 100 = 100 exclusive, and an exclusive total of 100 gives 100 *
                    ' 110 / 100 = 110 inclusive.
                    If myItemOrder.IsTaxInclusive Then
                        TrnInclAmt = TrnTotal
                        TrnExclAmt = CDbl(TrnInclAmt) / (100 + XTaxRate) * 100
                    Else
                        TrnInclAmt = CDbl(TrnTotal) * (100 + XTaxRate) / 100
                        TrnExclAmt = TrnTotal
                    End If
                    Roundup(TrnInclAmt, 2)
                    Roundup(TrnExclAmt, 2)
                    ForeignCOS = 0
                    ForeignLineTotal = TrnTotal
                    ForeignUnitPrice = myItemOrder.Lines(LineNbr).UnitPrice
                    If myItemOrder.IsTaxInclusive Then
                        ForeignInclAmt = ForeignLineTotal
                        ForeignExclAmt = CDbl(ForeignLineTotal) / (100 + XTaxRate) * 100
                        ' The unit price is reduced to its tax-exclusive value only when the order
                        ' is tax-inclusive; on exclusive orders it already is.
                        ForeignUnitPrice = CDbl(ForeignUnitPrice) / (100 + XTaxRate) * 100
                    Else
                        ForeignInclAmt = CDbl(ForeignLineTotal) * (100 + XTaxRate) / 100
                        ForeignExclAmt = ForeignLineTotal
                    End If
                    Roundup(ForeignInclAmt, 2)
                    Roundup(ForeignExclAmt, 2)
                    ' GST is taken as the difference of the two rounded amounts, so the inclusive
                    ' amount always equals the exclusive amount plus GST to the cent.
                    ForeignGST = ForeignInclAmt - ForeignExclAmt
                End If

                ' This is called with no arguments, so the line's values reach it only through the
                ' module-level variables set above.
                DT_UpdateSimpleArrays()
SkipLineWrite:
            Next LineNbr

SkipReportWrite:
            ' This is reached for both written and skipped orders, so the progress bar ends at
            ' MYOBOrders.Count unless Escape stops the loop.
            RecCount += 1

            Progress.PBar.Value = RecCount

            ' DoEvents lets the progress form repaint and lets an Escape key press set
            ' EscapeKeyPressed, which abandons the remaining orders.
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For
        Next myItemOrder

        ' The progress form exists only if at least one order was looped over, so with no orders
        ' there is nothing to close.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
    End Sub


End Module
