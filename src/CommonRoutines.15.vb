' Fetches customer sale invoices in a date range from the AccountRight API and loads each one into
' a set of parallel Sale arrays, starting at index 1. It works through shared variables such as
' TotArySub, MaxArySub, RecCount and the card tables. All pages are collected first, so the
' progress bar's maximum is known before any invoice is processed. A helper pulls a ship number
' from the last word of a string, and another checks an account code through BinarySearch.
Option Strict Off
Option Explicit On
Imports System.Security.Cryptography
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Communication
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports MYOB.AccountRight.SDK.Services.Filtering

Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger

Partial Module CommonRoutines

    ''' <summary>
    ''' Sets sShipNbr to the text after the last space in sX, or to all of sX if there is no space;
    ''' sX is left unchanged. For example, "Ship 12A45" gives "12A45" (four digits, kept), while
    ''' "Order AB1" gives "" (one digit).
    ''' </summary>
    Public Sub ExtractShipRecordNumber(ByRef sX As String)

        sX2 = ""
        J = Len(sX)
        ' Scanning from the end builds the tail reversed, e.g. "12A45" becomes "54A21".
        Do While J >= 1
            sX1 = Mid(sX, J, 1)
            If sX1 = " " Then Exit Do
            sX2 = sX2 & sX1
            J = J - 1
        Loop

        ' Reverses the tail again to restore its original order.
        sShipNbr = ""
        J = Len(sX2)
        Do While J >= 1
            sShipNbr = sShipNbr & Mid(sX2, J, 1)
            J = J - 1
        Loop

        N = 0
        For I = 1 To Len(sShipNbr)
            sX1 = Mid(sShipNbr, I, 1)
            If IsNumeric(sX1) Then N = N + 1
        Next

        ' A tail with fewer than three digits anywhere in it is not accepted as a ship number.
        If N < 3 Then sShipNbr = ""

    End Sub

    Private Sub CheckAcValid()
        ' Any result above zero counts as a match, and AcSub keeps the index that was found.
        AcSub = BinarySearch(AcCode, sCrtAcCode, TotAcSub)
        If AcSub > 0 Then AccountValid = True Else AccountValid = False
    End Sub

    Public Sub ReadSimpleCustomerSales()

        MaxArySub = 0 : TotArySub = 0

        ' Resets every array to a single element 0. Records are stored from index 1, so element 0
        ' stays unused.
        ReDim SaleType(MaxArySub), SaleJobSub(MaxArySub), SaleAcSub(MaxArySub), SaleCardSub(MaxArySub)
        ReDim SaleSrc(MaxArySub), SaleDate(MaxArySub), SaleRef(MaxArySub), SaleMemo(MaxArySub)
        ReDim SaleLocalAmount(MaxArySub), SaleForeignAmount(MaxArySub)
        ReDim SaleCurrCode(MaxArySub), SaleCurrRate(MaxArySub)

        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Sales Invoices ..." : ReadingDBase.Show()

        Dim sales As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.Invoice)
        Dim saleInvoiceService As MYOB.AccountRight.SDK.Services.Sale.InvoiceService
        saleInvoiceService = New MYOB.AccountRight.SDK.Services.Sale.InvoiceService(APIConfig, Nothing, APITokens)
        Dim DetailInvoice As New Collection
        Dim invoice As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.Invoice

        Try
            ' The lower bound is inclusive. The upper bound is the day after the To date and is
            ' exclusive, so the whole last day is included.
            sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'"
            sales = saleInvoiceService.GetRange(APIDataFile, sX, APICredentials)
            For Each invoice In sales.Items
                DetailInvoice.Add(invoice)
            Next
            ' Follows each NextPageLink query until none is left.
            Do While sales.NextPageLink IsNot Nothing
                sales = saleInvoiceService.GetRange(APIDataFile, sales.NextPageLink.Query, APICredentials)
                For Each invoice In sales.Items
                    DetailInvoice.Add(invoice)
                Next
            Loop
        Catch ex As Exception
            ' A failure on any page, including a later one, drops everything fetched and sets Okay
            ' to False.
            sX = "No Sales Invoices found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each invoice In DetailInvoice

            ' RecCount only grows when an invoice is stored, so this setup runs again for each
            ' skipped invoice until the first one is stored.
            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = DetailInvoice.Count
                Progress.Text = "Reading Sales Invoices ..."
                Progress.Show()
                ProgressShowing = True
            End If

            sCardUID = invoice.Customer.UID.ToString
            CardSub = 0
            CardSub = BinarySearch(MainCrdUID, sCardUID, TotMainCrdSub)
            ' Invoices whose customer is not in MainCrdUID are skipped and not counted.
            If CardSub < 1 Then
                GoTo FoundBadBit
            End If

            AcSub = 0

            sXDate = Left(invoice.Date, 10)

            sXPONbr = invoice.CustomerPurchaseOrderNumber
            sXRef = invoice.Number

            sXComment = invoice.Comment
            sXMemo = invoice.JournalMemo

            sXSrc = "SJ"

            sXStatus = invoice.Status.ToString

            JobSub = 0

            TotV = CDec(invoice.TotalAmount)
            Try
                XTotalTax = CDec(invoice.TotalTax)
            Catch ex As Exception
                XTotalTax = 0
            End Try
            Try
                XFreight = CDec(invoice.Freight)
            Catch ex As Exception
                XFreight = 0
            End Try
            XTotalLines = TotV - XTotalTax
            ' The local amount excludes tax and freight: a total of 115 with tax 15 and freight 10
            ' gives 90.
            AmtV = TotV - XTotalTax - XFreight

            ' A local-currency invoice makes one of these accesses throw. It then falls back to
            ' rate 1, AUD or NZD from UserCountry, and the local amount.
            Try
                sCrtForeignCode = invoice.ForeignCurrency.Code
                XExchRate = invoice.CurrencyExchangeRate.GetValueOrDefault()
                TotForeignV = CDec(invoice.TotalAmountForeign.Value)
                Try
                    XTotalTaxForeign = CDec(invoice.TotalTaxForeign.Value)
                Catch ex As Exception
                    XTotalTaxForeign = 0
                End Try
                Try
                    XFreightForeign = CDec(invoice.FreightForeign.Value)
                Catch ex As Exception
                    XFreightForeign = 0
                End Try

                ForeignV = CDec(TotForeignV - XTotalTaxForeign - XFreightForeign)

            Catch ex As Exception
                XExchRate = 1
                sCrtForeignCode = If(UserCountry = "AU", "AUD", "NZD")
                ForeignV = AmtV
            End Try

            ' A zero rate is stored as 1.
            If XExchRate = 0 Then XExchRate = 1

            TotArySub = TotArySub + 1
            ' The arrays grow by TotalArrayLimit slots whenever they are full, keeping existing
            ' entries.
            If TotArySub > MaxArySub Then
                MaxArySub = MaxArySub + TotalArrayLimit
                ReDim Preserve SaleType(MaxArySub), SaleJobSub(MaxArySub), SaleAcSub(MaxArySub), SaleCardSub(MaxArySub)
                ReDim Preserve SaleSrc(MaxArySub), SaleDate(MaxArySub), SaleRef(MaxArySub), SaleMemo(MaxArySub)
                ReDim Preserve SaleLocalAmount(MaxArySub), SaleForeignAmount(MaxArySub)
                ReDim Preserve SaleCurrCode(MaxArySub), SaleCurrRate(MaxArySub)
            End If
            SaleJobSub(TotArySub) = CShort(JobSub)
            SaleAcSub(TotArySub) = AcSub
            SaleCardSub(TotArySub) = CardSub
            SaleSrc(TotArySub) = sXSrc
            SaleDate(TotArySub) = sXDate
            SaleRef(TotArySub) = sXRef
            SaleMemo(TotArySub) = sXMemo
            SaleLocalAmount(TotArySub) = AmtV
            SaleForeignAmount(TotArySub) = ForeignV
            SaleCurrCode(TotArySub) = sCrtForeignCode
            SaleCurrRate(TotArySub) = CDec(XExchRate)

            RecCount = RecCount + 1

            Progress.PBar.Value = RecCount
            ' DoEvents lets the form repaint and lets an Escape press register. Escape stops the
            ' loop but keeps the records stored so far.
            System.Windows.Forms.Application.DoEvents()
            If EscapeKeyPressed Then Exit For

FoundBadBit:

        Next

        ' The progress form only opens once an invoice is stored, so it is closed only if it was
        ' shown.
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

End Module
