' Report-output helpers for a module shared across the program. ReportHeading writes the company
' name, address, contact line, headings and report date into the shared worksheet XLWS, calling
' MergeCells to merge and centre each row. Page state (PageNbr, TotLines, NewPage) is shared with
' the printing code. OpenExcelFile creates the workbook and worksheet that the heading code writes
' into, so it has to run first. The account finders store their result index in the shared AcSub
' and rely on BinarySearch over arrays sorted in order, while QSort sorts string arrays in place.
' PrintBox and Centre position output on the VB6-compatible Printer.
Imports ms_Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6

Partial Module AllCommonStuff


    ''' <summary>
    ''' NeedHdg chooses the path. -2 only clears the flag and resets the body font. -3 gives a
    ''' statement heading of two blank lines. Any other nonzero value writes the full heading, but
    ''' only on page 1. Zero only skips one line. TotLines counts the lines placed on the current
    ''' page.
    ''' </summary>
    Friend Sub ReportHeading(ByRef ShowPrtDialog As Short, ByRef NeedHdg As Short, ByRef NewPage As Short, ByRef HdgText As String,
                             ByRef HdgTabs As Short, ByRef MergeCols As String, ByRef NoDateStamp As Short, ByRef TotLines As Short,
                             ByRef XLRow As Integer, ByRef PrnCopies As Short, ByRef PrtCancelled As Short)

        Dim Res As Short, Sp1 As String = ""
        Dim Sp2 As String = "", iCompanyTextSize As Short, iHdgTextSize As Short, iHdg2TextSize As Short

        On Error GoTo PROC_ERR

        ' Schedules get fonts two or one points larger than other reports, and they get no date
        ' line.
        If RptNo = "SCHEDULE" Then
            iCompanyTextSize = 16
            iHdgTextSize = 14
            iHdg2TextSize = 11
        Else
            iCompanyTextSize = 14
            iHdgTextSize = 12
            iHdg2TextSize = 10
        End If

        ' Once the error handler has set PrtCancelled to -1, every later call returns here at
        ' once.
        If PrtCancelled Then Exit Sub
        If NeedHdg = -2 Then GoTo RtnHdg

        TotLines = 0                       'count lines printed on current page
        If PrintToPrinter Then
            If NewPage Then Printer.NewPage()   '08-11-2020
            Printer.FontName = "Arial"
        End If
        NewPage = 0
        ' PageNbr persists between calls, so after this increment it equals 1 only on the first
        ' heading of a run.
        PageNbr = PageNbr + 1

        If NeedHdg = -3 Then                     'heading for statements
            If PrintToPrinter Then
                Printer.Print()
                Printer.Print()
            Else
                If PrintToFile Then XLRow = XLRow + 2
            End If
            TotLines = 2
            GoTo RtnHdg
        End If

        If TMLines > 0 Then XLRow = XLRow + TMLines

        ' The comparison is evaluated before And, and the Boolean becomes -1 or 0. For example,
        ' NeedHdg -1 on page 1 gives -1 And -1 = -1, so the heading is written. On page 2 it gives
        ' -1 And 0 = 0, so only a line is skipped.
        If NeedHdg And PageNbr < 2 Then 'print the header details

            Sp1 = ReportCompany
            ' MergeCells merges on the shared XLRow rather than a row passed in. Its merges line
            ' up with the rows written here only when the caller passed that same variable as
            ' XLRow.
            MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
            XLWS.Cells(XLRow, sMergeLeftCol).Font.Bold = True
            XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = iCompanyTextSize
            XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = ColorTranslator.ToOle(Color.DarkBlue)
            XLWS.Cells(XLRow, sMergeLeftCol).Value = Sp1
            XLRow = XLRow + 1
            TotLines = TotLines + 1

            If Not Preferences.NoCompanyAddress Then
                For N = 1 To 5
                    If Address(N) <> "" Then
                        sX = Address(N)
                        MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                        XLWS.Cells(XLRow, sMergeLeftCol).Value = sX
                        XLRow = XLRow + 1
                        TotLines = TotLines + 1
                    End If
                Next
            End If
            sX = CompanyInfo.ContactDetails
            If sX <> "" Then
                ' "P" adds the phone and "F" adds the fax, so "PF" gives both on one line. "F"
                ' alone starts with four spaces, and a value with neither letter writes an empty
                ' merged row.
                If InStr(sX, "P") Then Sp2 = "Phone: " & DBasePhone
                If InStr(sX, "F") Then Sp2 = Sp2 & "    Fax: " & DBaseFax
                sX = Sp2
                MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                XLWS.Cells(XLRow, sMergeLeftCol).Value = sX
                XLRow = XLRow + 1
                TotLines = TotLines + 1
            End If
            ' This blank row separates the company block from the heading and is not counted in
            ' TotLines.
            XLRow = XLRow + 1
            'print desired heading (32 chars max)
            If HdgText <> "" Then
                MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                XLWS.Cells(XLRow, sMergeLeftCol).Font.Bold = True
                XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = iHdgTextSize
                XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = ColorTranslator.ToOle(Color.DarkRed)
                XLWS.Cells(XLRow, sMergeLeftCol).Value = HdgText
                XLRow = XLRow + 1
                TotLines = TotLines + 1
                ' The second heading is written only when the first one is present.
                If HdgText2 <> "" Then
                    MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Bold = True
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = iHdg2TextSize
                    XLWS.Cells(XLRow, sMergeLeftCol).Font.Color = ColorTranslator.ToOle(Color.DarkBlue)
                    XLWS.Cells(XLRow, sMergeLeftCol).Value = HdgText2
                    XLRow = XLRow + 1
                    TotLines = TotLines + 1
                End If
            End If

            If ReportDate <> "" And RptNo <> "SCHEDULE" Then
                ' When UseOnlyToDate is -1, only the last 10 characters of ReportDate are kept,
                ' which is the end date of a range.
                If UseOnlyToDate = -1 Then
                    sX = "As at " & Right(ReportDate, 10)
                Else
                    sX = ReportDate
                End If
                MergeCells(XLWS, MergeCols, sMergeLeftCol, sMergeRightCol)
                XLWS.Cells(XLRow, sMergeLeftCol).Font.Size = iHdg2TextSize
                XLWS.Cells(XLRow, sMergeLeftCol).Value = sX
                ' The date row is followed by a blank row, and both are counted.
                XLRow = XLRow + 2
                TotLines = TotLines + 2
            End If

        Else    'skip a line

            XLRow = XLRow + 1
            TotLines = TotLines + 1
        End If

