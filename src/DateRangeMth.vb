''' <summary>
''' Asks for a range of whole months. Sets FromDateX (first day of the from-month), ToDateX (last
''' day of the to-month), the financial year that holds the to-month, and ExitOkay.
''' </summary>
Public Class DateRangeMth

    ''' <summary>
    ''' Dates are passed on as text, day first (dd/MM/yyyy) when WinDateFormat is "DMY",
    ''' otherwise month first.
    ''' </summary>
    Friend Shared Function DateText(ByVal D As Date) As String
        If WinDateFormat = "DMY" Then Return D.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        Return D.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    Friend Shared Function ReadDateText(ByVal S As String, ByRef D As Date) As Boolean
        Dim Formats() As String
        If WinDateFormat = "DMY" Then
            Formats = {"d/M/yyyy", "d/M/yy", "d.M.yyyy", "d-M-yyyy"}
        Else
            Formats = {"M/d/yyyy", "M/d/yy", "M.d.yyyy", "M-d-yyyy"}
        End If
        Return Date.TryParseExact(Trim(S), Formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, D)
    End Function

    ''' <summary>
    ''' Sets FromDateX, ToDateX and the financial year (from FirstMonth) that holds the to-date.
    ''' </summary>
    Friend Shared Sub SetReportDates(ByVal FromDate As Date, ByVal ToDate As Date)
        Dim FYStart As Date
        Dim FMonth As Integer = FirstMonth
        If FMonth < 1 Or FMonth > 12 Then FMonth = 4
        FYStart = New Date(ToDate.Year, FMonth, 1)
        If ToDate.Month < FMonth Then FYStart = FYStart.AddYears(-1)
        FromDateX = DateText(FromDate)
        ToDateX = DateText(ToDate)
        StartFinancialYear = DateText(FYStart)
        EndFinancialYear = DateText(FYStart.AddYears(1).AddDays(-1))
        LastFromDate = FromDateX
        LastToDate = ToDateX
    End Sub

    Private Sub DateRangeMth_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Dim I As Integer
        Dim FromDate, ToDate As Date
        If Not Me.Visible Then Exit Sub
        ExitOkay = False
        If WinDateFormat = "" Then WinDateFormat = "DMY"
        If TitleforDateRange <> "" Then Me.Text = TitleforDateRange Else Me.Text = "Date Range"
        LblTitle.Text = Me.Text
        CmbFromMth.Items.Clear()
        CmbToMth.Items.Clear()
        For I = 1 To 12
            CmbFromMth.Items.Add(Months(I))
            CmbToMth.Items.Add(Months(I))
        Next
        ' The last range chosen, or else the financial year to date.
        If Not (ReadDateText(LastFromDate, FromDate) And ReadDateText(LastToDate, ToDate)) Then
            ToDate = Today
            FromDate = New Date(Today.Year, If(FirstMonth >= 1 And FirstMonth <= 12, FirstMonth, 4), 1)
            If FromDate > ToDate Then FromDate = FromDate.AddYears(-1)
        End If
        CmbFromMth.SelectedIndex = FromDate.Month - 1
        NudFromYear.Value = FromDate.Year
        CmbToMth.SelectedIndex = ToDate.Month - 1
        NudToYear.Value = ToDate.Year
    End Sub

    Private Sub Exit_Renamed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Exit_Renamed.Click
        Dim FromDate, ToDate As Date
        FromDate = New Date(CInt(NudFromYear.Value), CmbFromMth.SelectedIndex + 1, 1)
        ToDate = New Date(CInt(NudToYear.Value), CmbToMth.SelectedIndex + 1, 1)
        ToDate = ToDate.AddMonths(1).AddDays(-1)
        If FromDate > ToDate Then
            iMsgR = MsgBox("The From month must not be after the To month", MsgBoxStyle.Information, "Date Range")
            Exit Sub
        End If
        SetReportDates(FromDate, ToDate)
        DateTypedIn = 0
        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub Command1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command1.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
