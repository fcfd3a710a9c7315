' Prepares report runs and reads exported data files, using many module-level variables shared
' with the rest of the module. InitialiseReport resets report flags, turns the report code into a
' report number, and checks setup before a report runs. GetCSVData and GetTABData each read one
' line, split it into DataItems with ParseCommas or ParseTabs, strip dollar signs and commas, and
' use iRslt to say whether the record should be used. Working variables such as sX, N, I, J, K,
' FmtStr and iMsgR are shared, so a called routine can overwrite a value its caller still holds.
' The other routines check dates and file names, test paths, look up accounts, show runtime errors
' and rename files.
Option Strict Off
Option Explicit On

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version1
Imports MYOB.AccountRight.SDK.Services
Imports System.IO
Imports System.Net.Http
Imports System.Security.Cryptography
Imports Newtonsoft.Json

Partial Module AllCommonStuff

    ''' <summary>
    ''' InitialiseReport sets this back to 0 at the start of every report.
    ''' </summary>
    Public HPLOrdering As Short

    ''' <summary>
    ''' Flags follow the -1 for true and 0 for false convention. ReportIsValid ends False in three
    ''' cases: no report or tool entry matches RptNo, REORDER has neither a static nor an
    ''' interactive type, or the API interface is chosen before company information was obtained.
    ''' </summary>
    Public Sub InitialiseReport(ByRef RptNo As String, ByRef ReportIsValid As Boolean)

        AccountsLoadedByCode = False
        AccountsLoadedByID = False
        AccumulateInvoice = 0
        ActiveOnly = -1
        OnlyToNeeded = 0
        OnlyFromNeeded = 0
        OnlyToNeeded = 0
        OnlyFromNeeded = 0
        AnyDateRange = 0
        AnyDateRange = 0
        EscapeKeyPressed = False
        HPLOrdering = 0
        NeedInclusiveSales = False
        NoProgressBar = False
        SuppliersAreSelected = False
        UseOnlyToDate = 0
        UseOnlyFromDate = 0

        ' By default output goes to an Excel file rather than to the printer.
        PrintToPrinter = 0
        PrintToFile = -1
        OutputFileType = "EXCEL"

        BodyFont = 9

        TotArySub = 0
        HdgText2 = ""
        SeparateLocations = False
        ExcelOutputFile = True
        If DebugMode = "ON" Then N = MsgBox("Start Initialise", MsgBoxStyle.Information, "Debug")

        ' Each table entry holds the code in its first nine characters, with trailing blanks
        ' trimmed before comparing. The report number is the three characters at RptNbrPos. For
        ' example, an entry starting "REORDER  " matches "REORDER", and "012" at that position
        ' gives 12. Val returns 0 for non-numeric text, which counts as no match.
        RptNbr = 0
        If RptNbr = 0 Then
            For I = 0 To TotalReports - 1
                If RTrim(Left(RptNames(I), 9)) = RptNo Then
                    RptNbr = Val(Mid(RptNames(I), RptNbrPos, 3))
                    Exit For
                End If
            Next I
        End If

        ' The tool table is searched only when no report entry matched, so a report entry takes
        ' priority over a tool with the same code.
        If RptNbr = 0 Then
            For I = 0 To TotalTools - 1
                If RTrim(Left(ToolNames(I), 9)) = RptNo Then
                    RptNbr = Val(Mid(ToolNames(I), ToolRptNbrPos, 3))
                    Exit For
                End If
            Next I
        End If

        If RptNbr = 0 Then
            iMsgR = MsgBox("Please select a report", MsgBoxStyle.Information, "Report Selection")
            ReportIsValid = False
        Else
            ReportIsValid = True
            ' Exit Sub here skips the connection and tax code checks below.
            If RptNo = "REORDER" Then
                If UseStatic = 0 And UseInteractive = 0 Then
                    sX = "Please use Setup / Preferences / Cargo Processes to set your report type" & vbCrLf
                    iMsgR = MsgBox(sX, MsgBoxStyle.Information, "Report Type")
                    ReportIsValid = False
                    Exit Sub
                End If
            End If

            If MYOBInterface = "API" And GotCompanyInfo = False Then
                sX = "Please use Setup / MYOB Connection to connect your data file" & vbCrLf
                iMsgR = MsgBox(sX, MsgBoxStyle.Information, "Data File")
                ReportIsValid = False
            Else
                If MYOBInterface = "API" And 0 Then
                    sX = "Please use Setup / MYOB Connection and select a data file" & vbCrLf
                    iMsgR = MsgBox(sX, MsgBoxStyle.Information, "API requirements")
                    ReportIsValid = False
                End If
                ' ReadTaxCodes is called only while TaxCodesRead is False.
                If TaxCodesRead = False Then
                    ReadTaxCodes(TotLinkedTaxSub)
                End If
                EscapeKeyPressed = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Parses fixed positions rather than separators. With DMY the day comes from characters 1-2
    ''' and the month from 4-5; otherwise the month comes from 1-2 and the day from 4-5. Only two
    ''' year digits are read: characters 9-10 for a 10-character date, otherwise 7-8. For example,
    ''' DMY "29/02/2023" gives day 29, month 2 and year 23, so 2023 fails the leap test and the
    ''' result is False.
    ''' </summary>
    Public Function CheckDate(ByRef sXDate As String) As Boolean

        Dim CDay As Short
        Dim CMonth As Short
        Dim CYear As Short

        If WinDateFormat = "DMY" Then
            CDay = Val(Left(sXDate, 2))
            CMonth = Val(Mid(sXDate, 4, 2))
            If Len(sXDate) = 10 Then
                CYear = Val(Mid(sXDate, 9, 2))
            Else
                CYear = Val(Mid(sXDate, 7, 2))
            End If
        Else
            CDay = Val(Mid(sXDate, 4, 2))
            CMonth = Val(Mid(sXDate, 1, 2))
            If Len(sXDate) = 10 Then
                CYear = Val(Mid(sXDate, 9, 2))
            Else
                CYear = Val(Mid(sXDate, 7, 2))
            End If
        End If

        CheckDate = True
        ' A month outside 1 to 12 matches no Case below, so this line alone rejects it.
        If CMonth < 1 Or CMonth > 12 Then CheckDate = False
        Select Case CMonth
            Case 1, 3, 5, 7, 8, 10, 12
                If CDay < 1 Or CDay > 31 Then CheckDate = False

            Case 2
                If CDay < 1 Or CDay > 29 Then CheckDate = False
                If CDay = 29 Then
                    Dim Year As Short
                    ' Two-digit years above 80 fall in the 1900s and all others in the 2000s, so
                    ' 96 gives 1996 and 24 gives 2024.
                    If CYear > 80 Then
                        Year = 1900 + CYear
                    Else
                        Year = 2000 + CYear
                    End If
                    If Year Mod 4 = 0 Then
                        If Year Mod 100 = 0 And Year Mod 400 <> 0 Then
                            CheckDate = False
                        End If
                    Else
                        CheckDate = False
                    End If
                End If

            Case 4, 6, 9, 11
                If CDay < 1 Or CDay > 30 Then CheckDate = False

        End Select

    End Function

    ''' <summary>
    ''' For error numbers 70 to 72 it shows disk advice and returns "R"; any other number gets the
    ''' unrecoverable message, and the program stops. The text shows Err.Number and Err.Description
    ''' rather than iErrNbr, so call it while Err still holds the error being reported.
    ''' </summary>
    Public Function GError(ByRef iErrNbr As Short) As String

        Dim sTxt As String
        Dim sTxt2 As String
        Dim QuitProcess As Short

        GError = ""
        sTxt = vbCrLf
        sTxt2 = ""
        ' sX is shared, so this overwrites whatever the caller left in it.
        sX = ""

        QuitProcess = 0

        Select Case iErrNbr

            Case 70 To 72       'File is Locked
                sTxt2 = "There is a problem accessing your disk." & sTxt
                sTxt2 = sTxt2 & "Please check the disk and try again." & sTxt
                GError = "R"

            Case Else
                QuitProcess = -1

        End Select

        If QuitProcess = 0 Then
            sX = sTxt2
        Else
            sX = "An unrecoverable error has ocurred." & sTxt
        End If

        sX = sX & " " & sTxt
        sX = sX & "Error      " & Str(Err.Number) & sTxt
        sX = sX & "Problem  " & Err.Description & sTxt
        sX = sX & " " & sTxt
        sX = sX & "For assistance please contact:" & sTxt
        sX = sX & "    Jane Doe, Example Support Services" & sTxt
        sX = sX & "    Phone 555 0100" & sTxt
        sX = sX & sTxt
        iMsgR = MsgBox(sX)
        ' FileClose with no arguments closes every open file before End stops the application, so
        ' the function returns only in the recoverable case.
        If QuitProcess <> 0 Then
            FileClose()
            End
        End If

    End Function

    Public Sub FindAccountFromCode(ByRef sCrtAcCode As String, ByRef sCrtAcName As String)

        AcSub = 0

        If AccountsLoadedByID Then
            ' When AccountsLoadedByID is set, a binary search is tried first; a linear scan of
            ' entries 1 to TotAcSub finds any code that it misses. The parentheses pass a copy, so
            ' the search cannot change the caller's code.
            AcSub = BinarySearch(DataTransfer.AcCode, (sCrtAcCode), TotAcSub)
        End If
        ' A result of 0 or less covers both a binary search miss and the case where that search
        ' was skipped.
        If AcSub <= 0 Then
            For I = 1 To TotAcSub
                If DataTransfer.AcCode(I) = sCrtAcCode Then
                    AcSub = I
                    Exit For
                End If
            Next I
        End If

        ' On a miss both arguments are cleared and AcSub stays 0, so callers can test for an empty
        ' code. On a hit both are replaced with the stored values.
        If AcSub > 0 Then
            sCrtAcCode = DataTransfer.AcCode(AcSub)
            sCrtAcName = DataTransfer.AcName(AcSub)
        Else
            sCrtAcCode = ""
            sCrtAcName = ""
        End If
    End Sub

    ''' <summary>
    ''' Tests whether a folder can be written to by creating and deleting a file named sPath &amp;
    ''' "X". sPath must end in a separator, so "C:\Data\" creates "C:\Data\X". The result is -1 on
    ''' success and 0 when GotError is set.
    ''' </summary>
    Public Function PathExist(ByRef sPath As String, ByRef GotError As Short) As Boolean

        On Error GoTo PathError

        Dim iFileNbr As Short

        GotError = 0
        iFileNbr = FreeFile()
        FileOpen(iFileNbr, sPath & "X", OpenMode.Output)
        FileClose(iFileNbr)
        If GotError Then
            PathExist = 0
        Else
            Kill(sPath & "X")
            PathExist = -1
        End If

        Exit Function

PathError:

        ' Error 58 is not stored in GotError, so the path still counts as existing and the file is
        ' deleted. Every error shows a message, and Resume Next carries on with the next
        ' statement.
        If Err.Number <> 58 Then
            GotError = Err.Number
        End If
        sTxt = "An error has occurred - " & Err.Description
        iMsgR = MsgBox(sTxt, MsgBoxStyle.OkOnly, sHdg)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns -1 when the file opens for input. Otherwise it returns 0, with the error number left
    ''' in GotError and no message shown.
    ''' </summary>
    Public Function FileExists(ByRef sFileName As String, ByRef GotError As Short) As Short

        On Error GoTo FileError

        Dim iFileNbr As Short

        GotError = 0
        iFileNbr = FreeFile()
        FileOpen(iFileNbr, sFileName, OpenMode.Input)
        FileClose(iFileNbr)
        If GotError Then
            FileExists = 0
        Else
            FileExists = -1
        End If
        Exit Function

FileError:

        GotError = Err.Number
        Resume Next
    End Function

    ''' <summary>
    ''' Uses a late-bound COM FileSystemObject, which needs Option Strict Off. The Boolean from
    ''' FolderExists becomes -1 or 0 when stored in a Short.
    ''' </summary>
    Public Function DirExists(ByRef OrigFile As String) As Short
        Dim fso
        fso = CreateObject("Scripting.FileSystemObject")
        DirExists = fso.folderexists(OrigFile)
    End Function

    ''' <summary>
    ''' A name passes only if it has at most one dot, uses only letters, digits, spaces, dots and
    ''' hyphens, and has an extension of no more than 3 characters. A name ending in .XLSX may have
    ''' 4 when Excel2003 is False. For example, "Sales.xlsx" has its dot at 6 and length 10, so 10 -
    ''' 6 = 4 passes unless Excel2003 is set.
    ''' </summary>
    Public Sub CheckFName(ByRef sFileName As String, ByRef Okay As Boolean)

        Okay = True

        FmtStr = sFileName
        CountChar(FmtStr, ".", iNbr)
        If iNbr > 1 Then Okay = False
        ' For each character, N becomes -1 if any allowed-character test matches; a 0 left at the
        ' end of the checks rejects the name.
        For K = 1 To Len(sFileName)
            N = 0
            sX = Mid(sFileName, K, 1)
            If sX = " " Then N = -1
            If UCase(sX) >= "A" And UCase(sX) <= "Z" Then N = -1
            If sX >= "0" And sX <= "9" Then N = -1
            If sX = "." Or sX = "-" Then N = -1
            If N = 0 Then Okay = False
        Next K

        N = 3
        If UCase(Right(sFileName, 5)) = ".XLSX" And Not Excel2003 Then N = 4
        K = InStr(sFileName, ".")
        If K Then
            If Len(sFileName) - K > N Then Okay = False
        End If

        If Okay = False Then
            iMsgR = MsgBox("Sorry - File name is not valid",, "File name")
        End If
    End Sub

    ''' <summary>
    ''' Reads one line and sets iRslt to -1 only when the record should be used. It stays 0 at end
    ''' of file, when a GST line fails the date check, or when a required key field is empty and
    ''' GotGap is 0. On entry iNbrItems is the number of fields DataItems can take.
    ''' </summary>
    Public Sub GetCSVData(ByRef iFileNbr As Short, ByRef sFileAbbr As String, ByRef DataItems() As String, ByRef iNbrItems As Short,
                          ByRef GotGap As Short, ByRef iRslt As Object, ByRef FmtBrktFound As Object, ByRef iRecordLen As Object)

        Dim sDataRec As String

        sDataRec = ""
        iRslt = 0

        If EOF(iFileNbr) Then Exit Sub

        sDataRec = LineInput(iFileNbr)
        iRecordLen = Len(sDataRec)

        ParseCommas(sDataRec, DataItems, iNbrItems)

        sX = DataItems(1)
        ' Lines in the GST file need "-" or "/" at positions 3 and 6 of the first field, as in
        ' "01/07/24", so heading lines are skipped.
        If sFileAbbr = GSTName Then
            If Mid(sX, 3, 1) <> "-" And Mid(sX, 3, 1) <> "/" Then Exit Sub
            If Mid(sX, 6, 1) <> "-" And Mid(sX, 6, 1) <> "/" Then Exit Sub
        End If

        For iNbr = 1 To iNbrItems
            FmtStr = DataItems(iNbr)
            ZapDollar(FmtStr)
            ZapComma(FmtStr)
            ' CheckBrackets is skipped for report codes JBGT, BGTCOMP and PLWLY.
            If RptNo <> "JBGT" And RptNo <> "BGTCOMP" And RptNo <> "PLWLY" Then
                CheckBrackets(FmtStr, FmtBrktFound)
            End If
            DataItems(iNbr) = FmtStr
        Next iNbr

        ' When GotGap is 0, GL and ITS lines with an empty first field and INV lines with an empty
        ' second field are rejected. A nonzero GotGap lets them through.
        If DataItems(1) = "" Then
            If (sFileAbbr = "GL" Or sFileAbbr = "ITS") And GotGap = 0 Then Exit Sub
        End If

        If DataItems(2) = "" Then
            If sFileAbbr = "INV" And GotGap = 0 Then Exit Sub
        End If


        iRslt = -1

    End Sub

    ''' <summary>
    ''' Works like GetCSVData but splits on tabs. CheckBrackets runs only on numeric fields, so
    ''' bracketed text is left alone.
    ''' </summary>
    Public Sub GetTABData(ByRef iFileNbr As Short, ByRef sFileAbbr As String, ByRef DataItems() As String, ByRef iNbrItems As Short,
                          ByRef GotGap As Short, ByRef iRslt As Short, ByRef FmtBrktFound As Object, ByRef iRecordLen As Short)

        Dim sDataRec As String

        sDataRec = ""
        iRslt = 0

        If EOF(iFileNbr) Then Exit Sub

        sDataRec = LineInput(iFileNbr)
        iRecordLen = Len(sDataRec)

        ParseTabs(sDataRec, DataItems, iNbrItems)

        sX = DataItems(1)
        If sFileAbbr = GSTName Then
            If Mid(sX, 3, 1) <> "-" And Mid(sX, 3, 1) <> "/" Then Exit Sub
            If Mid(sX, 6, 1) <> "-" And Mid(sX, 6, 1) <> "/" Then Exit Sub
        End If

        For iNbr = 1 To iNbrItems
            FmtStr = DataItems(iNbr)
            ZapDollar(FmtStr)
            ZapComma(FmtStr)
            If RptNo <> "JBGT" And RptNo <> "BGTCOMP" And RptNo <> "PLWLY" Then
                If IsNumeric_Renamed(FmtStr) Then
                    CheckBrackets(FmtStr, FmtBrktFound)
                End If
            End If
            DataItems(iNbr) = FmtStr
        Next iNbr

        If DataItems(1) = "" Then
            If (sFileAbbr = "GL" Or sFileAbbr = "ITS") And GotGap = 0 Then Exit Sub
        End If

        If DataItems(2) = "" Then
            If sFileAbbr = "INV" And GotGap = 0 Then Exit Sub
        End If


        iRslt = -1

    End Sub

    ''' <summary>
    ''' Fields are stored from DataItems(1) onward. On entry iNbrItems is the maximum; once it is
    ''' reached, later commas are dropped and the rest is discarded. Quotes are removed, as are
    ''' spaces at the start of a field. A quote that opens a field is followed by any character
    ''' except "$" or "-" starts quoted text, whose commas are removed rather than splitting, so
    ''' "Smith, J",5 gives Smith J and 5. The next quote ends it.
    ''' </summary>
    Public Sub ParseCommas(ByRef sDataRec As String, ByRef DataItems() As String, ByRef iNbrItems As Short)

        Dim CrtLetter As String
        Dim NextLetter As String
        Dim HasDollar As Boolean
        Dim NonAlpha As Boolean
        Dim NbrItems As Short
        Dim HasSemiColon As Boolean

        N = 0
        HasDollar = 0
        NbrItems = 0
        NonAlpha = 0
        sX = ""

        For J = 1 To Len(sDataRec)
            CrtLetter = Mid(sDataRec, J, 1)
            ' A comma splits fields only outside a dollar amount and outside quoted text. For
            ' example "$1,234.50",x gives $1234.50 and x, because the $ holds back commas until
            ' the "." is reached or a comma is not followed by exactly three digits.
            If CrtLetter = "," And HasDollar Then
                If Not (Mid(sDataRec, J + 1, 3) Like "###") Or Mid(sDataRec, J + 4, 1) Like "#" Then HasDollar = 0
            End If
            If CrtLetter = "," And Not HasDollar And Not NonAlpha Then
                If N < iNbrItems Then
                    N = N + 1
                    DataItems(N) = sX
                    NbrItems += 1
                    sX = ""
                End If
            Else
                If CrtLetter = Chr(34) Then
                    If sX = "" Then
                        If J < Len(sDataRec) Then
                            NextLetter = Mid(sDataRec, J + 1, 1)
                            If NextLetter <> "$" And NextLetter <> "-" And NextLetter <> " " Then NonAlpha = -1
                            If NextLetter = " " Then NonAlpha = -1
                        End If
                    Else
                        If sX <> "" And NonAlpha Then NonAlpha = 0
                    End If
                End If
                If CrtLetter = "$" Then HasDollar = -1
                If CrtLetter = "." And HasDollar Then HasDollar = 0
                ' A space ends a dollar amount and is dropped, and so is any space before the
                ' field has text.
                If CrtLetter = " " Then
                    If HasDollar Then
                        HasDollar = 0
                        CrtLetter = ""
                    End If
                    If sX = "" Then CrtLetter = ""
                End If
                If CrtLetter = "," And NonAlpha Then
                    If HasSemiColon Then sX = sX & ";"
                End If
                If CrtLetter <> Chr(34) And CrtLetter <> "," Then sX = sX & CrtLetter
            End If
        Next J

        ' The last field is stored after the loop, and iNbrItems is updated only here. If every
        ' slot was already filled, iNbrItems stays at the capacity. An empty line gives one empty
        ' field.
        If N < iNbrItems Then
            N = N + 1
            DataItems(N) = sX
            iNbrItems = N
        End If
    End Sub

    ''' <summary>
    ''' Uses the same quote and dollar handling as ParseCommas, but only a tab splits fields, and
    ''' each tab resets HasDollar. Commas are removed everywhere, so a field of "1,234" becomes
    ''' 1234.
    ''' </summary>
    Public Sub ParseTabs(ByRef sDataRec As String, ByRef DataItems() As String, ByRef iNbrItems As Short)

        Dim CrtLetter As String
        Dim NextLetter As String
        Dim HasDollar As Boolean
        Dim NonAlpha As Boolean
        Dim HasSemiColon As Boolean
        Dim NbrItems As Short

        N = 0
        HasDollar = 0
        NbrItems = 0
        NonAlpha = 0
        sX = ""

        For J = 1 To Len(sDataRec)
            CrtLetter = Mid(sDataRec, J, 1)
            If Asc(CrtLetter) = 9 Then
                If N < iNbrItems Then
                    N = N + 1
                    DataItems(N) = sX
                    NbrItems += 1
                    HasDollar = 0
                    sX = ""
                End If
            Else
                If CrtLetter = Chr(34) Then
                    If sX = "" Then
                        If J < Len(sDataRec) Then
                            NextLetter = Mid(sDataRec, J + 1, 1)
                            If NextLetter <> "$" And NextLetter <> "-" And NextLetter <> " " Then NonAlpha = -1
                            If NextLetter = " " Then NonAlpha = -1
                        End If
                    Else
                        If sX <> "" And NonAlpha Then NonAlpha = 0
                    End If
                End If
                If CrtLetter = "$" Then HasDollar = -1
                If CrtLetter = "." And HasDollar Then HasDollar = 0
                If CrtLetter = " " Then
                    If HasDollar Then
                        HasDollar = 0
                        CrtLetter = ""
                    End If
                    If sX = "" Then CrtLetter = ""
                End If

                If CrtLetter = "," And NonAlpha Then
                    If HasSemiColon Then sX = sX & ";"
                End If

                If CrtLetter <> Chr(34) And CrtLetter <> "," Then sX = sX & CrtLetter
            End If
        Next J

        If N < iNbrItems Then
            N = N + 1
            DataItems(N) = sX
            iNbrItems = N
        End If
    End Sub

    ''' <summary>
    ''' The new name is built from the part of MyobFile before its first dot, so "Shop.dat" gives
    ''' "Shop". That part and the old name go to AddFileDateTime, then sExtn is appended. If
    ''' MyobFile has no dot, a message is shown, sNewFile stays empty and nothing is renamed.
    ''' </summary>
    Public Sub RenameFile(ByRef sOldFile As String, ByRef sNewFile As String, ByRef sExtn As String)

        sNewFile = ""
        N = InStr(MyobFile, ".")
        Dim sDBFName As String
        If N > 0 Then
            sDBFName = Left(MyobFile, N - 1)
        Else
            iRslt = MsgBox("INVALID DATA FILE NAME")
            Exit Sub
        End If

        AddFileDateTime(sOldFile, sNewFile, sDBFName)
        sNewFile = sNewFile & sExtn
        If UCase(DebugMode) = "ON" Then sX = MsgBox("Naming " & sOldFile & " As " & sNewFile)

        Rename(sOldFile, sNewFile)

    End Sub

End Module
