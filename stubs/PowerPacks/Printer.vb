' Stands in for the VB6 compatibility Printer of the Visual Basic Power Packs (not to be had here): a plain
' printer device that keeps each page's printed lines in memory and sends nothing to a device. Positions and
' widths are in twips, as on the VB6 printer; the page is A4 with quarter-inch margins.

Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6

    Public Class Printer
        Public FontName As String = "Arial"
        Public CurrentX As Single
        Public DrawWidth As Short = 1
        Private Const FontSize As Single = 10
        Private Const TwipsPerPoint As Single = 20

        ' The pages printed so far; each line is its text, set in by spaces to where CurrentX stood.
        Public ReadOnly Pages As New List(Of List(Of String)) From {New List(Of String)}

        Public ReadOnly Property ScaleWidth As Single
            Get
                Return 11906 - 720
            End Get
        End Property

        ' Prints the items, separated by tabs, as one line at CurrentX; Print() alone gives a blank line.
        Public Sub Print(ParamArray Args() As Object)
            Dim Text = String.Join(vbTab, Array.ConvertAll(Args, Function(A) CStr(A)))
            Pages(Pages.Count - 1).Add(Space(CInt(CurrentX / TextWidth(" "))) & Text)
            CurrentX = 0
        End Sub

        Public Sub NewPage()
            Pages.Add(New List(Of String))
            CurrentX = 0
        End Sub

        Public Function TextWidth(Text As String) As Single
            Using Bmp As New Bitmap(1, 1), G = Graphics.FromImage(Bmp), F As New Font(FontName, FontSize), SF = CType(StringFormat.GenericTypographic.Clone(), StringFormat)
                G.PageUnit = GraphicsUnit.Point
                SF.FormatFlags = SF.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
                Return G.MeasureString(Text, F, New PointF(0, 0), SF).Width * TwipsPerPoint
            End Using
        End Function

        Public Sub Line(X1 As Single, Y1 As Single, X2 As Single, Y2 As Single, Color As Integer, Box As Boolean, Fill As Boolean)
            Pages(Pages.Count - 1).Add("Line (" & X1 & ", " & Y1 & ")-(" & X2 & ", " & Y2 & ")")
        End Sub
    End Class

End Namespace
