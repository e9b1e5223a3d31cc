' Stand-in for the Excel program's automation interface (backed by ClosedXML): the program object,
' its open workbooks, a workbook with its sheets and window. Workbooks are real .xlsx files read
' and written by ClosedXML; printing is a no-op, and PDF export writes the sheets' cell text.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>One running "Excel": its own set of open workbooks, as each New Excel.Application is.</summary>
    Public Class Application

        Private ReadOnly _Workbooks As Workbooks
        Friend ActiveBook As Workbook

        Public Sub New()
            _Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _Workbooks
            End Get
        End Property

        ''' <summary>There is no window to show; the flag is only kept.</summary>
        Public Property Visible As Boolean

        ''' <summary>12.0 and above write the .xlsx format, which is all this stand-in writes.</summary>
        Public ReadOnly Property Version As String
            Get
                Return "16.0"
            End Get
        End Property

        ''' <summary>The window of the active workbook; Nothing when no workbook is open.</summary>
        Public ReadOnly Property ActiveWindow As Window
            Get
                If ActiveBook Is Nothing Then Return Nothing
                Return ActiveBook.Window
            End Get
        End Property

        ''' <summary>Closes every workbook without saving.</summary>
        Public Sub Quit()
            For Each wb In _Workbooks.Open_.ToArray()
                wb.Close(False)
            Next
            Visible = False
        End Sub

    End Class

    Public Class Workbooks

        Private ReadOnly App As Application
        Friend ReadOnly Open_ As New List(Of Workbook)

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        ''' <summary>A new workbook with one empty sheet, "Sheet1".</summary>
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            Dim xl As New XLWorkbook()
            xl.Worksheets.Add("Sheet1")
            Return Track(New Workbook(App, xl, ""))
        End Function

        Public Function Open(Filename As String) As Workbook
            ' Read whole into memory: ClosedXML reads parts of the package lazily, and a workbook
            ' opened from a file is often saved back over that same file.
            Dim xl As New XLWorkbook(New IO.MemoryStream(IO.File.ReadAllBytes(Filename)))
            Return Track(New Workbook(App, xl, Filename))
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Open_.Count
            End Get
        End Property

        Private Function Track(wb As Workbook) As Workbook
            Open_.Add(wb)
            App.ActiveBook = wb
            Return wb
        End Function

    End Class

    Public Class Workbook

        Friend ReadOnly App As Application
        Friend XL As XLWorkbook
        Friend FullName As String
        Friend ActiveSheet As Worksheet
        Private ReadOnly Wrappers As New Dictionary(Of IXLWorksheet, Worksheet)
        Private ReadOnly _Sheets As Sheets
        Private ReadOnly _Window As Window

        Friend Sub New(app As Application, xl As XLWorkbook, fullName As String)
            Me.App = app
            Me.XL = xl
            Me.FullName = fullName
            _Sheets = New Sheets(Me)
            _Window = New Window(Me)
            Dim act = xl.Worksheets.FirstOrDefault(Function(s) s.TabActive)
            If act Is Nothing Then act = xl.Worksheets.First()
            ActiveSheet = Wrap(act)
        End Sub

        ''' <summary>The one wrapper of a ClosedXML sheet, so per-sheet state (selection, page setup) is kept.</summary>
        Friend Function Wrap(ws As IXLWorksheet) As Worksheet
            Dim w As Worksheet = Nothing
            If Not Wrappers.TryGetValue(ws, w) Then
                w = New Worksheet(Me, ws)
                Wrappers(ws) = w
            End If
            Return w
        End Function

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _Sheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return _Sheets
            End Get
        End Property

        Public ReadOnly Property Window As Window
            Get
                Return _Window
            End Get
        End Property

        Public Sub SaveAs(Filename As Object)
            For Each s In XL.Worksheets
                s.TabActive = (s Is ActiveSheet.WS)
                s.TabSelected = s.TabActive
            Next
            Using ms As New IO.MemoryStream()
                XL.SaveAs(ms)
                IO.File.WriteAllBytes(CStr(Filename), ms.ToArray())
            End Using
            FullName = CStr(Filename)
        End Sub

        ''' <summary>Closes the workbook; it is written back to its file only when SaveChanges is True.</summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing)
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                SaveAs(If(Filename Is Nothing, FullName, Filename))
            End If
            Dim books = App.Workbooks.Open_
            books.Remove(Me)
            If App.ActiveBook Is Me Then App.ActiveBook = books.LastOrDefault()
            If XL IsNot Nothing Then XL.Dispose()
            XL = Nothing
        End Sub

        ''' <summary>Writes every sheet's cell text to a PDF file.</summary>
        Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Optional Filename As Object = Nothing)
            If Type <> XlFixedFormatType.xlTypePDF Then Throw New NotSupportedException("Only PDF export is available.")
            If Filename Is Nothing Then Filename = IO.Path.ChangeExtension(FullName, ".pdf")
            PdfWriter.Write(CStr(Filename), XL)
        End Sub

        ''' <summary>There is no printer: nothing is printed.</summary>
        Public Sub PrintOut()
        End Sub

        ''' <summary>There is no print preview window: nothing is shown.</summary>
        Public Sub PrintPreview()
        End Sub

    End Class

    ''' <summary>The sheets of a workbook, by position (1-based) or by name.</summary>
    Public Class Sheets

        Private ReadOnly Book As Workbook

        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                Dim ws As IXLWorksheet = Nothing
                If TypeOf Index Is String Then
                    Book.XL.Worksheets.TryGetWorksheet(CStr(Index), ws)
                ElseIf CInt(Index) >= 1 AndAlso CInt(Index) <= Book.XL.Worksheets.Count Then
                    ws = Book.XL.Worksheet(CInt(Index))
                End If
                If ws Is Nothing Then Throw New IndexOutOfRangeException("Subscript out of range (sheet " & CStr(Index) & ")")
                Return Book.Wrap(ws)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Book.XL.Worksheets.Count
            End Get
        End Property

        ''' <summary>
        ''' Adds Count new sheets before Before, after After, or (neither given) before the active
        ''' sheet, as Excel does. The last sheet added becomes the active sheet and is returned.
        ''' </summary>
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing,
                            Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Worksheet
            Dim pos As Integer
            If Before IsNot Nothing Then
                pos = CType(Before, Worksheet).WS.Position
            ElseIf After IsNot Nothing Then
                pos = CType(After, Worksheet).WS.Position + 1
            Else
                pos = Book.ActiveSheet.WS.Position
            End If
            Dim nbr = If(Count Is Nothing, 1, CInt(Count))
            Dim added As Worksheet = Nothing
            For i = 1 To nbr
                Dim n = Book.XL.Worksheets.Count + 1
                Do While Book.XL.Worksheets.Contains("Sheet" & n)
                    n += 1
                Loop
                added = Book.Wrap(Book.XL.Worksheets.Add("Sheet" & n, pos))
                pos += 1
            Next
            Book.ActiveSheet = added
            Return added
        End Function

    End Class

    ''' <summary>The window of a workbook; FreezePanes acts on its active sheet at that sheet's selected cell.</summary>
    Public Class Window

        Private ReadOnly Book As Workbook

        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        Public Property FreezePanes As Boolean
            Get
                Dim v = Book.ActiveSheet.WS.SheetView
                Return v.SplitRow > 0 OrElse v.SplitColumn > 0
            End Get
            Set(value As Boolean)
                Dim s = Book.ActiveSheet
                If value Then
                    ' Rows above and columns left of the selected cell stay in view.
                    If s.SelRow > 1 OrElse s.SelCol > 1 Then s.WS.SheetView.Freeze(s.SelRow - 1, s.SelCol - 1)
                Else
                    s.WS.SheetView.SplitRow = 0
                    s.WS.SheetView.SplitColumn = 0
                End If
            End Set
        End Property

    End Class

    ''' <summary>Excel's global object; the program only creates it.</summary>
    Public Class [Global]
    End Class

End Namespace
