''' <summary>
''' The wide twin of FilterTickBoxes. The caller fills LstGroup with DataTransfer.CLstItem entries,
''' sets CurrentArray, then shows the form and reads ExitOkay and NbrSelected afterwards.
''' </summary>
Public Class FilterTickBoxWide
    ''' <summary>
    ''' Only the value "INVLDC" makes OK mark the ticked entries in AryTBItemSelected; any other
    ''' value only counts them.
    ''' </summary>
    Public CurrentArray As String
    ''' <summary>
    ''' After OK this holds the ItemID of the last ticked entry.
    ''' </summary>
    Public TBItemSub As Integer
    Public TotTBSub As Integer

    Private Sub CmdAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAll.Click
        For AllCommonStuff.iNbr = 0 To LstGroup.Items.Count - 1
            LstGroup.SetItemChecked(AllCommonStuff.iNbr, True)
        Next
        ' Every row is now ticked, so the count is the row count and no recount is needed.
        LblSel.Text = LstGroup.Items.Count & " entries selected"
    End Sub

    Private Sub CmdNone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNone.Click
        For AllCommonStuff.iNbr = 0 To LstGroup.Items.Count - 1
            LstGroup.SetItemChecked(AllCommonStuff.iNbr, False)
        Next
        LblSel.Text = "No entries selected"
    End Sub

    ''' <summary>
    ''' Cancel: ExitOkay False tells the caller to ignore the ticks.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        AllCommonStuff.ExitOkay = False
        Me.Close()
    End Sub

    Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
        ' Row of the last ticked entry, kept for the single-choice case below.
        Dim LastTicked As Integer = -1
        AllCommonStuff.ExitOkay = True
        ' NbrSelected restarts at 0 on each press, so a second OK after the warning counts afresh.
        AllCommonStuff.NbrSelected = 0
        For AllCommonStuff.I = 0 To LstGroup.Items.Count - 1
            If LstGroup.GetItemChecked(AllCommonStuff.I) Then
                DataTransfer.sItem = CType(LstGroup.Items.Item(AllCommonStuff.I), DataTransfer.CLstItem)
                TBItemSub = DataTransfer.sItem.ItemID
                ' -1 marks the entry as chosen.
                If CurrentArray = "INVLDC" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                AllCommonStuff.NbrSelected = AllCommonStuff.NbrSelected + 1
                LastTicked = AllCommonStuff.I
            End If
        Next
        ' With nothing ticked the form stays open until an entry is ticked or Cancel is pressed.
        If AllCommonStuff.NbrSelected = 0 Then
            AllCommonStuff.iMsgR = MsgBox("Please select an entry or Cancel", MsgBoxStyle.Information, Nothing)
            Exit Sub
        End If
        ' A caller that wants one entry reads it from SelectedIndex.
        If AllCommonStuff.NbrSelected = 1 Then LstGroup.SelectedIndex = LastTicked
        Me.Close()
    End Sub

    ''' <summary>
    ''' Counts entries the caller ticked before showing the form, so the label matches them.
    ''' </summary>
    Private Sub FilterTickBoxWide_VisibleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then CountTicked()
    End Sub

    ''' <summary>
    ''' Clicking a row raises this, so the label is recounted from the check states.
    ''' </summary>
    Private Sub LstGroup_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstGroup.SelectedIndexChanged
        CountTicked()
    End Sub

    ''' <summary>
    ''' Every row is recounted rather than tracking each change, so the label stays right however
    ''' the ticks were set.
    ''' </summary>
    Private Sub CountTicked()
        AllCommonStuff.N = 0
        For AllCommonStuff.I = 0 To LstGroup.Items.Count - 1
            If LstGroup.GetItemChecked(AllCommonStuff.I) Then
                AllCommonStuff.N = AllCommonStuff.N + 1
            End If
        Next
        If AllCommonStuff.N = 0 Then
            LblSel.Text = "No entries selected"
        Else
            LblSel.Text = AllCommonStuff.N & " entries selected"
        End If
    End Sub

    Private Sub LstGroup_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LstGroup.MouseUp
        ' Shift-click ticks the rows from after the first ticked row down to the clicked row.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        ' ModifierKeys is divided by the Shift flag (&H10000), so Shift alone gives 1, while
        ' Ctrl+Shift gives 3 and skips the range tick.
        If Shift = 1 Then
            AllCommonStuff.FirstCheck = True
            ' The clicked row ends the range, so if it is above the first ticked row, nothing more
            ' is ticked.
            AllCommonStuff.LastCheck = LstGroup.SelectedIndex
            For AllCommonStuff.iSub = 0 To LstGroup.Items.Count - 1
                If LstGroup.GetItemChecked(AllCommonStuff.iSub) And AllCommonStuff.FirstCheck = True Then AllCommonStuff.FirstCheck = AllCommonStuff.iSub
                ' For example, with row 2 ticked, a Shift-click on row 6 ticks rows 3 to 6, and
                ' rows already ticked stay ticked.
                If AllCommonStuff.FirstCheck > True And AllCommonStuff.iSub > AllCommonStuff.FirstCheck And AllCommonStuff.iSub <= AllCommonStuff.LastCheck Then
                    LstGroup.SetItemChecked(AllCommonStuff.iSub, True)
                End If
            Next
        End If
    End Sub
End Class
