' Shared string and date helpers for fixed-width printed reports and data entry. They add or strip
' commas, dollar signs, padding and unwanted characters. They reorder dd/mm and mm/dd date strings
' into year-first keys, check typed dates, round amounts, look up tax rates and write the closing
' files. Most routines hand back their result through ByRef parameters, and several Functions
' return an empty string or 0 as a dummy. Counters and scratch strings such as I, K, N, sX, sX1
' and sXDate are declared outside these routines and shared, so every call overwrites them.
Option Strict Off
Option Explicit On

Imports MYOB.AccountRight.SDK.Contracts
Imports System.Text

Partial Module AllCommonStuff

    ''' <summary>
    ''' Inserts thousands commas by testing the exact remaining length against a falling series of
    ''' thresholds. Point is 0 when there is a decimal point, which assumes a three-character ".xx"
    ''' tail, and 3 when there is none. For example, "1234567.89" (length 10) emits "1," and then
    ''' "234,", giving "1,234,567.89" with iNbrCommas = 2. "1234567" with Point 3 gives "1,234,567".
    ''' Only up to nine integer digits get commas; longer strings pass through unchanged.
    ''' </summary>
    Public Sub AddCommas(ByRef FmtStr As Object, ByRef iNbrCommas As Object)
        Dim Point As Short, dp As Short

        Point = 0
        dp = InStr(FmtStr, ".")
        If dp = 0 Then Point = 3
        ' The minus sign is taken off before measuring, so it does not count toward the length
        ' tests, and it is put back at the front.
        If Left(FmtStr, 1) = "-" Then
            sX = Mid(FmtStr, 2)
            FmtStr = "-" 'make it a string
        Else
            sX = FmtStr
            FmtStr = ""
        End If

        iNbrCommas = 0

        ' Each block consumes the leading group, which drops the length onto the next block's
        ' threshold, so the blocks must stay in this descending order.
        If Len(sX) = 12 - Point Then
            FmtStr = FmtStr + Left(sX, 3) + ","
            sX = Mid(sX, 4)
            iNbrCommas = iNbrCommas + 1
        End If


        If Len(sX) = 11 - Point Then
            FmtStr = FmtStr + Left(sX, 2) + ","
            sX = Mid(sX, 3)
            iNbrCommas = iNbrCommas + 1
        End If

        If Len(sX) = 10 - Point Then
            FmtStr = FmtStr + Left(sX, 1) + ","
            sX = Mid(sX, 2)
            iNbrCommas = iNbrCommas + 1
        End If

        If Len(sX) = 9 - Point Then
            FmtStr = FmtStr + Left(sX, 3) + ","
            sX = Mid(sX, 4)
            iNbrCommas = iNbrCommas + 1
        End If

        If Len(sX) = 8 - Point Then
            FmtStr = FmtStr + Left(sX, 2) + ","
            sX = Mid(sX, 3)
            iNbrCommas = iNbrCommas + 1
        End If

        If Len(sX) = 7 - Point Then
            FmtStr = FmtStr + Left(sX, 1) + ","
            sX = Mid(sX, 2)
            iNbrCommas = iNbrCommas + 1
        End If
        FmtStr = FmtStr + sX
    End Sub

    Public Sub AddDollar(ByRef FmtStr As Object)
        'This adds $ to the first digit of an amount in a string
        'It works from Left to Right - can thus handle !.!
        Dim FirstPass As Boolean, FirstChar As String, ScndChar As String
        Dim TempStr As String

        TempStr = ""

        For I = 1 To Len(FmtStr) - 1
            FirstChar = Mid(FmtStr, I, 1)
            ScndChar = Mid(FmtStr, I + 1, 1)
            If FirstChar = " " And ScndChar = " " And Mid(FmtStr, I + 2, 1) <> " " Then
                TempStr = TempStr + "$"
                I = I + 1
            Else
                TempStr = TempStr + FirstChar
            End If
        Next I
        ' The final character was never copied by the loop, so it is added here. An empty string
        ' stays empty.
        FmtStr = TempStr + Right(FmtStr, 1)
    End Sub

    Public Sub AddSpaces(ByRef FmtStr As String, ByRef FmtLen As Short, ByRef NChrs As String)
        Dim temp As String

        temp = ""
        ' Pads with two spaces per missing character, the same rule RJustSpace uses. For example,
        ' "12.50" at FmtLen 8 gets six leading spaces.
        For K = 1 To FmtLen - Len(FmtStr) '(Removed extra space after comma 11/05/10)
            temp = temp + "  "
        Next K
        FmtStr = temp + FmtStr
        ' Negative amounts get one extra space and bracketed amounts get two. NChrs is a String
        ' used as a count, so it must hold a number.
        If InStr(FmtStr, "-") > 0 Then FmtStr = " " + FmtStr
        If InStr(FmtStr, "(") > 0 Then FmtStr = "  " + FmtStr
        For I = 1 To NChrs
            FmtStr = " " + FmtStr
        Next I
    End Sub

    ''' <summary>
    ''' Turns "dd/mm/yy" or "dd/mm/yyyy" into a six-character "yymmdd" key. For four-digit years
    ''' only the last two digits are kept. Any other trimmed length yields six spaces.
    ''' </summary>
    Public Sub FlipDateNZ(ByRef sX As String)
        Dim sD As String
        sD = ""
        If Len(LTrim(sX)) = 8 Then
            sX1 = Mid(sX, 7, 2)
            sX2 = Mid(sX, 4, 2)
            sD = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sD
        ElseIf Len(LTrim(sX)) = 10 Then
            sX1 = Mid(sX, 9, 2)
            sX2 = Mid(sX, 4, 2)
            sD = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sD
        Else
            sX = Space(6)
        End If
    End Sub
    ''' <summary>
    ''' Same as FlipDateNZ but builds an eight-character "yyyymmdd" key, with "20" placed before
    ''' two-digit years. Other lengths give eight spaces.
    ''' </summary>
    Public Sub FlipDateNZ4(ByRef sX As String)
        Dim sD As String
        sD = ""
        If Len(LTrim(sX)) = 8 Then
            sX1 = "20" & Mid(sX, 7, 2)
            sX2 = Mid(sX, 4, 2)
            sD = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sD
        ElseIf Len(LTrim(sX)) = 10 Then
            sX1 = Mid(sX, 7, 4)
            sX2 = Mid(sX, 4, 2)
            sD = Mid(sX, 1, 2)
            sX = sX1 & sX2 & sD
        Else
            sX = Space(8)
        End If
    End Sub

    ''' <summary>
    ''' US variant: reads "mm/dd/yy" or "mm/dd/yyyy" and emits the same "yymmdd" key as FlipDateNZ.
    ''' </summary>
    Public Sub FlipDateUS(ByRef sX As String)
        Dim sD As String
        sD = ""
        If Len(LTrim(sX)) = 8 Then
            sX1 = Mid(sX, 7, 2)
            sX2 = Mid(sX, 1, 2)
            sD = Mid(sX, 4, 2)
            sX = sX1 & sX2 & sD
        ElseIf Len(LTrim(sX)) = 10 Then
            sX1 = Mid(sX, 9, 2)
            sX2 = Mid(sX, 1, 2)
            sD = Mid(sX, 4, 2)
            sX = sX1 & sX2 & sD
        Else
            sX = Space(6)
        End If
    End Sub

    Public Sub FixdateNZ(ByRef sX As String, ByRef BadDate As Short)
        Dim firstslash As Short, secondslash As Short, sChr As String

        firstslash = 0
        secondslash = 0
        BadDate = 0

        ' Turns every ".", "-" or "/" into "/". firstslash keeps the first separator and
        ' secondslash keeps the last one after it. Any character outside the ASCII range "-" to
        ' "9" (digits plus "-", "." and "/") marks the date bad. An empty string never enters the
        ' loop and fails the second-separator check.
        For I = 1 To Len(sX)
            If Mid(sX, I, 1) = "/" Or Mid(sX, I, 1) = "." Or Mid(sX, I, 1) = "-" Then
                If firstslash = 0 Then
                    firstslash = I
                Else
                    secondslash = I
                End If
                Mid(sX, I, 1) = "/"
            End If
            sChr = Mid(sX, I, 1)
            If Asc(sChr) < Asc("-") Or Asc(sChr) > Asc("9") Then BadDate = -1
        Next I
        If secondslash = 0 Then BadDate = -1

        ' Not on a Short is bitwise, so this test depends on BadDate only ever being 0 or -1.
        If Not BadDate Then
            sDD = Mid(sX, 1, firstslash - 1)
            ' Day and month are zero-padded to two digits. A one-digit year gets "0" and a
            ' two-digit year gets "20", so "d.m.yy" becomes "0d/0m/20yy".
            If Len(sDD) = 1 Then sDD = "0" & sDD
            sMM = Mid(sX, firstslash + 1, secondslash - firstslash - 1)
            If Len(sMM) = 1 Then sMM = "0" & sMM
            sYY = Mid(sX, secondslash + 1)
            If Len(sYY) = 1 Then sYY = "0" & sYY
            If Len(sYY) = 2 Then sYY = "20" & sYY
            sX = sDD & "/" & sMM & "/" & sYY
        Else
            ' On failure sX is replaced by the message text, so callers must check BadDate before
            ' using sX.
            sX = "Error in Date" & vbCrLf
            sX = sX & vbCrLf & "The format should be dd/mm/yyyy" & vbCrLf
            iMsgR = MsgBox(sX, vbInformation, "Problem in Date")
        End If

    End Sub

    Public Sub FixdateUS(ByRef sX As String, ByRef BadDate As Short)
        Dim firstslash As Short, secondslash As Short, sChr As String

        firstslash = 0
        secondslash = 0
        BadDate = 0

        For I = 1 To Len(sX)
            If Mid(sX, I, 1) = "/" Or Mid(sX, I, 1) = "." Or Mid(sX, I, 1) = "-" Then
                If firstslash = 0 Then
                    firstslash = I
                Else
                    secondslash = I
                End If
                Mid(sX, I, 1) = "/"
            End If
            sChr = Mid(sX, I, 1)
            If Asc(sChr) < Asc("-") Or Asc(sChr) > Asc("9") Then BadDate = -1
        Next I

        ' There is no second-separator check here. Instead the date must parse as M/d/yyyy or
        ' M/d/yy under the invariant culture and is then rewritten as MM/dd/yyyy. If parsing
        ' fails, sX is left as the slash-normalised input and BadDate stays 0.
        If Not BadDate Then
            Dim dUS As Date
            If Date.TryParseExact(sX, New String() {"M/d/yyyy", "M/d/yy"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dUS) Then
                sX = dUS.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture)
            End If
        Else
            sX = "Error in Date" & vbCrLf
            sX = sX & vbCrLf & "The format should be mm/dd/yyyy" & vbCrLf
            iMsgR = MsgBox(sX, vbInformation, "Problem in Date format")
        End If

    End Sub

    ''' <summary>
    ''' Converts the from and to dates and the shared financial-year bounds into "yymmdd" keys. The
    ''' flip routine is chosen by whether WinDateFormat is "DMY". Both DatefromKeys branches do
    ''' identical work, so that flag does not change the output.
    ''' </summary>
    Public Sub GetFlippedDates(ByRef sFromDate As String, ByRef sToDate As String,
                    ByRef sFlippedFromDate As String, ByRef sFlippedToDate As String,
                    ByRef sFlippedStartFinYear As String, ByRef sFlippedEndFinYear As String)
        sXDate = sFromDate
        If WinDateFormat = "DMY" Then
            FlipDateNZ(sXDate)
        Else
            FlipDateUS(sXDate)
        End If
        sFlippedFromDate = sXDate
        sXDate = sToDate
        If WinDateFormat = "DMY" Then
            FlipDateNZ(sXDate)
        Else
            FlipDateUS(sXDate)
        End If
        sFlippedToDate = sXDate

        If Not DatefromKeys Then
            sXDate = StartFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedStartFinYear = sXDate

            sXDate = EndFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedEndFinYear = sXDate
        Else
            sXDate = StartFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedStartFinYear = sXDate

            sXDate = EndFinancialYear
            If WinDateFormat = "DMY" Then
                FlipDateNZ(sXDate)
            Else
                FlipDateUS(sXDate)
            End If
            sFlippedEndFinYear = sXDate
        End If
    End Sub

    ''' <summary>
    ''' sY receives sX from its first non-"0" character onward, so "000120" gives "120" and "0.5"
    ''' gives ".5". An all-zero or empty input gives "".
    ''' </summary>
    Public Sub StripLeftZeros(ByRef sX As Object, ByRef sY As Object)
        Dim J As Short

        sY = ""
        For J = 1 To Len(sX)
            If Mid(sX, J, 1) <> "0" Then
                sY = Mid(sX, J)
                Exit For
            End If
        Next J
    End Sub

    Public Sub StripNonAlpha(ByRef sX As String, ByRef sRslt As String)
        'If there are any non-alpha at the start of a string (e.g.*Smith, Wm(n)
        'Remove them, and assume first alpha char is start of firstname

        Dim J As Short, sChr As String

        sRslt = ""
        ' Keeps the text from the first letter or space onward, so "*Smith" gives "Smith". If
        ' there is none, sRslt is "".
        For J = 1 To Len(sX)
            sChr = UCase(Mid(sX, J, 1))
            If (Asc(sChr) < Asc("A") Or Asc(sChr) > Asc("Z")) And sChr <> " " Then
            Else
                sRslt = Mid(sX, J)
                Exit For
            End If
        Next J

    End Sub
    Public Sub StripUnwantedChars(ByRef sX As String)
        'Removes ANY chars with an ASCII value below 32 or > 126
        'If file has e.g. ctrl-Z  or other unwanted chars,
        'These should be removed.

        sX1 = ""
        For I = 1 To Len(sX)
            sChr = Mid(sX, I, 1)
            If Asc(sChr) >= 32 And Asc(sChr) <= 126 Then
                sX1 = sX1 & sChr
            Else
                ' Unwanted characters are skipped
            End If
        Next I

        sX = sX1
    End Sub


    Public Sub ZapComma(ByRef FmtStr As String)
        ' Relies on Option Strict Off to treat the nonzero InStr result as True. Each pass removes
        ' the first comma until none remain. ZapDollar and ZapSpace use the same loop.
        Do While InStr(FmtStr, ",")
            N = InStr(FmtStr, ",")
            If N Then FmtStr = Left(FmtStr, N - 1) + Mid(FmtStr, N + 1)
        Loop
    End Sub

    Public Sub ZapDollar(ByRef FmtStr As String)
        Do While InStr(FmtStr, "$")
            N = InStr(FmtStr, "$")
            If N Then FmtStr = Left(FmtStr, N - 1) + Mid(FmtStr, N + 1)
        Loop
    End Sub

    Public Sub ZapSpace(ByRef FmtStr As String)
        Do While InStr(FmtStr, " ")
            N = InStr(FmtStr, " ")
            If N Then FmtStr = Left(FmtStr, N - 1) + Mid(FmtStr, N + 1)
        Loop
    End Sub
    Public Sub CountChar(ByRef FmtStr As String, ByRef CChr As String, ByRef iNbr As Short)
        'This counts the number of times CChr occurs in FmtStr
        'Good for checking Credit Card numbers
        iNbr = 0
        For K = 1 To Len(FmtStr)
            ' Compares one character at a time, so a CChr longer than one character never matches
            ' and the count stays 0.
            If Mid(FmtStr, K, 1) = CChr Then iNbr = iNbr + 1
        Next K
    End Sub


    Public Function CheckNoAlpha(ByRef FmtStr As String) As Short
        'If it is OK, Returns TRUE=OK
        Dim J As Short

        CheckNoAlpha = -1
        For J = 1 To Len(FmtStr)
            ' Any character above "9" (code 57) fails the check. Spaces, "-", "." and "/" pass,
            ' and an empty string returns -1.
            If Asc(Mid(FmtStr, J, 1)) > 57 Then CheckNoAlpha = 0
        Next J
    End Function



    Public Function LJustSpace(ByRef FmtStr As String, ByRef FmtLen As Short) As String
        'Left justifies the string on the field width FmtLen
        Dim sX As String

        ' Longer strings are not cut. Because FmtStr is ByRef, the caller's variable is padded
        ' too.
        If Len(FmtStr) < FmtLen Then
            sX = New String(" "c, FmtLen - Len(FmtStr))
            FmtStr = FmtStr & sX
        End If
        LJustSpace = FmtStr
    End Function

    Public Sub PrintGap(ByRef NbrLines As Short, ByRef TotLines As Short)
        ' Each blank line is added to TotLines, so the caller's running line count stays in step
        ' with the page.
        For I = 1 To NbrLines
            Printer.Print(Space(2))
            TotLines = TotLines + 1
        Next I
    End Sub

    Public Sub GetTaxRate(ByRef sCrtTaxCode As String, ByRef XTaxRate As Double, ByRef TrnTaxCode As String)
        J = 0
        For I = 1 To MaxLinkedTaxSub
            If LinkedGSTCode(I) = sCrtTaxCode Then
                J = I
                Exit For
            End If
        Next I
        If J > 0 Then
            XTaxRate = LinkedGSTRate(I)
            TrnTaxCode = sCrtTaxCode
        Else
            XTaxRate = 0
            TrnTaxCode = ""
        End If
    End Sub

    Public Function GetValue(ByRef sX As Object) As String
        Dim sRslt As String

        ' Returns the text after the first "=", so "Key=Value" gives "Value". Without "=", N is 0
        ' and the whole string is returned.
        N = InStr(sX, "=")
        sRslt = Mid(sX, N + 1)
        GetValue = sRslt
    End Function

    Public Function RJustSpace(ByRef FmtStr As Object, ByRef FmtLen As Object) As Object
        'Right justifies the string on the field width FmtLen
        Dim Temp As String, J As Short

        Temp = ""
        ' Like AddSpaces, each missing character becomes two spaces, so "12" at width 5 gets six
        ' spaces. The argument itself is not changed.
        If Len(FmtStr) < FmtLen Then
            For J = 1 To CShort(FmtLen - Len(FmtStr))
                Temp = Temp + "  "
            Next J
        End If
        RJustSpace = Temp + FmtStr
    End Function

    Public Function RJustZero(ByRef Nbr As String, ByRef FmtLen As Object) As String
        'RIGHT Justifies with 0 (TEXT!!) on the field width FmtLen
        'If Nbr is LONGER than FmtLen, keeps the rightmost chars

        Dim Temp As String

        ' Copies characters from the right until FmtLen have been taken, so "12345" at width 3
        ' gives "345", and "7" gives "007". If FmtLen is 0 or less, N never equals it and the
        ' whole string is copied.
        K = Len(Nbr) + 1
        Temp = ""
        N = 0
        Do
            K = K - 1
            If K = 0 Then Exit Do
            Temp = Mid(Nbr, K, 1) + Temp
            N = N + 1
            If N = FmtLen Then Exit Do
        Loop
        If Len(Temp) < FmtLen Then
            Temp = New String("0"c, FmtLen - Len(Temp)) & Temp
        End If

        RJustZero = Temp
    End Function


    Public Function RightSpace(ByRef FmtStr As String, ByRef iNbr As Short) As String
        'Forces to that width - Keeps leftmost chars
        'If shorter, pads on right with spaces
        FmtStr = Left(FmtStr, iNbr)
        If Len(FmtStr) < iNbr Then FmtStr = FmtStr & Space(iNbr - Len(FmtStr))
        RightSpace = FmtStr
    End Function

    Public Function Roundit(ByRef X As Decimal, ByRef N As Integer) As Decimal
        ' Rounds half away from zero to N places in place: 2.345 at N = 2 gives 234.5 + 0.5, Int
        ' 235, then 2.35, and -2.345 gives -2.35. The result comes back through X, and the return
        ' value is always 0.
        X = Math.Sign(X) * Int(Math.Abs(X * 10 ^ N) + 0.5) / (10 ^ N)
        Roundit = 0
    End Function


    Public Function RTrimChar(ByRef FmtStr As String, ByRef sX As Object) As String
        'This removes any charactor on the right

        Dim Temp As String

        Temp = ""
        Do While True
            ' Strips every trailing copy of sX from FmtStr in place. The return value is always
            ' "".
            If Right(FmtStr, 1) = sX Then
                FmtStr = Left(FmtStr, Len(FmtStr) - 1)
            Else
                Exit Do
            End If
        Loop
        RTrimChar = Temp
    End Function

    Public Function LeftofTab(ByRef FmtStr As String) As String
        Dim sTemp As String
        sTemp = ""
        ' FmtStr becomes the text before the first tab, or "" if there is no tab. The return value
        ' is always "".
        N = InStr(FmtStr, vbTab)
        If N > 0 Then
            FmtStr = Left(FmtStr, N - 1)
        Else
            FmtStr = ""
        End If
        LeftofTab = sTemp
    End Function

    Public Function ReplaceChar(ByRef FmtStr As String, ByRef sOldChar As String, ByRef sNewChar As String) As String
        'Replaces all instances of sOldChar in FmtStr with sNewChar
        Dim I As Short

        For I = 1 To CShort(Len(FmtStr))
            If Mid(FmtStr, I, 1) = sOldChar Then
                ' An empty sNewChar first becomes a space, and the RTrim below removes only the
                ' trailing ones, so "a-b-" with "-" and "" gives "a b". The Mid statement writes
                ' at most one character, so only the first character of a longer sNewChar is used.
                If sNewChar = "" Then
                    Mid(FmtStr, I, 1) = " "
                Else
                    Mid(FmtStr, I, 1) = sNewChar
                End If
            End If
        Next I
        If sNewChar = "" Then FmtStr = RTrim(FmtStr) 'This added 7 March 2014
        ReplaceChar = FmtStr
    End Function
    Public Sub Roundup(ByRef Z As Decimal, ByRef N As Short)
        ' Any error in the rounding, such as an overflow, resumes at Exit Sub and leaves Z
        ' unchanged. The rounding rule is the same as Roundit.
        On Error GoTo LErrhandler
        Z = Math.Sign(Z) * Int(Math.Abs(Z * 10 ^ N) + 0.5) / (10 ^ N)

        Exit Sub

LErrhandler:
        Resume Next
    End Sub

    Public Function MakeNumeric(ByRef FmtStr As String) As String
        Dim Temp As String

        Temp = ""

        For I = 1 To Len(FmtStr)
            ' Only "$" and "," are dropped, so "$1,234.50" gives "1234.50". Spaces, brackets and
            ' signs are kept.
            If Mid(FmtStr, I, 1) <> "$" And Mid(FmtStr, I, 1) <> "," Then
                Temp = Temp & Mid(FmtStr, I, 1)
            End If
        Next I

        MakeNumeric = Temp
    End Function

    Public Function AllNumbers(ByRef sX As String) As Short
        'Checks that the PostCode is numeric
        'Returns FALSE if 0, TRUE if -1
        AllNumbers = -1
        For I = 1 To Len(sX)
            ' Any character that is not a digit, including "-", "." and a space, gives 0. An empty
            ' string gives -1.
            If InStr("0123456789", Mid(sX, I, 1)) = 0 Then
                AllNumbers = 0
                Exit For
            End If
        Next I
    End Function


    Public Function HasNumbers(ByRef FmtStr As String) As Short '-1=True, 0=False
        N = 0
        For iSub = 1 To Len(FmtStr)
            ' Returns -1 when any digit is found. Otherwise the function is never assigned and
            ' returns 0. N counts the digits but is not returned.
            If InStr("0123456789", Mid(FmtStr, iSub, 1)) <> 0 Then
                HasNumbers = -1
                N = N + 1
            End If
        Next iSub
    End Function


    Public Function IsNumeric_Renamed(ByRef FmtStr As String) As Short
        'Returns 0 if FmtStr is NOT numeric, -1 if it is.
        'Allows the $, commas, brackets, minus and the decimal point
        Dim Temp As String

        If FmtStr <> "" Then IsNumeric_Renamed = -1 Else IsNumeric_Renamed = 0

        For I = 1 To Len(FmtStr)
            ' Checks each character against the allowed set only, not their order or count. An
            ' empty string gives 0.
            If InStr("0123456789()-.,$", Mid(FmtStr, I, 1)) = 0 Then
                IsNumeric_Renamed = 0
                Exit For
            End If
        Next I
    End Function

    Public Function FixPath(ByRef FmtStr As String) As String
        If FmtStr <> "" Then
            ' Collapses any run of trailing backslashes to exactly one. An empty path is returned
            ' as is.
            While Right(FmtStr, 1) = "\"
                FmtStr = Left(FmtStr, Len(FmtStr) - 1)
            End While

            FixPath = FmtStr & "\"
        Else
            FixPath = FmtStr
        End If
    End Function

    Public Sub Closedown()
        Dim I As Integer
        ' Closes the ODBC connection first, then always writes the system file. It then writes
        ' only the label file numbered by LabelFileOpen, with values other than 1 to 4 writing
        ' none.
        If ODBCConnected Then
            MYOBODBC.gdbMYOBConnection.Close()
            MYOBODBC.gdbMYOBConnection = Nothing
            ODBCConnected = 0
        End If
        WriteSystemFile()
        If LabelFileOpen = 1 Then WriteLabelFile1()
        If LabelFileOpen = 2 Then WriteLabelFile2()
        If LabelFileOpen = 3 Then WriteLabelFile3()
        If LabelFileOpen = 4 Then WriteLabelFile4()
    End Sub
End Module
