''' <summary>
''' Sets up the report options for an item or customer volume report. It copies the shared settings
''' variables into the controls on load and writes them back when OK is clicked. The option handlers
''' switch captions and enable or disable dependent controls while the user edits. OK checks the
''' group, conversion field and unit entries, then shows PrintOptions. The form closes only if
''' ExitOkay is True afterwards. Flags use -1 for on and 0 for off, and Load treats any nonzero
''' value as on.
''' </summary>
Public Class FilterITSVOL
    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click

        ' Evaluate and return to Calling Form - Cancel
        ExitOkay = False
        ' Only ExitOkay is changed here, so the caller sees a cancel while the shared settings
        ' keep their earlier values.
        Me.Close()
    End Sub
    Private Sub Exit_Renamed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ' Evaluate and return to Calling Form - OK

        SortbyCustomer = True
        ' Customer is the default main sort. The item or group option clears it, so one of the
        ' three sort flags ends up True.
        SortbyItem = False
        SortByGroup = False
        If OptSortItem.Checked = True Then
            SortbyItem = True
            SortbyCustomer = False
        End If
        If OptSortGroup.Checked = True Then
            SortByGroup = True
            SortbyCustomer = False
        End If
        ' These are fixed on every OK rather than read from controls: unit sales are always
        ' included and item group reporting and filtering are switched off.
        ReportByItemGroup = 0
        FilterByItemGroup = 0
        IncludeUnitSales = -1
        If OptAverages.Checked = True Then
            IncludeAverages = -1
        Else
            IncludeAverages = 0
        End If
        If OptMargins.Checked = True Then
            IncludeMargins = -1
        Else
            IncludeMargins = 0
        End If
        ' One line per customer is kept only under customer sort. For example, a ticked box with
        ' item sort still gives 0.
        If (ChkOneLine.Checked And SortbyCustomer = True) Then
            OneLinePerCustomer = -1
        Else
            OneLinePerCustomer = 0
        End If
        If (ChkTaxCode.Checked = True) Then
            UseTaxNumber = -1
        Else
            UseTaxNumber = 0
        End If
        SortbyItemCode = False
        SortbyItemName = False : SortbySales = False
        SortByState = False : SortbyVolume = False
        SortbyCustomerName = False
        If (SrtItemCode.Checked = True) Then SortbyItemCode = True
        ' The single name sort key becomes customer name or item name depending on the main sort.
        ' This matches the caption the sort option handlers put on SrtName.
        If (SrtName.Checked = True) Then
            If SortbyCustomer = True Then
                SortbyCustomerName = True
            Else
                SortbyItemName = True
            End If
        End If
        If (SrtSales.Checked = True) Then SortbySales = True
        If (SrtState.Checked = True) Then SortByState = True
        If (SrtVolume.Checked = True) Then SortbyVolume = True
        If (ChkSalesPerson.Checked = True) Then
            IncludeSalesPerson = -1
        Else
            IncludeSalesPerson = 0
        End If
        If (ChkShip.Checked = True) Then
            IncludeShipVia = -1
        Else
            IncludeShipVia = 0
        End If

        ' If neither the summary nor the detail option is checked, the four format flags keep
        ' their previous values.
        If OptSummary.Checked = True Then
            SummaryFormat = -1
            DetailFormat = 0
            InclDate = 0
            InclInvNo = 0
        End If
        If OptDetail.Checked = True Then
            DetailFormat = -1
            SummaryFormat = 0
            InclDate = -1
            InclInvNo = -1
        End If
        ' Any state other than the exclude option counts as GST inclusive.
        If OptExclude.Checked = True Then
            GSTInclusive = 0
        Else
            GSTInclusive = -1
        End If

        ' Returning here leaves the form open, so an item group can be chosen through CmdFilter
        ' before pressing OK again.
        If (FilterByItemGroup Or SortByGroup) And (GroupDefinitionItem = "" Or SelectedList = 0) Then
            N = MsgBox("Please select an Item Group")
            Exit Sub
        End If

        ' Product Category
        SelectedCategoryNbr = 0
        ' Index 0 is the " All Categories" entry added in Load, so no selection (-1) or index 0
        ' gives no filter. Any other entry's ItemID is the category's array subscript.
        If TotCatgySub > 0 Then
            iListIndex = CmbCatgy.SelectedIndex
            If (iListIndex < 1) Then
                SelectedCategoryNbr = 0
            Else
                sItem = DirectCast(CmbCatgy.Items(CmbCatgy.SelectedIndex), CLstItem)
                SelectedCategoryNbr = sItem.ItemID
            End If
        End If

        ' Selected Location Filter
        SelectedLocnSub = 0
        ' Works like the category filter: index 0 is " All Locations", and other entries carry the
        ' location subscript as ItemID.
        If (TotLocnSub > 0) Then
            iListIndex = CmbLocn.SelectedIndex
            If (iListIndex < 1) Then
                SelectedLocnSub = 0
            Else
                sItem = CmbLocn.Items(CmbLocn.SelectedIndex)
                SelectedLocnSub = sItem.ItemID
            End If
        End If

        ' Conversions
        VolumeFieldNbr = CmbField.SelectedIndex + 1
        If VolumeFieldNbr < 1 Or VolumeFieldNbr > 6 Then N = MsgBox("Please select a valid Conversion field") : Exit Sub
        UnitDefinition = TxtUOM.Text
        If (UnitDefinition = "") Then
            N = MsgBox("Please select a Volume Definition")
            Exit Sub
        End If
        ' By this point the settings are already written to the shared variables. The form closes
        ' only if ExitOkay is True once the modal print dialog returns.
        PrintOptions.ShowDialog()

        If (Not ExitOkay) Then Exit Sub
        ' Evaluate and return to Calling Form
        ExitOkay = True
        Me.Close()

    End Sub

    Private Sub FilterITSVOL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set Options /Initialise

        CmdFilter.Enabled = False
        ' Item sort is set first as the baseline, which also runs OptSortItem_CheckedChanged. A
        ' saved customer or group sort then overrides it.
        OptSortItem.Checked = True
        If (SortbyCustomer = True) Then OptSortCustomer.Checked = True
        If (SortByGroup = True) Then OptSortGroup.Checked = True

        ' Averages is checked on every load rather than restored from IncludeAverages; only
        ' margins is restored from its saved flag.
        OptAverages.Checked = True
        If (IncludeMargins <> 0) Then OptMargins.Checked = True

        If (OneLinePerCustomer <> 0) Then
            ChkOneLine.Checked = True
        Else
            ChkOneLine.Checked = False
        End If

        If (UseTaxNumber <> 0) Then
            ChkTaxCode.Checked = True
        Else
            ChkTaxCode.Checked = False
        End If

        ' This runs after the main sort is set, so the item number default replaces the item name
        ' choice that OptSortItem_CheckedChanged makes, unless a name sort was saved.
        SrtItemCode.Checked = True
        If (SortbyItemName = True Or SortbyCustomerName = "True") Then SrtName.Checked = True
        If (SortbySales = True) Then SrtSales.Checked = True
        If (SortbyVolume = True) Then SrtVolume.Checked = True
        If (SortByState = True) Then SrtState.Checked = True

        If (SummaryFormat <> 0) Then OptSummary.Checked = True
        If (DetailFormat <> 0) Then OptDetail.Checked = True
        ' Exclude is the default, and include is selected instead when GSTInclusive is nonzero.
        OptExclude.Checked = True
        If (GSTInclusive <> 0) Then OptInclude.Checked = True

        If (IncludeSalesPerson <> 0) Then
            ChkSalesPerson.Checked = True
        Else
            ChkSalesPerson.Checked = False
        End If

        If (IncludeShipVia <> 0) Then
            ChkShip.Checked = True
        Else
            ChkShip.Checked = False
        End If


        CmbCatgy.Items.Clear()

        ' Get the categories from the array
        For I = 1 To TotCatgySub
            ' The "All" entry with ItemID 0 is inserted only when at least one category exists.
            ' This makes each category's combo index equal its array subscript; for example,
            ' CatgyName(3) sits at index 3.
            If (I = 1) Then CmbCatgy.Items.Add(New CLstItem(" All Categories", 0))
            CmbCatgy.Items.Add(New CLstItem(CatgyName(I), I))
        Next I
        If CmbCatgy.Items.Count > 0 Then CmbCatgy.Text() = CmbCatgy.Items(0).ToString()

        CmbLocn.Items.Clear()
        For I = 1 To TotLocnSub
            If (I = 1) Then CmbLocn.Items.Add(New CLstItem(" All Locations", 0))
            CmbLocn.Items.Add(New CLstItem(Locn_Name(I), I))
        Next I
        If CmbLocn.Items.Count > 0 Then CmbLocn.Text() = CmbLocn.Items(0).ToString()


        ' Conversions 
        CmbField.Items.Clear()
        ' Six fixed conversion choices are listed: three custom lists, then three custom fields.
        ' Each ItemID equals its index plus one, which OK reverses.
        For I = 1 To 6
            If (I < 4) Then
                sX = "Custom List " & I
            Else
                If (I = 4) Then sX = "Custom Field 1"
                If (I = 5) Then sX = "Custom Field 2"
                If (I = 6) Then sX = "Custom Field 3"
            End If

            CmbField.Items.Add(New CLstItem(sX, I))
        Next I

        ' A saved field number outside 1 to 6 falls back to the first entry.
        If (VolumeFieldNbr > 0 And VolumeFieldNbr <= 6) Then
            CmbField.Text() = CmbField.Items(VolumeFieldNbr - 1).ToString()
        Else
            CmbField.Text() = CmbField.Items(0).ToString()
        End If

        TxtUOM.Text() = UnitDefinition

    End Sub

    Private Sub CmdFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFilter.Click
        ' Sets GroupType to "I" before opening the group definition dialog. The button is enabled
        ' only while group sort is selected.
        GroupType = "I"
        DefineGroupODBC.ShowDialog()

    End Sub
    Private Sub CmdSummarise_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        GroupType = "I"
        DefineGroupODBC.ShowDialog()

    End Sub

    Private Sub OptSortItem_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSortItem.CheckedChanged
        ' This event also fires when the option is cleared, so the rest runs only when item sort
        ' becomes selected. It disables the customer-only options and forces the name sort.
        If Not OptSortItem.Checked Then Exit Sub
        SrtName.Text() = "Sort by Item Name"
        ChkOneLine.Enabled = False
        SrtState.Enabled = False
        SrtName.Checked = True
        CmdFilter.Enabled = False
    End Sub

    Private Sub OptSortCustomer_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSortCustomer.CheckedChanged
        ' Re-enables the one-line and state sort options that item sort disables.
        SrtName.Text() = "Sort by Customer Name"
        ChkOneLine.Enabled = True
        SrtState.Enabled = True
        CmdFilter.Enabled = False
    End Sub
    Private Sub OptSortGroup_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSortGroup.CheckedChanged
        If OptSortGroup.Checked Then
            SrtName.Text() = "Sort by Item Name"
            CmdFilter.Enabled = True
            ' The item custom lists are fetched only while CustomListsItemLoaded is False, so
            ' choosing group sort again does not reload them.
            If (Not CustomListsItemLoaded) Then
                sListType = "I"

                GetCustomLists(AllEntries, sListType, TotListSub, MaxListSub)

            End If

        Else
            CmdFilter.Enabled = False
        End If
    End Sub


    Private Sub OptSummary_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptSummary.CheckedChanged
        ' ChkOneLine_CheckedChanged also sets Enabled on these two boxes, so whichever handler
        ' runs last decides whether they are enabled.
        If OptSummary.Checked Then
            ChkSalesPerson.Checked = False
            ChkSalesPerson.Enabled = False
            ChkShip.Checked = False
            ChkShip.Enabled = False

        Else
            ChkSalesPerson.Enabled = True
            ChkShip.Enabled = True
        End If
    End Sub

    Private Sub ChkOneLine_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkOneLine.CheckedChanged
        If ChkOneLine.Checked Then
            ChkSalesPerson.Enabled = False
            ChkShip.Enabled = False
        Else
            ChkSalesPerson.Enabled = True
            ChkShip.Enabled = True
        End If
    End Sub

    Private Sub FilterITSVOL_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Help
        If (e.KeyCode = Keys.Escape) Then Me.Close()
        ' Escape closes the form without touching ExitOkay. F1 opens help at HelpContextID.
        If (e.KeyCode = Keys.F1) Then HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
    End Sub
End Class
