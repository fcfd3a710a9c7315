''' <summary>
''' A tick-box picker form. LstGroup must hold DataTransfer.CLstItem entries, because the OK handler
''' casts each ticked entry to that type. The All and None buttons and shift-click range ticking
''' change the ticks, and the "entries selected" label is recounted after each change. On OK, the
''' ItemID of each ticked entry is the index of a slot set to -1 in the shared array chosen by
''' CurrentArray, and ExitOkay, NbrSelected and NewPageFlag are left in AllCommonStuff. Loop
''' counters also live in AllCommonStuff, so every handler here shares them.
''' </summary>
Friend Class FilterTickBoxes
    Inherits System.Windows.Forms.Form
    Public CanPreSelect As Short
    ''' <summary>
    ''' Key that picks which shared selection array OK marks. A value matching none of the listed
    ''' keys still counts ticked entries but marks nothing.
    ''' </summary>
    Public CurrentArray As String
    Public Showing As Short 'c Identifies which filter is being used
    Public SelectionType As String 'c Sets the selection type required
    Public TBFileName As String
    ''' <summary>
    ''' Holds the ItemID of the ticked entry being processed by OK, used as the index of the slot
    ''' marked.
    ''' </summary>
    Public TBItemSub As Integer
    Public TotTBSub As Integer
    Public sXXName() As String
    Public XXNbr() As Integer

    ''' <summary>
    ''' Ticks every entry, so the label can use the item count directly: 12 items gives "12 entries
    ''' selected".
    ''' </summary>
    Private Sub CmdAll_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAll.Click
        AllCommonStuff.iNbr = 0
        Do Until AllCommonStuff.iNbr > LstGroup.Items.Count - 1
            LstGroup.SetItemChecked(AllCommonStuff.iNbr, True)
            AllCommonStuff.iNbr = AllCommonStuff.iNbr + 1
        Loop
        LblSel.Text = LstGroup.Items.Count & " entries selected"
    End Sub

    ''' <summary>
    ''' Unticks every entry, so no recount is needed and the label is set straight to none.
    ''' </summary>
    Private Sub CmdNone_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNone.Click
        AllCommonStuff.iNbr = 0
        Do Until AllCommonStuff.iNbr > LstGroup.Items.Count - 1
            LstGroup.SetItemChecked(AllCommonStuff.iNbr, False)
            AllCommonStuff.iNbr = AllCommonStuff.iNbr + 1
        Loop
        LblSel.Text = "No entries selected"
    End Sub

    ''' <summary>
    ''' Cancel sets ExitOkay to False and writes nothing to the selection arrays, so earlier marks
    ''' stay as they were.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        AllCommonStuff.ExitOkay = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The array marks are written before the check that anything was ticked.
    ''' </summary>
    Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click
        AllCommonStuff.ExitOkay = True
        AllCommonStuff.NbrSelected = 0 'c Tally number selected
        For AllCommonStuff.I = 0 To LstGroup.Items.Count - 1
            If LstGroup.GetItemChecked(AllCommonStuff.I) Then
                AllCommonStuff.sX = LstGroup.Items(AllCommonStuff.I).ToString
                ' ItemID, not the list position, is the array index, so the order of entries in
                ' the list does not change which slot is marked.
                DataTransfer.sItem = CType(LstGroup.Items.Item(AllCommonStuff.I), DataTransfer.CLstItem)
                TBItemSub = DataTransfer.sItem.ItemID
                ' -1 is the Visual Basic True value. Several keys share AryTBItemSelected. Slots
                ' are only set here and never cleared, so marks from an earlier run stay unless
                ' reset elsewhere.
                If CurrentArray = "IMPSALE" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "INDPID" Then DataTransfer.TBIdentifier(TBItemSub) = -1
                If CurrentArray = "INDPJ" Then DataTransfer.TBJobSelect(TBItemSub) = -1
                If CurrentArray = "INDPS" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "INVAVL" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "INVAVL-SUPPL" Then AllCommonStuff.AryTBListSelected(TBItemSub) = -1
                If CurrentArray = "INVDTL" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "INVLDC" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "INVLCN" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "INVTFR" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "ITSCIT-TB" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "ITSCIT-SC" Then AllCommonStuff.ArySCItemSelected(TBItemSub) = -1
                If CurrentArray = "ITSCIT-SHIP" Then AllCommonStuff.AryShipCustSelected(TBItemSub) = -1
                If CurrentArray = "ITSITM" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "ITSVOL" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "LCSTSPL" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "PICKLOCN" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "PURCHCRY" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "PRCHITM" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "REORDER-IT" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "REORDER-SP" Then AllCommonStuff.AryTBSupplierSelected(TBItemSub) = -1
                If CurrentArray = "SALECRY" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "SALEITM" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "SHIPITEM" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                If CurrentArray = "SHIPRCD" Then AllCommonStuff.AryTBItemSelected(TBItemSub) = -1
                AllCommonStuff.NbrSelected = AllCommonStuff.NbrSelected + 1
            End If
        Next
        ' With nothing ticked, the form stays open and ExitOkay goes back to False, so the user
        ' must tick an entry or cancel.
        If AllCommonStuff.NbrSelected = 0 Then
            AllCommonStuff.ExitOkay = False
            AllCommonStuff.iMsgR = MsgBox("Please select an entry or Cancel", MsgBoxStyle.Information, Nothing)
            Exit Sub
        End If
        AllCommonStuff.NewPageFlag = 0
        ' -1 follows the same True convention as the array marks.
        If ChkNewPage.CheckState = System.Windows.Forms.CheckState.Checked Then AllCommonStuff.NewPageFlag = -1
        Me.Close()
    End Sub

    Sub FilterTickBoxes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Starting False means closing through the window's close box counts as a cancel.
        AllCommonStuff.ExitOkay = False
        ChkNewPage.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' Counts entries already ticked before the form appears, so a pre-ticked list shows its
        ' count at once.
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

    ''' <summary>
    ''' Recounts the ticks on every selection change. The shift-click handler also calls it directly
    ''' after a range tick.
    ''' </summary>
    Private Sub LstGroup_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LstGroup.SelectedIndexChanged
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
        Dim Button As Short = eventArgs.Button \ &H100000
        ' Integer division gives 1 only for Shift held alone. Shift is &H10000, so Shift plus Ctrl
        ' (&H30000) gives 3 and skips the range tick.
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        If Shift = 1 Then
            ' FirstCheck starts as True and takes the index of the first ticked entry met while it
            ' is still True. LastCheck is the clicked entry.
            AllCommonStuff.FirstCheck = True
            AllCommonStuff.LastCheck = LstGroup.SelectedIndex
            For AllCommonStuff.iSub = 0 To LstGroup.Items.Count - 1
                If LstGroup.GetItemChecked(AllCommonStuff.iSub) And AllCommonStuff.FirstCheck = True Then AllCommonStuff.FirstCheck = AllCommonStuff.iSub
                ' Entries after the first ticked one, up to and including the clicked index, get
                ' ticked.
                If AllCommonStuff.FirstCheck > True And AllCommonStuff.iSub > AllCommonStuff.FirstCheck And AllCommonStuff.iSub <= AllCommonStuff.LastCheck Then
                    LstGroup.SetItemChecked(AllCommonStuff.iSub, True)
                End If
            Next
            ' The direct call refreshes the label, because SetItemChecked alone does not change
            ' the selection.
            LstGroup_SelectedIndexChanged(LstGroup, System.EventArgs.Empty)
        End If
    End Sub
End Class
