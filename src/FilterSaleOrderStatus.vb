''' <summary>
''' Dialog for choosing a location, a sort order (by order or by item) and a stock basis (available
''' or on hand), kept in shared variables. Load fills the location list from the 1-based Locn_Code
''' and Locn_Name arrays and restores the earlier sort and stock choices. The confirm button writes
''' the choices back and sets ExitOkay to True, while Command1 sets it to False.
''' </summary>
Public Class FilterSaleOrderStatus

    Private Sub FilterSaleOrderStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If TotLocnSub > 0 Then
            CmbLocn.Items.Clear()
            For I = 1 To TotLocnSub
                ' The item ID stores the array index I, which the confirm handler uses to look up
                ' Locn_Code.
                CmbLocn.Items.Add(New CLstItem(Locn_Code(I) + " - " + Locn_Name(I), I))
            Next

            CmbLocn.Text = CmbLocn.Items(0).ToString
        End If
        SrtOrder.Checked = True
        If SortbyItem = True Then
            SrtItem.Checked = True
        End If
        OptAvailable.Checked = True
        If UseStockOnHand Then
            OptOnHand.Checked = True
        End If


    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        ' With no selection, LocnSub becomes 0, which clears both the selected code and the
        ' selected sub.
        If CmbLocn.SelectedIndex < 0 Then
            LocnSub = 0
        Else
            sItem = CmbLocn.Items(CmbLocn.SelectedIndex)
            LocnSub = sItem.ItemID
        End If
        If LocnSub = 0 Then
            SelectedLocnCode = ""
            SelectedLocnSub = 0
        Else
            SelectedLocnCode = Locn_Code(LocnSub)
            SelectedLocnSub = LocnSub
        End If

        SortbyOrder = True
        SortbyItem = False
        If SrtItem.Checked = True Then
            SortbyItem = True
            SortbyOrder = False
        End If
        ' The flags use -1 and 0, and only one of them is ever -1.
        UseStockAvailable = -1
        UseStockOnHand = 0
        If OptOnHand.Checked Then
            UseStockOnHand = -1
            UseStockAvailable = 0
        End If

        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub

    Private Sub FilterSaleOrderStatus_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes the form without setting ExitOkay, so ExitOkay keeps its earlier value.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Keys.F1 Then
            Main_Form.AssignHelpID(HelpContextID)
            HtmlHelp(0, HelpFileName, HH_HELP_CONTEXT, HelpContextID)
        End If
    End Sub
End Class
