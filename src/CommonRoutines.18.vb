' Downloads service invoices dated within a from/to window from the accounting API, 200 at a time,
' into an in-memory collection. It then walks each kept invoice's lines, works out tax-inclusive
' and tax-exclusive amounts, and passes each line on through DT_UpdateSimpleArrays. Values move
' between steps through shared module variables, so sAPIFromDate, sAPIToDatePlusOne, the customer
' lookup table and sIncomeAcCode must be set before the call. A failed page either ends the
' routine or restarts the whole download.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Reflection
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.Banking
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports System.Security.Cryptography
Imports System.Dynamic
Imports System.Xml.Serialization
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Header
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.DatePicker
Imports MYOB.AccountRight.SDK.Services.Sale.JobSaleService


Partial Module CommonRoutines


#Region "Read invoices from the Accounting system into memory"

    Public Sub ReadSimpleSaleServiceInvoice()

        Dim SaleSer As New ServiceInvoiceService(APIConfig, Nothing, APITokens)
        Dim SalePage As PagedCollection(Of ServiceInvoice)
        Dim SaleList As New Collection
        Dim Sale As ServiceInvoice = New ServiceInvoice
        ReadingDBase.Msg.Text = "Requesting Service Invoice details ..."
        ReadingDBase.Show()
        ' Skip starts at -200 so that the first increment inside the loop requests records 0 to
        ' 199.
        PageTopV = 200 : PageSkipV = -200
        Do

            Try

                PageSkipV += 200
                ' The upper bound is "less than the day after the end date", so invoices on the
                ' last day are included whatever their time of day.
                sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'" & "&$top=" & PageTopV & "&$skip=" & PageSkipV
                SalePage = SaleSer.GetRange(APIDataFile, sX, APICredentials, Nothing)
                ' An empty page is the only normal way out of the download loop.
                If SalePage.Items.Count = 0 Then Exit Do
                For Each Sale In SalePage.Items
                    SaleList.Add(Sale)
                Next

            Catch ex As Exception
                Okay = False : sX = "Error when reading Service Sales: " & vbCrLf
                sX += InterpretMYOBException(ex)
                If TimeOutError Then
                    sX += "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, MsgBoxStyle.YesNo, "An Error has occured")
                    ' MsgBox returns 7 when the user answers No, which ends the routine.
                    If iMsgR = 7 Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then ReadingDBase.Close() : Okay = False : Exit Sub
                ' After a failure the user chose to continue past, paging and the list both
                ' restart from zero, so pages read before the failure are not added twice.
                PageTopV = 200 : PageSkipV = -200 : TimeOutError = 0
                SaleList.Clear()
            End Try
        Loop
        RecCount = 0 : ReadingDBase.Close()
        For Each Sale In SaleList
            ' The progress bar is set up on the first record, so nothing is shown when no invoices
            ' came back.
            If RecCount = 0 Then
                Progress.PBar.Minimum = 0 : Progress.PBar.Maximum = SaleList.Count
                Progress.Text = "Reading Service Sales Invoices ..." : Progress.Show()
                ProgressShowing = True
            End If
            Okay = True
            If Sale.Status.ToString = "ConvertedToInvoice" Then GoTo Skip
            If Sale.Lines Is Nothing Then GoTo Skip
            If RptNo <> "INVLCN" Then
                sCardUID = Sale.Customer.UID.ToString : CardSub = 0
                ' If CustLoadedByID is false, CardSub stays 0 and every invoice is skipped unless
                ' the report is INVLCN.
                If CustLoadedByID Then CardSub = BinarySearch(DT_CardUID, sCardUID, TotCustSub)
                If CardSub < 1 Then GoTo Skip
            End If
            sXDate = Sale.Date : sXPONbr = Sale.CustomerPurchaseOrderNumber
            sXRef = Sale.Number : sXComment = Sale.Comment : sXMemo = Sale.JournalMemo
            sXStatus = Sale.Status.ToString : XExchRate = 1
            If XExchRate = 0 Then XExchRate = 1
            TotV = Sale.TotalAmount : XTotalLines = Sale.TotalAmount - Sale.TotalTax
            XTotalTax = Sale.TotalTax

            For LineNbr = 0 To Sale.Lines.Count - 1
                If Sale.Lines(LineNbr).Total = 0 Then GoTo NxtLine
                ' Lines with a zero total are dropped, and only lines whose Type name starts with
                ' "T" are kept.
                If Left(Sale.Lines(LineNbr).Type.ToString, 1) <> "T" Then GoTo NxtLine
                AcSub = 0 : TrnInclAmt = 0 : TrnExclAmt = 0 : XCOS = 0
                Try
                    ' Every line is posted to sIncomeAcCode; if the search throws, AcSub is left
                    ' at 0.
                    sCrtAcCode = sIncomeAcCode : AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
                Catch ex As Exception : AcSub = 0
                End Try
                sXDescr = Sale.Lines(LineNbr).Description
                If sXDescr <> "" Then sXMemo = sXDescr Else sXMemo = Sale.JournalMemo
                ' If the line has no usable tax code, the rate falls back to 0, so the inclusive
                ' and exclusive amounts come out equal.
                Try : sCrtTaxCode = Sale.Lines(LineNbr).TaxCode.Code : GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
                Catch ex As Exception : sCrtTaxCode = "" : XTaxRate = 0
                End Try
                TrnTotal = Sale.Lines(LineNbr).Total
                If Sale.IsTaxInclusive Then
                    ' For example, an inclusive total of 110 at a 10 rate gives 110 / 110 * 100 =
                    ' 100 exclusive; an exclusive 100 gives 100 * 110 / 100 = 110 inclusive.
                    TrnInclAmt = TrnTotal : TrnExclAmt = CDec(TrnInclAmt / (100 + XTaxRate) * 100)
                Else : TrnInclAmt = CDec(TrnTotal * (100 + XTaxRate) / 100) : TrnExclAmt = TrnTotal
                End If
                Roundup(TrnInclAmt, 2) : Roundup(TrnExclAmt, 2)
                ' The foreign figures repeat the local calculation because the exchange rate is
                ' fixed at 1.
                ForeignCOS = 0 : ForeignLineTotal = TrnTotal
                If Sale.IsTaxInclusive Then
                    ForeignInclAmt = ForeignLineTotal : ForeignExclAmt = CDec(ForeignLineTotal / (100 + XTaxRate) * 100)
                    ForeignUnitPrice = CDec(ForeignLineTotal / (100 + XTaxRate) * 100)
                Else : ForeignInclAmt = CDec(ForeignLineTotal * (100 + XTaxRate) / 100) : ForeignExclAmt = ForeignLineTotal : ForeignUnitPrice = ForeignLineTotal
                End If
                Roundup(ForeignInclAmt, 2) : Roundup(ForeignExclAmt, 2)
                ' Tax is taken from the two amounts after rounding, so exclusive plus tax always
                ' equals the rounded inclusive amount.
                ForeignGST = ForeignInclAmt - ForeignExclAmt

                ' Records the current line from the shared variables set above.
                DT_UpdateSimpleArrays()

NxtLine:    Next
Skip:       RecCount += 1 : Progress.PBar.Value = RecCount : Application.DoEvents()
            If EscapeKeyPressed Then Exit For
        Next
        If ProgressShowing Then Progress.Hide() : Progress.Close() : ProgressShowing = False

    End Sub

#End Region


End Module
