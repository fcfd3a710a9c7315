' Loads every customer card from the AccountRight API, filters the cards, and hands each one that
' passes to DataTransfer.DT_UpdateCustomer, which fills the DT_ customer arrays. The cards are
' fetched page by page and sorted. A card is dropped when it is inactive or when it fails any of
' up to three custom-list ID filters. The routines share a lot of module-level state: scratch
' strings, counters and loaded flags. The first read registers custom-list values through
' UpdateCustomerCustomlists and then sets CustomListsCustomerLoaded, so later reads only look IDs
' up. XXGetCustomLists builds the customer, supplier and item custom lists in that order, each
' only if it was requested and is not yet loaded.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Contact


Partial Module CommonRoutines
    ''' <summary>
    ''' A positive List1ID, List2ID or List3ID keeps only cards whose resolved ID in that list
    ''' equals it, and zero turns that filter off. MaxCustSub and TotCustSub are zeroed here and
    ''' then passed to DT_UpdateCustomer for each kept card.
    ''' </summary>
    Public Sub ReadCustomersByID( _
                ByRef MaxCustSub As Short, _
                ByRef TotCustSub As Short, _
                ByRef List1ID As Integer, _
                ByRef List2ID As Integer, _
                ByRef List3ID As Integer)

        ' The nDummy values are never assigned, so DT_UpdateCustomer always receives 0 for them.
        Dim nDummy1 As Short, nDummy2 As Short, nDummy3 As Short
        Dim sLast As String = ""

        '   Reset counters and create DT_ arrays
        ExitOkay = False
        ' ExitOkay stays False unless the whole loop finishes without Escape, which lets callers
        ' tell a complete load from an interrupted one.
        MaxCustSub = 0
        TotCustSub = 0
        RecCount = 0
        MaxCustSub = 0

        ' ReDim without Preserve discards the earlier customer data and leaves each array with
        ' only element 0 before any card is added.
        ReDim DT_CardUID(MaxCustSub)
        ReDim DT_CustDisplayID(MaxCustSub)
        ReDim DT_CustFirstName(MaxCustSub)
        ReDim DT_CustSurName(MaxCustSub)
        ReDim DT_CustName(MaxCustSub)
        ReDim DT_CustIndividual(MaxCustSub)
        ReDim DT_CustFirstSaleUID(MaxCustSub)
        ReDim DT_CustLoaded(MaxCustSub)
        ReDim DT_CustList1ID(MaxCustSub)
        ReDim DT_CustList2ID(MaxCustSub)
        ReDim DT_CustList3ID(MaxCustSub)
        ReDim DT_CustField1(MaxCustSub)
        ReDim DT_CustField2(MaxCustSub)
        ReDim DT_CustField3(MaxCustSub)
        ReDim DT_CustTotSales(MaxCustSub)
        ReDim DT_CustTotUnits(MaxCustSub)
        ReDim DT_CustTotGST(MaxCustSub)
        ReDim DT_CustIdents(MaxCustSub)
        ReDim DT_CustPhone1(MaxCustSub)
        ReDim DT_CustFax1(MaxCustSub)
        ReDim DT_CustState(MaxCustSub)
        ReDim DT_CustTaxNumber(MaxCustSub)
        ReDim DT_CustCurrencyUID(MaxCustSub)
        ReDim DT_CustSalesPerson(MaxCustSub)
        ReDim DT_CustNotes(MaxCustSub)

        '   If Customer Custom lists have not yet been read, then reset maximum subs
        If CustomListsCustomerLoaded = 0 Then
            ' The list maxima are reset because UpdateCustomerCustomlists rebuilds the customer
            ' lists from the cards read below.
            MaxCustListSub1 = 0
            MaxCustListSub2 = 0
            MaxCustListSub3 = 0
        End If

        ReadingDBase.Msg.Text = "Requesting Customer details ..."

        ReadingDBase.Show()


        Dim cust As Contact.Customer
        Dim customers As PagedCollection(Of Contact.Customer)

        'get all customers, page by page
        Dim CI As New Contact.CustomerService(APIConfig, Nothing, APITokens)
        Dim contacts As New List(Of Contact.Customer)
        Try
            ' An empty query returns the first page, and each later page is requested with the
            ' query string from the previous page's NextPageLink until there is none.
            customers = CI.GetRange(APIDataFile, "", APICredentials)

            For Each cust In customers.Items
                contacts.Add(cust)
            Next

            While customers.NextPageLink IsNot Nothing
                customers = CI.GetRange(APIDataFile,
                                       customers.NextPageLink.Query,
                                       credentials:=APICredentials)
                For Each cust In customers.Items
                    contacts.Add(cust)
                Next
            End While

            ' Because of this sort, cards reach DT_UpdateCustomer in the order CustomerSorter
            ' defines, not in API order.
            contacts.Sort(New CustomerSorter)

        Catch ex As Exception

            ' Any failure while fetching or sorting abandons the read. The arrays stay emptied,
            ' Okay is set False and no loaded flag changes.
            sX = "Error when reading Customers - " & vbCrLf
            sX = sX & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            MessageBox.Show(sX, "An Error has occured ")
            Okay = False
            ReadingDBase.Close()
            Exit Sub

        End Try

        ReadingDBase.Close()
        '   Now read all Customers in

        For Each cust In contacts
            If RecCount = 0 Then
                Progress.PBar.Minimum = 0
                ' The maximum counts inactive and filtered cards too, because RecCount rises at
                ' NextCard for every card.
                Progress.PBar.Maximum = contacts.Count
                Progress.Text = "Reading Customers ..."
                Progress.Show()
                ProgressShowing = True
            End If
            ' Inactive cards jump to NextCard, so they are still counted for progress.
            If Not cust.IsActive Then
                If Not IncludeInactiveCustomers Then
                    GoTo NextCard
                End If
            End If

            sCrtGuid = cust.UID
            sCardRecUID = cust.UID.ToString

            ' An individual becomes "LastName, FirstName", for example "Smith, Jo". A company uses
            ' CompanyName and gets blank first and last names.
            If cust.IsIndividual Then
                sXCustName = cust.LastName & ", " & cust.FirstName
                sXCustFirstName = cust.FirstName
                sXCustSurName = cust.LastName
                sIsIndividual = "Y"
            Else
                sXCustName = cust.CompanyName
                sXCustFirstName = ""
                sXCustSurName = ""
                sIsIndividual = "N"
            End If

            sXCustName = Trim(sXCustName)
            ' LongestCustName is not reset here, so it holds the longest trimmed name seen across
            ' all reads.
            If Len(sXCustName) > LongestCustName Then LongestCustName = Len(sXCustName)
            sXCustDisplayID = cust.DisplayID
            If sXCustDisplayID = "*None" Then sXCustDisplayID = ""
            ' Each missing list, value or label becomes a blank string, so later comparisons never
            ' meet Nothing.
            If Not cust.CustomList1 Is Nothing Then
                If Not cust.CustomList1.Value Is Nothing Then sX1 = cust.CustomList1.Value.ToString Else sX1 = ""
                If Not cust.CustomList1.Label Is Nothing Then sXA1 = cust.CustomList1.Label.ToString Else sXA1 = ""
            Else
                sX1 = ""
                sXA1 = ""
            End If
            If Not cust.CustomList2 Is Nothing Then
                If Not cust.CustomList2.Value Is Nothing Then sX2 = cust.CustomList2.Value.ToString Else sX2 = ""
                If Not cust.CustomList2.Label Is Nothing Then sXA2 = cust.CustomList2.Label.ToString Else sXA2 = ""
            Else
                sX2 = ""
                sXA2 = ""
            End If
            If Not cust.CustomList3 Is Nothing Then
                If Not cust.CustomList3.Value Is Nothing Then sX3 = cust.CustomList3.Value.ToString Else sX3 = ""
                If Not cust.CustomList3.Label Is Nothing Then sXA3 = cust.CustomList3.Label.ToString Else sXA3 = ""
            Else
                sX3 = ""
                sXA3 = ""
            End If
            ' On the first load each value is registered before it is looked up, so the lookups
            ' below can find it.
            If CustomListsCustomerLoaded = 0 Then UpdateCustomerCustomlists(sX1, sX2, sX3, sXA1, sXA2, sXA3)
            XList1ID = 0
            XList2ID = 0
            XList3ID = 0
            ' A blank value leaves that list's ID at 0, so any positive filter on that list
            ' rejects the card.
            For I = 1 To 3
                If I = 1 Then
                    sX = sX1
                    If sX <> "" Then FindCustomerCustomListID(I, sX, XLong) : XList1ID = XLong
                End If
                If I = 2 Then
                    sX = sX2
                    If sX <> "" Then FindCustomerCustomListID(I, sX, XLong) : XList2ID = XLong
                End If
                If I = 3 Then
                    sX = sX3
                    If sX <> "" Then FindCustomerCustomListID(I, sX, XLong) : XList3ID = XLong
                End If
            Next I
            ' Example: with List1ID = 5, a card whose list 1 value resolves to 3 is skipped. With
            ' List1ID = 0, every card passes this test.
            If List1ID > 0 And XList1ID <> List1ID Then GoTo NextCard
            If List2ID > 0 And XList2ID <> List2ID Then GoTo NextCard
            If List3ID > 0 And XList3ID <> List3ID Then GoTo NextCard

            Try
                ' A missing CustomField object raises an exception here, which is caught and
                ' turned into a blank value.
                sCrtField1 = cust.CustomField1.Value
            Catch ex As Exception
                sCrtField1 = ""
            End Try
            Try
                sCrtField2 = cust.CustomField2.Value
            Catch ex As Exception
                sCrtField2 = ""
            End Try
            Try
                sCrtField3 = cust.CustomField3.Value
            Catch ex As Exception
                sCrtField3 = ""
            End Try
            ' Only the first address supplies phone, fax, city and state.
            If Not cust.Addresses Is Nothing AndAlso Not cust.Addresses.ElementAtOrDefault(0) Is Nothing Then
                sCrtPhone1 = cust.Addresses.ElementAtOrDefault(0).Phone1
                sCrtFax1 = cust.Addresses.ElementAtOrDefault(0).Fax
                sCrtCity = cust.Addresses.ElementAtOrDefault(0).City
                sCrtState = cust.Addresses.ElementAtOrDefault(0).State
            Else
                sCrtPhone1 = ""
                sCrtFax1 = ""
                sCrtCity = ""
                sCrtState = ""
            End If

            Try
                XCreditLimit = cust.SellingDetails.Credit.Limit
            Catch ex As Exception
                XCreditLimit = 0
            End Try

            Try
                If cust.SellingDetails.Credit.OnHold Then sCrtOnHOld = "Y" Else sCrtOnHOld = ""
            Catch ex As Exception
                sCrtOnHOld = ""
            End Try

            Try

                ' Any of the selling-detail objects may be absent, so each read falls back to
                ' blank or 0 instead of stopping the loop.
                If Not cust.SellingDetails Is Nothing Then
                    Try
                        sCrtSPersonName = cust.SellingDetails.SalesPerson.Name
                    Catch ex As Exception
                        sCrtSPersonName = ""
                    End Try
                End If
            Catch ex As Exception
                sCrtSPersonName = ""
            End Try

            Try
                sCrtPriceLevel = cust.SellingDetails.ItemPriceLevel
            Catch ex As Exception
                sCrtPriceLevel = ""
            End Try

            Try
                sCrtTaxNumber = cust.SellingDetails.TaxIdNumber
            Catch ex As Exception
                sCrtTaxNumber = ""
            End Try

            XBalance = cust.CurrentBalance

            Try
                sCurrencyUID = cust.ForeignCurrency.UID.ToString
            Catch
                sCurrencyUID = ""
            End Try
            ' The flag is set to -1 (True) only for a foreign-currency card that has a non-zero
            ' balance. It is never cleared here.
            If sCurrencyUID <> "" And XBalance <> 0 Then ForeignSalesFound = -1

            sCrtIdentifiers = ""
            ' At most 26 identifiers are read, stopping at the collection's Count. Their values
            ' are joined into sCrtIdentifiers. Each non-blank label is stored in IDFDescr at the
            ' value's character code minus 64, so value "C" stores its label at index 3.
            For I = 0 To 25
                If Not cust.Identifiers Is Nothing Then
                    If I = cust.Identifiers.Count Then Exit For
                    If Not cust.Identifiers.ElementAtOrDefault(I).Value Is Nothing Then sX1 = cust.Identifiers.ElementAtOrDefault(I).Value.ToString Else sX1 = ""
                    If Not cust.Identifiers.ElementAtOrDefault(I).Label Is Nothing Then sX2 = cust.Identifiers.ElementAtOrDefault(I).Label.ToString Else sX2 = ""
                    If sX2 <> "" Then
                        N = Asc(sX1) - 64
                        IDFDescr(N) = sX2
                    End If
                    sCrtIdentifiers = sCrtIdentifiers & sX1
                Else
                    sCrtIdentifiers = ""
                End If
            Next I
            sCrtNotes = cust.Notes

            '   update DataTransfer arrays
            DataTransfer.DT_UpdateCustomer _
                    (sCardRecUID, _
                    sXCustName, _
                    sXCustDisplayID, sLast, _
                    XList1ID, _
                    XList2ID, _
                    XList3ID, _
                   nDummy1, nDummy2, nDummy3, TotCustSub, MaxCustSub)

' Both skipped and kept cards arrive here. DoEvents lets the progress form repaint and lets an
' Escape key press be noticed, which ends the loop.
NextCard:
            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
            If EscapeKeyPressed Then Exit For
        Next cust

        ReadingDBase.Close()

        If ProgressShowing Then Progress.Hide() : Progress.Close() : ProgressShowing = False

        ' Leaving on Escape skips the flags below, so the customers count as not loaded and
        ' ExitOkay stays False.
        If EscapeKeyPressed Then Exit Sub

        '   Update Customer list arrays 
        CustLoadedByID = True
        CustomersHaveBeenReadByID = True
        ' TotCardSub mirrors the customer total for code that works on cards in general.
        TotCardSub = TotCustSub

        '   If we were reading Customers without Customlists then now set flag showing customer lists read
        CustomListsCustomerLoaded = True           '   Ensure it is flagged as loaded so it will not reload
        ' ExitOkay becomes True only after a complete, uninterrupted read.
        ExitOkay = True

    End Sub


    Public Sub XXGetCustomLists(ByRef AllEntries As Short, _
                                   ByRef sListType As String, _
                                   ByRef TotListSub As Short, _
                                   ByRef MaxListSub As Short)

        If CustomListsRead Then Exit Sub
        Dim sLast As String = ""
        Dim z As String = ""
        ' This copy of the request is kept because sListType is overwritten before the supplier
        ' and item checks.
        Dim sRequestedTypes As String = sListType

        If (AllEntries Or InStr(sListType, "C")) And Not CustomListsCustomerLoaded Then
            sListType = "C"
            BuildAPICustomerCustomLists(sListType, TotListSub, MaxListSub)
            ' Escape stops any remaining builds and leaves CustomListsRead unset.
            If EscapeKeyPressed Then Exit Sub
        End If

        '   Supplier custom lists may be excluded if sale on supplier lists incorrectly stored

        If (AllEntries Or InStr(sRequestedTypes, "S")) And Not CustomListsSupplierLoaded And Not ExcludeSupplierCustomList Then
            sListType = "S"
            BuildAPISupplierCustomLists(sListType, TotListSub, MaxListSub)
            If EscapeKeyPressed Then Exit Sub
        End If

        If (AllEntries Or InStr(sRequestedTypes, "I")) And Not CustomListsItemLoaded Then
            sListType = "I"
            BuildAPIItemCustomLists(sListType, TotListSub, MaxListSub)
            If EscapeKeyPressed Then Exit Sub
        End If

        If AllEntries Then
            ' The lists are marked as fully read only when all types were requested and the
            ' supplier lists were not excluded, so an excluded run will build again later.
            If Not ExcludeSupplierCustomList Then CustomListsRead = True
        End If

        ' The exclusion is cleared at the end, so it applies to a single call only.
        ExcludeSupplierCustomList = False

    End Sub
End Module
