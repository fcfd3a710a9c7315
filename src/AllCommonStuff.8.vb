' Converts the user's typed dates, ordered by WinDateFormat as DD/MM/YYYY or MM/DD/YYYY, into the
' YYYYMMDD and YYYY-MM-DD strings used for reports and API queries. SetDatesForODBC is the main
' path: it reformats the from and to dates, counts the months in the period, finds where the
' period starts within the financial year, builds the report heading, corrects February end days
' and then calls FindAPI_Dates for the neighbouring days. Results come back through ByRef
' arguments, but the routines also overwrite shared module variables such as sX, N, M, iMth and
' sMM, so callers must not expect those to keep their values. Outside CheckTheDate, parsing goes
' by fixed character positions, so inputs must already be zero-padded.
Option Strict Off
Option Explicit On

Imports System.Security.Cryptography
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports MYOB.AccountRightLive.SDK
Imports MYOB.AccountRightLive.SDK.Common
Imports MYOB.AccountRightLive.SDK.Services
Imports MYOB.AccountRightLive.SDK.Services.Company

Partial Module AllCommonStuff
    ''' <summary>
    ''' Two-digit month text written by SetDatesForCurrentFile and FindAPI_Dates; CheckTheDate
    ''' declares a local of the same name, so it leaves this one alone.
    ''' </summary>
    Public sMM As String

    ''' <summary>
    ''' Same steps as the end of SetDatesForODBC: year from character 7 on, then month, then MthDays
    ''' for that month, so DMY "15/06/2024" gives "2024", "06" and the MthDays(6) value.
    ''' </summary>
    Public Sub ResetENDDates(ByRef sEndFY As String, ByRef sEndYMD As String)
        Dim DD As Short
        Dim sDD As String

        If WinDateFormat = "DMY" Then
            iMth = CType(Val(Mid(sEndFY, 4, 2)), Short)

            DD = MthDays(iMth)
            sDD = CStr(DD)
            sEndYMD = Mid(sEndFY, 7) & Mid(sEndFY, 4, 2) & sDD
        Else
            iMth = CType(Val(Mid(sEndFY, 1, 2)), Short)

            DD = MthDays(iMth)
            sDD = CStr(DD)
            sEndYMD = Mid(sEndFY, 7) & Mid(sEndFY, 1, 2) & sDD
        End If
    End Sub

    ''' <summary>
    ''' Takes one off the leading four-digit year and keeps the rest, so "2024-07-01" becomes
    ''' "2023-07-01". A date of February 29 becomes February 28 when last year has no such day.
    ''' </summary>
    Public Sub SetLastYearDates(ByRef sAPIFromDate As String, ByRef sAPIToDate As String)

        ' Works on YYYY-MM-DD text: characters 6 to 10 hold MM-DD, and the Mid statement rewrites
        ' the day in place.
        sX = Left(sAPIFromDate, 4)
        N = CInt(Val(sX))
        N = N - 1
        sAPIFromDate = CStr(N) & Mid(sAPIFromDate, 5)
        If Mid(sAPIFromDate, 6, 5) = "02-29" And Not Date.IsLeapYear(N) Then Mid(sAPIFromDate, 9, 2) = "28"

        sX = Left(sAPIToDate, 4)
        N = CInt(Val(sX))
        N = N - 1
        sAPIToDate = CStr(N) & Mid(sAPIToDate, 5)
        If Mid(sAPIToDate, 6, 5) = "02-29" And Not Date.IsLeapYear(N) Then Mid(sAPIToDate, 9, 2) = "28"

    End Sub

    ''' <summary>
    ''' Normalises a typed date: dots become slashes, exactly two separators are required, and
    ''' single-digit parts are zero-padded, so DMY "1.7.24" becomes "01/07/24". On failure sOutDate
    ''' stays empty and the Bad Date message shows, so callers test sOutDate for "".
    ''' </summary>
    Public Sub CheckTheDate(ByRef sInDate As String, ByRef sOutDate As String)
        Dim sDD, sMM, sYY As String
        Dim iSlash As Short
        Dim I As Short
        Dim iLen As Short

        sOutDate = ""
        ' Only the working copy sX gets the slash replacement; sInDate is never assigned.
        sX = sInDate
        iSlash = 0
        If sInDate = "" Then GoTo NoDate

        iLen = CType(Len(sX), Short)
        For I = 1 To iLen
            If Mid(sX, I, 1) = "." Then Mid(sX, I, 1) = "/"
            If Mid(sX, I, 1) = "/" Then iSlash = iSlash + 1
        Next
        If iSlash <> 2 Then GoTo NoDate

        If WinDateFormat = "DMY" Then
            I = InStr(sX, "/")
            sDD = Left(sX, I - 1)
            sX = Mid(sX, I + 1)
            If Len(sDD) = 1 Then sDD = "0" & sDD
            I = InStr(sX, "/")
            sMM = Left(sX, I - 1)
            sX = Mid(sX, I + 1)
            If Len(sMM) = 1 Then sMM = "0" & sMM
            sYY = sX
            If Len(sYY) = 1 Then sYY = "0" & sYY
            sOutDate = sDD & "/" & sMM & "/" & sYY
        Else
            I = InStr(sX, "/")
            sMM = Left(sX, I - 1)
            sX = Mid(sX, I + 1)
            If Len(sMM) = 1 Then sMM = "0" & sMM
            I = InStr(sX, "/")
            sDD = Left(sX, I - 1)
            sX = Mid(sX, I + 1)
            If Len(sDD) = 1 Then sDD = "0" & sDD
            sYY = sX
            If Len(sYY) = 1 Then sYY = "0" & sYY
            sOutDate = sMM & "/" & sDD & "/" & sYY
        End If

NoDate:
        ' Both the empty-input jump and the separator check land here; a successful parse has
        ' already filled sOutDate, so no message appears.
        If sOutDate = "" Then iRslt = MsgBox("The date is not valid", vbCritical, "Bad Date")

    End Sub

    ''' <summary>
    ''' Builds the financial year's first and last days as YYYYMMDD, with CurrentYear as the year
    ''' the financial year ends. FirstMonth 7 and CurrentYear 2024 give start "20230701" and an end
    ''' in June 2024 on day MthDays(6); FirstMonth 1 keeps both in CurrentYear.
    ''' </summary>
    Public Sub SetDatesForCurrentFile(ByRef sStartMYOBYearYMD As String, ByRef sEndMYOBYearYMD As String)
        Dim iYear As Short

        sMM = CStr(FirstMonth)
        If Len(sMM) = 1 Then sMM = "0" & sMM
        If FirstMonth = 1 Then
            iYear = CurrentYear
        Else
            iYear = CurrentYear - 1
        End If
        sStartMYOBYearYMD = CStr(iYear) & sMM & "01"

        ' The month before the first month is the last month; 0 wraps to 12.
        M = FirstMonth - 1
        If M = 0 Then M = 12
        sMM = CStr(M)
        If Len(sMM) = 1 Then sMM = "0" & sMM
        DDV = MthDays(M)
        sDD = CStr(DDV)
        sEndMYOBYearYMD = CStr(CurrentYear) & sMM & sDD

    End Sub

    ''' <summary>
    ''' Fills the API, YYYYMMDD and ODBC forms of the typed and financial-year dates and the report
    ''' heading, and sets the shared counters FstMthPd, LstMthPd, NbrMthsPd, NbrMthsYtd and
    ''' FstMthNbr.
    ''' </summary>
    Public Sub SetDatesForODBC(ByRef sFromDate As String, ByRef sToDate As String, ByRef sODBCStartDate As String, ByRef sAPIFromDate As String _
        , ByRef sAPIToDate As String, ByRef sFromYMD As String, ByRef sToYMD As String, ByRef sStartFY As String, ByRef sEndFY As String,
                               ByRef sStartYMD As String, ByRef sEndYMD As String, ByRef ReportDate As String)
        Dim DD As Short
        Dim sDD As String

        If WinDateFormat = "DMY" Then
            sX = sFromDate
            ' Right(sX, 4) takes a four-digit year from the end: DMY "05/03/2024" becomes
            ' "2024-03-05".
            sAPIFromDate = Right(sX, 4) & "-" & Mid(sX, 4, 2) & "-" & Left(sX, 2)
            sX = sToDate
            sAPIToDate = Right(sX, 4) & "-" & Mid(sX, 4, 2) & "-" & Left(sX, 2)
        Else
            sX = sFromDate
            sAPIFromDate = Right(sX, 4) & "-" & Mid(sX, 1, 2) & "-" & Mid(sX, 4, 2)
            sX = sToDate
            sAPIToDate = Right(sX, 4) & "-" & Mid(sX, 1, 2) & "-" & Mid(sX, 4, 2)
        End If

        FstMthPd = CInt(Val(Mid(sAPIFromDate, 6, 2)))
        LstMthPd = CInt(Val(Mid(sAPIToDate, 6, 2)))
        ' Only month numbers are compared. A range from month 11 to month 2 wraps the year end: 12
        ' - 11 + 1 + 2 = 4 months.
        If LstMthPd >= FstMthPd Then
            NbrMthsPd = (LstMthPd - FstMthPd) + 1
        Else
            NbrMthsPd = 12 - FstMthPd + 1 + LstMthPd
        End If
        NbrMthsYtd = NbrMthsPd

        If WinDateFormat = "DMY" Then
            sFromYMD = Mid(sFromDate, 7) + Mid(sFromDate, 4, 2) + Left(sFromDate, 2)
            sToYMD = Mid(sToDate, 7) + Mid(sToDate, 4, 2) + Left(sToDate, 2)
            sStartYMD = Mid(sStartFY, 7) & Mid(sStartFY, 4, 2) & "01"
            iMth = CType(Val(Mid(sEndFY, 4, 2)), Short)

            DD = MthDays(iMth)
            sDD = CStr(DD)
            sEndYMD = Mid(sEndFY, 7) & Mid(sEndFY, 4, 2) & sDD
        Else
            sFromYMD = Mid(sFromDate, 7) + Mid(sFromDate, 1, 2) + Mid(sFromDate, 4, 2)
            sToYMD = Mid(sToDate, 7) + Mid(sToDate, 1, 2) + Mid(sToDate, 4, 2)
            sStartYMD = Mid(sStartFY, 7) & Mid(sStartFY, 1, 2) & "01"
            iMth = CType(Val(Mid(sEndFY, 1, 2)), Short)

            DD = MthDays(iMth)
            sDD = CStr(DD)
            sEndYMD = Mid(sEndFY, 7) & Mid(sEndFY, 1, 2) & sDD
        End If
        ' Steps sX month by month from the financial-year start until it matches the from month.
        ' Start 202307 and from 202309 give FstMthNbr 3; with no match in twelve steps, it ends at
        ' 12.
        sX = Left(sStartYMD, 6)
        sTxt = Left(sFromYMD, 6)
        FstMthNbr = 0
        For I = 1 To 12
            FstMthNbr = FstMthNbr + 1
            If sX = sTxt Then Exit For
            M = CInt(Val(Left(sX, 4)))
            N = CInt(Val(Mid(sX, 5, 2)))
            N = N + 1
            If N > 12 Then
                N = 1
                M = M + 1
            End If
            sX = CStr(N)
            If Len(sX) = 1 Then sX = "0" & sX
            sX = CStr(M) & sX
        Next

        ' With month names, the heading is the last month's name and the year, otherwise the two
        ' dates joined by " to ".
        If MultiPeriodReport And PrintMonthName Then
            ReportDate = Months(LstMthPd) & " " + Mid(sToDate, 7)
        Else
            ReportDate = sFromDate & " to " & sToDate
            ' Special date range for PLTRD reports
            If RptNo = "PLTRD" Then
                ' For these companies, the start keeps the from date's day but takes the to date's
                ' month and year: "01/07/2023" to "31/05/2024" shows as "01/05/2024 to
                ' 31/05/2024".
                If CompanySerialNumber = "642521401001" Or ReportCompany = "RALLEVIO" Or InStr(UCase(ReportCompany), "TORVETRA WORKING") > 0 Then
                    sX = Left(sFromDate, 3) & Mid(sToDate, 4)
                    ReportDate = sX & " to " & sToDate
                End If
            End If
        End If
        sODBCStartDate = Left(sStartYMD, 4) & "-" & Mid(sStartYMD, 5, 2) & "-" & Mid(sStartYMD, 7, 2)
        ' Adjust the last date - end of February
        If Mid(sAPIToDate, 6, 2) = "02" Then
            ' With DateTypedIn set, the typed day stays unless it is 29 in a year not divisible by
            ' 4. Otherwise the day is forced to February's end, 29 or 28 by the year Mod 4, so
            ' "2023-02-15" becomes "2023-02-28".
            N = CInt(Val(Left(sAPIToDate, 4)))
            K = CInt(Val(Mid(sAPIToDate, 9, 2)))
            sX = Mid(sAPIToDate, 9, 2)
            If DateTypedIn <> 0 Then
                If N Mod 4 <> 0 And K = 29 Then sX = "28"
            Else
                If N Mod 4 = 0 Then
                    sX = "29"
                Else
                    sX = "28"
                End If
            End If
            Mid(sAPIToDate, 9, 2) = sX
        End If
        ' Adjust the last date - end of February
        If Mid(sToYMD, 5, 2) = "02" Then
            ' Same February rule for the YYYYMMDD end date, but gated by the separate DatefromKeys
            ' flag.
            N = CInt(Val(Left(sToYMD, 4)))
            K = CInt(Val(Mid(sToYMD, 7, 2)))
            sX = Mid(sToYMD, 7, 2)
            If DatefromKeys <> 0 Then
                If N Mod 4 <> 0 And K = 29 Then sX = "28"
            Else
                If N Mod 4 = 0 Then
                    sX = "29"
                Else
                    sX = "28"
                End If
            End If
            Mid(sToYMD, 7, 2) = sX
        End If

        ' Runs after the February correction so the neighbouring days come from the final dates;
        ' both outputs are variables not declared in this method.
        FindAPI_Dates(sAPIFromDate, sAPIToDate, sAPIFromDateLessOne, sAPIToDatePlusOne)

        If DebugMode = "ON" Then
            sX = "sAPIFromDate = " & sAPIFromDate & " sAPIToDate = " & sAPIToDate & vbCrLf
            iMsgR = MsgBox(sX)
        End If
    End Sub
    ''' <summary>
    ''' Finds the YYYY-MM-DD day before sAPIFromDate and the day after sAPIToDate, using MthDays for
    ''' month lengths.
    ''' </summary>
    Public Sub FindAPI_Dates(ByRef sAPIFromDate As String, ByRef sAPIToDate As String, ByRef sAPIFromDateLessOne As String, ByRef sAPIToDatePlusOne As String)

        YY = CType(Val(Left(sAPIFromDate, 4)), Short)
        MM = CType(Val(Mid(sAPIFromDate, 6, 2)), Short)
        DD = CType(Val(Mid(sAPIFromDate, 9, 2)), Short)
        DD = DD - 1
        ' 22.06.09
        If DD = 0 Then
            ' Day 1 steps back to the previous month's last day; January 1 of 2024 gives December
            ' 2023 on day MthDays(12).
            MM = MM - 1
            If MM = 0 Then
                YY = YY - 1
                MM = 12
            End If
            DD = MthDays(MM)
        End If

        sDD = CStr(DD)
        If Len(sDD) = 1 Then sDD = "0" & sDD
        sMM = CStr(MM)
        If Len(sMM) = 1 Then sMM = "0" & sMM
        sAPIFromDateLessOne = CStr(YY) & "-" & sMM & "-" & sDD

        YY = CType(Val(Left(sAPIToDate, 4)), Short)
        MM = CType(Val(Mid(sAPIToDate, 6, 2)), Short)
        DD = CType(Val(Mid(sAPIToDate, 9, 2)), Short)
        ' A day equal to the month's length rolls to the 1st of the next month, and December rolls
        ' into January of the next year.
        If DD = MthDays(MM) Then
            MM = MM + 1
            If MM > 12 Then
                YY = YY + 1
                MM = 1
            End If
            sMM = CStr(MM)
            If Len(sMM) = 1 Then sMM = "0" & sMM
            sDD = "01"

        Else
            ' A day beyond the MthDays length also rolls over: "2024-02-29" with MthDays(2) at 28
            ' goes to 30, past the end, so it gives "2024-03-01".
            DD = DD + 1
            ' 06.04.19
            If DD > MthDays(MM) Then
                MM = MM + 1
                If MM > 12 Then
                    YY = YY + 1
                    MM = 1
                End If
                sMM = CStr(MM)
                If Len(sMM) = 1 Then sMM = "0" & sMM
                sDD = "01"
            Else
                sDD = CStr(DD)
                If Len(sDD) = 1 Then sDD = "0" & sDD
                sMM = CStr(MM)
                If Len(sMM) = 1 Then sMM = "0" & sMM
            End If
        End If
        sAPIToDatePlusOne = CStr(YY) & "-" & sMM & "-" & sDD
    End Sub
End Module
