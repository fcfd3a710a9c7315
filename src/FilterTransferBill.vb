''' <summary>
''' A filter dialog that collects the options for a stock transfer report and stores them in shared
''' variables that other code reads after the form closes. On Load it sets the controls from those
''' variables and fills the combos. The from/to combos hold either categories or locations, and
''' custom lists 1 to 3 come from GetCustomLists. The exit button checks the choices and writes them
''' back, and only a fully valid exit sets ExitOkay True. The OptCatgy and OptLocn handlers refill
''' the from/to combos whenever the user switches between categories and locations.
''' </summary>
Public Class FilterTransferBill
    ''' <summary>
    ''' Scratch holder reused during the duplicate scans in Load. Each scan replaces it with the
    ''' combo entry being checked, so its starting instance is never read.
    ''' </summary>
    Private curLstItem As New CLstItem

    Private Sub FilterTransferBill_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iItemSub As Short
        Dim iItem1Entries As Short
        Dim iItem2Entries As Short
        Dim iItem3Entries As Short
        Dim iList1Found As Short
        Dim iList2Found As Short
        Dim iList3Found As Short
        Dim iList1Entries As Short
        Dim iList2Entries As Short
        Dim iList3Entries As Short
        Dim iFirstLoop As Short

        'Set up default form values

        OptTransfer.Checked = True
        ' Both transfer options start from "transfer", and the saved TransferReqd flag moves the
        ' choice to "no transfer" when it is False.
        If Not TransferReqd Then
            OptNoTransfer.Checked = True
        End If

        OptNotSuppl.Checked = True
        If SelectSupplier <> 0 Then
            'User wants to select one or more Suppliers
            OptSuppl.Checked = True
        End If

        'Set to sort by Item unless sorting by Group
        OptSortItem.Checked = True
        If SortByGroup = True Then
            OptSortGroup.Checked = True
        End If

        ' With no categories defined, the category option is disabled and locations are forced.
        ' Because of this, the category branch below never calls Items(0) on an empty combo.
        If TotCatgySub = 0 Then
            OptCatgy.Checked = False
            OptCatgy.Enabled = False
            UseCategories = 0
            UseLocations = True
        End If

        ' When neither mode was saved, categories become the default. This cannot happen after the
        ' block above, since that block already sets UseLocations.
        If UseCategories = 0 And UseLocations = 0 Then
            UseCategories = True
        End If

        ' When EVLELORUserFlag is 0, locations are forced whatever was saved.
        If EVLELORUserFlag = 0 Then
            ' UseCategories is cleared along with this, so only the location branch below runs.
            UseLocations = True
            UseCategories = 0
        End If

        'Layout the combo comboboxes to select Categories/Locations

        If UseCategories <> 0 Then
            'Use Item Categories
            Me.CmbFromLocn.Items.Clear()
            ' Each entry's ItemID is its 1-based array index, so the exit handler can index
            ' CatgyCode with it directly.
            For I = 1 To TotCatgySub
                CmbFromLocn.Items.Add(New CLstItem(CatgyName(I), I)) ' Display the sorted category names
            Next I

            CmbFromLocn.Text = CmbFromLocn.Items(0).ToString
            '
            Me.CmbToLocn.Items.Clear()
            For I = 1 To TotCatgySub
                CmbToLocn.Items.Add(New CLstItem(CatgyName(I), I)) ' Display the sorted category names
            Next I
            CmbToLocn.Text = CmbToLocn.Items(0).ToString
            ' Setting Checked raises OptCatgy_CheckedChanged, which refills both combos with the
            ' same category names and sets the mode flags again.
            OptCatgy.Checked = True
        End If

        ' If both flags are still set here, this block runs after the category block and replaces
        ' its entries, so locations win. It expects TotLocnSub to be at least 1, because Items(0)
        ' is read.
        If UseLocations <> 0 Then
            Me.CmbFromLocn.Items.Clear()
            For I = 1 To TotLocnSub
                CmbFromLocn.Items.Add(New CLstItem(Locn_Name(I), I))
            Next I

            CmbFromLocn.Text = CmbFromLocn.Items(0).ToString
            '
            Me.CmbToLocn.Items.Clear()
            For I = 1 To TotLocnSub
                CmbToLocn.Items.Add(New CLstItem(Locn_Name(I), I))
            Next I
            CmbToLocn.Text = CmbToLocn.Items(0).ToString
            ' This also raises OptLocn_CheckedChanged, which repeats the same location fill.
            OptLocn.Checked = True
        End If
        'Layout the user-defined 3 comboboxes to allow the user to
        'Select which groups of items to include

        iItem1Entries = 0
        iItem2Entries = 0
        iItem3Entries = 0
        iList1Found = 0
        iList2Found = 0
        iList3Found = 0
        iList1Entries = 0
        iList2Entries = 0
        iList3Entries = 0

        sListType = "I"
        GroupType = "I"
        AllEntries = 0
        ' Called with list type "I" before the loops that read CustomListNbr, CustomListName,
        ' CustomListText, CustomListType and CustomListID for indexes 1 to TotListSub.
        GetCustomLists(AllEntries, sListType, TotListSub, MaxListSub)
        Me.CmbList1.Items.Clear()
        Me.CmbList2.Items.Clear()
        Me.CmbList3.Items.Clear()


        'Get the names for the custom lists and identify which list is which

        For iNbr = 1 To TotListSub
            ' Only the first entry for each list number sets its label and the matching ItemListN
            ' name, because the found flags block any later entries.
            iItemSub = CustomListNbr(iNbr)
            If iItemSub = 1 And iList1Found = 0 Then
                LblList1.Text = CustomListName(iNbr)
                iList1Found = True
                ItemList1 = CustomListName(iNbr)
            ElseIf iItemSub = 2 And iList2Found = 0 Then
                LblList2.Text = CustomListName(iNbr)
                iList2Found = True
                ItemList2 = CustomListName(iNbr)
            ElseIf iItemSub = 3 And iList3Found = 0 Then
                LblList3.Text = CustomListName(iNbr)
                iList3Found = True
                ItemList3 = CustomListName(iNbr)
            End If
        Next

        ' A list that has no named entry keeps a generic label.
        If LblList1.Text = "" Then
            LblList1.Text = "Custom List #1"
        End If
        If LblList2.Text = "" Then
            LblList2.Text = "Custom List #2"
        End If
        If LblList3.Text = "" Then
            LblList3.Text = "Custom List #3"
        End If
        'Layout the three combo boxes

        For iNbr = 1 To TotListSub

            iItemSub = CustomListNbr(iNbr)

            If iItemSub = 1 Then

                'Ignore any entries already in the list

                iFirstLoop = 0
                ' A linear scan by display text, so the same text appears at most once per combo.
                ' For example, texts A, B, A for list 1 give " All entries", A, B.
                For K = 0 To Me.CmbList1.Items.Count - 1
                    curLstItem = CmbList1.Items.Item(K)
                    If curLstItem.Text = CustomListText(iNbr) Then
                        iFirstLoop = True
                        Exit For
                    End If
                Next K

                ' Only entries whose type equals GroupType ("I") are added. The " All entries"
                ' item has ID 0 and goes in just before the first real entry, which makes it
                ' Items(0).
                If (iFirstLoop = 0) And (CustomListType(iNbr) = GroupType) Then
                    If iList1Entries = 0 Then
                        CmbList1.Items.Add(New CLstItem(" All entries", 0))
                    End If
                    iList1Entries = iList1Entries + 1
                    CmbList1.Items.Add(New CLstItem(CustomListText(iNbr), CustomListID(iNbr)))
                    iItem1Entries = True
                End If

            End If


            If iItemSub = 2 Then

                'Ignore any entries already in the list
                iFirstLoop = 0
                For K = 0 To Me.CmbList2.Items.Count - 1
                    curLstItem = CmbList2.Items.Item(K)
                    If curLstItem.Text = CustomListText(iNbr) Then
                        iFirstLoop = True
                        Exit For
                    End If
                Next K

                If (iFirstLoop = 0) And (CustomListType(iNbr) = GroupType) Then
                    If iList2Entries = 0 Then
                        CmbList2.Items.Add(New CLstItem(" All entries", 0))
                    End If
                    iList2Entries = iList2Entries + 1
                    CmbList2.Items.Add(New CLstItem(CustomListText(iNbr), CustomListID(iNbr)))
                    iItem2Entries = True

                End If
            End If

            If iItemSub = 3 Then

                'Ignore any entries already in the list
                iFirstLoop = 0
                For K = 0 To Me.CmbList3.Items.Count - 1
                    curLstItem = CmbList3.Items.Item(K)
                    If curLstItem.Text = CustomListText(iNbr) Then
                        iFirstLoop = True
                        Exit For
                    End If
                Next K

                If (iFirstLoop = 0) And (CustomListType(iNbr) = GroupType) Then
                    If iList3Entries = 0 Then
                        CmbList3.Items.Add(New CLstItem(" All entries", 0))
                    End If
                    iList3Entries = iList3Entries + 1
                    CmbList3.Items.Add(New CLstItem(CustomListText(iNbr), CustomListID(iNbr)))
                    iItem3Entries = True

                End If
            End If

        Next iNbr
        ' The Items(0) assignments below overwrite this text, setting it to " All entries"
        ' whenever the list has entries.
        If CmbList1.Text = "" And iItem1Entries Then
            CmbList1.Text = "All Entries"
        End If

        If CmbList2.Text = "" And iItem2Entries Then
            CmbList2.Text = "All Entries"
        End If

        If CmbList3.Text = "" And iItem3Entries Then
            CmbList3.Text = "All Entries"
        End If


        ' Group sorting is restored only when list 1 has entries, and the new-page box then
        ' mirrors the saved NewPageFlag.
        If SortByGroup And iItem1Entries Then
            OptSortGroup.Checked = True
            If NewPageFlag Then
                Me.ChkNewPageGroup.CheckState = CheckState.Checked
            Else
                Me.ChkNewPageGroup.CheckState = CheckState.Unchecked
            End If
        Else
            OptSortGroup.Checked = False
        End If

        If iItem1Entries Then
            CmbList1.Text = CmbList1.Items.Item(0).ToString
        Else
            ' A list with no entries has its option disabled, so it cannot be chosen on exit.
            Opt1.Enabled = False
        End If

        If iItem2Entries Then
            CmbList2.Text = CmbList2.Items.Item(0).ToString
        Else
            Opt2.Enabled = False
        End If

        If iItem3Entries Then
            CmbList3.Text = CmbList3.Items.Item(0).ToString
        Else
            Opt3.Enabled = False
        End If

        ' The dialog always opens with no custom-list filter, whatever was chosen last time.
        OptSelectNone.Checked = True

        'Fill in the combobox to allow the User to select the number of months' sales

        CmbMths.Items.Clear()

        For I = 1 To 12
            sMM = I
            ' Single-digit months get a leading space, so 5 becomes " 5 Months" and 12 stays "12
            ' Months".
            If Len(sMM) < 2 Then sMM = " " & sMM
            CmbMths.Items.Add(New CLstItem(sMM & " Months", I))
        Next I

        ' A saved value of 0 is treated as 1. PadLeft(2) builds text in the same padded format as
        ' the items, for example 3 gives " 3 Months".
        If StockSaleMonths = 0 Then StockSaleMonths = 1
        CmbMths.Text = CStr(StockSaleMonths).PadLeft(2) & " Months"

    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click

        ' The global flags below are written before the checks further down. If a check fails,
        ' they keep the new values even though the form stays open.
        TransferReqd = True
        If OptNoTransfer.Checked Then
            TransferReqd = False
        End If

        SelectSupplier = False
        If OptSuppl.Checked Then
            SelectSupplier = True
        End If

        CreateSummary = True        'Always create a summary Page, even when only 1 group (or Location) is selected
        CreateBill = False

        ' The two sort flags are always set as opposites.
        SortbyItem = True
        SortByGroup = False
        If OptSortGroup.Checked Then
            SortByGroup = True
            SortbyItem = False
        End If


        ' Exactly one of the two mode flags ends up True, and which one depends only on OptCatgy.
        UseCategories = False
        UseLocations = False
        If OptCatgy.Checked Then
            UseCategories = True
        Else
            UseLocations = True
        End If


        'Extract the Item Category and Location
        'Need to be different for origin and destination
        'If same issue an MsgBox and exit

        If UseCategories <> 0 Then
            'Use Item Category

            sItem = CType(CmbFromLocn.Items(CmbFromLocn.SelectedIndex), CLstItem)
            ' ItemID is the 1-based index used when the combo was filled, so it maps straight to
            ' the matching code array entry.
            CatgySub = sItem.ItemID
            CatgyFromCode = CatgyCode(CatgySub)

            sItem = CType(CmbToLocn.Items(CmbToLocn.SelectedIndex), CLstItem)
            CatgySub = sItem.ItemID
            CatgyToCode = CatgyCode(CatgySub)

            ' Choosing the same category twice shows a message and returns without closing, so
            ' ExitOkay stays as it was.
            If CatgyFromCode = CatgyToCode Then
                'Cannot allow Transfer of stock to same Category
                sX = "Please select different Categories." & vbCrLf
                N = MsgBox(sX, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, "Different Categories required")
                Exit Sub
            End If

        End If

        If UseLocations <> 0 Then
            'Use Item Location (Warehouse)

            sItem = CType(CmbFromLocn.Items(CmbFromLocn.SelectedIndex), CLstItem)
            LocnSub = sItem.ItemID
            LocationFromCode = Locn_Code(LocnSub)

            sItem = CType(CmbToLocn.Items(CmbToLocn.SelectedIndex), CLstItem)
            LocnSub = sItem.ItemID
            LocationToCode = Locn_Code(LocnSub)

            ' The same rule applies to locations. The check compares the codes looked up from
            ' Locn_Code rather than the combo positions.
            If LocationFromCode = LocationToCode Then
                'Cannot allow Transfer of stock to same location
                sX = "Please select different locations." & vbCrLf
                N = MsgBox(sX, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, "Different Locations required")
                Exit Sub
            End If

        End If

        'Get Stock requirement months

        iListIndex = CmbMths.SelectedIndex
        ' When no month entry is selected, the report uses 1 month.
        If iListIndex < 0 Then
            StockSaleMonths = 1
        Else
            sItem = CType(CmbMths.Items(CmbMths.SelectedIndex), CLstItem)
            StockSaleMonths = sItem.ItemID
        End If

        'Extract the relevant custom list selected
        'If an item group is selected define the global variables

        SortList = 0
        ' These reset values stand unless one of the option branches below overwrites them.
        SelectedList = 0
        SelectedListID = 0
        SelectedListText = ""
        ' The list options are read only when custom lists exist. If an option is checked but
        ' nothing is selected, SelectedListID stays 0 and the text becomes "All Items".
        If TotListSub > 0 Then

            If Opt1.Checked Then
                SelectedList = 1
                iListIndex = CmbList1.SelectedIndex
                If iListIndex < 0 Then
                    iListIndex = 0
                    SelectedListText = "All Items" 'No Items in list 1 so use All Items
                Else
                    sItem = CType(CmbList1.Items(CmbList1.SelectedIndex), CLstItem)
                    SelectedListID = sItem.ItemID
                    ' LTrim removes the leading space from " All entries", so the saved text has
                    ' none.
                    SelectedListText = LTrim(sItem.Text)
                End If
                ' The name comes from ItemCustomList1Name, not from the ItemList1 value set in
                ' Load.
                SelectedListName = ItemCustomList1Name
            End If

            If Opt2.Checked Then
                SelectedList = 2
                iListIndex = CmbList2.SelectedIndex
                If iListIndex < 0 Then
                    iListIndex = 0
                    SelectedListText = "All Items" 'No Items in list 2 so use All Items
                Else
                    sItem = CType(CmbList2.Items(CmbList2.SelectedIndex), CLstItem)
                    SelectedListID = sItem.ItemID
                    SelectedListText = LTrim(sItem.Text)
                End If
                SelectedListName = ItemCustomList2Name
            End If

            If Opt3.Checked Then
                SelectedList = 3
                iListIndex = CmbList3.SelectedIndex
                If iListIndex < 0 Then
                    iListIndex = 0
                    SelectedListText = "All Items"
                Else
                    sItem = CType(CmbList3.Items(CmbList3.SelectedIndex), CLstItem)
                    SelectedListID = sItem.ItemID
                    SelectedListText = LTrim(sItem.Text)
                End If
                SelectedListName = ItemCustomList3Name
            End If

        End If

        ' Selecting none overrides any list choice made above.
        If OptSelectNone.Checked Then
            SelectedList = 0
            SelectedListID = 0
            SelectedListName = "Selection"
            SelectedListText = "All Items"
        End If

        ' Group sorting needs a list whose " All entries" item (ID 0) is chosen. For example, Opt2
        ' with " All entries" gives SortList = 2 and SelectedList = 0, which means all items
        ' grouped by list 2. Picking a specific entry or OptSelectNone leaves SortList at 0, so
        ' the message is shown and the form stays open.
        If SortByGroup Then
            If SelectedList > 0 And SelectedListID = 0 Then
                SortList = SelectedList
                SelectedList = 0
            End If
            If SortList = 0 Then    'Must have a valid sortlist for Total reports
                sX = "Please select a Group to sort by" & vbCrLf
                iMsgR = MsgBox(sX, MsgBoxStyle.OkOnly + MsgBoxStyle.ApplicationModal, "Select a Group")
                Exit Sub
            End If
        End If


        ' Only this path reports success. Cancel and Escape close the form without setting
        ' ExitOkay True.
        ExitOkay = True
        Me.Close()

    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Cancel closes the form and marks the result as not accepted.
        ExitOkay = False
        Me.Close()
    End Sub

    Private Sub OptCatgy_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptCatgy.CheckedChanged
        ' Runs whenever OptCatgy's checked state changes, in either direction. The body does not
        ' look at Checked, so each time it refills both combos with categories and switches to
        ' category mode.
        Me.CmbFromLocn.Items.Clear()
        For I = 1 To TotCatgySub
            CmbFromLocn.Items.Add(New CLstItem(CatgyName(I), I)) ' Display the sorted category names
        Next I

        CmbFromLocn.Text = CmbFromLocn.Items(0).ToString
        '
        Me.CmbToLocn.Items.Clear()
        For I = 1 To TotCatgySub
            CmbToLocn.Items.Add(New CLstItem(CatgyName(I), I)) ' Display the sorted category names
        Next I
        CmbToLocn.Text = CmbToLocn.Items(0).ToString
        UseCategories = True
        UseLocations = 0
    End Sub

    Private Sub OptLocn_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptLocn.CheckedChanged
        ' This mirrors the category handler: it refills both combos with locations on any
        ' checked-state change and switches to location mode.
        Me.CmbFromLocn.Items.Clear()
        For I = 1 To TotLocnSub
            CmbFromLocn.Items.Add(New CLstItem(Locn_Name(I), I))
        Next I
        CmbFromLocn.Text = CmbFromLocn.Items(0).ToString

        '
        Me.CmbToLocn.Items.Clear()
        For I = 1 To TotLocnSub
            CmbToLocn.Items.Add(New CLstItem(Locn_Name(I), I))
        Next I
        CmbToLocn.Text = CmbToLocn.Items(0).ToString

        UseLocations = True
        UseCategories = 0

    End Sub

    Private Sub FilterTransferBill_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form directly and leaves ExitOkay unchanged.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then Close()

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 registers the form's help ID with the main form, then opens that topic with an
            ' HH_HELP_CONTEXT call to HtmlHelp.
            Main_Form.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
