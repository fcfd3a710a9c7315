Partial Module AllCommonStuff

    Public ExcelFile As Int16

    Sub AddFileDateTime(ByRef sOldFile As String, ByRef sNewFile As String, ByRef sDataName As String)
        Dim sDate, sTime, sPos1, sPos2 As String
        Dim XX As String
        Dim iDateLen As String

        ' The file time is turned into text in the current Windows date format, so WinDateFormat
        ' decides where the month sits.
        XX = FileDateTime(sOldFile)
        If WinDateFormat = "DMY" Then
            M = CShort(Mid(XX, 4, 2))
        Else
            M = CShort(Mid(XX, 1, 2))
        End If
        ' With DMY, "14/03/2024 9:05:00 AM" gives M = 3, sDate = Mths(3) & "14" and sTime = "905".
        sDate = Mths(M) & Mid(XX, If(WinDateFormat = "DMY", 1, 4), 2)
        sPos1 = InStr(XX, " ")   ' End of Date
        sPos2 = InStr(XX, ":")   ' End of Time (hour)
        ' A gap of 3 between the space and the first colon means a two-digit hour; otherwise the
        ' hour has one digit.
        If sPos2 - sPos1 = 3 Then
            iDateLen = 2
        Else
            iDateLen = 1
        End If
        ' With no colon in the time, the two characters after the space are used instead.
        If sPos2 = 0 Or iDateLen = 0 Then
            sTime = Mid(XX, sPos1 + 1, 2)
        Else
            sTime = Mid(XX, sPos2 - iDateLen, iDateLen) & Mid(XX, sPos2 + 1, 2)
        End If
        sNewFile = MyobPath & sDataName & "-" & sDate & "-" & sTime
        ' Colons are replaced by "X" so the time can sit in a file name; a colon at position 1 or
        ' 2, as in a drive letter, ends the loop.
        Do
            N = InStr(sNewFile, ":")
            If N > 2 Then
                Mid(sNewFile, N, 1) = "X"
            End If
        Loop Until N < 3
    End Sub

    Sub GetOutputFileName(ByRef ExitOkay As Boolean, ByRef OutputFileType As String)
        ' Use the OutputFilePath and OutputFileName field if they exist.  If they do not exist, get them both.

        Dim NewOutPath As String = ""
        Dim NewOutName As String = ""
        Dim OutFileNme As String = ""

        If OutputFilePath <> "" Then
            NewOutPath = OutputFilePath
        End If
        If OutputFileName <> "" Then
            NewOutName = OutputFileName
        End If

        ' iRslt comes back as 0 on Cancel or any error and as -1 (True) once a name has been taken
        ' from the dialog.
        GetOutFileName(NewOutPath, NewOutName, OutputFileType, iRslt)
        If iRslt = 0 Then
            ExitOkay = False
        Else
            OutFileNme = NewOutName
            Call CheckFName(OutFileNme, Okay)
            ' Path, name and the switch to file output are stored only when the name passes
            ' CheckFName; otherwise the module values stay as they were.
            If Okay Then
                OutputFilePath = NewOutPath
                OutputFileName = NewOutName
                PrintToFile = True
                PrintToPrinter = False
                ExitOkay = True
            Else
                ExitOkay = False
            End If
        End If

    End Sub

    Sub GetOutFileName(ByRef NewOutPath As String, ByRef NewOutName As String,
                           ByRef OutputFileType As String, ByRef iRslt As Int16)
        ' Get path and name of the output file.
        Dim InitDir, FullFile As String
        Dim SlashPos As Int16
        Dim NewName As String = ""
        Dim PathWork As String = ""

        On Error GoTo L0
        iRslt = 0
        sX = "Please ensure that the file you select is not open at present (eg in Excel)" & vbCrLf
        sX = sX & vbCrLf & Space(40) & "Click OK to continue"
        iMsgR = MsgBox(sX, vbOKCancel, "Output File")
        If iMsgR <> vbOK Then
            iRslt = 0
            Exit Sub
        End If

        ' Set up initial location for Save dialog.
        If NewOutPath <> "" Then
            PathWork = NewOutPath
            If PathExist(PathWork, GotError) Then
                InitDir = NewOutPath
                Main_Form.CDLSave.InitialDirectory = NewOutPath
            Else
                InitDir = ""
            End If
        End If
        If NewOutName <> "" Then
            FullFile = NewOutPath & NewOutName
            If InitDir <> "" Then
                InitDir = InitDir & NewOutName
                Main_Form.CDLSave.FileName = NewOutName
            Else
                Main_Form.CDLSave.FileName = ""
            End If
        End If

        sX = ""
        If OutputFileType = "EXCEL" Then ' Excel file
            ExcelFile = True
            TabComma = ""
        End If
        sX = sX & "All files (*.*)|*.*"
        Main_Form.CDLSave.Filter = sX
        Main_Form.CDLSave.FilterIndex = 1
        If InStr(UCase(NewOutName), "CSV") <> 0 Then
            Main_Form.CDLSave.FilterIndex = 2
        End If
        If Main_Form.CDLSave.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            iRslt = 0
            Exit Sub
        End If

        NewName = Main_Form.CDLSave.FileName
        For SlashPos = Len(NewName) To 1 Step -1
            sX = Mid(NewName, SlashPos, 1)
            If sX = "\" Or sX = "/" Then Exit For
        Next SlashPos
        ' When no separator ("\" or "/") is found the loop finishes with SlashPos = 0, so the path is
        ' kept and the whole text becomes the name.
        If SlashPos Then
            NewOutPath = Left(NewName, SlashPos)
            NewOutName = Mid(NewName, SlashPos + 1)
        Else
            NewOutName = NewName
        End If
        ' Everything from the first dot on is dropped, so the extension for the type is always
        ' added again: "Sales.Q1.csv" becomes "Sales.XLSX", or "Sales.XLS" when Excel2003 is set.
        N = InStr(NewOutName, ".")
        If N > 0 Then NewOutName = Left(NewOutName, N - 1)
        If OutputFileType = "EXCEL" Then ' Excel file
            If Excel2003 And UCase(Right(NewOutName, 4)) <> ".XLS" Then NewOutName = NewOutName & ".XLS"
            If Not Excel2003 And UCase(Right(NewOutName, 5)) <> ".XLSX" Then NewOutName = NewOutName & ".XLSX"
        End If
        If OutputFileType = "TXT" And UCase(Right(NewOutName, 4)) <> ".TXT" Then NewOutName = NewOutName & ".TXT"

        iRslt = True
        Exit Sub

