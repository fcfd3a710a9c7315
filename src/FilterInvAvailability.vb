''' <summary>
''' Options for "Inventory Availability". INVAVLReportModule reads the sort, selection and
''' display flags set here once the dialog closes with ExitOkay True.
''' </summary>
Public Class FilterInvAvailability

    Private Sub FilterInvAvailability_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim CatSub As Integer
        Dim ListSub As Integer
        Dim N As Integer

        OptSortItem.Checked = True
        If SortBySupplier Then OptSortSupplier.Checked = True
        If SortByGroup Then OptSortGroup.Checked = True
        If SortByTurnover Then OptSortTurnover.Checked = True
        If SortbyAvailable Then OptSortAvailable.Checked = True
        ChkRank.Checked = (RankByTurnover <> 0)

        OptShowAll.Checked = True
        If ShowBelowReOrder Then OptShowBelow.Checked = True
        If ShowNegativeonly Then OptShowNegative.Checked = True

        ChkSales.Checked = (IncludeSales <> 0)
        ChkBuilt.Checked = IncludeBuiltItems
        ChkZeroStock.Checked = (IncludeItemsZeroStock <> 0)
        ChkNoSales.Checked = (IncludeNoSales <> 0)
        ChkAvCost.Checked = (ShowAverageCost <> 0)
        ChkDouble.Checked = (DoubleSpacing <> 0)
        ChkRepeat.Checked = (RepeatHeadings <> 0)
        If StockSaleMonths >= 0 And StockSaleMonths <= 12 Then NudMonths.Value = StockSaleMonths

        ' ItemID 0 is "all categories"; the others are subscripts into the category arrays.
        CmbCatgy.Items.Clear()
        CmbCatgy.Items.Add(New CLstItem(" All Categories", 0))
        For CatSub = 1 To TotCatgySub
            CmbCatgy.Items.Add(New CLstItem(CatgyName(CatSub), CatSub))
        Next CatSub
        CmbCatgy.SelectedIndex = 0

        ' ItemID is the custom list number 1 to 3; 0 means no list.
        sListType = "I"
        GetCustomLists(AllEntries, sListType, TotListSub, MaxListSub)
        CmbList.Items.Clear()
        CmbList.Items.Add(New CLstItem(" No Group", 0))
        For N = 1 To 3
            For ListSub = 1 To TotListSub
                If CustomListType(ListSub) = "I" And CustomListNbr(ListSub) = N Then
                    CmbList.Items.Add(New CLstItem(CustomListName(ListSub), N))
                    Exit For
                End If
            Next ListSub
        Next N
        CmbList.SelectedIndex = 0
        For N = 1 To CmbList.Items.Count - 1
            If CType(CmbList.Items(N), CLstItem).ItemID = SortList Or CType(CmbList.Items(N), CLstItem).ItemID = SelectedList Then CmbList.SelectedIndex = N
        Next N
        ChkShowList.Checked = (ShowList <> 0)

        EnableControls()
    End Sub

    ''' <summary>
    ''' Lists the entries of the chosen custom list. ItemID is the entry's CustomListID, 0 for all.
    ''' </summary>
    Private Sub CmbList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbList.SelectedIndexChanged
        Dim ListSub As Integer
        Dim ListNbr As Integer = 0
        If CmbList.SelectedIndex >= 0 Then ListNbr = CType(CmbList.SelectedItem, CLstItem).ItemID
        CmbEntry.Items.Clear()
        CmbEntry.Items.Add(New CLstItem(" All entries", 0))
        For ListSub = 1 To TotListSub
            If ListNbr > 0 And CustomListType(ListSub) = "I" And CustomListNbr(ListSub) = ListNbr Then
                CmbEntry.Items.Add(New CLstItem(CustomListText(ListSub), CustomListID(ListSub)))
            End If
        Next ListSub
        CmbEntry.SelectedIndex = 0
        EnableControls()
    End Sub

    Private Sub EnableControls()
        Dim ListChosen As Boolean = CmbList.SelectedIndex > 0
        CmbEntry.Enabled = ListChosen
        ChkShowList.Enabled = ListChosen
        ' Ranking replaces the item code inside a supplier or group, so it applies to those sorts.
        ChkRank.Enabled = OptSortSupplier.Checked Or OptSortGroup.Checked
    End Sub

    Private Sub Sort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptSortItem.CheckedChanged, OptSortSupplier.CheckedChanged, OptSortGroup.CheckedChanged, OptSortTurnover.CheckedChanged, OptSortAvailable.CheckedChanged
        EnableControls()
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim ListNbr As Short = 0
        Dim EntryItem As CLstItem = Nothing

        If CmbList.SelectedIndex > 0 Then ListNbr = CType(CmbList.SelectedItem, CLstItem).ItemID
        If ListNbr > 0 And CmbEntry.SelectedIndex >= 0 Then EntryItem = CType(CmbEntry.SelectedItem, CLstItem)

        ' Sorting by group needs the custom list that holds the groups; the dialog stays open.
        If OptSortGroup.Checked And ListNbr = 0 Then
            iMsgR = MsgBox("Please select a Group to sort by", MsgBoxStyle.OkOnly, "Select a Group")
            Exit Sub
        End If

        ' Exactly one sort flag is set; the report builds its sort key from it.
        SortbyItem = OptSortItem.Checked
        SortBySupplier = OptSortSupplier.Checked
        SortByGroup = OptSortGroup.Checked
        SortByTurnover = OptSortTurnover.Checked
        SortbyAvailable = OptSortAvailable.Checked
        RankByTurnover = CShort(ChkRank.Enabled And ChkRank.Checked)

        ShowBelowReOrder = OptShowBelow.Checked
        ShowNegativeonly = OptShowNegative.Checked

        ' CShort gives -1 for a ticked box and 0 otherwise, the values the report tests.
        IncludeSales = CShort(ChkSales.Checked)
        IncludeBuiltItems = ChkBuilt.Checked
        IncludeItemsZeroStock = CShort(ChkZeroStock.Checked)
        IncludeNoSales = CShort(ChkNoSales.Checked)
        ShowAverageCost = CShort(ChkAvCost.Checked)
        DoubleSpacing = CShort(ChkDouble.Checked)
        RepeatHeadings = CShort(ChkRepeat.Checked)
        StockSaleMonths = CShort(NudMonths.Value)

        SelectedCatgySub = 0
        If CmbCatgy.SelectedIndex > 0 Then SelectedCatgySub = CType(CmbCatgy.SelectedItem, CLstItem).ItemID

        ' A chosen entry filters the items to that entry; "All entries" only names the list. The
        ' list is the sort key when sorting by group, and a report column when shown.
        SelectedList = 0
        SelectedListID = 0
        SortList = 0
        ShowList = 0
        SelectedListName = "Selection"
        SelectedListText = "All Items"
        If ListNbr > 0 Then
            SelectedListName = CmbList.Text
            SelectedListText = "All entries"
            If EntryItem IsNot Nothing AndAlso EntryItem.ItemID > 0 Then
                SelectedList = ListNbr
                SelectedListID = EntryItem.ItemID
                SelectedListText = EntryItem.Text
            End If
            If SortByGroup Then SortList = ListNbr
            If ChkShowList.Checked Then ShowList = ListNbr
        End If

        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
