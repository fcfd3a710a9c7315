' Imports MYOB AccountRight item sales invoices and maintains the module's shared lookup tables
' for item custom lists, array positions and job codes. The entry routine picks invoices or orders
' by TargetTable, and the invoice reader pages results from the SDK into a collection. It then
' runs each record through the header routine, which fills module-level header fields and clears
' Okay when the sale is filtered out; only sales that pass get their lines processed. All routines
' share module-level state such as I, N, sX and the CustomList arrays, so calls must not overlap.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module CommonRoutines
    ''' <summary>
    ''' Adds each non-blank list value from sX1, sX2 and sX3 as a custom-list entry tagged "I" with
    ''' its list number 1 to 3, records the matching list name, and counts each new entry in
    ''' CustomListsItem.
    ''' </summary>
    Public Sub UpdateItemCustomlists(ByRef sX1 As String, ByVal sX2 As String, ByVal sX3 As String, ByVal sXA1 As String, ByVal sXA2 As String, ByVal sXA3 As String)

        sX = "" : I = 1
        Do
            If I = 1 Then sX = sX1
            If I = 2 Then sX = sX2
            If I = 3 Then sX = sX3
            If sX <> "" Then
                N = 0
                For J = 1 To TotListSub
                    ' Duplicates are matched on text and list number, so text already
                    ' present in the same item list is not added again.
                    If CustomListType(J) = "I" And CustomListNbr(J) = I And CustomListText(J) = sX Then
                        N = J : Exit For
                    End If
                Next J
                If N = 0 Then
                    TotListSub = TotListSub + 1
                    CustList.ID = TotListSub
                    CustList.Text = sX
                    CustList.Nbr = I
                    If I = 1 Then
                        CustList.Name = sXA1
                        ItemCustomList1Name = sXA1
                    End If
                    If I = 2 Then
                        CustList.Name = sXA2
                        ItemCustomList2Name = sXA2
                    End If
                    If I = 3 Then
                        CustList.Name = sXA3
                        ItemCustomList3Name = sXA3
                    End If
                    CustList.Type = "Item"
                    ' The arrays grow in blocks of 50, so when TotListSub reaches 51 with
                    ' MaxListSub at 50, all five arrays are resized to 100 before the new entry is
                    ' stored.
                    If TotListSub > MaxListSub Then
                        MaxListSub = MaxListSub + 50
                        ReDim Preserve CustomListID(MaxListSub)
                        ReDim Preserve CustomListText(MaxListSub)
                        ReDim Preserve CustomListNbr(MaxListSub)
                        ReDim Preserve CustomListName(MaxListSub)
                        ReDim Preserve CustomListType(MaxListSub)
                    End If
                    CustomListID(TotListSub) = CustList.ID
                    CustomListText(TotListSub) = CustList.Text
                    CustomListNbr(TotListSub) = CustList.Nbr
                    CustomListName(TotListSub) = CustList.Name
                    CustomListType(TotListSub) = "I"
                    CustomListsItem = CustomListsItem + 1
                End If
            End If
            I = I + 1
        Loop While I <= 3

    End Sub
    ''' <summary>
    ''' Scans every slot up to MaxListSub without stopping at a match, so if the same text appears
    ''' twice in one list the last ID wins; XLong stays 0 when nothing matches.
    ''' </summary>
    Public Sub FindItemCustomListID(ByRef I As Short, ByRef sX As String, ByRef XLong As Integer)
        XLong = 0
        For N = 1 To MaxListSub
            If CustomListType(N) = "I" And CustomListNbr(N) = I Then
                If CustomListText(N) = sX Then
                    XLong = CustomListID(N)
                End If
            End If
        Next N
    End Sub
    ''' <summary>
    ''' Returns the 1-based slot holding AcSub, appending it as a new slot when absent; the array is
    ''' not resized here, so the caller must size it above the current TotArySub.
    ''' </summary>
    Public Sub FindArrayPosition(ByRef AcSub As Short, ByRef AryAcSub() As Integer, ByRef ArySub As Integer, ByRef TotArySub As Integer)
        ArySub = 0
        For I = 1 To TotArySub
            If AryAcSub(I) = AcSub Then
                ArySub = I : Exit For
            End If
        Next I
        If ArySub = 0 Then
            TotArySub = TotArySub + 1
            ArySub = TotArySub
            AryAcSub(ArySub) = AcSub
        End If
    End Sub
    ''' <summary>
    ''' Finds the first job whose code matches exactly; ValidJob is set to -1 (True) only on a
    ''' match, and JobSub stays 0 otherwise.
    ''' </summary>
    Public Sub GetJobSubFromCode(ByRef sCrtJobCode As String, ByRef JobSub As Integer)
        ValidJob = 0 : JobSub = 0
        For I = 1 To TotJobSub
            If JobCode(I) = sCrtJobCode Then
                JobSub = I
                ValidJob = -1
                Exit For
            End If
        Next I
    End Sub

    Public Sub ReadAPI_Item_Sales_Entries(ByRef SalesBySource As Boolean, ByRef SalesByDate As Boolean, ByRef sSaleUID As String, _
                    ByRef sInvoiceType As String, ByRef sInvoiceStatus As String, ByRef XExchRate As Decimal, ByRef CustSub As Short, ByRef sXDate As String, _
                    ByRef sXInvNo As String, ByRef sXPONbr As String, ByRef sXPrmDate As String, ByRef sXComment As String, ByRef sXMemo As String, _
                    ByRef XSalespersonID As Integer, ByRef sXSalesPerson As String, ByRef XBalance As Decimal)

        ' Only "INV" and "ORD" are dispatched; any other TargetTable value returns without reading
        ' anything.
        If TargetTable = "INV" Then
            ReadAPI_Item_Sales_Invoices(SalesBySource, SalesByDate, sSaleUID, sInvoiceType, sInvoiceStatus, XExchRate, CustSub, sXDate, _
                       sXInvNo, sXPONbr, sXPrmDate, sXComment, sXMemo, XSalespersonID, sXSalesPerson, XBalance)
        End If
        If TargetTable = "ORD" Then
            ReadAPI_Item_Sales_Orders(SalesBySource, SalesByDate, sSaleUID, sInvoiceType, sInvoiceStatus, XExchRate, CustSub, sXDate, _
                       sXInvNo, sXPONbr, sXPrmDate, sXComment, sXMemo, XSalespersonID, sXSalesPerson, XBalance)
        End If
    End Sub

    Public Sub ReadAPI_Item_Sales_Invoices(ByRef SalesBySource As Boolean, ByRef SalesByDate As Boolean, ByRef sSaleUID As String, _
                        ByRef sInvoiceType As String, ByRef sInvoiceStatus As String, ByRef XExchRate As Decimal, ByRef CustSub As Short, ByRef sXDate As String, _
                        ByRef sXInvNo As String, ByRef sXPONbr As String, ByRef sXPrmDate As String, ByRef sXComment As String, ByRef sXMemo As String, _
                        ByRef XSalespersonID As Integer, ByRef sXSalesPerson As String, ByRef XBalance As Decimal)

        'J=1 to record
        'J=2 to predicate
        'J=3 to Job
        RecCount = 0
        ' A date-based read resets the invoice counters and shows the waiting form, while a
        ' single-sale lookup leaves them as they are.
        If SalesByDate Then ReadingDBase.Msg.Text = "Requesting Item Sales Invoices ..." : ReadingDBase.Show()
        If SalesByDate Then TotInvceSub = 0
        If SalesByDate Then MaxInvceSub = 0

        Dim myReadAPI As MYOB.AccountRight.SDK.Services.ReadableRangeService(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice) = New MYOB.AccountRight.SDK.Services.Sale.ItemInvoiceService(APIConfig, Nothing, APITokens)
        Dim PgCollRetreived As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice)
        Dim APIMaxColl As New Microsoft.VisualBasic.Collection
        Dim APIRec As New MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice

        PageTopV = 100
        ' Starting at -100 makes the first pass skip 0, then 100, 200 and so on, fetching 100
        ' invoices per page.
        PageSkipV = 100 * (-1)
        Do
            Try
                If SalesBySource Then
                    ' A lookup by UID returns at most one match, so the loop exits after the first
                    ' successful request without paging.
                    sX = "?$filter=UID eq guid'" & sSaleUID & "'"
                Else
                    PageSkipV = PageSkipV + 100
                    sX = "?$filter=Date ge datetime'" & sAPIFromDate & "' and Date lt datetime'" & sAPIToDatePlusOne & "'&$top=" & PageTopV & "&$skip=" & PageSkipV
                End If
                PgCollRetreived = myReadAPI.GetRange(APIDataFile, sX, APICredentials)
                ' An empty page ends the paging loop; in UID mode it also means the sale was not
                ' found.
                If PgCollRetreived.Items.Count = 0 Then Exit Do

                For Each APIRec In PgCollRetreived.Items
                    APIMaxColl.Add(APIRec)
                Next
                If SalesBySource Then Exit Do

            Catch ex As Exception
                Okay = False : sX = "Error when reading Item Sales Invoices - " & vbNewLine & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
                ' On a timeout the user may keep going, in which case paging restarts from zero
                ' and the partial collection is discarded so no invoice is added twice; any other
                ' error, or a No answer, closes the form and leaves the routine.
                If TimeOutError Then
                    sX = sX & "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, MsgBoxStyle.YesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                If EscapeKeyPressed Then ReadingDBase.Close() : Okay = False : Exit Sub
                PageTopV = 100 : PageSkipV = 100 * (-1) : TimeOutError = False

                APIMaxColl.Clear()
            End Try
        Loop
        If SalesByDate Then RecCount = 0

        ReadingDBase.Close()


        For Each APIRec In APIMaxColl
            If SalesByDate Then
                If RecCount = 0 Then
                    ' The maximum is the record count plus one, so the bar never fills completely
                    ' while records are still being processed.
                    Progress.PBar.Minimum = 0 : Progress.PBar.Maximum = APIMaxColl.Count + 1
                    Progress.Text = "Reading Item Sales Invoices ..."
                    Progress.Show() : ProgressShowing = True
                End If
            End If
            N = Progress.PBar.Maximum

            'Retreive Sales Header - we first need to establish the details in the header to determine if lines are to be retreived
            Okay = True
            ' Sets sCrtStatus and the module-level header fields, and clears Okay when the
            ' customer, selection or salesperson filters reject the sale.
            RetreiveAPI_Item_Sales_Details(APIRec, Okay)

            ' The status tests repeat the header routine's early exits: a closed sale while closed
            ' invoices are excluded, or an open one when only closed sales are wanted, is skipped
            ' without reading its lines.
            If sCrtStatus = "C" And IncludeClosedInvoices = 0 Then
            ElseIf sCrtStatus <> "C" And ClosedSalesOnly Then
            Else
                N = Progress.PBar.Maximum
                If Okay Then ProcessAPI_Item_Sales_Invoice_Lines(APIRec)
                N = Progress.PBar.Maximum
            End If

            If SalesByDate Then RecCount = RecCount + 1
            If SalesByDate Then Progress.PBar.Value = RecCount
            If SalesByDate Then System.Windows.Forms.Application.DoEvents()
            ' DoEvents lets an Escape key press register, which stops processing of the remaining
            ' records.
            If EscapeKeyPressed Then Exit For
        Next APIRec

        ReadingDBase.Close()

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        If EscapeKeyPressed Then Exit Sub

        ' The completion flag is set only when the whole run finished without Escape.
        API_Item_Sales_Read = -1

    End Sub

    Public Sub RetreiveAPI_Item_Sales_Details(ByRef APIRec As MYOB.AccountRight.SDK.Contracts.Version2.Sale.ItemInvoice, ByRef Okay As Boolean)

        'If the invoice is closed do we need to retreive it ?
        If APIRec.Status.ToString = "Open" Then sCrtStatus = "O"
        ' Any status other than Open, Closed or Credit leaves sCrtStatus at the value from the
        ' previous invoice.
        If APIRec.Status.ToString = "Closed" Then sCrtStatus = "C"
        If APIRec.Status.ToString = "Credit" Then sCrtStatus = "CR"

        If sCrtStatus = "C" And IncludeClosedInvoices = 0 Then Exit Sub
        If sCrtStatus <> "C" And ClosedSalesOnly Then Exit Sub

        sCardUID = APIRec.Customer.UID.ToString
        ' The customer is looked up only when customers were loaded by ID; otherwise the CustSub
        ' passed in is kept, and a value of 0 rejects the sale.
        If CustLoadedByID Then CustSub = BinarySearch(DT_CardUID, sCardUID, TotCustSub)
        If CustSub > 0 Then
            If SelectedCardUID <> "" And sCardUID <> SelectedCardUID Then Okay = False
            If UseSelectionArray Then
                If Not DT_SelectedItem(CustSub) Then Okay = False
            End If
        Else
            Okay = False
        End If
        If Not Okay Then Exit Sub

        If Not IncludeNoSP Then
            Try
                ' A sale with no salesperson throws here, which blanks the name and UID and then
                ' rejects the sale when IncludeNoSP is off.
                sCrtSalesPersonUID = APIRec.Salesperson.UID.ToString
                SPSub = BinarySearch(EmplCardUID, sCrtSalesPersonUID, TotEmplSub)
                If SPSub > 0 Then
                    sXSalesPerson = EmplName(SPSub)
                Else
                    sXSalesPerson = ""
                End If
            Catch
                sXSalesPerson = "" : sCrtSalesPersonUID = ""
            End Try
            If sCrtSalesPersonUID = "" And Not IncludeNoSP Then Okay = False
        End If

        sSplitAddr = New String(7) {}
        Try
            ' The ship-to address is split into lines before Okay is checked, so these fields are
            ' filled even for a sale rejected by the salesperson test; on failure only the first
            ' line is blanked.
            sSplitAddr = Split(APIRec.ShipToAddress, vbNewLine, , CompareMethod.Binary)
            ExtractShippingAddress()
        Catch ex As Exception
            sShipAddress = "" : sSplitAddr(0) = ""
        End Try
        sShipCust = sSplitAddr(0)
        sShippingMethod = APIRec.ShippingMethod

        If Not Okay Then Exit Sub

        ' Keeps the first 10 characters of the date text.
        sXDate = Left(APIRec.Date, 10)
        sSaleUID = APIRec.UID.ToString
        sXPONbr = APIRec.CustomerPurchaseOrderNumber
        sXInvNo = APIRec.Number
        Try
            ' A missing promised date makes Value throw, which leaves sXPrmDate blank.
            sXPrmDate = APIRec.PromisedDate.Value
        Catch ex As Exception
            sXPrmDate = ""
        End Try
        sXComment = APIRec.Comment
        sXMemo = APIRec.JournalMemo

        Try
            sCrtTaxCode = APIRec.FreightTaxCode.Code
            ' If the sale has no freight tax code, the code is blanked and the rate falls to 0, so
            ' both freight amounts become equal.
            GetTaxRate(sCrtTaxCode, XTaxRate, TrnTaxCode)
        Catch ex As Exception
            sCrtTaxCode = "" : XTaxRate = 0
        End Try

        TotV = APIRec.Freight
        If APIRec.IsTaxInclusive = True Then
            FreightInclAmt = APIRec.Freight
            ' With a 10 percent rate, inclusive freight of 110 gives 110 / 110 * 100 = 100
            ' exclusive, and exclusive freight of 100 gives 100 * 110 / 100 = 110 inclusive.
            FreightExclAmt = TotV / (100 + XTaxRate) * 100
        Else
            FreightInclAmt = TotV * (100 + XTaxRate) / 100
            FreightExclAmt = APIRec.Freight
        End If
        Roundup(FreightInclAmt, 2) : Roundup(FreightExclAmt, 2)
        XFreight = FreightExclAmt

        For I = 1 To VB.Len(sXInvNo)
        Next I
        sCrtUID = ""
        XExchRate = 1 : If XExchRate = 0 Then XExchRate = 1
        XBalance = APIRec.BalanceDueAmount
        TotV = APIRec.TotalAmount
        XSales = TotV
        ' The line total is the invoice total less its tax, so freight stays inside it.
        XTotalLines = APIRec.TotalAmount - APIRec.TotalTax
        XTotalTax = APIRec.TotalTax

        Try
            ' A sale with no foreign currency throws on the first property read, and every foreign
            ' field is set to blank or zero together.
            ForeignCode = APIRec.ForeignCurrency.Code
            ForeignBalanceDue = APIRec.BalanceDueAmountForeign.Value
            ForeignTotal = APIRec.TotalAmountForeign.Value
            ForeignFreight = APIRec.FreightForeign.Value
            ForeignTax = APIRec.TotalTaxForeign.Value
        Catch ex As Exception
            ForeignCode = "" : ForeignBalanceDue = 0 : ForeignTotal = 0 : ForeignFreight = 0 : ForeignTax = 0
        End Try

    End Sub

End Module