L0:
        ' Any error, including one raised by the dialog, is reported to the caller the same way as
        ' Cancel.
        iRslt = False
        If Err.Number = 2 Then
            Exit Sub
        End If
    End Sub

    Public Sub GetReportDate(ByRef ReportDate As String, ByRef sDataRec As String, ByRef RptNo As String, ByRef DontSetDates As Object, ByRef XNbrMthsPd As Object, ByRef XNbrMthsYtd As Object)
        Dim iX, iY, iZ, iCount As Int16
        Dim DelShort, SubDateShort As String
        Dim sBeg1, sBeg2, sEnd1, sEnd2 As Int16
        Dim FMth, LMth As Int16
        Dim BgtOrMth As Int16
        Dim FirstMonthOfReport, LastMonthOfReport, N1 As Int16
        Dim iMth As Int16
        Dim sMonthText As String

        If DontSetDates = 0 Then
            ReportDate = ReplaceChar(sDataRec, vbTab, "")
        End If
        FmtStr = sDataRec
        CountChar(FmtStr, "/", iCount)
        iX = iCount
        CountChar(FmtStr, "-", iCount)
        iY = iCount
        ' Four slashes means two d/m/y dates; any other count falls back to "-" as the delimiter.
        If iX = 4 Then
            DelShort = "/"
        Else
            DelShort = "-"
        End If

        ' If the user has chosen a range they are obviously wanting a period report or all months range
        iZ = 0
        ' A True iZ means the heading holds month names rather than numeric dates.
        If RptNo = "BGTFCAST" Or RptNo = "BGTCOMP" Then iZ = -1
        If InStr(sDataRec, "through") > 0 And iX = 0 And iY = 0 Then iZ = -1

        ' Look for names of months pertaining to sDataRec. Then set flag for period report.
        For iNbr = 1 To 12
            If InStr(sDataRec, Months(iNbr)) > 0 Then
                iZ = True ' for a simple analysis of a single month
            End If
        Next

        ' Replace all month names by numbers for use in a report.
        ' Scenario 1; a range has been selected - from 'a' to 'b'
        ' Scenario 2; just a single month or all months selected
        ' Get from and to month numbers then values of the last two years
        ' Get Report Month numbers from froms and 'to' dates, there may only be one, for when looking a non ranges; ie All months/1 Month
        ' only. For use in reports- Balance type reports
        If iZ Then
            'Pars months for a ToDate, ie. an LTD or BUD in Budget Reports
            N = InStr(sDataRec, "through")
            If N > 0 Then
                ' N - 2 also drops the space before "through": "July 2023 through June 2024" gives
                ' sX = "July 2023" and SubDateShort = " June 2024", so FstYear = 2023 and LstYear
                ' = 2024.
                sX = Microsoft.VisualBasic.Left(sDataRec, N - 2)
                SubDateShort = Microsoft.VisualBasic.Mid(sDataRec, N + 7)  'Works out the short date
            Else
                sX = sDataRec
                SubDateShort = ""
            End If
            ' sx = sDataRec or month or date
            sMonthText = sX
            ' When no month name matches, sFromDate keeps whatever it held before, because it is
            ' module-level and is not cleared here.
            RDFindMonth(sMonthText, iMth)
            If iMth > 0 Then
                sFromDate = LTrim(Str(iMth))
            End If

            ' Subdate short is only present when month or year is requested by the user, ie. from ? to ? or From Month MMMMM to Month MMMMMM.  
            If SubDateShort <> "" Then  'when there is no to date, ie. Months remarked completely out of a FX report etc.  Does not apply to 'all months'.  For all months see situation below.
                'Get ToDate
                sMonthText = SubDateShort
                RDFindMonth(sMonthText, iMth)
                If iMth > 0 Then
                    sToDate = LTrim(Str(iMth))
                End If
            Else
                ' Scenario A; Budget Report - Only display one month LTD= Column displayed - to get ytd budget, and NO todate.  No to date to be picked up.
                sToDate = sFromDate
            End If

            FstYear = Val(Right(sX, 4))
            ' With no "through" part, LstYear becomes 0.
            LstYear = Val(Right(SubDateShort, 4))
        Else
            ' The from date must have both delimiters within the first 10 characters. "01/07/2023
            ' to 30/06/2024" gives sFromDate = "07" and FstYear = 2023, and the scan of 11 to 30
            ' gives sToDate = "06" and LstYear = 2024.
            For N = 1 To 10
                sX = Mid(sDataRec, N, 1)
                If sX = DelShort Then
                    If sBeg1 = 0 Then
                        sBeg1 = N + 1
                    Else
                        sEnd1 = N + 1
                    End If
                End If
            Next N
            If sBeg1 > 0 And sEnd1 > 0 Then  ' sBeg1 = start of date string, sEnd1 = end of date string
                L = sEnd1 - sBeg1 - 1
                sFromDate = Mid(sDataRec, sBeg1, L)
                FstYear = Val(Mid(sDataRec, sEnd1, 4))
            End If

            For N = 11 To 30
                sX = Mid(sDataRec, N, 1)
                If sX = DelShort Then
                    If sBeg2 = 0 Then
                        sBeg2 = N + 1
                    Else
                        sEnd2 = N + 1
                    End If
                End If
            Next N
            If sBeg2 > 0 And sEnd2 > 0 Then  ' sBeg2 = start of date string, sEnd2 = end of date string
                ' Save the to date to field
                L = sEnd2 - sBeg2 - 1
                'Save date in variable to be used in heading of report
                sToDate = Mid(sDataRec, sBeg2, L)
                LstYear = Val(Mid(sDataRec, sEnd2, 4))
            End If
        End If

        FirstMonthOfReport = 0 : LastMonthOfReport = 0
        ' With either end missing, no counts and no period fields are changed.
        If sFromDate = "" Or sToDate = "" Then Exit Sub
        'If got values convert to num

        If RptNo <> "BFTRD" And RptNo <> "BGTFC" And RptNo <> "BGTFCAST" And RptNo <> "BGTCOMP" And RptNo <> "PLWLY" Then   ' FX reports, BGT forecast and last two years all need so processing here
            FMth = Val(sFromDate)
            LMth = Val(sToDate)
            N1 = FirstMonth  ' Could be 1 or Last Mth + 1 to make ytd
            BgtOrMth = LMth

            FirstMonthOfReport = -1
            LastMonthOfReport = -1
        End If

        If RptNo = "BGTFCAST" Or RptNo = "BGTCOMP" Then   ' FULL report, single column will be selected by PrintReportbyOption based on File Type selected. NOTE: This option dims FSTMTHYTD and NBRMTHSYTD and is NOT resorted to their original settings when selecting a different non-dimed option!
            If FileType = "BGT" Or FileType = "YTD" Then   ' Just want YTD column
                N1 = FirstMonth
                BgtOrMth = Val(sToDate)
                LastMonthOfReport = -1
            ElseIf FileType = "ACT" Or FileType = "MTH" Then   ' We want a MTH column
                FMth = Val(sFromDate)
                LMth = Val(sToDate)
                FirstMonthOfReport = -1   'It's FSTMTHPD & not FSTMFC, PLWLY etc are based on FSTMTHPD
            ElseIf FileType = "LYR" Then  'We want last years YTD column
                N1 = Val(sFromDate)
                BgtOrMth = Val(sToDate)
                LastMonthOfReport = -1
            End If
        End If

        If RptNo = "PLWLY" Then
            FMth = Val(sFromDate)
            LMth = Val(sToDate)
            N1 = FirstMonth  ' Could be 1 or Last Mth + 1 to make ytd
            BgtOrMth = Val(sToDate)
            FirstMonthOfReport = -1
            LastMonthOfReport = -1
        End If

        ' The count wraps past December: from 7 to 6 gives 12 - 7 + 1 + 6 = 12 months.
        If FirstMonthOfReport Then
            If LMth >= FMth Then
                XNbrMthsPd = LMth - FMth + 1
            Else
                XNbrMthsPd = 12 - FMth + 1 + LMth
            End If
        End If

        If LastMonthOfReport Then
            If BgtOrMth >= N1 Then
                XNbrMthsYtd = BgtOrMth - N1 + 1
            Else
                XNbrMthsYtd = 12 - N1 + 1 + BgtOrMth
            End If
        End If
        ' A nonzero DontSetDates returns the counts only through the X parameters and leaves the
        ' module period fields alone.
        If DontSetDates Then Exit Sub
        If FirstMonthOfReport Then   ' Dont set these for financial changes
            FstMthPd = FMth : LstMthPd = LMth : NbrMthsPd = XNbrMthsPd
        End If
        If LastMonthOfReport Then   ' Dont set these for financial changes
            FstMthYtd = N1 : NbrMthsYtd = XNbrMthsYtd
        End If
    End Sub

    ''' <summary>
    ''' Names in Mths are tried before names in Months, and the first index whose text appears wins;
    ''' Mth stays 0 when nothing matches.
    ''' </summary>
    Private Sub RDFindMonth(ByRef sXZ, ByRef Mth)
        Mth = 0
        For I = 1 To 12
            If InStr(sXZ, Mths(I)) > 0 Then
                Mth = I
                Exit For
            End If
        Next
        If Mth = 0 Then
            For I = 1 To 12
                If InStr(sXZ, Months(I)) > 0 Then
                    Mth = I
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The path keeps its trailing backslash; with no backslash both outputs are left unchanged.
    ''' </summary>
    Sub ExtractPathAndFile(ByRef sXData As String, ByRef sXPath As String, ByRef sXFile As String)

        Dim sTmp As String

        For I = Len(sXData) To 1 Step -1
            sTmp = Mid(sXData, I, 1)
            If sTmp = "\" Then
                sXPath = Left(sXData, I)
                sXFile = Mid(sXData, I + 1)
                Exit For
            End If
        Next I
    End Sub

    Sub PrepareFigs(ByRef FmtStr As String, ByRef FmtDecimals As Int16, ByRef FmtLen As Int16, ByRef NbrWdth As Int16, ByRef FmtDlsn As Int16, ByRef Currsn As String, ByRef FmtBrktFound As Int16)
        ' Value of FmtStr is checked, formated as
        ' required and reassigned to FmtStr
        Dim N1 As Int16
        Dim x As String
        Dim CurrPos As Int16
        Dim FigDouble As Double
        ' If necessary, pad string at RHS with spaces.
        If FmtLen = 0 Then FmtLen = NbrWdth
        ' FmtDecimals of 0 means 2 places and -1 means none; any other value is the count of
        ' places.
        If FmtDecimals = 0 Then
            N1 = 2
        ElseIf FmtDecimals = -1 Then
            N1 = 0
        Else
            N1 = FmtDecimals
        End If

        ' Str puts a leading space before positive numbers, hence the LTrim below.
        FigDouble = Val(FmtStr)
        Call Roundup(FigDouble, N1)
        FmtStr = LTrim(Str(FigDouble))
        If Left(FmtStr, 1) = "." Then FmtStr = "0" & FmtStr
        If N1 > 0 Then
            Call AddZeros(FmtStr, N1)
        End If
        Call AddCommas(FmtStr, CurrPos)
        If FmtDlsn = True Then
            If Microsoft.VisualBasic.Left(FmtStr, 1) = "-" Then
                FmtStr = "-$" & Microsoft.VisualBasic.Mid(FmtStr, 2)
            Else
                FmtStr = "$" & FmtStr
            End If
        End If
        If Microsoft.VisualBasic.Left(FmtStr, 1) = "-" Then FmtBrktFound = True
        Call AddBrackets(FmtStr, FmtBrktFound)

        Call AddSpaces(FmtStr, FmtLen, CurrPos)
        FmtStr = RJustSpace(FmtStr, FmtLen)
        If Currsn <> "" Then
            L = Len(Currsn)
            If L = 1 Then
                FmtStr = Replace(FmtStr, "$", Currsn)
            Else
                Okay = False
                x = Microsoft.VisualBasic.Left(FmtStr, L)
                ' A longer symbol is written only over leading spaces, so it lands at the left
                ' edge of the field and never over digits.
                If x = Space(L) Then  ' Default local symbol "$" present and not overtyped by user
                    Okay = True
                End If
                If Okay Then
                    FmtStr = Currsn & Microsoft.VisualBasic.Mid(FmtStr, L + 1)
                End If
            End If
        End If

        ' The layout settings apply to one call only; FmtBrktFound is not reset and stays set for
        ' later calls.
        FmtDecimals = 0
        FmtDlsn = 0
        FmtLen = 0
        ' A zero with SpacesforZeros set becomes an empty string, not a padded blank field.
        If FigDouble = 0 And SpacesforZeros Then FmtStr = ""
    End Sub

    Sub PreparePercent(ByRef FmtStr As String)
        ' Value of FmtStr is checked, formated as
        ' required and reassigned to FmtStr.
        Dim CurrPos As Int16
        Dim FigDouble As Double
        FigDouble = Val(FmtStr)
        Call Roundup(FigDouble, 0)
        FmtStr = LTrim(Str(FigDouble))

        Call AddSpaces(FmtStr, 6, CurrPos)
        ' A zero gets no "%"; without SpacesforZeros it stays as the padded "0".
        If FigDouble <> 0 Then
            FmtStr = FmtStr & "%"
        Else
            If SpacesforZeros Then FmtStr = ""
        End If
    End Sub

    Sub AddZeros(ByRef FmtStr, ByRef iPlaces)
        Dim iPoint As Int16

        N = Len(FmtStr)
        iPoint = InStr(FmtStr, ".")
        K = N - iPoint
        ' Without a point, InStr gives 0 and K equals the length, so "12" becomes "12.00" for 2
        ' places; with fewer decimal digits than places, zeros are added up to the count of places.
        Select Case K
            Case N
                If iPlaces = 3 Then FmtStr = FmtStr & ".000"
                If iPlaces = 2 Then FmtStr = FmtStr & ".00"
                If iPlaces = 1 Then FmtStr = FmtStr & ".0"
            Case 1
                If iPlaces = 2 Then FmtStr = FmtStr & "0"
                If iPlaces = 3 Then FmtStr = FmtStr & "00"
            Case 2
                If iPlaces = 3 Then FmtStr = FmtStr & "0"

        End Select
    End Sub

    ''' <summary>
    ''' Only the first "-" is turned into "(" and ")" is added at the end, so "-$12.50" becomes
    ''' "($12.50)".
    ''' </summary>
    Sub AddBrackets(ByRef FmtStr, ByRef FmtBrktFound)
        If FmtBrktFound Then
            N = InStr(FmtStr, "-")
            If N > 0 Then
                sX = Microsoft.VisualBasic.Left(FmtStr, N - 1) & "(" &
                                  Microsoft.VisualBasic.Mid(FmtStr, N + 1) & ")"
                FmtStr = sX
            End If
        End If
    End Sub

    ''' <summary>
    ''' This undoes AddBrackets: "(12.50)" becomes "-12.50", and the flag is set so the brackets
    ''' come back when the figure is formatted again.
    ''' </summary>
    Sub CheckBrackets(ByRef FmtStr, ByRef FmtBrktFound)

        N = InStr(FmtStr, "(")
        If N > 0 Then
            Mid(FmtStr, N, 1) = "-"
            FmtBrktFound = True
        End If
        N = InStr(FmtStr, ")")
        If N > 0 Then
            FmtStr = Microsoft.VisualBasic.Left(FmtStr, N - 1) & Microsoft.VisualBasic.Mid(FmtStr, N + 1)
            FmtBrktFound = True
        End If

    End Sub
End Module
