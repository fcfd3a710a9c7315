' Stands in for Excel's ranges and their formats (Microsoft.Office.Interop.Excel): a block of cells of a worksheet,
' read and written through the EPPlus cells behind it. As in Excel, the default member Item(row, column) returns
' Object, so what follows Cells(..) is late-bound; a String stored as Value is read as if typed into the cell.

Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer

        Friend Sub New(Sheet As Worksheet, R1 As Integer, C1 As Integer, R2 As Integer, C2 As Integer)
            Me.Sheet = Sheet
            Me.R1 = R1 : Me.C1 = C1 : Me.R2 = R2 : Me.C2 = C2
        End Sub

        Private ReadOnly Property XL As ExcelRange
            Get
                Return Sheet.WS.Cells(R1, C1, R2, C2)
            End Get
        End Property

        ' Item(row, column) is the cell counted from this range's top left; Item("A:C") or Item("B5") is that address.
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                ' A lone numeric index is read here as that whole row of the sheet, whereas
                ' Excel's one-argument Item gives the nth cell of the range, counted across its
                ' rows.
                If ColumnIndex Is Nothing Then Return Span(RowIndex, Nothing)
                Dim R = R1 + CInt(RowIndex) - 1, C = C1 + ColumnNumber(ColumnIndex) - 1
                Return New Range(Sheet, R, C, R, C)
            End Get
            Set(value As Object)
                CType(Item(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        ' The block that covers Cell1 and Cell2, each a Range or an address such as "A1", "A1:H1", "A:C".
        Friend Function Span(Cell1 As Object, Cell2 As Object) As Range
            Dim A = Box(Cell1), B = If(Cell2 Is Nothing, A, Box(Cell2))
            Return New Range(Sheet, Math.Min(A(0), B(0)), Math.Min(A(1), B(1)), Math.Max(A(2), B(2)), Math.Max(A(3), B(3)))
        End Function

        Private Shared Function Box(Cell As Object) As Integer()
            If TypeOf Cell Is Range Then
                Dim X As Range = Cell
                Return {X.R1, X.C1, X.R2, X.C2}
            End If
            Dim Parts = CStr(Cell).Replace("$", "").Trim().ToUpperInvariant().Split(":"c)
            Dim A = Corner(Parts(0), True), B = Corner(Parts(Parts.Length - 1), False)
            Return {A(0), A(1), B(0), B(1)}
        End Function

        ' "B5" is row 5, column 2; "B" alone is all of column B and "5" alone all of row 5.
        Private Shared Function Corner(S As String, First As Boolean) As Integer()
            Dim Letters = New String(S.TakeWhile(AddressOf Char.IsLetter).ToArray())
            Dim Digits = S.Substring(Letters.Length)
            Return {If(Digits = "", If(First, 1, ExcelPackage.MaxRows), CInt(Digits)),
                    If(Letters = "", If(First, 1, ExcelPackage.MaxColumns), ColumnNumber(Letters))}
        End Function

        ' A column is a number or letters: "A" is 1, "AB" is 28.
        Private Shared Function ColumnNumber(Col As Object) As Integer
            If Not TypeOf Col Is String OrElse IsNumeric(Col) Then Return CInt(Col)
            Dim N = 0
            For Each Ch In CStr(Col).Trim().ToUpperInvariant()
                N = N * 26 + AscW(Ch) - 64
            Next
            Return N
        End Function

        Public Property Value As Object
            Get
                If R1 <> R2 OrElse C1 <> C2 Then Return XL.Value
                Dim Cell = XL
                If Cell.Formula <> "" Then Cell.Calculate()
                Dim V = Cell.Value
                ' Excel gives an error value such as #DIV/0! as its error code, &H800A0000 plus the
                ' xlErr number (#DIV/0! is 2007).
                If TypeOf V Is OfficeOpenXml.ExcelErrorValue Then Return &H800A0000 + ErrorNumbers(CType(V, OfficeOpenXml.ExcelErrorValue).Type)
                ' Excel gives a number in a date format as a Date, and every other number as a Double.
                If IsNumeric(V) AndAlso Not TypeOf V Is String AndAlso Not TypeOf V Is Boolean Then
                    If IsDateFormat(Cell.Style.Numberformat.Format) Then Return DateTime.FromOADate(CDbl(V))
                    Return CDbl(V)
                End If
                Return V
            End Get
            Set(value As Object)
                Dim Cell = XL, Format As String = Nothing
                If TypeOf value Is String Then
                    Dim S As String = value, D As Double, T As Date
                    Dim Num = S.Trim().TrimEnd("%"c)
                    If S.Length > 1 AndAlso S.StartsWith("=") Then
                        Cell.Formula = S.Substring(1)
                        Return
                    ElseIf S.StartsWith("'") Then
                        value = S.Substring(1)
                    ElseIf S = "" Then
                        value = Nothing
                    ElseIf Double.TryParse(Num, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, D) Then
                        value = D
                        If Num.Length < S.Trim().Length Then
                            value = D / 100
                            Format = If(Num.Contains(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator), "0.00%", "0%")
                        End If
                    ElseIf S.Any(AddressOf Char.IsDigit) AndAlso (S.Contains("/") OrElse S.Contains("-")) AndAlso Date.TryParse(S, CultureInfo.CurrentCulture, DateTimeStyles.None, T) Then
                        value = T
                    End If
                ElseIf IsNumeric(value) AndAlso Not TypeOf value Is Boolean Then
                    value = CDbl(value)
                End If
                If TypeOf value Is Date Then Format = CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern.Replace("M", "m")
                Cell.Value = value
                If Format IsNot Nothing AndAlso Cell.Style.Numberformat.Format = "General" Then Cell.Style.Numberformat.Format = Format
            End Set
        End Property

        Private Shared ReadOnly ErrorNumbers As New Dictionary(Of OfficeOpenXml.eErrorType, Integer) From {
            {OfficeOpenXml.eErrorType.Null, 2000}, {OfficeOpenXml.eErrorType.Div0, 2007}, {OfficeOpenXml.eErrorType.Value, 2015},
            {OfficeOpenXml.eErrorType.Ref, 2023}, {OfficeOpenXml.eErrorType.Name, 2029}, {OfficeOpenXml.eErrorType.Num, 2036},
            {OfficeOpenXml.eErrorType.NA, 2042}}

        Private Shared Function IsDateFormat(Format As String) As Boolean
            Dim F = Regex.Replace(Format.ToLowerInvariant(), "\[[^\]]*\]|""[^""]*""|\\.", "")
            Return F.IndexOfAny({"d"c, "y"c, "h"c}) >= 0
        End Function

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(XL.Style.Font)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(XL.Style.Fill)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public WriteOnly Property NumberFormat As Object
            Set(value As Object)
                XL.Style.Numberformat.Format = CStr(value)
            End Set
        End Property

        Public WriteOnly Property ColumnWidth As Object
            Set(value As Object)
                For C = C1 To C2
                    Sheet.WS.Column(C).Width = CDbl(value)
                Next
            End Set
        End Property

        Public WriteOnly Property HorizontalAlignment As Object
            Set(value As Object)
                ' Any other value, such as xlJustify or xlGeneral, leaves General alignment here,
                ' where Excel applies the alignment it names.
                Dim Align = Style.ExcelHorizontalAlignment.General
                Select Case CInt(value)
                    Case Constants.xlRight : Align = Style.ExcelHorizontalAlignment.Right
                    Case Constants.xlCenter : Align = Style.ExcelHorizontalAlignment.Center
                    Case Constants.xlLeft : Align = Style.ExcelHorizontalAlignment.Left
                End Select
                XL.Style.HorizontalAlignment = Align
            End Set
        End Property

        Public WriteOnly Property Locked As Object
            Set(value As Object)
                XL.Style.Locked = CBool(value)
            End Set
        End Property

        Public WriteOnly Property MergeCells As Object
            Set(value As Object)
                XL.Merge = CBool(value)
            End Set
        End Property

        ' Only the last cell is asked for: the last used row and the last used column of the sheet.
        Public Function SpecialCells(Type As XlCellType) As Range
            ' Type is not looked at, so every cell type gives this last cell, where Excel returns
            ' the cells of the type asked for.
            Dim D = Sheet.WS.Dimension
            If D Is Nothing Then Return New Range(Sheet, 1, 1, 1, 1)
            Return New Range(Sheet, D.End.Row, D.End.Column, D.End.Row, D.End.Column)
        End Function

        Public Sub [Select]()
            Sheet.SelRow = R1 : Sheet.SelCol = C1
            Sheet.WS.Select(XL.Address)
        End Sub

        ' Called only to switch the drop-down filters on for this row.
        Public Function AutoFilter(Optional Field As Object = Nothing, Optional Criteria1 As Object = Nothing, Optional [Operator] As Object = Nothing,
                                   Optional Criteria2 As Object = Nothing, Optional VisibleDropDown As Object = Nothing) As Object
            ' Field, criteria and operator are ignored, and a repeated call leaves the filters on,
            ' where Excel applies the criteria and an argument-free call on a filtered range
            ' switches the filters off.
            XL.AutoFilter = True
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Bold, Size, Color and Name can only be set in this stub, while Excel's Font also lets them
    ''' be read back.
    ''' </summary>
    Public Class Font
        Private ReadOnly F As Style.ExcelFont

        Friend Sub New(F As Style.ExcelFont)
            Me.F = F
        End Sub

        Public WriteOnly Property Bold As Object
            Set(value As Object)
                F.Bold = CBool(value)
            End Set
        End Property

        Public WriteOnly Property Size As Object
            Set(value As Object)
                F.Size = CSng(value)
            End Set
        End Property

        Public WriteOnly Property Color As Object
            Set(value As Object)
                F.Color.SetColor(ColorTranslator.FromOle(CInt(value)))
            End Set
        End Property

        Public WriteOnly Property Name As Object
            Set(value As Object)
                F.Name = CStr(value)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly Fill As Style.ExcelFill

        Friend Sub New(Fill As Style.ExcelFill)
            Me.Fill = Fill
        End Sub

        Public WriteOnly Property Color As Object
            Set(value As Object)
                Fill.PatternType = Style.ExcelFillStyle.Solid
                Fill.BackgroundColor.SetColor(ColorTranslator.FromOle(CInt(value)))
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly Rng As Range

        Friend Sub New(Rng As Range)
            Me.Rng = Rng
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border(Rng, Index)
            End Get
        End Property
    End Class

    Public Class Border
        Private ReadOnly Rng As Range

        Friend Sub New(Rng As Range, Index As XlBordersIndex)
            Me.Rng = Rng
        End Sub

        ' The one edge asked for, xlEdgeBottom, is the bottom border of the range's last row.
        Public WriteOnly Property LineStyle As Object
            Set(value As Object)
                ' Index is not kept, so any edge draws the range's bottom edge, and any line style
                ' other than xlDouble gives a thin line, so xlLineStyleNone draws a border where
                ' Excel would remove it.
                Dim Edge = Rng.Sheet.WS.Cells(Rng.R2, Rng.C1, Rng.R2, Rng.C2).Style.Border.Bottom
                Edge.Style = If(CInt(value) = XlLineStyle.xlDouble, Style.ExcelBorderStyle.Double, Style.ExcelBorderStyle.Thin)
            End Set
        End Property
    End Class

End Namespace
