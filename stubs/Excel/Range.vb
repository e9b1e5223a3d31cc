' Stand-in for the Excel program's automation interface (backed by ClosedXML): a range of cells
' with its value, font, fill, borders, number format, alignment and column width.

Namespace Microsoft.Office.Interop.Excel

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    ''' <summary>A box of cells R1:C1 to R2:C2 on one sheet. Whole rows or columns span the sheet's full width or height.</summary>
    Public Class Range

        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        ' Rows and Columns index by row or column; every other range by cell.
        Private ReadOnly Kind As RangeKind

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As RangeKind = RangeKind.Cells)
            Me.Sheet = sheet
            Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
            Me.Kind = kind
        End Sub

        Private ReadOnly Property WS As IXLWorksheet
            Get
                Return Sheet.WS
            End Get
        End Property

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = Worksheet.MaxCol
            End Get
        End Property

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return R1 = 1 AndAlso R2 = Worksheet.MaxRow
            End Get
        End Property

        Private ReadOnly Property XL As IXLRange
            Get
                Return WS.Range(R1, C1, R2, C2)
            End Get
        End Property

        ''' <summary>The style to change: whole rows and columns keep theirs on the row or column, as Excel does.</summary>
        Friend Function StyleToSet() As IXLStyle
            If WholeRows AndAlso WholeColumns Then Return WS.Style
            If WholeRows Then Return WS.Rows(R1, R2).Style
            If WholeColumns Then Return WS.Columns(C1, C2).Style
            Return XL.Style
        End Function

        ''' <summary>Properties read back come from the top-left cell.</summary>
        Friend Function FirstStyle() As IXLStyle
            Return WS.Cell(R1, C1).Style
        End Function

        ''' <summary>
        ''' Cells(row, column) with the column as a number or letters, Rows("5:200") / Rows(5),
        ''' Columns("D:D") / Columns(4); indexes count from the range's top-left.
        ''' </summary>
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                If Kind = RangeKind.Rows Then
                    If TypeOf RowIndex Is String AndAlso Not IsNumeric(RowIndex) Then
                        Dim a = Resolve(Sheet, RowIndex)
                        Return New Range(Sheet, a.R1, 1, a.R2, Worksheet.MaxCol)
                    End If
                    Dim r = R1 + CInt(RowIndex) - 1
                    Return New Range(Sheet, r, 1, r, Worksheet.MaxCol)
                End If
                If Kind = RangeKind.Columns Then
                    If TypeOf RowIndex Is String AndAlso Not IsNumeric(RowIndex) Then
                        Dim s = CStr(RowIndex)
                        If Not s.Contains(":") Then s = s & ":" & s
                        Dim a = Resolve(Sheet, s)
                        Return New Range(Sheet, 1, a.C1, Worksheet.MaxRow, a.C2)
                    End If
                    Dim c = C1 + CInt(RowIndex) - 1
                    Return New Range(Sheet, 1, c, Worksheet.MaxRow, c)
                End If
                If ColumnIndex Is Nothing Then
                    ' The n-th cell, counted along the rows.
                    Dim n = CInt(RowIndex) - 1
                    Dim w = C2 - C1 + 1
                    Return New Range(Sheet, R1 + n \ w, C1 + n Mod w, R1 + n \ w, C1 + n Mod w)
                End If
                Dim row = R1 + CInt(RowIndex) - 1
                Dim col = C1 + ColumnNumber(ColumnIndex) - 1
                Return New Range(Sheet, row, col, row, col)
            End Get
        End Property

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

        ''' <summary>
        ''' Read: Nothing for a blank cell, else a Double, String, Date or Boolean (a 1-based
        ''' two-dimensional array for several cells). Written: every cell of the range takes the
        ''' value as Excel takes typed input (see Store).
        ''' </summary>
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return Fetch(WS.Cell(R1, C1))
                Dim a = Array.CreateInstance(GetType(Object), {R2 - R1 + 1, C2 - C1 + 1}, {1, 1})
                For r = R1 To R2
                    For c = C1 To C2
                        a.SetValue(Fetch(WS.Cell(r, c)), r - R1 + 1, c - C1 + 1)
                    Next
                Next
                Return a
            End Get
            Set(value As Object)
                For r = R1 To R2
                    For c = C1 To C2
                        Store(WS.Cell(r, c), value)
                    Next
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public Property NumberFormat As Object
            Get
                Dim f = FirstStyle().NumberFormat
                If f.Format <> "" Then Return f.Format
                Return If(f.NumberFormatId = 0, "General", CObj(f.NumberFormatId))
            End Get
            Set(value As Object)
                If CStr(value).Equals("General", StringComparison.OrdinalIgnoreCase) Then
                    StyleToSet().NumberFormat.NumberFormatId = 0
                Else
                    StyleToSet().NumberFormat.Format = CStr(value)
                End If
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Select Case FirstStyle().Alignment.Horizontal
                    Case XLAlignmentHorizontalValues.Center : Return Constants.xlCenter
                    Case XLAlignmentHorizontalValues.Left : Return Constants.xlLeft
                    Case XLAlignmentHorizontalValues.Right : Return Constants.xlRight
                    Case Else : Return 1 ' xlGeneral
                End Select
            End Get
            Set(value As Object)
                Dim h As XLAlignmentHorizontalValues
                Select Case CInt(value)
                    Case Constants.xlCenter : h = XLAlignmentHorizontalValues.Center
                    Case Constants.xlLeft : h = XLAlignmentHorizontalValues.Left
                    Case Constants.xlRight : h = XLAlignmentHorizontalValues.Right
                    Case Else : h = XLAlignmentHorizontalValues.General
                End Select
                StyleToSet().Alignment.Horizontal = h
            End Set
        End Property

        ''' <summary>Width of the range's columns, in characters: set on each whole column.</summary>
        Public Property ColumnWidth As Object
            Get
                Return WS.Column(C1).Width
            End Get
            Set(value As Object)
                WS.Columns(C1, C2).Width = CDbl(value)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return FirstStyle().Alignment.WrapText
            End Get
            Set(value As Object)
                StyleToSet().Alignment.WrapText = CBool(value)
            End Set
        End Property

        Public Property MergeCells As Object
            Get
                Return WS.Cell(R1, C1).IsMerged()
            End Get
            Set(value As Object)
                If CBool(value) Then XL.Merge() Else XL.Unmerge()
            End Set
        End Property

        ''' <summary>Whole rows move the rows below up, whole columns move those to the right left; other cells shift up.</summary>
        Public Sub Delete(Optional Shift As Object = Nothing)
            If WholeRows Then
                WS.Rows(R1, R2).Delete()
            ElseIf WholeColumns Then
                WS.Columns(C1, C2).Delete()
            ElseIf Shift IsNot Nothing AndAlso CInt(Shift) = -4159 Then ' xlShiftToLeft
                XL.Delete(XLShiftDeletedCells.ShiftCellsLeft)
            Else
                XL.Delete(XLShiftDeletedCells.ShiftCellsUp)
            End If
        End Sub

        ''' <summary>Selects the range; as in Excel this fails unless its sheet is the active sheet.</summary>
        Public Sub [Select]()
            If Sheet.Book.ActiveSheet IsNot Sheet Then Throw New InvalidOperationException("Select method of Range class failed")
            Sheet.SelRow = R1
            Sheet.SelCol = C1
        End Sub

        ''' <summary>xlCellTypeLastCell: the cell at the last used row and last used column of the sheet.</summary>
        Public Function SpecialCells(Type As XlCellType, Optional Value As Object = Nothing) As Range
            If Type <> XlCellType.xlCellTypeLastCell Then Throw New NotSupportedException("SpecialCells " & Type.ToString())
            Dim lr = WS.LastRowUsed(XLCellsUsedOptions.All)
            Dim lc = WS.LastColumnUsed(XLCellsUsedOptions.All)
            Dim r = If(lr Is Nothing, 1, lr.RowNumber())
            Dim c = If(lc Is Nothing, 1, lc.ColumnNumber())
            Return New Range(Sheet, r, c, r, c)
        End Function

        ' ---- addresses ----

        ''' <summary>Column number from a number or from letters ("A" = 1, "AB" = 28).</summary>
        Friend Shared Function ColumnNumber(col As Object) As Integer
            If Not TypeOf col Is String OrElse IsNumeric(col) Then Return CInt(col)
            Dim n = 0
            For Each ch In CStr(col).Trim().ToUpperInvariant()
                n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return n
        End Function

        ''' <summary>A Range as is, or an address: "A1", "$A$1", "A1:C3", "A:C" (columns), "5:200" (rows).</summary>
        Friend Shared Function Resolve(sheet As Worksheet, cell As Object) As Range
            If TypeOf cell Is Range Then Return CType(cell, Range)
            Dim parts = CStr(cell).Replace("$", "").Split(":"c)
            Dim rows(1), cols(1) As Integer
            For i = 0 To 1
                Dim p = parts(Math.Min(i, parts.Length - 1)).Trim().ToUpperInvariant()
                Dim k = 0
                Do While k < p.Length AndAlso Char.IsLetter(p(k))
                    k += 1
                Loop
                cols(i) = If(k = 0, 0, ColumnNumber(p.Substring(0, k)))
                rows(i) = If(k = p.Length, 0, CInt(p.Substring(k)))
            Next
            If cols(0) = 0 Then cols(0) = 1 : cols(1) = Worksheet.MaxCol
            If rows(0) = 0 Then rows(0) = 1 : rows(1) = Worksheet.MaxRow
            Return New Range(sheet, Math.Min(rows(0), rows(1)), Math.Min(cols(0), cols(1)), Math.Max(rows(0), rows(1)), Math.Max(cols(0), cols(1)))
        End Function

        ' ---- values ----

        Friend Shared Function Fetch(cell As IXLCell) As Object
            Dim v As XLCellValue
            Try
                v = cell.Value
            Catch ex As Exception
                Return Nothing ' a formula ClosedXML cannot work out
            End Try
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.[Boolean] : Return v.GetBoolean()
                Case XLDataType.Number : Return v.GetNumber()
                Case XLDataType.Text : Return v.GetText()
                Case XLDataType.DateTime : Return v.GetDateTime()
                Case XLDataType.TimeSpan : Return v.GetTimeSpan().TotalDays
                Case Else : Return v.ToString()
            End Select
        End Function

        ''' <summary>
        ''' As Excel takes a value: Nothing or "" empties the cell; numbers, dates and booleans are
        ''' kept as such; text starting with "'" is kept as text (without the "'"), text starting with
        ''' "=" is a formula, and text that reads as a number (with $, thousands separators, brackets
        ''' or %) or as a date becomes one.
        ''' </summary>
        Friend Shared Sub Store(cell As IXLCell, value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                cell.Clear(XLClearOptions.Contents)
                Return
            End If
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Boolean : cell.Value = CBool(value) : Return
                Case TypeCode.DateTime : cell.Value = CDate(value) : SetFormatIfGeneral(cell, Nothing) : Return
                Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    cell.Value = CDbl(value) : Return
            End Select
            Dim s = value.ToString()
            If s = "" Then
                cell.Clear(XLClearOptions.Contents)
            ElseIf s.StartsWith("'") Then
                cell.Value = s.Substring(1)
                cell.Style.IncludeQuotePrefix = True
            ElseIf s.Length > 1 AndAlso s.StartsWith("=") Then
                cell.FormulaA1 = s.Substring(1)
            Else
                Dim d As Double, fmt As String = Nothing, dt As Date
                If ReadNumber(s, d, fmt) Then
                    cell.Value = d
                    If fmt IsNot Nothing Then SetFormatIfGeneral(cell, fmt)
                ElseIf Text.RegularExpressions.Regex.IsMatch(s.Trim(), "^\d{1,4}[/.-]\d{1,2}[/.-]\d{1,4}$") AndAlso
                       Date.TryParse(s.Trim(), CultureInfo.CurrentCulture, DateTimeStyles.None, dt) Then
                    cell.Value = dt
                    SetFormatIfGeneral(cell, Nothing)
                Else
                    cell.Value = s
                End If
            End If
        End Sub

        ''' <summary>Excel formats a typed-in date or styled number only when the cell is still General.</summary>
        Private Shared Sub SetFormatIfGeneral(cell As IXLCell, fmt As String)
            Dim nf = cell.Style.NumberFormat
            If nf.Format <> "" OrElse nf.NumberFormatId <> 0 Then Return
            If fmt Is Nothing Then nf.NumberFormatId = 14 Else nf.Format = fmt
        End Sub

        ''' <summary>Reads "  1,234.50", "($1,234)", "-$5", "25%" as Excel would, with the format it would give.</summary>
        Private Shared Function ReadNumber(s As String, ByRef d As Double, ByRef fmt As String) As Boolean
            Dim nf = CultureInfo.CurrentCulture.NumberFormat
            Dim t = s.Trim()
            Dim paren = False, neg = False, cur = False, pct = False
            If t.Length > 2 AndAlso t.StartsWith("(") AndAlso t.EndsWith(")") Then paren = True : t = t.Substring(1, t.Length - 2).Trim()
            If t.StartsWith("-") OrElse t.StartsWith("+") Then neg = t.StartsWith("-") : t = t.Substring(1).Trim()
            ' The program writes "$" into its figures whatever the machine's currency symbol is.
            Dim sym = If(nf.CurrencySymbol <> "" AndAlso t.StartsWith(nf.CurrencySymbol), nf.CurrencySymbol, "$")
            If t.StartsWith(sym) Then cur = True : t = t.Substring(sym.Length).Trim()
            If t.EndsWith("%") Then pct = True : t = t.Substring(0, t.Length - 1).Trim()
            If t = "" OrElse Not (Char.IsDigit(t(0)) OrElse t.StartsWith(nf.NumberDecimalSeparator)) Then Return False
            If (paren And neg) OrElse (pct And cur) Then Return False
            If Not Double.TryParse(t, NumberStyles.AllowThousands Or NumberStyles.AllowDecimalPoint Or NumberStyles.AllowExponent, nf, d) Then Return False
            If paren Or neg Then d = -d
            If pct Then d /= 100
            Dim p = t.IndexOf(nf.NumberDecimalSeparator)
            Dim decs = If(p < 0, "", "." & New String("0"c, t.Length - p - 1))
            If pct Then
                fmt = "0" & decs & "%"
            ElseIf cur Then
                Dim f = """" & sym & """#,##0" & decs
                fmt = f & "_);(" & f & ")"
            ElseIf t.Contains(nf.NumberGroupSeparator) OrElse paren Then
                fmt = "#,##0" & decs & "_);(#,##0" & decs & ")"
            End If
            Return True
        End Function

    End Class

    Public Class Font

        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        Public Property Bold As Object
            Get
                Return Rng.FirstStyle().Font.Bold
            End Get
            Set(value As Object)
                Rng.StyleToSet().Font.Bold = CBool(value)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return Rng.FirstStyle().Font.FontSize
            End Get
            Set(value As Object)
                Rng.StyleToSet().Font.FontSize = CDbl(value)
            End Set
        End Property

        ''' <summary>An RGB value as RGB() and ColorTranslator.ToOle give it (red in the low byte).</summary>
        Public Property Color As Object
            Get
                Return OleColor(Rng.FirstStyle().Font.FontColor, 0)
            End Get
            Set(value As Object)
                Rng.StyleToSet().Font.FontColor = FromOle(value)
            End Set
        End Property

        Friend Shared Function FromOle(value As Object) As XLColor
            Dim v = CInt(value)
            Return XLColor.FromArgb(v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
        End Function

        Friend Shared Function OleColor(c As XLColor, automatic As Integer) As Integer
            If c Is Nothing OrElse c.ColorType <> XLColorType.Color Then Return automatic
            Dim k = c.Color
            Return k.R Or (CInt(k.G) << 8) Or (CInt(k.B) << 16)
        End Function

    End Class

    Public Class Interior

        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        ''' <summary>Solid fill in an RGB value (red in the low byte); white when there is none.</summary>
        Public Property Color As Object
            Get
                Return Font.OleColor(Rng.FirstStyle().Fill.BackgroundColor, &HFFFFFF)
            End Get
            Set(value As Object)
                Dim f = Rng.StyleToSet().Fill
                f.PatternType = XLFillPatternValues.Solid
                f.BackgroundColor = Font.FromOle(value)
            End Set
        End Property

    End Class

    Public Class Borders

        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                If Index <> XlBordersIndex.xlEdgeBottom Then Throw New NotSupportedException("Border " & Index.ToString())
                Return New Border(Rng)
            End Get
        End Property

    End Class

    ''' <summary>The bottom edge of a range: the bottom border of each cell of its last row.</summary>
    Public Class Border

        Private ReadOnly Rng As Range

        Friend Sub New(rng As Range)
            Me.Rng = rng
        End Sub

        Public Property LineStyle As Object
            Get
                Select Case Rng.Sheet.WS.Cell(Rng.R2, Rng.C1).Style.Border.BottomBorder
                    Case XLBorderStyleValues.None : Return XlLineStyle.xlLineStyleNone
                    Case XLBorderStyleValues.Double : Return XlLineStyle.xlDouble
                    Case Else : Return XlLineStyle.xlContinuous
                End Select
            End Get
            Set(value As Object)
                Dim b As XLBorderStyleValues
                Select Case CInt(value)
                    Case XlLineStyle.xlContinuous : b = XLBorderStyleValues.Thin
                    Case XlLineStyle.xlDouble : b = XLBorderStyleValues.Double
                    Case Else : b = XLBorderStyleValues.None
                End Select
                Dim edge = New Range(Rng.Sheet, Rng.R2, Rng.C1, Rng.R2, Rng.C2)
                edge.StyleToSet().Border.BottomBorder = b
            End Set
        End Property

    End Class

End Namespace
