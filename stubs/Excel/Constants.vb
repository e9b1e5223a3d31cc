' Stand-in for the Excel program's automation interface (backed by ClosedXML): the constants
' and enumerations the program passes to it, with Excel's own values.

Namespace Microsoft.Office.Interop.Excel

    Public Enum Constants
        xlCenter = -4108
        xlLeft = -4131
        xlRight = -4152
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBordersIndex
        xlEdgeBottom = 9
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlCellType
        xlCellTypeLastCell = 11
    End Enum

    Public Enum XlFixedFormatType
        xlTypePDF = 0
        xlTypeXPS = 1
    End Enum

End Namespace

' The program only imports the Office core namespace; this keeps that import resolvable.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoFalse = 0
        msoTrue = -1
    End Enum

End Namespace
