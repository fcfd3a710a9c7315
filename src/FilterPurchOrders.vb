''' <summary>
''' The two steps of CreatePurchaseOrders, chosen by StepFlag. Step 1 asks for the supplier order
''' workbook, the supplier and the order details; step 2 shows how the rows matched the items and
''' asks for confirmation, the location and the category of the order.
''' </summary>
Public Class FilterPurchOrders

    Private Sub FilterPurchOrders_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Exit Sub
        PnlStep1.Visible = (StepFlag <> 2)
        PnlStep2.Visible = (StepFlag = 2)
        If StepFlag = 2 Then
            LoadStep2()
        Else
            LoadStep1()
        End If
    End Sub

    Private Sub LoadStep1()
        Dim SupplSub As Integer
        Dim N As Integer

        Me.Text = "Create a Purchase Order"
        ' The settings keep the order workbook as PurchImportPath and PurchImportFile.
        TxtFile.Text = PurchImportPath & PurchImportFile

        If Not SuppliersHaveBeenReadByID Then
            ReadSuppliersByID(ArySupplUID, ArySupplName, TotSupplSub, MaxSupplSub)
        End If
        ' ItemID is the subscript into the ArySuppl* arrays; 0 is a preview without a supplier.
        CmbSupplier.Items.Clear()
        CmbSupplier.Items.Add(New CLstItem(" No Supplier (preview only)", 0))
        For SupplSub = 1 To TotSupplSub
            CmbSupplier.Items.Add(New CLstItem(ArySupplName(SupplSub), SupplSub))
        Next SupplSub
        CmbSupplier.SelectedIndex = 0
        For N = 1 To CmbSupplier.Items.Count - 1
            If CType(CmbSupplier.Items(N), CLstItem).ItemID = SelectedCardSub Then CmbSupplier.SelectedIndex = N
        Next N

        DtpOrderDate.Value = Today
        TxtPONbr.Text = sOrderPONbr
        TxtSupplNbr.Text = sSupplOrdNbr
        TxtComment.Text = sOrderComment

        ' Index 0 matches on the item code only; 1 to 3 also match the code against that custom
        ' field of the items.
        CmbBarCode.Items.Clear()
        CmbBarCode.Items.Add("Item Code only")
        CmbBarCode.Items.Add("Custom Field 1")
        CmbBarCode.Items.Add("Custom Field 2")
        CmbBarCode.Items.Add("Custom Field 3")
        N = Val(BarCodeFieldNbr)
        If N < 0 Or N > 3 Then N = 0
        CmbBarCode.SelectedIndex = N

        ChkReport.Checked = (ReportRequired <> 0)
        ChkFormPrice.Checked = (UseFormPrice <> 0)
        ChkUpdate.Checked = (UpdateMYOB <> 0)
    End Sub

    Private Sub LoadStep2()
        Dim N As Integer

        Me.Text = "Confirm the Purchase Order"
        sTxt = TotOrderSub & " order lines were read from " & PurchImportFile & "." & vbCrLf
        If ItemsNotFound = 0 Then
            sTxt = sTxt & "Every line matches an Inventory Item."
        Else
            sTxt = sTxt & ItemsNotFound & " lines have no matching Item or no quantity, so no Purchase Order can be created."
        End If
        LblSummary.Text = sTxt

        ' ItemID is the subscript into the location arrays; the order lines use that location.
        CmbLocation.Items.Clear()
        For N = 1 To TotLocnSub
            CmbLocation.Items.Add(New CLstItem(Locn_Name(N), N))
        Next N
        If CmbLocation.Items.Count > 0 Then
            CmbLocation.SelectedIndex = 0
            For N = 0 To CmbLocation.Items.Count - 1
                If CType(CmbLocation.Items(N), CLstItem).ItemID = LocnSub Then CmbLocation.SelectedIndex = N
            Next N
        End If
        CmbLocation.Enabled = (TotLocnSub > 0)

        CmbCategory.Items.Clear()
        CmbCategory.Items.Add(New CLstItem(" No Category", 0))
        For N = 1 To TotCatgySub
            CmbCategory.Items.Add(New CLstItem(CatgyName(N), N))
        Next N
        CmbCategory.SelectedIndex = 0

        ChkUpdate2.Checked = (UpdateMYOB <> 0)
    End Sub

    Private Sub CmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBrowse.Click
        Using Dlg As New System.Windows.Forms.OpenFileDialog
            Dlg.Title = "Supplier Order file"
            Dlg.Filter = "Excel files (*.xlsx;*.xls)|*.xlsx;*.xls|All files (*.*)|*.*"
            If PurchImportPath <> "" Then Dlg.InitialDirectory = PurchImportPath
            If Dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then TxtFile.Text = Dlg.FileName
        End Using
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        If StepFlag = 2 Then
            UpdateMYOB = CShort(ChkUpdate2.Checked)
            If CmbLocation.SelectedIndex >= 0 Then LocnSub = CType(CmbLocation.SelectedItem, CLstItem).ItemID
            SelectedCatgySub = CType(CmbCategory.SelectedItem, CLstItem).ItemID
        Else
            If Not SaveStep1() Then Exit Sub
        End If
        ExitOkay = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks and stores the step 1 choices; False keeps the dialog open.
    ''' </summary>
    Private Function SaveStep1() As Boolean
        Dim sFile As String = Trim(TxtFile.Text)
        Dim SlashPos As Integer

        If sFile = "" Then
            iMsgR = MsgBox("Please select the Supplier Order file", MsgBoxStyle.OkOnly, "Supplier Order file")
            Return False
        End If
        If ChkUpdate.Checked And CType(CmbSupplier.SelectedItem, CLstItem).ItemID = 0 Then
            iMsgR = MsgBox("Please select a Supplier", MsgBoxStyle.OkOnly, "Supplier")
            Return False
        End If

        ' The module opens PurchImportPath & PurchImportFile (the settings keep them), so the path
        ' keeps its last separator.
        SlashPos = Math.Max(InStrRev(sFile, "\"), InStrRev(sFile, "/"))
        PurchImportPath = Strings.Left(sFile, SlashPos)
        PurchImportFile = Mid(sFile, SlashPos + 1)

        SelectedCardSub = CType(CmbSupplier.SelectedItem, CLstItem).ItemID
        ' ISO dates convert to the order's Date the same way in every culture.
        sOrderDate = DtpOrderDate.Value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
        sOrderPONbr = Trim(TxtPONbr.Text)
        sSupplOrdNbr = Trim(TxtSupplNbr.Text)
        sOrderComment = Trim(TxtComment.Text)
        BarCodeFieldNbr = CStr(CmbBarCode.SelectedIndex)

        ' CShort gives -1 for a ticked box and 0 otherwise, the values the module tests.
        ReportRequired = CShort(ChkReport.Checked)
        UseFormPrice = CShort(ChkFormPrice.Checked)
        UpdateMYOB = CShort(ChkUpdate.Checked)
        Return True
    End Function

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
