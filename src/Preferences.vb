''' <summary>
''' The settings that only the user sets. OK keeps them and writes the settings file.
''' LabelOrientation and NoCompanyAddress last for the session only.
''' </summary>
Public Class Preferences
    ''' <summary>
    ''' MyDot and MyDotChoice are shown and saved as they stand; OK reads MyDot back through Val, so
    ''' text that does not start with a number saves as 0.
    ''' </summary>
    Public MyDot As Short
    Public MyDotChoice As String = ""
    ''' <summary>
    ''' -1 keeps the passwords (encoded) in the settings file, 0 leaves them out.
    ''' </summary>
    Public RetainPW As Short
    ''' <summary>
    ''' "P" portrait or "L" landscape item labels.
    ''' </summary>
    Public LabelOrientation As String = ""
    Public NoCompanyAddress As Boolean

    ''' <summary>
    ''' Each time the form is shown, it copies the current global settings into the controls. The
    ''' month list is cleared first, so showing the form again does not add the twelve months twice.
    ''' </summary>
    Private Sub Preferences_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim I As Integer
        If Not Me.Visible Then Exit Sub
        CmbFirstMonth.Items.Clear()
        For I = 1 To 12
            CmbFirstMonth.Items.Add(Months(I))
        Next
        ' A FirstMonth outside 1 to 12 leaves no month selected, and OK then keeps the old value.
        If FirstMonth >= 1 And FirstMonth <= 12 Then CmbFirstMonth.SelectedIndex = FirstMonth - 1
        TxtCurrentYear.Text = If(CurrentYear > 0, CStr(CurrentYear), "")
        ChkDatefromKeys.Checked = (DatefromKeys <> 0)
        ChkNoCompanyAddress.Checked = NoCompanyAddress
        ChkLeaveExcelClosed.Checked = (LeaveExcelClosed <> 0)
        ChkSpacesforZeros.Checked = (SpacesforZeros <> 0)
        TxtPTLines.Text = CStr(PTLines)
        TxtLSLines.Text = CStr(LSLines)
        If LabelOrientation = "L" Then OptLandscape.Checked = True Else OptPortrait.Checked = True
        ' Interactive is shown only when UseInteractive is set and UseStatic is clear; any other
        ' pair of values shows Static.
        If UseInteractive <> 0 And UseStatic = 0 Then OptInteractive.Checked = True Else OptStatic.Checked = True
        ChkManyShipRecords.Checked = (UseManyShipRecords <> 0)
        TxtCarrierIn.Text = CarrierIn
        TxtCarrierOut.Text = CarrierOut
        TxtShippingTermIn.Text = ShippingTermIn
        TxtShippingTermOut.Text = ShippingTermOut
        ChkRetainPW.Checked = (RetainPW <> 0)
        TxtMyDot.Text = CStr(MyDot)
        TxtMyDotChoice.Text = MyDotChoice
    End Sub

    ''' <summary>
    ''' OK copies every control back into its global, with ticks kept as -1 or 0. It calls
    ''' WriteSystemFile only after all of them are set, so the file gets the new values.
    ''' </summary>
    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        If CmbFirstMonth.SelectedIndex >= 0 Then FirstMonth = CmbFirstMonth.SelectedIndex + 1
        ' Val gives 0 for blank text, and a year of 0 shows as blank the next time the form opens.
        CurrentYear = Val(TxtCurrentYear.Text)
        DatefromKeys = If(ChkDatefromKeys.Checked, -1, 0)
        NoCompanyAddress = ChkNoCompanyAddress.Checked
        LeaveExcelClosed = If(ChkLeaveExcelClosed.Checked, -1, 0)
        SpacesforZeros = If(ChkSpacesforZeros.Checked, -1, 0)
        PTLines = Val(TxtPTLines.Text)
        LSLines = Val(TxtLSLines.Text)
        LabelOrientation = If(OptLandscape.Checked, "L", "P")
        ' Cargo Processes: exactly one ReOrder report type is in use.
        If OptInteractive.Checked Then
            UseInteractive = -1
            UseStatic = 0
        Else
            UseInteractive = 0
            UseStatic = -1
        End If
        UseManyShipRecords = If(ChkManyShipRecords.Checked, -1, 0)
        CarrierIn = TxtCarrierIn.Text
        CarrierOut = TxtCarrierOut.Text
        ShippingTermIn = TxtShippingTermIn.Text
        ShippingTermOut = TxtShippingTermOut.Text
        RetainPW = If(ChkRetainPW.Checked, -1, 0)
        MyDot = Val(TxtMyDot.Text)
        MyDotChoice = TxtMyDotChoice.Text
        WriteSystemFile()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Cancel only closes the form; no global changes, because only OK assigns them.
    ''' </summary>
    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub
End Class
