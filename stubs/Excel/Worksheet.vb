' Stand-in for the Excel program's automation interface (backed by ClosedXML): a worksheet, its
' page setup and its vertical page breaks.

Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet

        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxCol As Integer = 16384

        Friend ReadOnly Book As Workbook
        Friend ReadOnly WS As IXLWorksheet
        ' Top-left cell of the selection, where Window.FreezePanes freezes.
        Friend SelRow As Integer = 1
        Friend SelCol As Integer = 1
        Private ReadOnly _PageSetup As PageSetup

        Friend Sub New(book As Workbook, ws As IXLWorksheet)
            Me.Book = book
            Me.WS = ws
            _PageSetup = New PageSetup(ws)
        End Sub

        Public Property Name As String
            Get
                Return WS.Name
            End Get
            Set(value As String)
                WS.Name = value
            End Set
        End Property

        ''' <summary>All cells; Cells(row, column) picks one, the column as a number or letters ("A").</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, RangeKind.Cells)
            End Get
        End Property

        ''' <summary>Rows("5:200") or Rows(5).</summary>
        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, RangeKind.Rows)
            End Get
        End Property

        ''' <summary>Columns("D:D"), Columns("D") or Columns(4).</summary>
        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRow, MaxCol, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>Range("A1:C3"), Range("A1", "Z200") or Range(Cells(..), Cells(..)): the box spanning both.</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim a = Excel.Range.Resolve(Me, Cell1)
                If Cell2 Is Nothing Then Return a
                Dim b = Excel.Range.Resolve(Me, Cell2)
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _PageSetup
            End Get
        End Property

        Public ReadOnly Property VPageBreaks As VPageBreaks
            Get
                Return New VPageBreaks(WS)
            End Get
        End Property

        ''' <summary>Makes this the active sheet of its workbook, and the workbook the active one.</summary>
        Public Sub Activate()
            Book.ActiveSheet = Me
            Book.App.ActiveBook = Book
        End Sub

        Public Sub ResetAllPageBreaks()
            WS.PageSetup.ColumnBreaks.Clear()
            WS.PageSetup.RowBreaks.Clear()
        End Sub

    End Class

    ''' <summary>
    ''' Print scaling as Excel keeps it: Zoom is a percentage, or False to fit the sheet to
    ''' FitToPagesWide by FitToPagesTall pages (False there: as many as needed).
    ''' </summary>
    Public Class PageSetup

        Private ReadOnly WS As IXLWorksheet
        Private _Zoom As Object
        Private _Wide As Object = 1
        Private _Tall As Object = 1

        Friend Sub New(ws As IXLWorksheet)
            Me.WS = ws
            Dim p = ws.PageSetup
            If p.PagesWide > 0 OrElse p.PagesTall > 0 Then
                _Zoom = False
                _Wide = If(p.PagesWide > 0, CObj(p.PagesWide), False)
                _Tall = If(p.PagesTall > 0, CObj(p.PagesTall), False)
            Else
                _Zoom = If(p.Scale > 0, p.Scale, 100)
            End If
        End Sub

        Public Property Orientation As XlPageOrientation
            Get
                Return If(WS.PageSetup.PageOrientation = ClosedXML.Excel.XLPageOrientation.Landscape, XlPageOrientation.xlLandscape, XlPageOrientation.xlPortrait)
            End Get
            Set(value As XlPageOrientation)
                WS.PageSetup.PageOrientation = If(value = XlPageOrientation.xlLandscape, ClosedXML.Excel.XLPageOrientation.Landscape, ClosedXML.Excel.XLPageOrientation.Portrait)
            End Set
        End Property

        Public Property Zoom As Object
            Get
                Return _Zoom
            End Get
            Set(value As Object)
                _Zoom = value
                Apply()
            End Set
        End Property

        Public Property FitToPagesWide As Object
            Get
                Return _Wide
            End Get
            Set(value As Object)
                _Wide = value
                Apply()
            End Set
        End Property

        Public Property FitToPagesTall As Object
            Get
                Return _Tall
            End Get
            Set(value As Object)
                _Tall = value
                Apply()
            End Set
        End Property

        Private Shared Function Pages(v As Object) As Integer
            If TypeOf v Is Boolean Then Return 0
            Return CInt(v)
        End Function

        Private Sub Apply()
            If TypeOf _Zoom Is Boolean Then
                If Not CBool(_Zoom) Then WS.PageSetup.FitToPages(Pages(_Wide), Pages(_Tall))
            Else
                WS.PageSetup.AdjustTo(CInt(_Zoom))
            End If
        End Sub

    End Class

    Public Class VPageBreaks

        Private ReadOnly WS As IXLWorksheet

        Friend Sub New(ws As IXLWorksheet)
            Me.WS = ws
        End Sub

        ''' <summary>A page break left of the column of Before.</summary>
        Public Sub Add(Before As Range)
            If Before.C1 > 1 Then WS.PageSetup.AddVerticalPageBreak(Before.C1 - 1)
        End Sub

    End Class

End Namespace
