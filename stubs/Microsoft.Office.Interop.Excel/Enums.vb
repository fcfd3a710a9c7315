' Stands in for the enums of Excel's interop assembly (Microsoft.Office.Interop.Excel), with Excel's values.

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlRight = -4152
        xlCenter = -4108
        xlLeft = -4131
    End Enum

    Public Enum XlBordersIndex
        xlEdgeBottom = 9
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDouble = -4119
    End Enum

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlFixedFormatType
        xlTypePDF = 0
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

End Namespace
