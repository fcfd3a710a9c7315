' Reads the company's custom list definitions, and the custom-list values, labels and identifier
' labels on each customer and supplier card, from an AccountRight company file through the MYOB
' SDK. The results go into module-level arrays and flags shared with the rest of CommonRoutines.
' BuildCustomLists pages through the custom lists 100 at a time and flattens each list's values
' into parallel arrays indexed from 1, and notes which card types have lists. The two card
' routines follow each response's next-page link to collect the cards first, then walk them under
' a progress form. For each card they pass the three custom-list values and labels to an update
' routine when the list-type argument matches, and copy identifier labels into IDFDescr. When a
' failure ends a read, the routine shows a message and sets Okay to False.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports System
Imports System.Collections.Generic
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2.Company
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Extensions.Services
Imports MYOB.AccountRight.SDK.Model
Imports MYOB.AccountRight.SDK.Services
Imports Newtonsoft
Imports Newtonsoft.Json


Partial Module CommonRoutines

    ''' <summary>
    ''' Rebuilds the flat table of custom list values from the company file, then sets the found and
    ''' loaded flags for each card type that has lists.
    ''' </summary>
    Public Sub BuildCustomLists()

        Dim CoList As Microsoft.VisualBasic.Collection
        Dim sVerify As String, ioVerify As Int32
        Dim USCult As Globalization.CultureInfo

        ' The arrays start with one element, and TotListSub is incremented before each store, so
        ' element 0 stays unused and the first value lands at subscript 1.
        TotListSub = 0
        MaxListSub = 0
        ReDim CustomListID(MaxListSub)
        ReDim CustomListText(MaxListSub)
        ReDim CustomListNbr(MaxListSub)
        ReDim CustomListName(MaxListSub)
        ReDim CustomListType(MaxListSub)
        ' The list IDs are numbered afresh, so cards read before carry IDs of the old numbering and
        ' are read again when next needed.
        CustomersHaveBeenReadByID = False : FullItemsHaveBeenRead = False : SuppliersHaveBeenReadByID = False

        Dim APICustomLists As Services.Company.CustomListService = New Services.Company.CustomListService(APIConfig, Nothing, APITokens)
        Dim Lists As Contracts.Version2.PagedCollection(Of Contracts.Version2.Company.CustomList)


        CoList = New Microsoft.VisualBasic.Collection
        Dim Lst As New Contracts.Version2.Company.CustomList
        ' PageSkipV starts at -100 so that the increment at the top of each pass gives skips of 0,
        ' 100, 200 and so on, and each request asks for 100 lists through $top and $skip.
        PageTopV = 100
        PageSkipV = -100
        Do
            Try
                PageSkipV = PageSkipV + 100

                sX = "?$top=" & PageTopV & "&$skip=" & PageSkipV

                Lists = APICustomLists.GetRange(APIDataFile, sX, APICredentials)

                ' An empty page is the normal way out of the loop, so a last page of fewer than
                ' 100 lists is still followed by one more request that returns nothing.
                If Lists.Items.Count = 0 Then Exit Do

                For Each Lst In Lists.Items

                    CoList.Add(Item:=Lst, Key:=Nothing, Before:=Nothing, After:=Nothing)

                Next

            Catch ex As Exception

                sX = "Error while reading Customer Lists: " & vbCrLf
                sX += SelreliaExceptionInterpreter.InterpretMYOBException(ex)

                ' A timeout lets the user choose whether to go on, and any other error ends the
                ' read.
                If TimeOutError Then
                    sX = sX & "  Do you wish to continue? "
                    iMsgR = MsgBox(sX, MsgBoxStyle.YesNo, "An Error has occured")
                    If iMsgR = vbNo Then EscapeKeyPressed = True
                Else
                    MessageBox.Show(sX, "An Error has occured ")
                    EscapeKeyPressed = True
                End If
                ' Stopping closes the wait form and clears Okay so the caller knows the lists were
                ' not built.
                If EscapeKeyPressed Then
                    ReadingDBase.Close()
                    Okay = False
                    Exit Sub
                Else
                    ' Continuing restarts from the first page: skip goes back to -100, so the next
                    ' pass asks for skip 0, and CoList is emptied so that lists already read are
                    ' not added twice.
                    PageTopV = 100
                    PageSkipV = -100
                    TimeOutError = 0
                    CoList.Clear()
                End If
            End Try
        Loop

        RecCount = 0
        ReadingDBase.Close()

        For Each Lst In CoList


            If RecCount = 0 Then
                ReadingDBase.Close()

                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = CoList.Count
                Progress.Show()
                Progress.Text = "Reading Custom Lists ..."
                ProgressShowing = True
            End If
            ' The SDK list type is turned into a one-letter code stored with every value of the
            ' list, and a flag records that lists exist for that card type.
            If Lst.ListType.ToString = "Item" Then
                sX1 = "I"
                CustomListsItem = True
            End If
            If Lst.ListType.ToString = "Customer" Then
                sX1 = "C"
                CustomListsCustomer = True
            End If
            If Lst.ListType.ToString = "Supplier" Then
                sX1 = "S"
                CustomListsSupplier = True
            End If
            ' Each value of a list becomes one row across the five parallel arrays, so a list with
            ' 3 values fills three consecutive subscripts that share one name, number and type.
            N = Lst.Values.Count  '1 to 50 Values in each list!

            For I = 0 To N - 1

                TotListSub += 1

                ' The arrays grow in steps of 50 with Preserve: the 51st value finds MaxListSub at
                ' 50 and raises it to 100 before storing.
                If TotListSub > MaxListSub Then
                    MaxListSub = CShort(MaxListSub + 50)
                    ReDim Preserve CustomListID(MaxListSub)
                    ReDim Preserve CustomListText(MaxListSub)
                    ReDim Preserve CustomListNbr(MaxListSub)
                    ReDim Preserve CustomListName(MaxListSub)
                    ReDim Preserve CustomListType(MaxListSub)
                End If

                CustomListType(TotListSub) = sX1
                ' The ID is the running subscript itself, so IDs are reassigned each time the
                ' lists are rebuilt.
                CustomListID(TotListSub) = TotListSub
                ' The stored list number is ListIndex plus one, so a ListIndex of 0 is stored as
                ' 1.
                CustomListNbr(TotListSub) = CShort(Lst.ListIndex + 1)
                CustomListName(TotListSub) = Lst.ListName
                CustomListText(TotListSub) = Lst.Values.ElementAtOrDefault(I).Value.ToString
            Next

        Next                                                                        'CUSTOM LISTS READING VIA IC

        ' If no value was stored at all, none of the found or loaded flags are set here.
        If TotListSub > 0 Then
            CustomListsLoaded = True
            CustomListsFound = True
            If CustomListsCustomer Then
                CustomListCustomerFound = True
                CustomListsCustomerLoaded = True
            End If
            If CustomListsItem Then
                CustomListItemFound = True
                CustomListsItemLoaded = True
            End If
            If CustomListsSupplier Then
                CustomListSupplierFound = True
                CustomListsSupplierLoaded = True
            End If
        End If

    End Sub     ' BuildCustomLists()

    ''' <summary>
    ''' Reads all customer cards first and only then walks them, so the progress bar maximum is
    ''' known before the walk starts.
    ''' </summary>
    Public Sub BuildAPICustomerCustomLists(ByRef sListType As String, ByRef TotListSub As Short, ByRef MaxListSub As Short)
        Dim s As String, sTemp As String, TLevel As Short
        Dim CoList As Collection, CoListX As Collection, CoListNo As String
        Dim GetCustomerReply As String

        MaxCustListSub1 = 0                       ' reset maximum list subscripts
        MaxCustListSub2 = 0
        MaxCustListSub3 = 0
        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Custom List Details ..."
        ReadingDBase.Show()
        Dim APICustomers As Services.Contact.CustomerService = New Services.Contact.CustomerService(APIConfig, Nothing, APITokens)
        Dim Customers As Contracts.Version2.PagedCollection(Of Contracts.Version2.Contact.Customer)

        CoList = New Microsoft.VisualBasic.Collection
        Dim Cust As New Contracts.Version2.Contact.Customer
        Try
            ' The first page uses an empty query, each later page uses the query of the previous
            ' page's NextPageLink, and paging stops when a response carries no next link.
            Customers = APICustomers.GetRange(APIDataFile, "", APICredentials)
            For Each Cust In Customers.Items

                CoList.Add(Item:=Cust, Key:=Nothing, Before:=Nothing, After:=Nothing)

            Next
            While Customers.NextPageLink IsNot Nothing
                Customers = APICustomers.GetRange(APIDataFile, Customers.NextPageLink.Query, APICredentials)
                For Each Cust In Customers.Items

                    CoList.Add(Item:=Cust, Key:=Nothing, Before:=Nothing, After:=Nothing)

                Next
            End While

        Catch ex As Exception
            ReadingDBase.Close()
            sX = "Error while reading Customers: " & vbCrLf
            ' A call for customer lists reports that no customers were found, followed by the
            ' interpreted SDK error.
            If sListType = "C" Then
                sX = "No Customers found" & vbCrLf
            End If
            sX += SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        ReadingDBase.Close()

        For Each Cust In CoList

            If RecCount = 0 Then
                ReadingDBase.Close()
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = CoList.Count

                Progress.Show()
                Progress.Text = "Reading Customer Custom Lists ..."
                ProgressShowing = True
                ' DoEvents runs every EventInterval cards, for example every 20 cards for 1,000
                ' cards and an EventItems of 50; the floor of 1 keeps Mod from dividing by zero
                ' when there are fewer cards than EventItems.
                EventInterval = CInt(Int(CoList.Count / EventItems))
                If EventInterval < 1 Then EventInterval = 1

            End If

            ' These are cleared for each card, so a card lacking a list or label passes empty
            ' strings rather than the previous card's values.
            sX1 = ""
            sX2 = ""
            sX3 = ""
            sXA1 = ""
            sXA2 = ""
            sXA3 = ""

            ' Each field is read in its own Try, so a missing list or Value leaves only that field
            ' empty.
            Try
                sX1 = Cust.CustomList1.Value.ToString   'Value property could be nothing
            Catch
            End Try
            Try
                sX2 = Cust.CustomList2.Value.ToString
            Catch
            End Try
            Try
                sX3 = Cust.CustomList3.Value.ToString
            Catch
            End Try


            Try
                sXA1 = Cust.CustomList1.Label.ToString   'Value property could be nothing
            Catch
            End Try
            Try
                sXA2 = Cust.CustomList2.Label.ToString
            Catch
            End Try
            Try
                sXA3 = Cust.CustomList3.Label.ToString
            Catch
            End Try
            ' Only a "C" call forwards the values, and every call still gathers identifier labels
            ' below.
            If sListType = "C" Then
                UpdateCustomerCustomlists(sX1, sX2, sX3, sXA1, sXA2, sXA3)
            End If                                                                          'CUSTOM LISTS READING VIA IC
            ' Identifier slots 0 to 25 are tried in turn; past the end ElementAtOrDefault gives
            ' Nothing, and the resulting exception is swallowed for that slot alone.
            For I = 0 To 25
                Try
                    sX1 = Cust.Identifiers.ElementAtOrDefault(I).Value.ToString
                    sX2 = Cust.Identifiers.ElementAtOrDefault(I).Label.ToString
                    ' The first letter of the value picks the slot: Asc gives 65 for "A", so "A"
                    ' maps to IDFDescr(1) and "D" (68) maps to 4. An empty value makes Asc throw,
                    ' so that slot is skipped, and an empty label leaves the existing description
                    ' in place.
                    N = Asc(sX1) - 64
                    If sX2 <> "" Then
                        IDFDescr(N) = sX2
                    End If
                Catch ex As Exception
                End Try
            Next

            RecCount += 1                                                                       'Customers
            Progress.PBar.Value = RecCount
            If RecCount Mod EventInterval = 0 Then Application.DoEvents()   'Prevent error with invisible Stop button!  
        Next

        ' The loaded flag is set once the walk ends, and the progress form is closed only if it
        ' was opened, which needs at least one card.
        CustomListsCustomerLoaded = True
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub     ' BuildAPICustomerCustomLists

    ''' <summary>
    ''' Does the same work as the customer routine for supplier cards, passes values to
    ''' UpdateSupplierCustomlists when sListType is "S", and lets Escape stop the walk.
    ''' </summary>
    Public Sub BuildAPISupplierCustomLists(ByRef sListType As String, ByRef TotListSub As Short, ByRef MaxListSub As Short)
        Dim s As String, sTemp As String, TLevel As Short
        Dim CoList As Collection, CoListX As Collection, CoListNo As String
        Dim GetCustomerReply As String

        MaxSupplListSub1 = 0                        ' reset maximum list subscripts
        MaxSupplListSub2 = 0
        MaxSupplListSub3 = 0
        RecCount = 0
        Dim APISuppliers As Services.Contact.SupplierService = New Services.Contact.SupplierService(APIConfig, Nothing, APITokens)
        Dim Suppliers As Contracts.Version2.PagedCollection(Of Contracts.Version2.Contact.Supplier)

        CoList = New Microsoft.VisualBasic.Collection
        Dim Supp As Contracts.Version2.Contact.Supplier
        Try
            Suppliers = APISuppliers.GetRange(APIDataFile, "", APICredentials)
            For Each Supp In Suppliers.Items

                CoList.Add(Item:=Supp, Key:=Nothing, Before:=Nothing, After:=Nothing)

            Next
            While Suppliers.NextPageLink IsNot Nothing
                Suppliers = APISuppliers.GetRange(APIDataFile, Suppliers.NextPageLink.Query, APICredentials)
                For Each Supp In Suppliers.Items

                    CoList.Add(Item:=Supp, Key:=Nothing, Before:=Nothing, After:=Nothing)

                Next
            End While

        Catch ex As Exception
            ' An "S" call reports that no suppliers were found.
            If sListType = "S" Then
                sX = "No Suppliers found"
            End If
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each Supp In CoList

            If RecCount = 0 Then
                Progress.PBar.Maximum = CoList.Count
                Progress.Show()
                Progress.Text = "Reading Supplier Custom Lists ..."
                ProgressShowing = True
                EventInterval = CInt(Int((Suppliers.Count / EventItems)))
                If EventInterval < 1 Then EventInterval = 1
            End If

            sX1 = ""
            sX2 = ""
            sX3 = ""
            sXA1 = ""
            sXA2 = ""
            sXA3 = ""

            Try
                sX1 = Supp.CustomList1.Value.ToString   'Value property could be nothing
            Catch
            End Try
            Try
                sX2 = Supp.CustomList2.Value.ToString
            Catch
            End Try
            Try
                sX3 = Supp.CustomList3.Value.ToString
            Catch
            End Try

            Try
                sXA1 = Supp.CustomList1.Label.ToString   'Value property could be nothing
            Catch
            End Try
            Try
                sXA2 = Supp.CustomList2.Label.ToString
            Catch
            End Try
            Try
                sXA3 = Supp.CustomList3.Label.ToString
            Catch
            End Try
            If sListType = "S" Then
                UpdateSupplierCustomlists(sX1, sX2, sX3, sXA1, sXA2, sXA3)
            End If                                                                          'CUSTOM LISTS READING VIA IC
            ' Supplier identifier labels go into the same IDFDescr slots as customer ones, so
            ' whichever routine runs later replaces every label it finds non-empty.
            For I = 0 To 25
                Try
                    sX1 = Supp.Identifiers.ElementAtOrDefault(I).Value.ToString
                    sX2 = Supp.Identifiers.ElementAtOrDefault(I).Label.ToString
                    N = Asc(sX1) - 64
                    If sX2 <> "" Then
                        IDFDescr(N) = sX2
                    End If
                Catch ex As Exception
                End Try
            Next
            RecCount += 1

            Progress.PBar.Value = RecCount
            If RecCount Mod EventInterval = 0 Then Application.DoEvents()  'Prevent error with invisible Stop button!  
            ' The check comes after DoEvents, so a key press handled there stops the walk after
            ' the current card.
            If EscapeKeyPressed = True Then Exit For                        'Allow user to quit
        Next

        ' On Escape the supplier loaded flag is left as it was, since not every card was read.
        If Not EscapeKeyPressed Then CustomListsSupplierLoaded = True   '20/09/2017

        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
    End Sub     ' BuildAPISupplierCustomLists

End Module
