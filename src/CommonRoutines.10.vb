' Reads locations, tax codes and supplier cards from an AccountRight company file through the SDK
' services, using the shared APIConfig, APITokens, APIDataFile and APICredentials. Locations and
' suppliers are fetched page by page, following each NextPageLink until none remains. The results
' are copied into module-level parallel arrays that are filled from index 1 and grown in blocks.
' Tax codes are handed one at a time to DataTransfer.Dt_UpdateTaxCodes. Success is reported
' through flags such as ExitOkay, LocationsHaveBeenRead and SuppliersHaveBeenReadByID.
Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Version2.Contact
Imports MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Contact
Imports MYOB.AccountRight.SDK.Services.GeneralLedger

Imports MYOB.AccountRight.SDK.Contracts.Version2.Inventory
Imports MYOB.AccountRight.SDK.Services.Inventory


Partial Module CommonRoutines

    Public Sub GetLocations(ByRef TotLocnSub As Short, ByRef MaxLocnSub As Short)

        ' Both counters restart at zero, so each call rebuilds the location arrays from scratch.
        ' Slot 0 is never filled, because the counter is incremented before each store.
        TotLocnSub = 0
        MaxLocnSub = 0

        ReDim Locn_GUID(MaxLocnSub)
        ReDim Locn_UID(MaxLocnSub)
        ReDim Locn_Code(MaxLocnSub)
        ReDim Locn_Name(MaxLocnSub)
        ReDim Locn_Notes(MaxLocnSub)


        Dim Locns As PagedCollection(Of Location) = Nothing
        Dim Loce As New LocationService(APIConfig, Nothing, APITokens)
        Dim AllLocns As New List(Of Location)

        Dim Loc As Location

        Try
            ' OData query option. It sets the order of records across pages; the gathered list is
            ' sorted again below.
            sX = "?$orderby=UID"
            Locns = Loce.GetRange(APIDataFile, sX, APICredentials)
            For Each Loc In Locns.Items
                AllLocns.Add(Loc)
            Next

            ' NextPageLink.Query carries the query for the following page, so the loop stops after
            ' the last page, whose link is Nothing.
            While Locns.NextPageLink IsNot Nothing
                Locns = Loce.GetRange(APIDataFile, Locns.NextPageLink.Query, APICredentials)
                For Each Loc In Locns.Items
                    AllLocns.Add(Loc)
                Next

            End While
            ' Sorting happens only after every page has been gathered, so the order spans all
            ' pages rather than each page alone.
            AllLocns.Sort(New LocationSorter)

        Catch ex As Exception
            ' A failure on any page lands here. The arrays are left empty and
            ' LocationsHaveBeenRead is not set.
            sX = "No Locations found"
            iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly)
            ExitOkay = False
            Exit Sub

        End Try

        For Each Loc In AllLocns

            ' When this flag is on, only locations with Identifier "01" or "11" are kept. Every
            ' other location is skipped before it is counted.
            If EVLELOROrdering Then
                sX = Loc.Identifier
                If sX <> "01" And sX <> "11" Then Continue For

            End If

            TotLocnSub = TotLocnSub + 1

            ' Capacity grows 20 slots at a time. The first kept location moves MaxLocnSub from 0
            ' to 20, and the 21st moves it to 40.
            If TotLocnSub > MaxLocnSub Then
                MaxLocnSub = MaxLocnSub + 20

                ReDim Preserve Locn_GUID(MaxLocnSub)
                ReDim Preserve Locn_UID(MaxLocnSub)
                ReDim Preserve Locn_Code(MaxLocnSub)
                ReDim Preserve Locn_Name(MaxLocnSub)
                ReDim Preserve Locn_Notes(MaxLocnSub)
            End If

            Locn_GUID(TotLocnSub) = Loc.UID
            Locn_UID(TotLocnSub) = Loc.UID.ToString
            Locn_Code(TotLocnSub) = Loc.Identifier
            Locn_Name(TotLocnSub) = Loc.Name
            Locn_Notes(TotLocnSub) = Loc.Notes

        Next

        ' Set only when the whole list has been processed; the catch path returns before reaching
        ' this line.
        LocationsHaveBeenRead = True

    End Sub


    Public Sub GetTaxCodes(ByRef TotTaxSub As Int32, ByRef MaxTaxSub As Int32)

        ' This routine only zeroes the two counters. They are then passed on with every tax code,
        ' and no array is sized here.
        TotTaxSub = 0
        MaxTaxSub = 0

        Dim TaxCodes As PagedCollection(Of TaxCode)
        Dim TaxCodeSrv As TaxCodeService

        Dim TaxCd As TaxCode

        TaxCodeSrv = New TaxCodeService(APIConfig, Nothing, APITokens)

        Try
            ' An empty query string requests the range with no filter or ordering. Only this first
            ' returned page is walked below.
            TaxCodes = TaxCodeSrv.GetRange(APIDataFile, "", APICredentials)
        Catch ex As Exception
            sX = "No Tax Codes found"
            iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly)
            ' On failure this path clears Okay, not ExitOkay.
            Okay = False
            Exit Sub
        End Try


        For Each TaxCd In TaxCodes.Items

            sCrtTaxCodeUID = TaxCd.UID.ToString

            XTaxRate = TaxCd.Rate
            sTaxCode = TaxCd.Code
            sTaxDescr = TaxCd.Description

            ' Values pass through module-level variables and are forwarded once per tax code, in
            ' the order the service returned them.
            DataTransfer.Dt_UpdateTaxCodes(sCrtTaxCodeUID, XTaxRate, sTaxCode, sTaxDescr, TotTaxSub, MaxTaxSub)

        Next

    End Sub


