' Loads active customer cards from an AccountRight company file through the MYOB SDK into the
' module's parallel MainCrd arrays. ReadMainCards pages through every customer first. For each
' active one it fills shared sCrt variables from the identifiers, custom lists, custom fields and
' first address, then passes them to Dt_UpdateMainCards. GetAddressLines splits a street block
' into up to four lines, and the caller must clear those lines first. FindCustomerCustomListID
' maps a custom list's text back to its ID. Flags such as MainCardsHaveBeenRead, NeedCustomLists
' and CustomListsCustomerLoaded persist between calls and decide whether work is repeated.
Option Explicit On
Imports System.Math
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports System.Net.WebRequestMethods
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.SupplierPurchase
Imports MYOB.AccountRight.SDK.Services.Purchase
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services.GeneralLedger
Imports MYOB.AccountRight.SDK.Contracts.Version2.CustomerSale
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Contracts.Version2
Partial Module CommonRoutines


    ''' <summary>
    ''' Returns at once while MainCardsHaveBeenRead is set. Otherwise TotMainCrdSub is reset to zero
    ''' and passed to Dt_UpdateMainCards, together with MaxMainCrdSub and K, for each active
    ''' customer.
    ''' </summary>
    Sub ReadMainCards(ByRef TotMainCrdSub As Short)

        If MainCardsHaveBeenRead Then Exit Sub

        Dim J As Short, K As Short
        Dim sX0 As String

        J = 0
        K = 0

        ' Every MainCrd array is cut back to a single slot, so a reread starts from empty arrays.
        MaxMainCrdSub = 0
        TotMainCrdSub = 0
        ReDim MainCrdUID(MaxMainCrdSub)
        ReDim MainCrdIdentifiers(MaxMainCrdSub)
        ReDim MainCrdName(MaxMainCrdSub)
        ReDim MainCrdLastName(MaxMainCrdSub)
        ReDim MainCrdFirstName(MaxMainCrdSub)
        ReDim MainCrdSalutation(MaxMainCrdSub)
        ReDim MainCrdStreet(MaxMainCrdSub)
        ReDim MainCrdAddr1(MaxMainCrdSub)
        ReDim MainCrdAddr2(MaxMainCrdSub)
        ReDim MainCrdAddr3(MaxMainCrdSub)
        ReDim MainCrdAddr4(MaxMainCrdSub)
        ReDim MainCrdCity(MaxMainCrdSub)
        ReDim MainCrdState(MaxMainCrdSub)
        ReDim MainCrdPostCode(MaxMainCrdSub)
        ReDim MainCrdCountry(MaxMainCrdSub)
        ReDim MainCrdPhone1(MaxMainCrdSub)
        ReDim MainCrdEmail(MaxMainCrdSub)
        ReDim MainCrdContact(MaxMainCrdSub)
        ReDim MainCrdIdentifiers(MaxMainCrdSub)
        ReDim MainCrdList1ID(MaxMainCrdSub)
        ReDim MainCrdList2ID(MaxMainCrdSub)
        ReDim MainCrdList3ID(MaxMainCrdSub)
        ReDim MainCrdList1Text(MaxMainCrdSub)
        ReDim MainCrdList2Text(MaxMainCrdSub)
        ReDim MainCrdList3Text(MaxMainCrdSub)
        ReDim MainCrdField1(MaxMainCrdSub)
        ReDim MainCrdField2(MaxMainCrdSub)
        ReDim MainCrdField3(MaxMainCrdSub)
        ReDim MainCrdNotes(MaxMainCrdSub)

        RecCount = 0

        ' Custom list subscripts are reset only while the customer lists still need loading, so
        ' lists loaded by an earlier read are kept.
        If Not CustomListsCustomerLoaded And NeedCustomLists Then
            MaxCustListSub1 = 0
            MaxCustListSub2 = 0
            MaxCustListSub3 = 0
        End If

        ReadingDBase.Msg.Text = "Requesting Customer details ..."
        ReadingDBase.Show()

        Dim customerPage As PagedCollection(Of Customer) = Nothing
        Dim custService As CustomerService = New CustomerService(APIConfig, Nothing, APITokens)
        Dim customerCollection As New Collection

        Try
            ' Results are ordered by UID, so the pages follow one fixed order.
            sX = "?$orderby=UID"
            customerPage = custService.GetRange(APIDataFile, sX, APICredentials)
            For Each thisCustomer As Customer In customerPage.Items
                customerCollection.Add(thisCustomer)
            Next thisCustomer

            ' Each later page is requested with the query from the previous page's next link,
            ' until no further page is reported. All customers, active or not, are collected
            ' before processing, so the progress bar maximum is known.
            While customerPage.NextPageLink IsNot Nothing
                customerPage =
                    custService.GetRange(APIDataFile, customerPage.NextPageLink.Query, APICredentials)
                For Each thisCustomer As Customer In customerPage.Items
                    customerCollection.Add(thisCustomer)
                Next thisCustomer
            End While

        Catch ex As Exception
            ' Any failure while paging aborts the whole read. The status form is closed, the
            ' interpreted error is shown, Okay is set False, and MainCardsHaveBeenRead stays
            ' False.
            ReadingDBase.Close()
            sX = "No Customers found" & vbCrLf & SelreliaExceptionInterpreter.InterpretMYOBException(ex)
            iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly)
            Okay = False
            Exit Sub
        End Try

        For Each thisCustomer As Customer In customerCollection

            ' EventInterval is the item count divided by EventItems, truncated, with a floor of 1.
            ' For example, 250 customers with EventItems of 100 gives 2.
            If RecCount = 0 Then ' initialise the Progress bar
                ReadingDBase.Close()
                Progress.PBar.Minimum = 1
                Progress.PBar.Maximum = customerCollection.Count
                Progress.Text = "Reading Customers"
                Progress.Show()
                ProgressShowing = True
                EventInterval = Int(customerCollection.Count / EventItems)
                If EventInterval < 1 Then EventInterval = 1
            End If


            If Not thisCustomer.IsActive Then
                ' N.B. if the customer is not active do not read
            Else

                sCrtUID = thisCustomer.UID.ToString
                sCrtID = thisCustomer.DisplayID.ToString
                sCrtName = thisCustomer.CompanyName
                sCrtLastName = thisCustomer.LastName
                sCrtFirstName = thisCustomer.FirstName
                ' Individuals get the display name "Last, First". For companies, the company name
                ' is also copied into the last-name field.
                If thisCustomer.IsIndividual Then
                    sCrtName = sCrtLastName & ", " & sCrtFirstName
                Else
                    sCrtLastName = sCrtName
                End If

                ' Up to 26 identifiers are read, and reading past the end of the list throws and
                ' is silently skipped. Their values are joined into sX0, so values A and C give
                ' "AC". When a label is present, the first character of the value picks the
                ' IDFDescr slot by its code minus 64, so "A" fills IDFDescr(1).
                sX0 = ""
                For I = 0 To 25
                    Try
                        sX1 = thisCustomer.Identifiers(I).Value
                        sX2 = thisCustomer.Identifiers(I).Label
                        If Not sX2 = "" Then
                            N = Asc(sX1) - 64
                            IDFDescr(N) = sX2
                        End If
                        sX0 = sX0 & sX1
                    Catch ex As Exception
                    End Try
                Next



                ' Each custom list and field is read in its own Try. A missing entry therefore
                ' empties only that value and leaves the others intact.
                Try ' get custom list id/text and codes
                    sList1Text = ""
                    Try
                        sList1Text = thisCustomer.CustomList1.Value.ToString
                    Catch ex As Exception
                    End Try

                    sList2Text = ""
                    Try
                        sList2Text = thisCustomer.CustomList2.Value.ToString
                    Catch ex As Exception
                    End Try

                    sList3Text = ""
                    Try
                        sList3Text = thisCustomer.CustomList3.Value.ToString
                    Catch ex As Exception
                    End Try

                    sXA1 = ""
                    Try
                        sXA1 = thisCustomer.CustomList1.Label.ToString
                    Catch ex As Exception
                    End Try
                    sXA2 = ""
                    Try
                        sXA2 = thisCustomer.CustomList2.Label.ToString
                    Catch ex As Exception
                    End Try
                    sXA3 = ""
                    Try
                        sXA3 = thisCustomer.CustomList3.Label.ToString
                    Catch ex As Exception
                    End Try

                    sCrtField1 = ""
                    Try
                        sCrtField1 = thisCustomer.CustomField1.Value.ToString
                    Catch ex As Exception
                    End Try

                    sCrtField2 = ""
                    Try
                        sCrtField2 = thisCustomer.CustomField2.Value.ToString
                    Catch ex As Exception
                    End Try

                    sCrtField3 = ""
                    Try
                        sCrtField3 = thisCustomer.CustomField3.Value.ToString
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                End Try

                ' The lists are gathered only until a completed read sets
                ' CustomListsCustomerLoaded.
                If NeedCustomLists And Not CustomListsCustomerLoaded Then
                    UpdateCustomerCustomlists(sList1Text, sList2Text, sList3Text, sXA1, sXA2, sXA3)
                End If

                ' The four lines are cleared here because GetAddressLines assigns only the lines
                ' it finds. Without this, a short street would keep the previous customer's later
                ' lines.
                sCrtAddr1 = "" : sCrtAddr2 = "" : sCrtAddr3 = "" : sCrtAddr4 = ""
                Try
                    sCrtStreet = thisCustomer.Addresses(0).Street
                    GetAddressLines(sCrtStreet)
                Catch ex As Exception
                End Try

                ' A customer without addresses throws on Addresses(0), and each field read in this
                ' way is left empty.
                sCrtSalutation = ""
                Try
                    sCrtSalutation = thisCustomer.Addresses(0).Salutation
                Catch ex As Exception
                End Try

                sCrtCity = ""
                Try
                    sCrtCity = thisCustomer.Addresses(0).City
                Catch ex As Exception
                End Try

                sCrtState = ""
                Try
                    sCrtState = thisCustomer.Addresses(0).State
                Catch ex As Exception
                End Try

                sCrtPostCode = ""
                Try
                    sCrtPostCode = thisCustomer.Addresses(0).PostCode
                Catch ex As Exception
                End Try

                sCrtCountry = ""
                Try
                    sCrtCountry = thisCustomer.Addresses(0).Country
                Catch ex As Exception
                End Try

                sCrtPhone1 = ""
                Try
                    sCrtPhone1 = thisCustomer.Addresses(0).Phone1
                Catch ex As Exception
                End Try

                sCrtEmail = ""
                Try
                    sCrtEmail = thisCustomer.Addresses(0).Email
                Catch ex As Exception
                End Try

                sCrtContact = ""
                Try
                    sCrtContact = thisCustomer.Addresses(0).ContactName
                Catch ex As Exception
                End Try

                sCrtNotes = ""
                Try
                    sCrtNotes = thisCustomer.Notes.ToString
                Catch ex As Exception
                End Try

                ' sX0 carries the concatenated identifier values. XList1ID to XList3ID are passed
                ' with whatever values they currently hold.
                Dt_UpdateMainCards(sCrtIdent, sCrtName, sCrtLastName, sCrtFirstName, sCrtUID, sX0, XList1ID, XList2ID, XList3ID, sCrtField1, sCrtField2, sCrtField3,
                               TotMainCrdSub, MaxMainCrdSub, K)

                ' Only active customers advance RecCount, so the bar can stop short of its maximum
                ' when inactive cards are skipped.
                RecCount = RecCount + 1 ' update main cusomer cards progress
                Progress.PBar.Value = RecCount
                System.Windows.Forms.Application.DoEvents()

                ' DoEvents above lets the escape key register between cards. Leaving here skips
                ' the rest of the collection.
                If EscapeKeyPressed Then Exit For  ' allow escape
            End If
        Next
        ' Covers an empty customer collection, where the progress setup never ran to close the
        ' status form.
        If RecCount = 0 Then ReadingDBase.Close()

        If ProgressShowing Then
            Progress.Close()
            ProgressShowing = False
        End If

        ' An escaped read returns before MainCardsHaveBeenRead is set, so the next call reads
        ' everything again.
        If EscapeKeyPressed Then Exit Sub

        MainCardsHaveBeenRead = True

        If NeedCustomLists Then CustomListsCustomerLoaded = True

        ' NeedCustomLists is left True after every completed read.
        NeedCustomLists = True


    End Sub


    ''' <summary>
    ''' Splits a street block into sCrtAddr1 to sCrtAddr4 and rewrites the argument as those lines
    ''' joined with ", ". Tabs and CR+LF pairs become commas first, while a lone LF is not treated
    ''' as a separator.
    ''' </summary>
    Sub GetAddressLines(ByRef sCrtAddress As String)

        sCrtAddress = Replace(sCrtAddress, vbTab, ",")

        sCrtAddress = Replace(sCrtAddress, vbCrLf, ",") 'replace hard returns with ,


        Dim L As Integer
        sX1 = ""
        N = 0
        L = Len(sCrtAddress)
        ' Each comma closes the current segment and stores it in the line matching the comma
        ' count. After the fourth comma, sX1 is no longer stored or cleared, so a fifth or later
        ' segment is dropped.
        For I = 1 To L
            sX = Mid(sCrtAddress, I, 1)
            If sX = "," Then
                N = N + 1
                If N = 1 Then sCrtAddr1 = sX1 : sX1 = ""
                If N = 2 Then sCrtAddr2 = sX1 : sX1 = ""
                If N = 3 Then sCrtAddr3 = sX1 : sX1 = ""
                If N = 4 Then sCrtAddr4 = sX1 : sX1 = ""
            Else
                sX1 = sX1 & sX
            End If
        Next

        ' The text after the last comma counts as one more segment. For example, "12 High St,Unit
        ' 3" gives N = 2 and sCrtAddr2 = "Unit 3".
        N = N + 1
        If N = 1 Then sCrtAddr1 = sX1 : sX1 = ""
        If N = 2 Then sCrtAddr2 = sX1 : sX1 = ""
        If N = 3 Then sCrtAddr3 = sX1 : sX1 = ""
        If N = 4 Then sCrtAddr4 = sX1 : sX1 = ""

        ' Empty lines are left out of the rebuilt address, so "a,,c" becomes "a, c". The FoundAddr
        ' flags are set True here but never cleared.
        sCrtAddress = sCrtAddr1
        If Not sCrtAddr2 = "" Then sCrtAddress = sCrtAddress & ", " & sCrtAddr2 : FoundAddr2 = True
        If Not sCrtAddr3 = "" Then sCrtAddress = sCrtAddress & ", " & sCrtAddr3 : FoundAddr3 = True
        If Not sCrtAddr4 = "" Then sCrtAddress = sCrtAddress & ", " & sCrtAddr4 : FoundAddr4 = True

    End Sub





    Sub FindCustomerCustomListID(ByRef I As Short, ByRef sX As String, ByRef XLong As Integer)

        XLong = 0
        For N = 1 To MaxListSub
            If CustomListType(N) = "C" And CustomListNbr(N) = I Then
                If CustomListText(N) = sX Then XLong = CustomListID(N)
            End If
        Next

    End Sub

End Module
