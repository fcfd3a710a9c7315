''' <summary>
''' Asks for a range of dates typed in. Sets FromDateX, ToDateX, the financial year that holds the
''' to-date, and ExitOkay.
''' </summary>
Public Class DateRange

    ''' <summary>
    ''' Runs on every showing, not only the first, so the title, format hint and dates are refreshed
    ''' each time the form is shown; hiding the form returns at once.
    ''' </summary>
    Private Sub DateRange_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim FromDate, ToDate As Date
        If Not Me.Visible Then Exit Sub
        ExitOkay = False
        ' DateText and ReadDateText treat any value other than "DMY" as month first, so only an
        ' empty format is defaulted here.
        If WinDateFormat = "" Then WinDateFormat = "DMY"
        If TitleforDateRange <> "" Then Me.Text = TitleforDateRange Else Me.Text = "Date Range"
        LblTitle.Text = Me.Text
        LblFormat.Text = If(WinDateFormat = "DMY", "(dd/mm/yyyy)", "(mm/dd/yyyy)")
        ' The last range chosen, or else the current month.
        If Not (DateRangeMth.ReadDateText(LastFromDate, FromDate) And DateRangeMth.ReadDateText(LastToDate, ToDate)) Then
            ' With no readable last range, the range runs from the first of this month to today,
            ' e.g. shown on 17 March it gives 1 March to 17 March.
            FromDate = New Date(Today.Year, Today.Month, 1)
            ToDate = Today
        End If
        TxtFromDate.Text = DateRangeMth.DateText(FromDate)
        TxtToDate.Text = DateRangeMth.DateText(ToDate)
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        Dim FromDate, ToDate As Date
        ' Each unreadable date keeps the dialog open and puts the focus on the box that failed.
        If Not DateRangeMth.ReadDateText(TxtFromDate.Text, FromDate) Then
            iMsgR = MsgBox("The date is not valid", vbCritical, "Bad Date")
            TxtFromDate.Focus()
            Exit Sub
        End If
        If Not DateRangeMth.ReadDateText(TxtToDate.Text, ToDate) Then
            iMsgR = MsgBox("The date is not valid", vbCritical, "Bad Date")
            TxtToDate.Focus()
            Exit Sub
        End If
        ' Equal dates are allowed; only a From date later than the To date is refused.
        If FromDate > ToDate Then
            iMsgR = MsgBox("The From date must not be after the To date", MsgBoxStyle.Information, "Date Range")
            Exit Sub
        End If
        ' SetReportDates also stores LastFromDate and LastToDate, which the next showing reads
        ' back as its defaults.
        DateRangeMth.SetReportDates(FromDate, ToDate)
        ' The month dialog sets DateTypedIn to 0, so -1 marks a range typed in here.
        DateTypedIn = -1
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
