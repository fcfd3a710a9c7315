''' <summary>
''' Defines the group used by a report: the custom list (of the card type in GroupType, "I" for
''' items, "C" for customers, "S" for suppliers) that holds the groups, and optionally one entry
''' of it. FilterITSVOL shows it and then checks GroupDefinitionItem and SelectedList.
''' </summary>
Public Class DefineGroupODBC

    Private Sub DefineGroupODBC_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Dim ListSub As Integer
        Dim N As Integer
        Dim sCurrent As String

        If Not Me.Visible Then Exit Sub
        If GroupType = "" Then GroupType = "I"
        If GroupType = "C" Then
            LblHeading.Text = "Select the Customer Group"
            sCurrent = GroupDefinitionCustomer
        ElseIf GroupType = "S" Then
            LblHeading.Text = "Select the Supplier Group"
            sCurrent = GroupDefinitionSupplier
        Else
            LblHeading.Text = "Select the Item Group"
            sCurrent = GroupDefinitionItem
        End If

        sListType = GroupType
        GetCustomLists(AllEntries, sListType, TotListSub, MaxListSub)

        ' One entry per custom list of this card type; ItemID is the list number 1 to 3.
        CmbList.Items.Clear()
        For N = 1 To 3
            For ListSub = 1 To TotListSub
                If CustomListType(ListSub) = GroupType And CustomListNbr(ListSub) = N Then
                    CmbList.Items.Add(New CLstItem(CustomListName(ListSub), N))
                    Exit For
                End If
            Next ListSub
        Next N
        CmbEntry.Items.Clear()
        For N = 0 To CmbList.Items.Count - 1
            If CmbList.Items(N).ToString = sCurrent Then CmbList.SelectedIndex = N
        Next N
        If CmbList.SelectedIndex < 0 And CmbList.Items.Count > 0 Then CmbList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Lists the entries of the chosen list. ItemID is the entry's CustomListID, 0 for all entries.
    ''' </summary>
    Private Sub CmbList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbList.SelectedIndexChanged
        Dim ListSub As Integer
        Dim ListNbr As Integer = 0
        If CmbList.SelectedIndex >= 0 Then ListNbr = CType(CmbList.SelectedItem, CLstItem).ItemID
        CmbEntry.Items.Clear()
        CmbEntry.Items.Add(New CLstItem(" All entries", 0))
        For ListSub = 1 To TotListSub
            If CustomListType(ListSub) = GroupType And CustomListNbr(ListSub) = ListNbr Then
                CmbEntry.Items.Add(New CLstItem(CustomListText(ListSub), CustomListID(ListSub)))
            End If
        Next ListSub
        CmbEntry.SelectedIndex = 0
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim ListItem As CLstItem
        Dim EntryItem As CLstItem = Nothing
        Dim Filtering As Short

        If CmbList.SelectedIndex < 0 Then
            iMsgR = MsgBox("Please select a Group", MsgBoxStyle.OkOnly, "Select a Group")
            Exit Sub
        End If
        ListItem = CType(CmbList.SelectedItem, CLstItem)
        If CmbEntry.SelectedIndex >= 0 Then EntryItem = CType(CmbEntry.SelectedItem, CLstItem)

        SelectedList = ListItem.ItemID
        SelectedListName = ListItem.Text
        SelectedListID = 0
        SelectedListText = "All entries"
        ' One entry chosen means the report keeps that group only; all entries means it reports
        ' group by group.
        Filtering = 0
        If EntryItem IsNot Nothing AndAlso EntryItem.ItemID > 0 Then
            SelectedListID = EntryItem.ItemID
            SelectedListText = EntryItem.Text
            Filtering = -1
        End If

        If GroupType = "C" Then
            GroupDefinitionCustomer = ListItem.Text
            FilterByCustGroup = Filtering
            ReportByCustGroup = Not Filtering
        ElseIf GroupType = "S" Then
            GroupDefinitionSupplier = ListItem.Text
        Else
            GroupDefinitionItem = ListItem.Text
            FilterByItemGroup = Filtering
            ReportByItemGroup = Not Filtering
        End If

        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
