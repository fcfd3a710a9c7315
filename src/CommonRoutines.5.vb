' Copies transaction values and MYOB AccountRight API records into module-wide parallel arrays.
' Each append step follows one pattern: bump a running total, grow every array in the set together
' with ReDim Preserve when the total passes the current maximum, then write at the new total. The
' API routines gather every page of a collection by following NextPageLink before processing
' anything. A failed request shows a message box, sets Okay to False and leaves the routine early.
' Supplier custom list values are added only when not already present.
Imports CargoManager.AllCommonStuff
Imports CargoManager.DataTransfer
Imports CargoManager.ReadingDBase
Imports CargoManager.Progress
Imports System.IO.File
Imports System.Management
Imports System.Math
Imports System.Security.Cryptography.X509Certificates
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports CargoManager.Constants
Imports MYOB.AccountRight.SDK.Contracts.Version2.Banking
Imports CargoManager.JobAllocation

Partial Module CommonRoutines

#Region "Routines"

    ''' <summary>
    ''' Appends one simple transaction row, built from the shared sX*, X* and *Sub variables that
    ''' the caller must set first, to the Smpl parallel arrays.
    ''' </summary>
    Sub DT_UpdateSimpleArrays()

        ' Incrementing before writing means the row lands at the new total, so with a starting
        ' total of 0 the first row is stored at index 1.
        TotSimpleSub = TotSimpleSub + 1

        If TotSimpleSub > MaxSimpleSub Then
            ' Grows in chunks of 500 so ReDim Preserve runs once per 500 rows rather than once per
            ' row. Every Smpl array must be listed, or the arrays would fall out of step.
            MaxSimpleSub = MaxSimpleSub + 500
            ReDim Preserve SmplType(MaxSimpleSub), SmplItemSub(MaxSimpleSub), SmplLocnSub(MaxSimpleSub),
                SmplJobSub(MaxSimpleSub), SmplAcSub(MaxSimpleSub), SmplCardSub(MaxSimpleSub),
                SmplCatgyCode(MaxSimpleSub), SmplSrc(MaxSimpleSub), SmplDate(MaxSimpleSub),
            SmplRef(MaxSimpleSub), SmplQty(MaxSimpleSub), SmplPrice(MaxSimpleSub), SmplCos(MaxSimpleSub),
            SmplMemo(MaxSimpleSub), SmplAmount(MaxSimpleSub), SmplSupplInv(MaxSimpleSub), SmplStatus(MaxSimpleSub)
        End If

        ' Keeps only the first 10 characters of the date text. This overwrites the shared sXDate
        ' itself, not just the stored copy.
        sXDate = Strings.Left(sXDate, 10)

        SmplType(TotSimpleSub) = sXTypeID
        SmplItemSub(TotSimpleSub) = ItemSub
        SmplLocnSub(TotSimpleSub) = LocnSub
        SmplJobSub(TotSimpleSub) = JobSub
        SmplAcSub(TotSimpleSub) = AcSub
        SmplCardSub(TotSimpleSub) = CardSub

        SmplCatgyCode(TotSimpleSub) = sXCatgyCode
        SmplSrc(TotSimpleSub) = sXSrc
        SmplDate(TotSimpleSub) = sXDate
        SmplRef(TotSimpleSub) = sXRef
        SmplQty(TotSimpleSub) = XQty
        SmplPrice(TotSimpleSub) = XPrice
        SmplCos(TotSimpleSub) = XCOS
        SmplMemo(TotSimpleSub) = sXMemo
        SmplAmount(TotSimpleSub) = TrnExclAmt
        SmplSupplInv(TotSimpleSub) = sXSupplInv
        SmplStatus(TotSimpleSub) = sXStatus

    End Sub

    ''' <summary>
    ''' Adds each non-empty supplier value only if no "S" entry with the same text and list number
    ''' exists, so a text seen in list 1 is still added for list 2.
    ''' </summary>
    Sub UpdateSupplierCustomlists(ByRef sX1 As String, sX2 As String, sX3 As String, sXA1 As String, sXA2 As String,
                                  sXA3 As String)

        ' Walks list numbers 1 to 3, pairing each value with its list number, so the same text
        ' under a different number counts as a separate entry.
        sX = ""
        For I = 1 To 3
            If I = 1 Then sX = sX1
            If I = 2 Then sX = sX2
            If I = 3 Then sX = sX3

            If sX = "" Then Continue For
            ' N stays 0 when the linear scan of all TotListSub entries finds no match, and that 0
            ' is what triggers the append below.
            N = 0
            For J = 1 To TotListSub
                If CustomListType(J) = "S" And CustomListNbr(J) = I And CustomListText(J) = sX Then
                    N = J
                    Exit For
                End If
            Next

            If N = 0 Then
                TotListSub = TotListSub + 1
                With CustList
                    .ID = TotListSub
                    .Text = sX
                    .Nbr = I
                    ' The label for the matching list number becomes both the entry's name and the
                    ' module-wide supplier list name. A later new entry therefore replaces the
                    ' name kept for that list.
                    If I = 1 Then
                        .Name = sXA1
                        SupplierCustomList1Name = sXA1
                    End If
                    If I = 2 Then
                        .Name = sXA2
                        SupplierCustomList2Name = sXA2
                    End If

                    If I = 3 Then
                        .Name = sXA3
                        SupplierCustomList3Name = sXA3
                    End If

                    .Type = "Supplier"
                    ' Grows the five CustomList arrays together in steps of 50 before the write at
                    ' TotListSub.
                    If TotListSub > MaxListSub Then
                        MaxListSub = MaxListSub + 50
                        ReDim Preserve CustomListID(MaxListSub), CustomListText(MaxListSub), CustomListNbr(MaxListSub),
                            CustomListName(MaxListSub), CustomListType(MaxListSub)
                    End If
                    CustomListID(TotListSub) = .ID
                    CustomListText(TotListSub) = .Text
                    CustomListNbr(TotListSub) = .Nbr
                    CustomListName(TotListSub) = .Name
                    CustomListType(TotListSub) = "S"
                    CustomListsSupplier = CustomListsSupplier + 1
                    ' -1 is the integer form of True in Visual Basic.
                    CustomListSupplierFound = -1
                End With
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads every inventory item's three custom list values and labels from the API. Only the list
    ''' type "I" passes them on to UpdateItemCustomlists.
    ''' </summary>
    Sub BuildAPIItemCustomLists(ByRef sListType As String, ByRef TotListSub As Short, ByRef MaxListSub As Short)

        ' Clears the per-list maxima before any item is processed.
        MaxItemListSub1 = 0
        MaxItemListSub2 = 0
        MaxItemListSub3 = 0

        RecCount = 0
        ReadingDBase.Msg.Text = "Requesting Custom List Details ..."
        ReadingDBase.Show()

        Dim ItemOutcome As MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of _
            MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item)
        Dim APIItemService As New MYOB.AccountRight.SDK.Services.Inventory.ItemService(APIConfig, Nothing, APITokens)
        Dim AllItemDetails As New Collection
        Dim ItemDetails As MYOB.AccountRight.SDK.Contracts.Version2.Inventory.Item

        Try
            ' The first request uses an empty query. Each further page reuses the query of the
            ' previous page's NextPageLink, until the link is Nothing.
            ItemOutcome = APIItemService.GetRange(APIDataFile, "", APICredentials, Nothing)
            For Each ItemDetails In ItemOutcome.Items
                AllItemDetails.Add(ItemDetails)

            Next

            While ItemOutcome.NextPageLink IsNot Nothing
                ItemOutcome = APIItemService.GetRange(APIDataFile, ItemOutcome.NextPageLink.Query, APICredentials,
                                                      Nothing)
                For Each ItemDetails In ItemOutcome.Items
                    AllItemDetails.Add(ItemDetails)
                Next
            End While
        Catch ex As Exception
            ' The "No Items found" text is set only for list type "I". Any other type shows
            ' whatever sX already held.
            If sListType = "I" Then sX = "No Items found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try
        ReadingDBase.Close()

        For Each ItemDetails In AllItemDetails

            ' The progress window is set up only on the first item, with its bar maximum equal to
            ' the number of items collected.
            If RecCount = 0 Then
                Progress.PBar.Maximum = AllItemDetails.Count
                Progress.Show()
                Progress.Text = "Reading Item Custom Lists ..."
                ProgressShowing = True
                ' Int truncates the quotient, and a result below 1 is raised to 1. For example,
                ' 250 / 100 gives 2, so events are pumped every second item, while 50 / 100 gives
                ' 0, which becomes 1.
                EventInterval = Int(ItemOutcome.Count / EventItems)
                If EventInterval < 1 Then EventInterval = 1
            End If

            sX1 = "" : sX2 = "" : sX3 = ""
            sXA1 = "" : sXA2 = "" : sXA3 = ""

            ' Each value and label is read in its own Try. An item lacking a list leaves only that
            ' string empty instead of skipping the whole item.
            Try
                sX1 = ItemDetails.CustomList1.Value.ToString
            Catch
            End Try
            Try
                sX2 = ItemDetails.CustomList2.Value.ToString
            Catch
            End Try
            Try
                sX3 = ItemDetails.CustomList3.Value.ToString
            Catch
            End Try
            Try
                sXA1 = ItemDetails.CustomList1.Label.ToString
            Catch
            End Try
            Try
                sXA2 = ItemDetails.CustomList2.Label.ToString
            Catch
            End Try
            Try
                sXA3 = ItemDetails.CustomList3.Label.ToString
            Catch
            End Try
            If sListType = "I" Then UpdateItemCustomlists(sX1, sX2, sX3, sXA1, sXA2, sXA3)

            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount

            ' Application.DoEvents runs only every EventInterval items, which keeps the window
            ' responsive without pumping messages on every item.
            If RecCount Mod EventInterval = 0 Then
                Application.DoEvents()
            End If
        Next
        ' The flag is set only after all items are processed. The early exit on an API error
        ' leaves it unchanged.
        CustomListsItemLoaded = True
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the category arrays from the API in DisplayID order. Each category's data goes into
    ''' the same index across all six arrays.
    ''' </summary>
    Sub ReadCategoriesByID(ByRef TotCatgySub As Short, ByRef MaxCatgySub As Short)

        ' Resetting both counters and re-dimensioning without Preserve discards any earlier
        ' categories, including old inactive flags.
        TotCatgySub = 0 : MaxCatgySub = 0
        ReDim CatgyGUID(MaxCatgySub), CatgyUID(MaxCatgySub), CatgyCode(MaxCatgySub), CatgyName(MaxCatgySub),
            CatgyDescr(MaxCatgySub), CatgyIsInactive(MaxCatgySub)

        Dim APICategoryOutcome As _
                MYOB.AccountRight.SDK.Contracts.Version2.PagedCollection(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Category)

        Dim APICategoryService As New MYOB.AccountRight.SDK.Services.GeneralLedger.CategoryService(APIConfig, Nothing,
                                                                                                    APITokens)

        Dim CategoryDetails As MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Category
        Dim AllCatgys As New List(Of MYOB.AccountRight.SDK.Contracts.Version2.GeneralLedger.Category)

        Try
            ' This query asks the service to return categories sorted by DisplayID, a page at a
            ' time until no next page link remains.
            sX = "?$orderby=DisplayID"
            APICategoryOutcome = APICategoryService.GetRange(APIDataFile, sX, APICredentials, Nothing)
            AllCatgys.AddRange(APICategoryOutcome.Items)
            While APICategoryOutcome.NextPageLink IsNot Nothing
                APICategoryOutcome = APICategoryService.GetRange(APIDataFile, APICategoryOutcome.NextPageLink.Query, APICredentials, Nothing)
                AllCatgys.AddRange(APICategoryOutcome.Items)
            End While
        Catch ex As Exception
            ' This message appears for any failure while fetching categories.
            sX = "No Jobs found"
            iMsgR = MsgBox(sX)
            Okay = False
            Exit Sub
        End Try

        For Each CategoryDetails In AllCatgys

            TotCatgySub = TotCatgySub + 1
            ' MaxCatgySub starts at 0, so the first category (total 1) immediately grows the
            ' arrays to 100. The 101st category grows them to 200.
            If TotCatgySub > MaxCatgySub Then
                MaxCatgySub = MaxCatgySub + 100
                ReDim Preserve CatgyGUID(MaxCatgySub), CatgyUID(MaxCatgySub), CatgyCode(MaxCatgySub),
                    CatgyName(MaxCatgySub), CatgyDescr(MaxCatgySub), CatgyIsInactive(MaxCatgySub)
            End If

            ' Stores the UID twice, as the GUID value and as its string form.
            CatgyGUID(TotCatgySub) = CategoryDetails.UID
            CatgyUID(TotCatgySub) = CategoryDetails.UID.ToString
            CatgyCode(TotCatgySub) = CategoryDetails.DisplayID
            CatgyName(TotCatgySub) = CategoryDetails.Name
            CatgyDescr(TotCatgySub) = CategoryDetails.Description
            ' Only inactive categories get "Y". Active ones keep the default value left by ReDim.
            If Not CategoryDetails.IsActive Then CatgyIsInactive(TotCatgySub) = "Y"

        Next

    End Sub


#End Region

End Module
