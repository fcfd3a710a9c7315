' Label settings file I/O: LabelSettings1..4.Txt hold the label layout as Key=Value lines, read by
' ReadLabelFile1..4 (on file number 1) and written back by WriteLabelFile1..4 at Closedown. Also the
' module-level InterpretMYOBException that the unqualified callers use.

Partial Module AllCommonStuff

    Public Function InterpretMYOBException(ByVal ex As Exception) As String
        Return SelreliaExceptionInterpreter.InterpretMYOBException(ex)
    End Function

    ''' <summary>
    ''' Sets every label setting to its default, so a key missing from the file keeps it. The
    ''' defaults are the plain sheet of 2 x 8 labels.
    ''' </summary>
    Sub InitialiseLabelSettings()
        LabelFormatName = ""
        LblsPerRow = 2 : LblsPerCol = 8 : LblFontSize = 11 : LblFontBold = 0
        LblNameTab = 0 : LblCodeGap = 0 : LblNameGap = 0
        LblTopMargin = 1 : LblLeftMargin = 1 : LblHeight = 4 : LblWidth = 6
        LblAlignment = "" : LblHeadingWidth = 0 : LblLineHeight = 0
        LblConvertPrice = 0 : LblEject = "" : LblLineSpaces = 0 : LinesPerLabel = 0 : LabelsPerItem = 1
        LabelLineDetail1 = "" : LabelLineDetail2 = "" : LabelLineDetail3 = ""
        LabelLineDetail4 = "" : LabelLineDetail5 = "" : LabelLineDetail6 = ""
        LabelText1 = "" : LabelText2 = "" : LabelBarCodeSource = ""
        LabelPriceInclusive = 0
        LabelXLColumnWidth = 0 : LabelXLRowHeight = 0 : LabelXLRowIncrement = 0 : LabelXLLineIncrement = 0
    End Sub

    ''' <summary>
    ''' Reads the open label file (number 1) to its end. Each line is Key=Value, split at the first
    ''' "="; lines without one and unknown keys are passed over.
    ''' </summary>
    Sub ReadLabelSettingLines()
        Dim sLine, sKey, sVal As String
        Dim iEq As Integer

        Do While Not EOF(1)
            sLine = LineInput(1)
            iEq = InStr(sLine, "=")
            If iEq = 0 Then Continue Do
            sKey = Trim(Left(sLine, iEq - 1))
            sVal = Mid(sLine, iEq + 1)
            Select Case sKey
                Case "LabelFormatName" : LabelFormatName = sVal
                Case "LblsPerRow" : LblsPerRow = Val(sVal)
                Case "LblsPerCol" : LblsPerCol = Val(sVal)
                Case "LblFontSize" : LblFontSize = Val(sVal)
                Case "LblFontBold" : LblFontBold = Val(sVal)
                Case "LblNameTab" : LblNameTab = Val(sVal)
                Case "LblCodeGap" : LblCodeGap = Val(sVal)
                Case "LblNameGap" : LblNameGap = Val(sVal)
                Case "LblTopMargin" : LblTopMargin = Val(sVal)
                Case "LblLeftMargin" : LblLeftMargin = Val(sVal)
                Case "LblHeight" : LblHeight = Val(sVal)
                Case "LblWidth" : LblWidth = Val(sVal)
                Case "LblAlignment" : LblAlignment = sVal
                Case "LblHeadingWidth" : LblHeadingWidth = Val(sVal)
                Case "LblLineHeight" : LblLineHeight = Val(sVal)
                Case "LblConvertPrice" : LblConvertPrice = Val(sVal)
                Case "LblEject" : LblEject = sVal
                Case "LblLineSpaces" : LblLineSpaces = Val(sVal)
                Case "LinesPerLabel" : LinesPerLabel = Val(sVal)
                Case "LabelsPerItem" : LabelsPerItem = Val(sVal)
                Case "LabelLineDetail1" : LabelLineDetail1 = sVal
                Case "LabelLineDetail2" : LabelLineDetail2 = sVal
                Case "LabelLineDetail3" : LabelLineDetail3 = sVal
                Case "LabelLineDetail4" : LabelLineDetail4 = sVal
                Case "LabelLineDetail5" : LabelLineDetail5 = sVal
                Case "LabelLineDetail6" : LabelLineDetail6 = sVal
                Case "LabelText1" : LabelText1 = sVal
                Case "LabelText2" : LabelText2 = sVal
                Case "LabelBarCodeSource" : LabelBarCodeSource = sVal
                Case "LabelPriceInclusive" : LabelPriceInclusive = Val(sVal)
                Case "LabelXLColumnWidth" : LabelXLColumnWidth = Val(sVal)
                Case "LabelXLRowHeight" : LabelXLRowHeight = Val(sVal)
                Case "LabelXLRowIncrement" : LabelXLRowIncrement = Val(sVal)
                Case "LabelXLLineIncrement" : LabelXLLineIncrement = Val(sVal)
            End Select
        Loop
    End Sub

    ''' <summary>
    ''' Writes the default settings into a new label file (open as number 1).
    ''' </summary>
    Sub PrintNewLabelSettingLines()
        InitialiseLabelSettings()
        PrintLabelSettingLines()
    End Sub

    Sub WriteLabelFile1()
        WriteLabelFile(1)
    End Sub

    Sub WriteLabelFile2()
        WriteLabelFile(2)
    End Sub

    Sub WriteLabelFile3()
        WriteLabelFile(3)
    End Sub

    Sub WriteLabelFile4()
        WriteLabelFile(4)
    End Sub

    ''' <summary>
    ''' Rewrites LabelSettingsN.Txt with the settings now in memory.
    ''' </summary>
    Private Sub WriteLabelFile(ByVal FileNbr As Short)
        FileOpen(1, FixPath(ProgramDataFolder) + "LabelSettings" & CStr(FileNbr) & ".Txt", OpenMode.Output)
        PrintLabelSettingLines()
        FileClose(1)
    End Sub

    ''' <summary>
    ''' One Key=Value line for each key ReadLabelSettingLines reads. Str writes the Single values
    ''' with a "." decimal point, which Val reads back.
    ''' </summary>
    Private Sub PrintLabelSettingLines()
        PrintLine(1, "LabelFormatName=" & LabelFormatName)
        PrintLine(1, "LblsPerRow=" & CStr(LblsPerRow))
        PrintLine(1, "LblsPerCol=" & CStr(LblsPerCol))
        PrintLine(1, "LblFontSize=" & CStr(LblFontSize))
        PrintLine(1, "LblFontBold=" & CStr(LblFontBold))
        PrintLine(1, "LblNameTab=" & CStr(LblNameTab))
        PrintLine(1, "LblCodeGap=" & CStr(LblCodeGap))
        PrintLine(1, "LblNameGap=" & CStr(LblNameGap))
        PrintLine(1, "LblTopMargin=" & LTrim(Str(LblTopMargin)))
        PrintLine(1, "LblLeftMargin=" & LTrim(Str(LblLeftMargin)))
        PrintLine(1, "LblHeight=" & LTrim(Str(LblHeight)))
        PrintLine(1, "LblWidth=" & LTrim(Str(LblWidth)))
        PrintLine(1, "LblAlignment=" & LblAlignment)
        PrintLine(1, "LblHeadingWidth=" & LTrim(Str(LblHeadingWidth)))
        PrintLine(1, "LblLineHeight=" & LTrim(Str(LblLineHeight)))
        PrintLine(1, "LblConvertPrice=" & CStr(LblConvertPrice))
        PrintLine(1, "LblEject=" & LblEject)
        PrintLine(1, "LblLineSpaces=" & CStr(LblLineSpaces))
        PrintLine(1, "LinesPerLabel=" & CStr(LinesPerLabel))
        PrintLine(1, "LabelsPerItem=" & CStr(LabelsPerItem))
        PrintLine(1, "LabelLineDetail1=" & LabelLineDetail1)
        PrintLine(1, "LabelLineDetail2=" & LabelLineDetail2)
        PrintLine(1, "LabelLineDetail3=" & LabelLineDetail3)
        PrintLine(1, "LabelLineDetail4=" & LabelLineDetail4)
        PrintLine(1, "LabelLineDetail5=" & LabelLineDetail5)
        PrintLine(1, "LabelLineDetail6=" & LabelLineDetail6)
        PrintLine(1, "LabelText1=" & LabelText1)
        PrintLine(1, "LabelText2=" & LabelText2)
        PrintLine(1, "LabelBarCodeSource=" & LabelBarCodeSource)
        PrintLine(1, "LabelPriceInclusive=" & CStr(LabelPriceInclusive))
        PrintLine(1, "LabelXLColumnWidth=" & LTrim(Str(LabelXLColumnWidth)))
        PrintLine(1, "LabelXLRowHeight=" & LTrim(Str(LabelXLRowHeight)))
        PrintLine(1, "LabelXLRowIncrement=" & CStr(LabelXLRowIncrement))
        PrintLine(1, "LabelXLLineIncrement=" & CStr(LabelXLLineIncrement))
    End Sub

End Module
