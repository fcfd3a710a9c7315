''' <summary>
''' Dates and options for the active re-order report. ReOrder_Active_Module has already set
''' sFromDate and sToDate (the last 12 whole months) before it shows this form; the chosen dates
''' replace them, and UseSales, UseBuiltItems and IncludeAllItems are set on OK.
''' </summary>
Public Class FilterReOrderSingle

    Private Sub FilterReOrderSingle_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        Dim FirstOfMonth As Date

        If Not Me.Visible Then Exit Sub
        ' Defaults to the 12 whole months before this one, as SetStartDates does.
        FirstOfMonth = DateSerial(Today.Year, Today.Month, 1)
        DtpFrom.Value = ReadDate(sFromDate, FirstOfMonth.AddYears(-1))
        DtpTo.Value = ReadDate(sToDate, FirstOfMonth.AddDays(-1))

        ' With neither source chosen before, sales are used.
        ChkSales.Checked = (UseSales <> 0 Or UseBuiltItems = 0)
        ChkBuilt.Checked = (UseBuiltItems <> 0)
        ChkAllItems.Checked = (IncludeAllItems <> 0)
    End Sub

    ''' <summary>
    ''' Reads a date held as text in the program's date order (DateRangeMth.ReadDateText); anything
    ''' else gives the default.
    ''' </summary>
    Private Function ReadDate(ByVal sDate As String, ByVal DefaultDate As Date) As Date
        Dim D As Date
        If sDate IsNot Nothing AndAlso DateRangeMth.ReadDateText(sDate, D) Then Return D
        Return DefaultDate
    End Function

    Private Sub CmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOK.Click
        If DtpFrom.Value.Date > DtpTo.Value.Date Then
            iMsgR = MsgBox("The From date must not be after the To date", MsgBoxStyle.OkOnly, "Dates")
            Exit Sub
        End If

        ' Written in the program's date order (WinDateFormat), as the date dialogs write them.
        sFromDate = DateRangeMth.DateText(DtpFrom.Value.Date)
        sToDate = DateRangeMth.DateText(DtpTo.Value.Date)
        FromDateX = sFromDate
        ToDateX = sToDate
        SetDatesForODBC(sFromDate, sToDate, sODBCStartDate, sAPIFromDate, sAPIToDate, sFromYMD, sToYMD, sStartFY, sEndFY, sStartYMD, sEndYMD, ReportDate)
        GetFlippedDates(sFromDate, sToDate, sFlippedFromDate, sFlippedToDate, sFlippedStartFinYear, sFlippedEndFinYear)

        ' CShort gives -1 for a ticked box and 0 otherwise, the values the report tests.
        UseSales = CShort(ChkSales.Checked)
        UseBuiltItems = CShort(ChkBuilt.Checked)
        IncludeAllItems = CShort(ChkAllItems.Checked)

        ExitOkay = True
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ExitOkay = False
        Me.Close()
    End Sub
End Class