Public Sub ReadSuppliersByID(ByRef ArySupplUID() As String, ByRef ArySupplName() As String,
ByRef TotSupplSub As Int16, ByRef MaxSupplSub As Int16)

        ' ExitOkay stays False until the loop finishes without an Escape. Any early return
        ' therefore reports failure to the caller.
        ExitOkay = False
        RecCount = 0
        TotSupplSub = 0
        MaxSupplSub = 0

        ' The caller's UID and name arrays are resized together with the other supplier arrays, so
        ' all of them share the same index for a given supplier.
        ReDim ArySupplGUID(MaxSupplSub)
        ReDim ArySupplUID(MaxSupplSub)
        ReDim ArySupplDisplayID(MaxSupplSub)
        ReDim ArySupplName(MaxSupplSub)
        ReDim ArySupplEmail(MaxSupplSub)

        ReDim ArySupplIdentifiers(MaxSupplSub)

        ReDim ArySupplCurrencyCode(MaxSupplSub)
        ReDim ArySupplCurrencyGUID(MaxSupplSub)

        ReDim ArySupplCustList1(MaxSupplSub)
        ReDim ArySupplCustList2(MaxSupplSub)
        ReDim ArySupplCustList3(MaxSupplSub)

        ReDim ArySupplCustField1(MaxSupplSub)
        ReDim ArySupplCustField2(MaxSupplSub)
        ReDim ArySupplCustField3(MaxSupplSub)

        ReDim ArySupplVolumeDisc(MaxSupplSub)

        Dim Suppls As PagedCollection(Of Supplier)
        Dim Suple As New SupplierService(APIConfig, Nothing, APITokens)
        ' A VB Collection is used here. For Each visits its items in the order they were added,
        ' which is page order.
        Dim AllSuppls As New Collection
        Dim Suppl As Supplier

        Try
            sX = "?$orderby=UID"
            Suppls = Suple.GetRange(APIDataFile, sX, APICredentials)


            For Each Suppl In Suppls.Items
                AllSuppls.Add(Suppl)
            Next

            While Suppls.NextPageLink IsNot Nothing

                Suppls = Suple.GetRange(APIDataFile, Suppls.NextPageLink.Query, APICredentials)
                For Each Suppl In Suppls.Items
                    AllSuppls.Add(Suppl)
                Next
            End While


        Catch ex As Exception
            ' A failure on any page shows the message and returns. The arrays stay at size zero
            ' and SuppliersHaveBeenReadByID is not set.
            sX = "No Supplier Cards found"
            iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly)
            ExitOkay = False
            Exit Sub
        End Try


        For Each Suppl In AllSuppls

            ' The ReadingDBase form is closed and the progress form is set up only on the first
            ' supplier. With no suppliers, neither step happens.
            If RecCount = 0 Then
                ReadingDBase.Close()

                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = AllSuppls.Count
                Progress.Text = "Reading Suppliers ..."
                Progress.Show()
                ProgressShowing = True
            End If

            ' For individuals the name becomes "Last, First", e.g. LastName "Smith" and FirstName
            ' "Ann" give "Smith, Ann". If FirstName is empty, only the last name is used.
            ' Companies use CompanyName.
            If Suppl.IsIndividual Then
                sCrtSupplName = Suppl.LastName
                If Suppl.FirstName <> "" Then sCrtSupplName = Suppl.LastName & ", " & Suppl.FirstName
            Else
                sCrtSupplName = Suppl.CompanyName
            End If

            TotSupplSub = TotSupplSub + 1

            ' Capacity grows 50 slots at a time. Every ReDim Preserve must list the same arrays,
            ' or a later index would fall outside a shorter array.
            If TotSupplSub > MaxSupplSub Then
                MaxSupplSub = MaxSupplSub + 50
                ReDim Preserve ArySupplGUID(MaxSupplSub)
                ReDim Preserve ArySupplUID(MaxSupplSub)
                ReDim Preserve ArySupplDisplayID(MaxSupplSub)
                ReDim Preserve ArySupplName(MaxSupplSub)
                ReDim Preserve ArySupplEmail(MaxSupplSub)

                ReDim Preserve ArySupplIdentifiers(MaxSupplSub)

                ReDim Preserve ArySupplCurrencyCode(MaxSupplSub)
                ReDim Preserve ArySupplCurrencyGUID(MaxSupplSub)

                ReDim Preserve ArySupplCustList1(MaxSupplSub)
                ReDim Preserve ArySupplCustList2(MaxSupplSub)
                ReDim Preserve ArySupplCustList3(MaxSupplSub)

                ReDim Preserve ArySupplCustField1(MaxSupplSub)
                ReDim Preserve ArySupplCustField2(MaxSupplSub)
                ReDim Preserve ArySupplCustField3(MaxSupplSub)

                ReDim Preserve ArySupplVolumeDisc(MaxSupplSub)


            End If

            ArySupplGUID(TotSupplSub) = Suppl.UID
            ArySupplUID(TotSupplSub) = Suppl.UID.ToString
            ArySupplDisplayID(TotSupplSub) = Suppl.DisplayID.ToString
            ArySupplName(TotSupplSub) = sCrtSupplName

            XBalance = Suppl.CurrentBalance


            '** NEW - To enable Foreign Purchase identification **
            '...........................................................
            Try
                ' A supplier with no foreign currency makes ForeignCurrency Nothing, so this line
                ' throws. The GUID is then cleared and the currency-code entry is not written for
                ' that supplier.
                ArySupplCurrencyGUID(TotSupplSub) = Suppl.ForeignCurrency.UID
                sCrtForeignCode = Suppl.ForeignCurrency.Code.ToString()
                ArySupplCurrencyCode(TotSupplSub) = sCrtForeignCode
            Catch ex As Exception
                ArySupplCurrencyGUID(TotSupplSub) = Nothing
                sCrtForeignCode = ""
            End Try

            ' ForeignPurchFound is raised only for a supplier that has a foreign currency code and
            ' a non-zero current balance. Once raised, it is never cleared here.
            If sCrtForeignCode <> "" Then
                If XBalance <> 0 Then
                    ForeignPurchFound = True
                End If
            End If

            Try
                ' ElementAtOrDefault returns Nothing when there are no addresses. Reading Email
                ' then throws, and the catch stores an empty string.
                ArySupplEmail(TotSupplSub) = Suppl.Addresses.ElementAtOrDefault(0).Email
            Catch ex As Exception
                ArySupplEmail(TotSupplSub) = ""
            End Try
            '************************************************

            sCrtIdentifiers = ""
            ' Each pass reads one identifier. Past the end of the list, ElementAtOrDefault returns
            ' Nothing, the property read throws, and that pass is silently skipped.
            For I = 0 To 25
                Try
                    sX1 = Suppl.Identifiers.ElementAtOrDefault(I).Value
                    sX2 = Suppl.Identifiers.ElementAtOrDefault(I).Label
                    If sX2 <> "" Then
                        ' Asc minus 64 maps the identifier letter to a slot, e.g. "A" gives 1 and
                        ' "C" gives 3. The label is stored at that index of IDFDescr.
                        N = Asc(sX1) - 64
                        IDFDescr(N) = sX2
                    End If
                    ' Values are appended whether or not they have a label. Identifiers "A" and
                    ' "C" therefore give "AC".
                    sCrtIdentifiers = sCrtIdentifiers & sX1
                Catch ex As Exception
                End Try
            Next
            ArySupplIdentifiers(TotSupplSub) = sCrtIdentifiers


            If Suppl.CustomList1 IsNot Nothing Then

                ' Nothing checks at both levels keep a missing list or value from throwing. The
                ' value text and the label are each captured, falling back to an empty string.
                If Suppl.CustomList1.Value IsNot Nothing Then
                    sList1Text = Suppl.CustomList1.Value.ToString
                Else
                    sList1Text = ""
                End If

                If Suppl.CustomList1.Label IsNot Nothing Then
                    sXA1 = Suppl.CustomList1.Label.ToString
                Else
                    sXA1 = ""
                End If
            Else
                sList1Text = ""
                sXA1 = ""
            End If


            If Suppl.CustomList2 IsNot Nothing Then

                If Suppl.CustomList2.Value IsNot Nothing Then
                    sList2Text = Suppl.CustomList2.Value.ToString
                Else
                    sList2Text = ""
                End If

                If Suppl.CustomList2.Label IsNot Nothing Then
                    sXA2 = Suppl.CustomList2.Label.ToString
                Else
                    sXA2 = ""
                End If

            Else
                sList2Text = ""
                sXA2 = ""
            End If

            If Suppl.CustomList3 IsNot Nothing Then

                If Suppl.CustomList3.Value IsNot Nothing Then
                    sList3Text = Suppl.CustomList3.Value.ToString
                Else
                    sList3Text = ""
                End If

                If Suppl.CustomList3.Label IsNot Nothing Then
                    sXA3 = Suppl.CustomList3.Label.ToString
                Else
                    sXA3 = ""
                End If

            Else
                sList3Text = ""
                sXA3 = ""
            End If

            ' Only the list value texts are written into the supplier arrays.
            ArySupplCustList1(TotSupplSub) = sList1Text
            ArySupplCustList2(TotSupplSub) = sList2Text
            ArySupplCustList3(TotSupplSub) = sList3Text

            '+++++++++++++++++++++++++

            If Suppl.CustomField1 IsNot Nothing Then
                ' Same two-level Nothing check as for the custom lists. An absent field or value
                ' becomes an empty string.
                If Suppl.CustomField1.Value IsNot Nothing Then
                    sCrtField1 = Suppl.CustomField1.Value.ToString
                Else
                    sCrtField1 = ""
                End If
            Else
                sCrtField1 = ""
            End If


            If Suppl.CustomField2 IsNot Nothing Then
                If Suppl.CustomField2.Value IsNot Nothing Then
                    sCrtField2 = Suppl.CustomField2.Value.ToString
                Else
                    sCrtField2 = ""
                End If
            Else
                sCrtField2 = ""
            End If


            If Suppl.CustomField3 IsNot Nothing Then
                If Suppl.CustomField3.Value IsNot Nothing Then
                    sCrtField3 = Suppl.CustomField3.Value.ToString
                Else
                    sCrtField3 = ""
                End If
            Else
                sCrtField3 = ""
            End If

            '+++++++++++++++++++++++++++++=

            ArySupplCustField1(TotSupplSub) = sCrtField1
            ArySupplCustField2(TotSupplSub) = sCrtField2
            ArySupplCustField3(TotSupplSub) = sCrtField3


            Try
                ' If BuyingDetails or Terms is missing, the resulting exception sets the volume
                ' discount to 0.
                TotV = Suppl.BuyingDetails.Terms.VolumeDiscount
            Catch ex As Exception
                TotV = 0
            End Try
            ArySupplVolumeDisc(TotSupplSub) = TotV

            RecCount = RecCount + 1
            ' The progress bar maximum is the total supplier count, so the bar reaches its end on
            ' the last record.
            Progress.PBar.Value = RecCount
            ' DoEvents lets the form repaint and process key presses, which is how
            ' EscapeKeyPressed can become True during this loop.
            System.Windows.Forms.Application.DoEvents()

            If EscapeKeyPressed = True Then Exit For

        Next

        ' The progress form is closed only if it was opened, whether the loop finished normally or
        ' Escape ended it early.
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' After an Escape, the method returns with ExitOkay still False and the read flag unset,
        ' even though some arrays are partly filled.
        If EscapeKeyPressed Then Exit Sub

        ExitOkay = True
        SuppliersHaveBeenReadByID = True

        Suppls = Nothing
        Suppl = Nothing
        Exit Sub


    End Sub


End Module
