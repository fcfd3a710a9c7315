' Stands in for Excel's workbooks and worksheets (Microsoft.Office.Interop.Excel). A workbook is an EPPlus package:
' SaveAs writes it as a real .xlsx file. There is no printer: PrintOut and PrintPreview do nothing, and
' ExportAsFixedFormat writes the sheets' cell text as plain lines of a simple PDF file. Shapes.AddPicture puts a
' picture file into the sheet's drawings, so the saved workbook holds it.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Unlike Excel, which asks whether to save a changed workbook, Close here never asks and drops
    ''' every change not already written by SaveAs; it also takes none of Excel's SaveChanges or
    ''' Filename arguments.
    ''' </summary>
    Public Class Workbook
        Private ReadOnly App As Application
        Friend ReadOnly Package As ExcelPackage
        Private ReadOnly SheetList As Sheets
        Friend ActiveSheet As Worksheet

        Friend Sub New(App As Application, Package As ExcelPackage)
            Me.App = App
            Me.Package = Package
            SheetList = New Sheets(Me)
            For Each WS In Package.Workbook.Worksheets
                SheetList.Held.Add(New Worksheet(Me, WS))
            Next
            ActiveSheet = SheetList.Held(0)
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return SheetList
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return SheetList
            End Get
        End Property

        Public Sub SaveAs(Filename As Object)
            Package.Workbook.Calculate()
            Package.SaveAs(New FileInfo(CStr(Filename)))
        End Sub

        Public Sub Close()
            App.Workbooks.Held.Remove(Me)
            If App.ActiveWorkbook Is Me Then App.ActiveWorkbook = App.Workbooks.Held.LastOrDefault()
            Package.Dispose()
        End Sub

        Public Sub PrintOut()
        End Sub

        Public Sub PrintPreview()
        End Sub

        ''' <summary>
        ''' Type is ignored and a PDF is always written, where Excel writes XPS for xlTypeXPS; and
        ''' when any sheet is landscape, every page comes out landscape, while Excel lays out each
        ''' sheet by its own page setup.
        ''' </summary>
        Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Optional Filename As Object = Nothing)
            Dim Wide = SheetList.Held.Any(Function(S) S.WS.PrinterSettings.Orientation = eOrientation.Landscape)
            Dim W = If(Wide, 842, 595), H = If(Wide, 595, 842), PerPage = (H - 72) \ 10
            ' Each sheet starts a page; its rows are lines of cell texts padded to the column widths.
            Dim Pages As New List(Of List(Of String))
            For Each S In SheetList.Held
                If S.WS.Dimension Is Nothing Then Continue For
                Dim Lines As New List(Of String)
                For R = 1 To S.WS.Dimension.End.Row
                    Dim Line = ""
                    For C = 1 To S.WS.Dimension.End.Column
                        Line &= S.WS.Cells(R, C).Text.PadRight(CInt(S.WS.Column(C).Width)) & " "
                    Next
                    Lines.Add(Line.TrimEnd())
                Next
                Dim Used = Lines.FindLastIndex(Function(L) L <> "") + 1
                For I = 0 To Math.Max(Used, 1) - 1 Step PerPage
                    Pages.Add(Lines.Skip(I).Take(Math.Min(PerPage, Used - I)).ToList())
                Next
            Next
            If Pages.Count = 0 Then Pages.Add(New List(Of String))
            Dim Objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", "",
                "<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>"}
            Dim Kids As New List(Of String)
            For Each Page In Pages
                Dim Content = "BT /F1 8 Tf 10 TL 36 " & (H - 44) & " Td" & vbLf
                For Each L In Page
                    Content &= "(" & L.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") Tj T*" & vbLf
                Next
                Content &= "ET"
                Kids.Add(Objs.Count + 1 & " 0 R")
                Objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & W & " " & H & "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & Objs.Count + 2 & " 0 R >>")
                Objs.Add("<< /Length " & Content.Length & " >>" & vbLf & "stream" & vbLf & Content & vbLf & "endstream")
            Next
            Objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", Kids) & "] /Count " & Kids.Count & " >>"
            Dim Pdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim Xref = "xref" & vbLf & "0 " & Objs.Count + 1 & vbLf & "0000000000 65535 f " & vbLf
            For I = 0 To Objs.Count - 1
                Xref &= Pdf.Length.ToString("D10") & " 00000 n " & vbLf
                Pdf.Append(I + 1 & " 0 obj" & vbLf & Objs(I) & vbLf & "endobj" & vbLf)
            Next
            Dim XrefAt = Pdf.Length
            Pdf.Append(Xref & "trailer << /Size " & Objs.Count + 1 & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & XrefAt & vbLf & "%%EOF" & vbLf)
            File.WriteAllBytes(CStr(Filename), Text.Encoding.GetEncoding(28591).GetBytes(Pdf.ToString()))
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly WB As Workbook
        Friend ReadOnly Held As New List(Of Worksheet)

        Friend Sub New(WB As Workbook)
            Me.WB = WB
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then Return Held.First(Function(S) String.Equals(S.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return Held(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Held.Count
            End Get
        End Property

        ' As in Excel, the new sheet goes before Before, after After, or else before the active sheet, and becomes active.
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing) As Object
            Dim N = Held.Count + 1
            Do While Held.Any(Function(S) String.Equals(S.Name, "Sheet" & N, StringComparison.OrdinalIgnoreCase))
                N += 1
            Loop
            Dim Sheet As New Worksheet(WB, WB.Package.Workbook.Worksheets.Add("Sheet" & N))
            Dim Target As Worksheet = If(After, If(Before, WB.ActiveSheet))
            If After IsNot Nothing Then
                WB.Package.Workbook.Worksheets.MoveAfter(Sheet.Name, Target.Name)
                Held.Insert(Held.IndexOf(Target) + 1, Sheet)
            Else
                WB.Package.Workbook.Worksheets.MoveBefore(Sheet.Name, Target.Name)
                Held.Insert(Held.IndexOf(Target), Sheet)
            End If
            Sheet.Activate()
            Return Sheet
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly WB As Workbook
        Friend ReadOnly WS As ExcelWorksheet
        Friend SelRow As Integer = 1, SelCol As Integer = 1
        Friend ReadOnly BreakRows As New List(Of Integer), BreakCols As New List(Of Integer)

        Friend Sub New(WB As Workbook, WS As ExcelWorksheet)
            Me.WB = WB
            Me.WS = WS
        End Sub

        Public Property Name As String
            Get
                Return WS.Name
            End Get
            Set(value As String)
                WS.Name = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, ExcelPackage.MaxRows, ExcelPackage.MaxColumns)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells
            End Get
        End Property

        Public Function Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Return Cells.Span(Cell1, Cell2)
        End Function

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return New PageSetup(WS.PrinterSettings)
            End Get
        End Property

        Public ReadOnly Property HPageBreaks As HPageBreaks
            Get
                Return New HPageBreaks(Me)
            End Get
        End Property

        Public ReadOnly Property VPageBreaks As VPageBreaks
            Get
                Return New VPageBreaks(Me)
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return New Shapes(Me)
            End Get
        End Property

        ''' <summary>
        ''' Only breaks added through this worksheet's HPageBreaks and VPageBreaks are cleared, so
        ''' breaks already in a loaded file stay; Excel resets every manual break on the sheet.
        ''' </summary>
        Public Sub ResetAllPageBreaks()
            For Each R In BreakRows
                WS.Row(R).PageBreak = False
            Next
            For Each C In BreakCols
                WS.Column(C).PageBreak = False
            Next
            BreakRows.Clear()
            BreakCols.Clear()
        End Sub

        Public Sub Activate()
            WB.ActiveSheet = Me
            For Each Other In WB.Package.Workbook.Worksheets
                Other.View.TabSelected = False
            Next
            WS.View.TabSelectedMulti = True
            WB.Package.Workbook.View.ActiveTab = WB.Worksheets.Held.IndexOf(Me)
        End Sub
    End Class

    Public Class PageSetup
        Private ReadOnly PS As ExcelPrinterSettings

        Friend Sub New(PS As ExcelPrinterSettings)
            Me.PS = PS
        End Sub

        ''' <summary>
        ''' These PageSetup properties can only be set here, whereas in Excel they can also be read.
        ''' </summary>
        Public WriteOnly Property Orientation As XlPageOrientation
            Set(value As XlPageOrientation)
                PS.Orientation = If(value = XlPageOrientation.xlLandscape, eOrientation.Landscape, eOrientation.Portrait)
            End Set
        End Property

        ' False (0) leaves the count of pages free.
        Public WriteOnly Property FitToPagesTall As Object
            Set(value As Object)
                PS.FitToHeight = CInt(value)
            End Set
        End Property

        Public WriteOnly Property FitToPagesWide As Object
            Set(value As Object)
                PS.FitToWidth = CInt(value)
            End Set
        End Property

        ' False scales the sheet by FitToPagesTall/Wide; a number is a percentage.
        Public WriteOnly Property Zoom As Object
            Set(value As Object)
                PS.FitToPage = TypeOf value Is Boolean AndAlso Not CBool(value)
                If Not PS.FitToPage Then PS.Scale = CInt(value)
            End Set
        End Property

        ' Excel's margins are in points, EPPlus's in inches.
        Public WriteOnly Property BottomMargin As Object
            Set(value As Object)
                PS.BottomMargin = CDec(value) / 72
            End Set
        End Property
    End Class

    ' A break goes above the row (or left of the column) of the cell Before.
    Public Class HPageBreaks
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(Sheet As Worksheet)
            Me.Sheet = Sheet
        End Sub

        Public Sub Add(Before As Object)
            Dim R = CType(Before, Range).Row - 1
            Sheet.WS.Row(R).PageBreak = True
            Sheet.BreakRows.Add(R)
        End Sub
    End Class

    Public Class VPageBreaks
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(Sheet As Worksheet)
            Me.Sheet = Sheet
        End Sub

        Public Sub Add(Before As Object)
            Dim C = CType(Before, Range).Column - 1
            Sheet.WS.Column(C).PageBreak = True
            Sheet.BreakCols.Add(C)
        End Sub
    End Class

    Public Class Shapes
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(Sheet As Worksheet)
            Me.Sheet = Sheet
        End Sub

        ' The picture is always saved in the workbook; Left, Top, Width and Height are in points (a point is 4/3 pixel).
        Public Sub AddPicture(Filename As String, LinkToFile As Object, SaveWithDocument As Object, Left As Single, Top As Single, Width As Single, Height As Single)
            ' Excel keeps the picture's own size when Width or Height is -1; this stub passes -1
            ' on, scaled to -1 pixel.
            Dim Pic = Sheet.WS.Drawings.AddPicture("Picture " & Sheet.WS.Drawings.Count + 1, New FileInfo(Filename))
            Pic.SetPosition(CInt(Top * 4 / 3), CInt(Left * 4 / 3))
            Pic.SetSize(CInt(Width * 4 / 3), CInt(Height * 4 / 3))
        End Sub
    End Class

End Namespace