RtnHdg:
        NeedHdg = 0

        If PrintToFile Then
            ' Rows from the current row down 200 more, across columns A to Z, go back to size 10,
            ' so body rows do not inherit the larger heading fonts.
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow + 200, "Z")).Font.Size = 10
        End If

        Exit Sub

PROC_ERR:
        sHdg = ""
        ' Error 94 (invalid use of Null) skips only the failing statement. Any other error shows a
        ' message and cancels further printing through PrtCancelled.
        If Err.Number = 94 Then Resume Next
        sTxt = "An error has occurred - " & Err.Description
        iMsgR = MsgBox(sTxt, vbOKOnly, sHdg)
        PrtCancelled = -1
        Exit Sub

    End Sub

    Friend Sub Centre(ByRef Printer As Printer, ByRef sX As Object)

        Dim HlfLine As Short
        ' Centre only sets CurrentX and prints nothing. For example, ScaleWidth 10000 and
        ' TextWidth 2000 give CurrentX = 5000 - 1000 = 4000.
        HlfLine = Printer.TextWidth(sX) \ 2
        Printer.CurrentX = (Printer.ScaleWidth \ 2) - HlfLine

    End Sub

    Friend Sub MergeCells(ByRef XLWS As Object, ByRef MergeCols As String, ByRef sMergeLeftCol As String, ByRef sMergeRightCol As String)

        ' The first and last characters of MergeCols are the edge columns. "BG" merges B through
        ' G, "C" merges C with itself, and an empty string falls back to F through H.
        sMergeLeftCol = Left(MergeCols, 1)
        If sMergeLeftCol = "" Then sMergeLeftCol = "F"
        sMergeRightCol = Right(MergeCols, 1)
        If sMergeRightCol = "" Then sMergeRightCol = "H"
        With XLWS
            .Range(.Cells(XLRow, sMergeLeftCol), .Cells(XLRow, sMergeRightCol)).Mergecells = True
            .Cells(XLRow, sMergeLeftCol).HorizontalAlignment = ms_Excel.Constants.xlCenter
        End With

    End Sub

    Friend Sub FindAccountFromID(ByRef AcID() As Integer, ByRef CrtAccountID As Integer, ByRef sCrtAcCode As String,
                                 ByRef sCrtAcName As String)
        ' AcSub is shared, so a miss leaves it at or below 0 for the caller to test.
        AcSub = 0

        ' On the API path the lookup is by account code, not by ID.
        If APIDriver Then
            ' A binary search is tried first when the accounts were loaded by ID. The scan below
            ' finds any code that it misses.
            If AccountsLoadedByID Then
                AcSub = BinarySearch(DataTransfer.AcCode, sCrtAcCode, TotAcSub)
            End If
            ' AcSub is 0 when the binary search was skipped, and -1 when BinarySearch misses.
            If AcSub <= 0 Then
                For I = 1 To TotAcSub
                    If DataTransfer.AcCode(I) = sCrtAcCode Then
                        AcSub = I
                        Exit For
                    End If
                Next
            End If

        Else
            If AccountsLoadedByID Then
                ' Here a miss from BinarySearch returns -1 and no scan follows, so AcID must be
                ' sorted whenever AccountsLoadedByID is set.
                AcSub = BinarySearch(AcID, CrtAccountID, TotAcSub)
            Else
                For I = 1 To TotAcSub
                    If AcID(I) = CrtAccountID Then
                        AcSub = I
                        Exit For
                    End If
                Next
            End If
        End If

        ' A miss blanks both outputs, unlike the two code-based finders below.
        If AcSub > 0 Then
            sCrtAcCode = DataTransfer.AcCode(AcSub)
            sCrtAcName = DataTransfer.AcName(AcSub)
        Else
            sCrtAcCode = ""
            sCrtAcName = ""
        End If

    End Sub

    ''' <summary>
    ''' DataTransfer.AcCode must be sorted up to TotAcSub. On a miss, the code and name passed in
    ''' are left unchanged.
    ''' </summary>
    Friend Sub FindAccountSub_FromCodeBinary(ByRef sCrtAcCode As String, ByRef sCrtAcName As String)

        AcSub = BinarySearch(DataTransfer.AcCode, sCrtAcCode, TotAcSub)
        If AcSub > 0 Then
            sCrtAcCode = DataTransfer.AcCode(AcSub)
            sCrtAcName = DataTransfer.AcName(AcSub)
        End If

    End Sub

    ''' <summary>
    ''' The linear scan works on unsorted codes and takes the first match among entries 1 to
    ''' TotAcSub.
    ''' </summary>
    Friend Sub FindAccountSub_FromCodeLoop(ByRef sCrtAcCode As String, ByRef sCrtAcName As String)
        AcSub = 0
        For I = 1 To TotAcSub
            If DataTransfer.AcCode(I) = sCrtAcCode Then
                AcSub = I
                Exit For
            End If
        Next

        If AcSub > 0 Then
            sCrtAcCode = DataTransfer.AcCode(AcSub)
            sCrtAcName = DataTransfer.AcName(AcSub)
        End If

    End Sub

    ''' <summary>
    ''' QSort is an iterative quicksort over NumOfElements items from StartElement, using an
    ''' explicit stack of index pairs instead of recursion. Sorting "C","A","B" swaps to "A","C","B"
    ''' with the pivot "A", pushes the pair (2,3), then the pivot "C" gives "A","B","C".
    ''' </summary>
    Friend Sub QSort(ByRef SortArray() As String, ByRef StartElement As Short, ByRef NumOfElements As Short, ByRef sSortOrder As String)

        Dim L As Short, R As Short, I As Short, N As Short, Midl As String, Stak(NumOfElements) As Object
        Dim TopStk As Short

        TopStk = 1                        'Stack of index pointers.
        L = StartElement                  'Low part of partition array.
        R = StartElement + NumOfElements - 1 'High part of partition array.

        Do
            'Choose the dividing element.
            Midl = SortArray((L + R) \ 2)
            'Partition: Move element i between L and R such that it is in its
            ' final position, having everything before it less and everything
            ' after it more.
            I = L
            N = R
            Do
                ' An empty sSortOrder or "A" sorts ascending, and any other value sorts descending
                ' by reversing both scans.
                If sSortOrder = "" Or sSortOrder = "A" Then
                    Do While SortArray(I) < Midl
                        I = I + 1
                    Loop
                    Do While SortArray(N) > Midl
                        N = N - 1
                    Loop
                Else
                    Do While SortArray(I) > Midl
                        I = I + 1
                    Loop
                    Do While SortArray(N) < Midl
                        N = N - 1
                    Loop
                End If

                If I <= N Then
                    If I < N Then           'Items swapped.
                        sX = SortArray(I)
                        SortArray(I) = SortArray(N)
                        SortArray(N) = sX
                    End If
                    I = I + 1
                    N = N - 1
                End If
            Loop While (I <= N)

            'If splitting element has more than one item, store first & last
            'indexes on stack, then get last index of lower partition.
            If I < R Then
                ' The right part [I, R] is saved for later, and the loop carries on with the left
                ' part [L, N].
                Stak(TopStk) = I              'Top of stack = index of first
                Stak(TopStk + 1) = R           ' element > splitting element.
                TopStk = TopStk + 2
            End If
            R = N

            'While there are still lower sections on stack, repeat the
            ' partition process by pulling their index bounds off the stack.
            'Otherwise, terminate the Sub.
            If L < R Then
            Else
                ' TopStk back at 1 means no saved parts remain, so the sort is finished.
                If TopStk = 1 Then Exit Do
                TopStk = TopStk - 2       'Pop first & last lement index off stacks.
                L = Stak(TopStk)          'Index of first element.
                R = Stak(TopStk + 1)      'Index of last element.
            End If
        Loop

        System.Array.Clear(Stak, 0, Stak.Length)

    End Sub

    ''' <summary>
    ''' The search covers LBound to LastEl and returns the matching index, or LBound - 1 on a miss.
    ''' For example, searching 30 in 10,20,30,40 (indices 0 to 3) checks index 1 (20 &lt; 30, so Inf
    ''' = 2), then finds 30 at index 2.
    ''' </summary>
    Friend Function BinarySearch(arr As Object, search As Object, ByRef LastEl As Short) As Short

        If IsNothing(LastEl) Then LastEl = UBound(arr)
        Dim Mid As Integer, Inf As Integer, Sup As Integer, Compar As Boolean
        Inf = LBound(arr)
        Sup = LastEl
        ' The search treats the array as descending when its first element is greater than element
        ' LastEl.
        Compar = arr(Inf) > arr(Sup)
        BinarySearch = Inf - 1

        Do
            Mid = (Inf + Sup) \ 2
            If arr(Mid) = search Then
                BinarySearch = Mid
                Exit Do
            End If

            ' The comparison is done before Xor, so for descending data Compar inverts the choice
            ' of half.
            If arr(Mid) < search Xor Compar Then
                Inf = Mid + 1
            Else
                Sup = Mid - 1
            End If
        Loop Until Inf > Sup
    End Function

    ''' <summary>
    ''' Each letter of sX picks a side: T top, L left, R right, B bottom. For example, "TB" at
    ''' (100,200) with width 500 and depth 300 draws (100,200)-(600,200) and (100,500)-(600,500).
    ''' </summary>
    Friend Sub PrintBox(ByRef LHTXPos, ByRef LHTYPos, ByRef BoxWidth, ByRef BoxDepth, ByRef sX)
        Printer.DrawWidth = Underline
        If InStr(sX, "T") > 0 Or InStr(sX, "R") > 0 Then
            ' The corner coordinates are shared variables set only for the sides requested, so
            ' each corner is computed before any line that uses it.
            RHTXPos = LHTXPos + BoxWidth
            RHTYPos = LHTYPos
        End If
        If InStr(sX, "L") > 0 Or InStr(sX, "B") > 0 Then
            LHBXPos = LHTXPos
            LHBYPos = LHTYPos + BoxDepth
        End If
        If InStr(sX, "R") > 0 Or InStr(sX, "B") > 0 Then
            RHBXPos = LHTXPos + BoxWidth
            RHBYPos = LHTYPos + BoxDepth
        End If

        If InStr(sX, "T") > 0 Then Printer.Line(LHTXPos, LHTYPos, RHTXPos, RHTYPos, -1, False, False)
        If InStr(sX, "L") > 0 Then Printer.Line(LHTXPos, LHTYPos, LHBXPos, LHBYPos, -1, False, False)
        If InStr(sX, "R") > 0 Then Printer.Line(RHTXPos, RHTYPos, RHBXPos, RHBYPos, -1, False, False)
        If InStr(sX, "B") > 0 Then Printer.Line(LHBXPos, LHBYPos, RHBXPos, RHBYPos, -1, False, False)

    End Sub

    ''' <summary>
    ''' WinVer returns the Windows product name from the registry through WScript.Shell, or a fixed
    ''' message if the shell object or the read fails.
    ''' </summary>
    Friend Function WinVer() As String

        On Error GoTo PROC_ERR
        Dim OS As Object
        OS = CreateObject("WScript.Shell")
        Return OS.regread("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProductName")

PROC_ERR:
        Return "Windows OS function not available"

    End Function

    ''' <summary>
    ''' Callers check ExcelFileOpen afterwards: it becomes -1 only when every step succeeds. Passing
    ''' sX "L" sets landscape pages.
    ''' </summary>
    Friend Sub OpenExcelFile(ByRef XLAPP As ms_Excel.Application, ByRef XLWB As ms_Excel.Workbook, ByRef XLWS As ms_Excel.Worksheet,
                             ByRef sX As String)

        On Error GoTo PROC_ERR
        ExcelFileOpen = 0
        XLAPP = New ms_Excel.Application
        If ExcelNotVisible Then
            ' Hiding Excel and turning off screen updating and events lets the worksheet be filled
            ' without on-screen redraws.
            XLAPP.Visible = False : XLAPP.ScreenUpdating = False : XLAPP.EnableEvents = False
        Else
            XLAPP.Visible = True : XLAPP.ScreenUpdating = True : XLAPP.EnableEvents = True
        End If
        XLWB = XLAPP.Workbooks.Add
        XLWS = XLWB.Worksheets(1)
        If sX = "L" Then XLWS.PageSetup.Orientation = ms_Excel.XlPageOrientation.xlLandscape    '.xlLandscape => old form
        With XLWS
            .Range("A1", "Z200").Font.Size = 10
            If CompanySerialNumber = "617957909600" Then .Range("A1", "Z200").Font.Size = 12    ' font size correction for this company
        End With

        ExcelFileOpen = -1
PROC_EXIT:
        Exit Sub

PROC_ERR:
        ' Excel's general error 1004 is reported as a file already open. Every error leaves
        ' ExcelFileOpen at 0.
        If Err.Number = 1004 Then
            sTxt = "Excel file is already open" : GoTo JustMsg
        Else
            sTxt = "An error has occurred - " & Err.Description : GoTo JustMsg
        End If


JustMsg:
        sHdg = "Opening Excel file"
        iMsgR = MsgBox(sTxt, vbOKOnly, sHdg)
        ' Resume clears the error state before leaving through PROC_EXIT.
        Resume PROC_EXIT

    End Sub

End Module
