Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ReportITP
    Private AryItemGroupName() As String
    Public TotItemGroupSub As Short
    Private DoubleLine As Short
    Private MixedGTCurrencies As Short
    Private TicksTotal As Short
    Private GrandTotSales As Decimal
    Private GrandTotCost As Decimal
    Private GrandTotProfit As Decimal
    Private GrandTotGST As Decimal
    Private GrandTotUnits As Single
    Private sCrtCurr As String
    Private sGroupName As String
    Private sXIdentsFound As String
    ''' <summary>
    ''' Only prints when every total is in one currency, either converted to local or never mixed.
    ''' Otherwise the summed totals would add different currencies.
    ''' </summary>
    Private Sub GrandSummary()

        'Print the Grand Total Line
        If ConvertToLocal Or Not (MixedGTCurrencies) Then
            TotSales = GrandTotSales
            TotCost = GrandTotCost
            TotProfit = GrandTotProfit
            TotUnits = GrandTotUnits
            TotGST = GrandTotGST
            sCrtCurr = ""
            ' -1 is True in VB.
            DoubleLine = -1
            sSummaryType = "GT"
            PrintSummary()
        End If

    End Sub
    Private Sub LoadIdentifierList()

        Dim iLen As Short
        Dim iStart As Short

        iLen = Len(sXIdentsFound)

        'Loop thru all the Custom Identifiers
        iNbr = 0
        ' Runs Len + 1 times. Pass 0 adds the "no identifier" entry and passes 1 to Len take one
        ' character each.
        Do While iNbr <= iLen
            sXGroup = ""
            If iNbr = 0 Then
                XGroupID = 0 'no Identifier specified
                ' The leading space makes this compare lower than any name starting with a letter
                ' or digit.
                sXGroup = " No Identifier specified"
            Else
                sX = Mid$(sXIdentsFound, iNbr, 1)
                ' Maps a letter to its identifier number, case-insensitive: "c" gives 67 - 64 = 3,
                ' so A to Z give 1 to 26.
                XGroupID = Asc(UCase(sX)) - 64
                sXGroup = sX & " - " & IDFDescr(XGroupID)
            End If

            'If this one not already in the array then add new Group
            AlreadyAdded = 0
            iStart = TotGroupSub
            For I = 1 To iStart
                If DataTransfer.AryGroupName(I) = sXGroup Then
                    AlreadyAdded = -1
                    Exit For
                End If
            Next I
            If Not (AlreadyAdded) Then 'add Group
                TotGroupSub = TotGroupSub + 1
                ' All five parallel arrays grow together by 100 so any GroupSub stays valid in
                ' each of them.
                If TotGroupSub > MaxGroupSub Then
                    MaxGroupSub = MaxGroupSub + 100
                    ReDim Preserve DataTransfer.AryGroupID(MaxGroupSub)
                    ReDim Preserve DataTransfer.AryGroupName(MaxGroupSub)
                    ReDim Preserve DataTransfer.AryGroupSales(MaxGroupSub)
                    ReDim Preserve DataTransfer.AryGrouptype(MaxGroupSub)
                    ReDim Preserve DataTransfer.AryGroupFound(MaxGroupSub)
                End If
                DataTransfer.AryGroupID(TotGroupSub) = XGroupID
                DataTransfer.AryGrouptype(TotGroupSub) = sListType
                DataTransfer.AryGroupFound(TotGroupSub) = -1
                GroupSub = TotGroupSub
                DataTransfer.AryGroupName(TotGroupSub) = sXGroup
            End If

            iNbr = iNbr + 1
        Loop

        ' Sized to 27 so index 0 (no identifier) and 1 to 26 (A to Z) all fit.
        ReDim AryTBItemSelected(27)
        ReDim TickBoxUID(27)

        FilterTickBoxes.CurrentArray = "ITSCIT-TB"
        FilterTickBoxes.Text = "Identifiers"
        FilterTickBoxes.LblHeading.Text = "Select your Identifiers"
        FilterTickBoxes.LstGroup.Items.Clear()

        iStart = TotGroupSub
        For ListSub = 1 To iStart
            If Not (DataTransfer.AryGroupName(ListSub) = "") Then
                FilterTickBoxes.LstGroup.Items.Add(DataTransfer.AryGroupName(ListSub))
                If DataTransfer.AryGroupID(ListSub) = 0 Then
                    N = 0
                Else
                    sX = Left$(DataTransfer.AryGroupName(ListSub), 1)
                    N = Asc(sX) - 64
                End If
            End If
        Next ListSub
        iStart = FilterTickBoxes.LstGroup.Items.Count - 1
        For I = 0 To iStart 'Set Listbox so all items are selected
            FilterTickBoxes.LstGroup.SetItemChecked(I, True)
        Next I

        'get the number of tickboxes loaded into the listbox FilterTickBoxes.LstGroup
        TicksTotal = FilterTickBoxes.LstGroup.Items.Count

        ' Identifiers have no UID, so their tick box UIDs are blanked.
        iStart = TotGroupSub
        For I = 1 To iStart
            TickBoxUID(I) = ""
        Next I

    End Sub
    Private Sub LoadItemList()

        'Load the Tickboxes with Items Codes and Names
        RecCount = 0
        FilterTickBoxes.LstGroup.Items.Clear()
        For ItemSub = 1 To TotItemSub
            If ItemSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotItemSub
                Progress.Text = "Loading Item Codes ..."
                Progress.Show()
                ProgressShowing = True
            End If
            sX = ItemCode(ItemSub)
            'Skip eclusions if necessary
            If (InStr(UCase(ItemField3(ItemSub)), "EXCLUDE") > 0) Then
                N = ItemSub
            Else
                ' Numeric codes are zero-padded to the longest code so they line up as text: with
                ' LongestItemCode 5, "42" becomes "00042".
                If IsNumeric_Renamed(sX) Then 'format the item code to the length of the longest one
                    Do While Len(sX) < LongestItemCode
                        sX = "0" & sX
                    Loop
                End If
                'store item code and name
                FilterTickBoxes.LstGroup.Items.Add(New DataTransfer.CLstItem(sX & "   " & ItemName(ItemSub), ItemSub))
                TickBoxUID(ItemSub) = ItemUID(ItemSub)
            End If
            RecCount = RecCount + 1
            Progress.PBar.Value = RecCount : Application.DoEvents()
        Next ItemSub
        If ProgressShowing Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If
        ' Uses TotItemSub rather than the list count because TickBoxUID is indexed by ItemSub,
        ' which has gaps where items were excluded.
        FilterTickBoxes.TotTBSub = TotItemSub 'set the number of potential tickboxes

        'Select all of the Items in the Listbox
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, True)
        Next I

        'get the number of tickboxes loaded into the listbox FilterTickBoxes.LstGroup
        TicksTotal = FilterTickBoxes.LstGroup.Items.Count

    End Sub
    ''' <summary>
    ''' Unlike the other loaders, this leaves every tick box unchecked.
    ''' </summary>
    Private Sub LoadFoundItems()

        'Load the Tickboxes with Items Codes and Names
        FilterTickBoxes.LstGroup.Items.Clear()
        For ItemSub = 1 To TotItemSub
            If ItemFound(ItemSub) Then
                sX = ItemCode(ItemSub)
                'Skip eclusions if necessary
                If (InStr(UCase(ItemField3(ItemSub)), "EXCLUDE") > 0) Then
                    N = ItemSub
                Else
                    If IsNumeric_Renamed(sX) Then 'format the item code to the length of the longest one
                        Do While Len(sX) < LongestItemCode
                            sX = "0" & sX
                        Loop
                    End If
                    'store item code and name
                    FilterTickBoxes.LstGroup.Items.Add(New DataTransfer.CLstItem(sX & "   " & ItemName(ItemSub), ItemSub))
                    TickBoxUID(ItemSub) = ItemUID(ItemSub)
                End If
            End If
        Next ItemSub
        FilterTickBoxes.TotTBSub = TotItemSub 'set the number of potential tickboxes

        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
        Next I

        'get the number of tickboxes loaded into the listbox FilterTickBoxes.LstGroup
        TicksTotal = FilterTickBoxes.LstGroup.Items.Count

    End Sub
    Private Sub LoadItemGroupList()

        'Load the Tickboxes with Items Group Values (from array AryItemGroupName)
        FilterTickBoxes.LstGroup.Items.Clear()
        For ItemSub = 1 To TotItemGroupSub
            FilterTickBoxes.LstGroup.Items.Add(New DataTransfer.CLstItem(AryItemGroupName(ItemSub), ItemSub))
            ' Item groups have no UID.
            TickBoxUID(ItemSub) = ""
        Next ItemSub
        FilterTickBoxes.TotTBSub = TotItemGroupSub 'set the number of potential tickboxes

        'Select all of the Items in the Listbox
        For I = 0 To FilterTickBoxes.LstGroup.Items.Count - 1
            FilterTickBoxes.LstGroup.SetItemChecked(I, True)
        Next I

        'get the number of tickboxes loaded into the listbox FilterTickBoxes.LstGroup
        TicksTotal = FilterTickBoxes.LstGroup.Items.Count

    End Sub
    ''' <summary>
    ''' Takes the first entry matching both the ID and the current list type, cut to GroupNameLen
    ''' characters. With no match it falls back to " No Group Specified".
    ''' </summary>
    Private Sub GetListText(ByRef XGroupID As Integer, ByRef sGroupName As String, ByRef TotListSub As Short, ByRef GroupNameLen As Short)

        sGroupName = ""
        For I = 1 To TotListSub
            If CustomListID(I) = XGroupID And CustomListType(I) = sListType Then
                sGroupName = Left(CustomListText(I), GroupNameLen)
                Exit For
            End If
        Next I
        If sGroupName = "" Then
            sGroupName = " No Group Specified"
        End If

    End Sub
    ''' <summary>
    ''' Produces a text key whose ascending text order is descending sales order: each value is
    ''' taken from 50000000 and zero-padded to 15 characters, e.g. 1234 gives "000000049998766" and
    ''' 99 gives "000000049999901". The order holds only for values up to 50000000.
    ''' </summary>
    Private Sub FixSortValue(ByRef CrtSalesV As Object, ByRef FmtStr As Object)

        'Reformat value so sorts alphabetically, numerically descending
        Dim CrtSales As Decimal : CrtSales = CrtSalesV
        ' CrtSalesV is ByRef, so the caller also gets the Roundup result, and the key is built
        ' from that value.
        Call Roundup(CrtSales, 0) : CrtSalesV = CrtSales
        FmtStr = CStr(50000000 - CrtSalesV)
        Do While Len(FmtStr) < 15
            FmtStr = "0" + FmtStr
        Loop

    End Sub
End Module
