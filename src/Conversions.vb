''' <summary>
''' Tool CONVERT: the conversion settings the reports read. VolumeListNbr is the item custom list
''' or field that holds an item's volume for the Landed Cost allocation, VolumeFieldNbr the same
''' for the sales volume reports (1 to 3 custom lists, 4 to 6 custom fields), UnitDefinition the
''' volume unit and CentsLitreRates the three cents-per-litre rates. OK keeps them and writes the
''' settings file.
''' </summary>
Public Class Conversions

    Private Sub Conversions_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        If Not Me.Visible Then Exit Sub
        FillFieldCombo(CmbVolumeList, VolumeListNbr)
        FillFieldCombo(CmbVolumeField, VolumeFieldNbr)
        TxtUnit.Text = UnitDefinition
        ' ReadINIFile split the rates into their three parts, so they are shown joined again.
        ' Val reads them back with "." as the decimal point, so they are shown that way.
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        TxtCents.Text = CentsLessLimit.ToString(Inv) & "," & CentsLimit.ToString(Inv) & "," & CentsOverLimit.ToString(Inv)
    End Sub

    ''' <summary>
    ''' Entry n-1 is field number n; a number outside 1 to 6 shows the first entry.
    ''' </summary>
    Private Sub FillFieldCombo(ByVal Cmb As System.Windows.Forms.ComboBox, ByVal FieldNbr As Short)
        Cmb.Items.Clear()
        Cmb.Items.Add("Custom List 1")
        Cmb.Items.Add("Custom List 2")
        Cmb.Items.Add("Custom List 3")
        Cmb.Items.Add("Custom Field 1")
        Cmb.Items.Add("Custom Field 2")
        Cmb.Items.Add("Custom Field 3")
        If FieldNbr >= 1 And FieldNbr <= 6 Then Cmb.SelectedIndex = FieldNbr - 1 Else Cmb.SelectedIndex = 0
    End Sub

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        Dim N As Integer

        VolumeListNbr = CShort(CmbVolumeList.SelectedIndex + 1)
        VolumeFieldNbr = CShort(CmbVolumeField.SelectedIndex + 1)
        UnitDefinition = Trim(TxtUnit.Text)

        ' The same split as ReadINIFile: rate below the limit, the limit, rate over the limit. An
        ' empty entry takes the default rates, and a part that is missing keeps its old value.
        CentsLitreRates = Trim(TxtCents.Text)
        If CentsLitreRates = "" Then CentsLitreRates = "0.85,20,0.53"
        N = InStr(CentsLitreRates, ",")
        If N > 0 Then
            CentsLessLimit = Val(Strings.Left(CentsLitreRates, N - 1))
            CentsLitreRates = Mid(CentsLitreRates, N + 1)
            N = InStr(CentsLitreRates, ",")
            If N > 0 Then
                CentsLimit = Val(Strings.Left(CentsLitreRates, N - 1))
                CentsOverLimit = Val(Mid(CentsLitreRates, N + 1))
            End If
        End If

        ' WriteSystemFile joins the three rates back into CentsLitreRates.
        WriteSystemFile()

        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
