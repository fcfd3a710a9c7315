' Builds the customer and shipping details for each sale in the item sales reports, with the
' report code in RptNo choosing the steps. PrepareSalesDetails reads module state that is set
' before it runs, such as CustSub, sSaleUID and the ship name and lines. It writes its results to
' shared arrays: each customer's first sale, a growing table of distinct shipping addresses, and
' the identifier letters and group names seen while lists load. It ends by setting Okay, which
' says whether the current sale belongs in the report.
Imports System.Math
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Services.Inventory
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.General
Imports MYOB.AccountRight.SDK.Validation
Imports System.IO.Ports
Imports LicenceValidator

Partial Module ReportITP
    ''' <summary>
    ''' Indexed by identifier letter position, so A is 1 and B is 2, from Asc(letter) - 64.
    ''' </summary>
    Public IDFFound() As Short
    ''' <summary>
    ''' Parallel arrays with one slot per shipping address, used from 1 to TotShipSub. They are
    ''' always resized together so an index means the same entry in each.
    ''' </summary>
    Public ShipLine1() As String, ShipLine2() As String, ShipLine3() As String, ShipLine4() As String,
   ShipLine5() As String, ShipPhone() As String, ShipContact() As String, ShipAddrTotal() As Decimal,
   ShipShipCustSub() As Short, ShipSaleCustSub() As Short, ShipLineAdded() As Short
    Public AryCustContact() As String, AryCustPhone() As String
    Public AryCustFound() As Short
    Dim FirstShipAddr() As String
    Public Found As Boolean
    Public LoadingLists As Short

    ''' <summary>
    ''' Card index whose name matches the ship-to name, or 0 when no card matches.
    ''' </summary>
    Dim ShipCustSub As Short
    ''' <summary>
    ''' Chooses which of customer lists 1 to 3 supplies CustGroupID. Any other value leaves the
    ''' group ID at 0.
    ''' </summary>
    Dim XCustListNbr As Short
    Private sShipCustName As String
    Private sXIdents As String
    Private sShipLine2 As String
    Private sShipLine3 As String
    Private sShipLine4 As String

    Private Sub PrepareSalesDetails()
        ' Okay still holds the value it had before this call here. It is reset further down.
        If ClosedSalesOnlyITP And Not Okay Then Exit Sub

        ' The block is skipped only when the report is ITSITM and ItemTotalsOnly is set.
        If (RptNo = "ITSITM" And ItemTotalsOnly) = 0 Then

            ' An empty UID marks a customer with no recorded sale yet, so only the first sale is
            ' kept. FirstShipAddr is a single array, so each new first sale overwrites it.
            If DT_CustFirstSaleUID(CustSub) = "" Then
                DT_CustFirstSaleUID(CustSub) = sSaleUID
                If RptNo <> "ITSVOL" Then
                    FirstShipAddr(2) = sShipLine2
                    FirstShipAddr(3) = sShipLine3
                    FirstShipAddr(4) = sShipLine4
                End If
            End If

            sXCustName = DT_CustName(CustSub)
            If (RptNo = "ITSCIT" Or RptNo = "ITSITM" Or RptNo = "SCSHIP") And UseShippingAddress Then
                If MergeCustomers = 0 Then

                    sXCustName = sShipCustName
                    ShipSub = 0
                    ShipCustSub = 0
                    For I = 1 To TotCardSub
                        sX = ""
                        N = InStr(DT_CustName(I), ",")
                        ' Turns a "Last, First" card name into "First Last" so it can match a
                        ' ship-to name. For example, "Smith, John" has N = 6, giving "John" & " "
                        ' & "Smith".
                        If N > 0 Then sX = LTrim(Mid(DT_CustName(I), N + 1)) & " " & Left(DT_CustName(I), N - 1)
                        If DT_CustName(I) = sXCustName Then ShipCustSub = I
                        If sX = sXCustName Then ShipCustSub = I
                        If ShipCustSub > 0 Then
                            ' The search for an existing address runs only after a card matched.
                            ' With IncludeDebtor, an entry must also belong to the same sale
                            ' customer.
                            For N = 1 To TotShipSub
                                If IncludeDebtor Then
                                    If ShipLine1(N) = sXCustName And ShipSaleCustSub(N) = CustSub Then
                                        ShipSub = N
                                        Exit For
                                    End If
                                Else
                                    If ShipLine1(N) = sXCustName Then
                                        ShipSub = N
                                        Exit For
                                    End If
                                End If
                            Next N
                        End If
                        If ShipCustSub > 0 Then Exit For
                    Next I

                    ' No matching entry, so a new one is appended. The arrays grow in steps of
                    ' 200, and Preserve keeps the entries already stored.
                    If ShipSub = 0 Then
                        TotShipSub = TotShipSub + 1
                        If TotShipSub > MaxShipSub Then
                            MaxShipSub = MaxShipSub + 200
                            ReDim Preserve ShipLine1(MaxShipSub), ShipLine2(MaxShipSub), ShipLine3(MaxShipSub), ShipLine4(MaxShipSub), ShipLine5(MaxShipSub), ShipPhone(MaxShipSub), ShipContact(MaxShipSub), ShipAddrTotal(MaxShipSub),
                                ShipShipCustSub(MaxShipSub), ShipSaleCustSub(MaxShipSub), ShipLineAdded(MaxShipSub)
                        End If
                        ShipSub = TotShipSub
                        ShipLine1(TotShipSub) = sShipCustName
                        ShipLine2(TotShipSub) = sShipLine2
                        ShipLine3(TotShipSub) = sShipLine3
                        ShipLine4(TotShipSub) = sShipLine4
                        ShipShipCustSub(TotShipSub) = ShipCustSub
                        ShipSaleCustSub(TotShipSub) = CustSub
                        ' Contact and phone are copied only when a card matched. Otherwise they
                        ' stay as they were.
                        If ShipCustSub > 0 Then
                            ShipContact(TotShipSub) = AryCustContact(ShipCustSub)
                            ShipPhone(TotShipSub) = AryCustPhone(ShipCustSub)
                        End If
                        ShipLineAdded(TotShipSub) = False
                    End If
                End If
            End If

            sX = sXCustName
            'Filtering layout custid first line A - custid /or not Top Layer selected custGroup
            If SelectIdentifiers = 0 Then
                ' Inside this block SelectIdentifiers is 0, so the inner Not test passes and the
                ' group comes from the list chosen by XCustListNbr.
                CustGroupID = 0
                If Not SelectIdentifiers Then
                    If XCustListNbr = 1 Then CustGroupID = DT_CustList1ID(CustSub)
                    If XCustListNbr = 2 Then CustGroupID = DT_CustList2ID(CustSub)
                    If XCustListNbr = 3 Then CustGroupID = DT_CustList3ID(CustSub)
                End If
                sListType = "C"
                GetCustListText()
            End If
        End If

        If LoadingLists Then
            If FilterByCustGroup Or ReportByCustGroup Then
                If SelectIdentifiers Then  'A,B,C,D
                    ' Each letter of the customer's identifiers is added once to sXIdentsFound and
                    ' flagged in IDFFound. For example, "AC" sets IDFFound(1) and IDFFound(3).
                    sXIdents = DT_CustIdents(CustSub)    '"ABCD"
                    For I = 1 To Len(sXIdents)
                        sX = Mid(sXIdents, I, 1)  'A
                        Found = False
                        For K = 1 To Len(sXIdentsFound)
                            If Mid(sXIdentsFound, K, 1) = sX Then
                                Found = True
                                Exit For
                            End If
                        Next K
                        If Not Found Then sXIdentsFound = sXIdentsFound & sX
                        N = Asc(sX) - 64
                        IDFFound(N) = True

                    Next I 'I
                Else
                    ' Without identifier selection, the customer's group ID is added to the group
                    ' names instead.
                    XGroupID = CustGroupID
                    sListType = "C"
                    ITP_AddGroupName()
                End If
            End If
        End If

        Okay = False

        ' Customer-based reports need a real customer index. During list loading the customer is
        ' also marked as found, because both statements after Then are conditional.
        If (RptNo = "ITSCIT" Or RptNo = "ITSVOL" Or RptNo = "SCSHIP") And CustSub > 0 Then ' CardName = Customer
            Okay = True
            If LoadingLists Then SalesFound = True : AryCustFound(CustSub) = True
        End If

        ' ItemTotalsOnly accepts the sale whatever the report code or customer.
        If (RptNo = "ITSITM" And CustSub > 0) Or ItemTotalsOnly Then   'Item Sales by Customer and Item Sales by Supplier reports
            SalesFound = True
            Okay = True
        End If

        If RptNo = "ITSVOL" Then
            If SelectedCategoryNbr > 0 Then
                ' When a category is selected, a volume report drops any sale whose category code
                ' differs.
                If CatgyCode(SelectedCategoryNbr) <> sCategoryCode Then Okay = False
            End If
        End If

    End Sub

End Module
