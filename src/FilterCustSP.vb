''' <summary>
''' Collects report filters for customers and salespersons and writes them to shared variables that
''' other code reads. On load it fills the category, salesperson and three custom-list combo boxes
''' from shared arrays indexed from 1, and sets the option buttons from the current shared settings.
''' FillLists handles the custom lists and records each list's heading. Exit_Renamed_Click reads the
''' choices back into shared selection variables and shows PrintOptions modally, then closes only if
''' ExitOkay is true. Cancel and Escape both set ExitOkay false and close.
''' </summary>
Public Class FilterCustSP
	''' <summary>
	''' Counts the real entries in each custom list, not counting the leading "All entries" item; a
	''' count of zero disables that list's combo and option button.
	''' </summary>
	Dim NbrLst1 As Short = 0
	Dim NbrLst2 As Short = 0
	Dim NbrLst3 As Short = 0
	''' <summary>
	''' Each heading comes from the first matching list row; it is shown on the label and returned
	''' as SelectedListName.
	''' </summary>
	Dim sList1Hdg As String = ""
	Dim sList2Hdg As String = ""
	Dim sList3Hdg As String = ""
	
    Private Sub FilterCustSP_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim J As Integer

        ' Year-to-date is the default, and the monthly option replaces it when the shared setting
        ' is already monthly.
        OptSalesYtd.Checked = True
        If SalesAreMonthly Then OptSalesMth.Checked = True

        If TotCatgySub = 0 Or CategoryTracking = "OFF" Then
            CmbCategory.Enabled = False
        Else
            CmbCategory.Items.Clear()
            J = TotCatgySub
            For CatgySub = 1 To J
                ' The "All" item goes first with ID 0, and each real item carries its array index
                ' as its ID, so TotCatgySub = 3 gives four items with IDs 0 to 3, which
                ' Exit_Renamed_Click reads back.
                If CatgySub = 1 Then CmbCategory.Items.Add(New CLstItem(" All Categories", 0))
                CmbCategory.Items.Add(New CLstItem(CatgyCode(CatgySub) & " " & CatgyName(CatgySub), CatgySub))
            Next
            CmbCategory.Text = CmbCategory.Items(0).ToString

        End If
        If ExcludeZeroSales Then
            OptExclZero.Checked = True
        Else
            OptInclZero.Checked = True
        End If

        CmdSP.Items.Clear()
        J = TotEmplSub
        ' With TotEmplSub = 0 the loop adds nothing and the combo stays empty, which is why the
        ' next line checks Items.Count before setting the text.
        For I = 1 To J
            If I = 1 Then CmdSP.Items.Add(New CLstItem(" All Salespersons", 0))
            CmdSP.Items.Add(New CLstItem(EmplName(I), I))
        Next
        If CmdSP.Items.Count > 0 Then CmdSP.Text = CmdSP.Items(0).ToString

        FillLists()
        ' No custom-list filter is selected at first.
        OptNone.Checked = True

    End Sub
	
	Private Sub FillLists()
        Dim J As Integer
		
		' The counters are reset so that the first row found for each list adds that list's "All
		' entries" item again.
		NbrLst1 = 0
		NbrLst2 = 0
		NbrLst3 = 0
		
		CmbList1.Items.Clear()
        CmbList2.Items.Clear()
        CmbList3.Items.Clear()
		
		J = TotListSub
        For I = 1 To J
            ' Only rows of type "C" are offered; CustomListNbr picks which of the three combos
            ' gets the row, and CustomListID becomes the item ID.
            If CustomListNbr(I) = 1 And CustomListType(I) = "C" Then
                If NbrLst1 = 0 Then
                    sList1Hdg = CustomListName(I)
                    CmbList1.Items.Add(New CLstItem(" All entries", 0))
                End If
                CmbList1.Items.Add(New CLstItem(CustomListText(I), CustomListID(I)))
                NbrLst1 = NbrLst1 + 1
            ElseIf CustomListNbr(I) = 2 And CustomListType(I) = "C" Then
                If NbrLst2 = 0 Then
                    sList2Hdg = CustomListName(I)
                    CmbList2.Items.Add(New CLstItem(" All entries", 0))
                End If
                CmbList2.Items.Add(New CLstItem(CustomListText(I), CustomListID(I)))
                NbrLst2 = NbrLst2 + 1
            ElseIf CustomListNbr(I) = 3 And CustomListType(I) = "C" Then
                If NbrLst3 = 0 Then
                    sList3Hdg = CustomListName(I)
                    CmbList3.Items.Add(New CLstItem(" All entries", 0))
                End If
                CmbList3.Items.Add(New CLstItem(CustomListText(I), CustomListID(I)))
                NbrLst3 = NbrLst3 + 1
            End If
        Next

        Try
            If NbrLst1 <> 0 Then CmbList1.Text = CmbList1.Items(0).ToString
            If NbrLst2 <> 0 Then CmbList2.Text = CmbList2.Items(0).ToString
            If NbrLst3 <> 0 Then CmbList3.Text = CmbList3.Items(0).ToString
        Catch
        End Try

        ' These default labels are used when no row supplied a list name.
        If sList1Hdg = "" Then sList1Hdg = "Custom List 1"
        If sList2Hdg = "" Then sList2Hdg = "Custom List 2"
        If sList3Hdg = "" Then sList3Hdg = "Custom List 3"
        LblList1.Text = sList1Hdg
        LblList2.Text = sList2Hdg
        LblList3.Text = sList3Hdg

        If NbrLst1 = 0 Then
            CmbList1.Enabled = False
            Opt1.Enabled = False
        End If
        If NbrLst2 = 0 Then
            CmbList2.Enabled = False
            Opt2.Enabled = False
        End If
        If NbrLst3 = 0 Then
            CmbList3.Enabled = False
            Opt3.Enabled = False
        End If

    End Sub

	
	Private Sub Exit_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exit_Renamed.Click

        If OptSalesMth.Checked Then
            SalesAreMonthly = True
        Else
            SalesAreMonthly = False
        End If

        SelectedCatgySub = 0
        SelectedCatgyCode = ""
        ' An empty selection counts as all categories (0); picking item 2 gives ItemID 2 and
        ' SelectedCatgyCode = CatgyCode(2).
        If TotCatgySub > 0 Then
            iListIndex = CmbCategory.SelectedIndex

            If iListIndex < 0 Then
                SelectedCatgySub = 0
            Else
                sItem = CmbCategory.Items(CmbCategory.SelectedIndex)
                SelectedCatgySub = sItem.ItemID
                SelectedCatgyCode = CatgyCode(SelectedCatgySub)
            End If
        End If

        SelectedSPSub = 0
        If TotEmplSub > 0 Then
            iListIndex = CmdSP.SelectedIndex
            If iListIndex < 0 Then
                SelectedSPSub = 0
            Else
                sItem = CmdSP.Items(CmdSP.SelectedIndex)
                SelectedSPSub = sItem.ItemID
            End If
        End If

        ExcludeZeroSales = False
        If OptExclZero.Checked = True Then ExcludeZeroSales = True

        SelectedList = 0 ' none selected
        SelectedListID = 0
        ' Without any custom-list rows the list choices are skipped, but the OptNone check below
        ' still runs.
        If TotListSub <= 0 Then GoTo ExitHere

        ' A checked list sets SelectedList to its number. With no combo selection it reports "All
        ' Customers" with ID 0; otherwise it takes the item's ID and text. LTrim removes the
        ' leading space, so " All entries" becomes "All entries".
        If Opt1.Checked = True Then
            SelectedList = 1
            For I = 1 To TotListSub
                If CustomListNbr(I) = 1 Then
                    SelectedListName = CustomListName(I)
                End If
            Next
            iListIndex = CmbList1.SelectedIndex
            If iListIndex < 0 Then
                iListIndex = 0
                SelectedListText = "All Customers"
            Else
                sItem = CmbList1.Items(CmbList1.SelectedIndex)
                SelectedListID = sItem.ItemID
                SelectedListText = LTrim(sItem.Text)
            End If
            SelectedListName = sList1Hdg
        End If

        If Opt2.Checked = True Then
            SelectedList = 2
            For I = 1 To TotListSub
                If CustomListNbr(I) = 1 Then
                    SelectedListName = CustomListName(I)
                End If
            Next
            iListIndex = CmbList2.SelectedIndex
            If iListIndex < 0 Then
                iListIndex = 0
                SelectedListText = "All Customers"
            Else
                sItem = CmbList2.Items(CmbList2.SelectedIndex)
                SelectedListID = sItem.ItemID
                SelectedListText = LTrim(sItem.Text)
            End If
            SelectedListName = sList2Hdg
        End If

        If Opt3.Checked = True Then
            SelectedList = 3
            For I = 1 To TotListSub
                If CustomListNbr(I) = 1 Then
                    SelectedListName = CustomListName(I)
                End If
            Next
            iListIndex = CmbList3.SelectedIndex
            If iListIndex < 0 Then
                iListIndex = 0
                SelectedListText = "All Customers"
            Else
                sItem = CmbList3.Items(CmbList3.SelectedIndex)
                SelectedListID = sItem.ItemID
                SelectedListText = LTrim(sItem.Text)
            End If
            SelectedListName = sList3Hdg
        End If

ExitHere:

        ' OptNone overrides any list choice and clears the list ID.
        If OptNone.Checked = True Then
            SelectedList = 0
            SelectedListID = 0
        End If

        ' ExitOkay is read after the modal dialog returns; if it is false the filter form stays
        ' open so the choices can be changed.
        PrintOptions.ShowDialog()
        If ExitOkay = False Then Exit Sub

        Me.Close()
    End Sub

	Private Sub CancelOut_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelOut.Click
		' Clearing ExitOkay lets the caller tell that the filters were not confirmed.
		ExitOkay = False
		Me.Close()
    End Sub

    Private Sub FilterCustSP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            ExitOkay = False
            Me.Close()
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F1 Then
            ' F1 opens the HTML Help topic given by HelpContextID in HelpFileName.
            Call HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub

End Class
