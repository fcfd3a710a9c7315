''' <summary>
''' Chooses the items that PrintItemLabels labels (AryTBItemSelected(ItemSub) = -1 for each
''' ticked item), the number of labels to skip on a part-used first sheet (LabelsToSkip) and the
''' number of labels for each item (LabelsPerItem). LabelForm reads them when it lays out the
''' labels.
''' </summary>
Public Class FilterLBLSkip

    Private Sub FilterLBLSkip_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Dim ItemSub As Integer

        If Not Me.Visible Then Exit Sub
        ' ItemID is the subscript into the item arrays that ReadItemsByID filled.
        LstItems.Items.Clear()
        For ItemSub = 1 To TotItemSub
            LstItems.Items.Add(New CLstItem(ItemCode(ItemSub) & "   " & ItemName(ItemSub), ItemSub))
        Next ItemSub
        If LabelsToSkip >= 0 And LabelsToSkip <= NudSkip.Maximum Then NudSkip.Value = LabelsToSkip Else NudSkip.Value = 0
        If LabelsPerItem >= 1 And LabelsPerItem <= NudPerItem.Maximum Then NudPerItem.Value = LabelsPerItem Else NudPerItem.Value = 1
        ShowSelected()
    End Sub

    Private Sub ShowSelected()
        ShowCount(LstItems.CheckedItems.Count)
    End Sub

    Private Sub ShowCount(ByVal Count As Integer)
        If Count = 0 Then
            LblSel.Text = "No entries selected"
        Else
            LblSel.Text = Count & " entries selected"
        End If
    End Sub

    Private Sub LstItems_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LstItems.ItemCheck
        ' ItemCheck comes before the check state changes, so the change is added to the count.
        Dim Count As Integer = LstItems.CheckedItems.Count
        If e.NewValue = CheckState.Checked And e.CurrentValue <> CheckState.Checked Then Count += 1
        If e.NewValue <> CheckState.Checked And e.CurrentValue = CheckState.Checked Then Count -= 1
        ShowCount(Count)
    End Sub

    Private Sub CmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAll.Click
        Dim N As Integer
        For N = 0 To LstItems.Items.Count - 1
            LstItems.SetItemChecked(N, True)
        Next N
        ShowSelected()
    End Sub

    Private Sub CmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNone.Click
        Dim N As Integer
        For N = 0 To LstItems.Items.Count - 1
            LstItems.SetItemChecked(N, False)
        Next N
        ShowSelected()
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim N As Integer
        Dim ItemSub As Integer

        ' With nothing ticked the dialog stays open, so the user must tick an entry or Cancel.
        If LstItems.CheckedItems.Count = 0 Then
            iMsgR = MsgBox("Please select an entry or Cancel", MsgBoxStyle.Information, Nothing)
            Exit Sub
        End If
        For N = 0 To LstItems.Items.Count - 1
            ItemSub = CType(LstItems.Items(N), CLstItem).ItemID
            If LstItems.GetItemChecked(N) Then AryTBItemSelected(ItemSub) = -1 Else AryTBItemSelected(ItemSub) = 0
        Next N
        LabelsToSkip = CShort(NudSkip.Value)
        LabelsPerItem = CShort(NudPerItem.Value)
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
