' Stand-in for the Excel program's PDF export (Workbook.ExportAsFixedFormat), backed by ClosedXML
' for the cell text: each sheet is laid out in rows and columns of plain Courier text, on A4 pages
' in the sheet's orientation, shrunk to fit the page width. No gridlines, fills or borders.

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Lays out each sheet's used cells as positioned text lines, one page after another down the
    ''' rows, then writes them as numbered PDF objects with a cross-reference table.
    ''' </summary>
    Friend Module PdfWriter

        Private Const Margin As Double = 36

        Private Class Page
            Public W, H As Double
            Public Text As New StringBuilder()
        End Class

        Friend Sub Write(path As String, wb As XLWorkbook)
            Dim pages As New List(Of Page)
            For Each ws In wb.Worksheets
                LayOut(ws, pages)
            Next
            If pages.Count = 0 Then pages.Add(New Page With {.W = 595, .H = 842})

            Dim pdf As New StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            Dim kids = String.Join(" ", Enumerable.Range(0, pages.Count).Select(Function(i) (5 + 2 * i) & " 0 R"))
            AddObject(pdf, offsets, "<< /Type /Catalog /Pages 2 0 R >>")
            AddObject(pdf, offsets, "<< /Type /Pages /Kids [" & kids & "] /Count " & pages.Count & " >>")
            AddObject(pdf, offsets, "<< /Type /Font /Subtype /Type1 /BaseFont /Courier /Encoding /WinAnsiEncoding >>")
            AddObject(pdf, offsets, "<< /Type /Font /Subtype /Type1 /BaseFont /Courier-Bold /Encoding /WinAnsiEncoding >>")
            For i = 0 To pages.Count - 1
                Dim p = pages(i)
                AddObject(pdf, offsets, "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & Num(p.W) & " " & Num(p.H) &
                          "] /Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents " & (6 + 2 * i) & " 0 R >>")
                AddObject(pdf, offsets, "<< /Length " & p.Text.Length & " >>" & vbLf & "stream" & vbLf & p.Text.ToString() & "endstream")
            Next
            Dim xref = pdf.Length
            pdf.Append("xref" & vbLf & "0 " & (offsets.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets
                pdf.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
            Next
            pdf.Append("trailer" & vbLf & "<< /Size " & (offsets.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)

            ' Every character is below 256 (see Escape), so one character is one byte.
            Dim bytes = pdf.ToString().Select(Function(ch) CByte(AscW(ch))).ToArray()
            IO.File.WriteAllBytes(path, bytes)
        End Sub

        Private Sub AddObject(pdf As StringBuilder, offsets As List(Of Integer), body As String)
            offsets.Add(pdf.Length)
            pdf.Append(offsets.Count & " 0 obj" & vbLf & body & vbLf & "endobj" & vbLf)
        End Sub

        ''' <summary>Rows 1 to the last used one, columns 1 to the last used one, one text line per row.</summary>
        Private Sub LayOut(ws As IXLWorksheet, pages As List(Of Page))
            Dim used = ws.RangeUsed()
            If used Is Nothing Then Return
            Dim lastRow = used.LastRow().RowNumber()
            Dim lastCol = used.LastColumn().ColumnNumber()
            Dim land = ws.PageSetup.PageOrientation = ClosedXML.Excel.XLPageOrientation.Landscape
            Dim pw As Double = If(land, 842, 595), ph As Double = If(land, 595, 842)

            ' Column edges in characters of the sheet; one character is one Courier character (0.6 of the font size).
            Dim x(lastCol + 1) As Double
            x(1) = 0
            For c = 1 To lastCol
                x(c + 1) = x(c) + If(ws.Column(c).IsHidden, 0, ws.Column(c).Width)
            Next
            ' One size for every cell, 4 to 9 points, fitted to the total column width; Excel
            ' prints each cell at its own font size.
            Dim fs = Math.Max(4.0, Math.Min(9.0, (pw - 2 * Margin) / (0.6 * Math.Max(1.0, x(lastCol + 1)))))
            Dim lead = fs * 1.3

            Dim page As Page = Nothing
            Dim y As Double = 0
            ' Hidden rows still take a line here, though Excel leaves them out.
            For r = 1 To lastRow
                If page Is Nothing OrElse y < Margin Then
                    page = New Page With {.W = pw, .H = ph}
                    pages.Add(page)
                    y = ph - Margin - fs
                End If
                For c = 1 To lastCol
                    Dim cell = ws.Cell(r, c)
                    If cell.IsEmpty() Then Continue For
                    Dim t As String
                    Try
                        t = cell.GetFormattedString()
                    Catch ex As Exception
                        t = ""
                    End Try
                    If t = "" Then Continue For
                    Dim left = x(c), right = x(c + 1)
                    If cell.IsMerged() Then
                        Dim m = cell.MergedRange()
                        right = x(Math.Min(lastCol, m.LastColumn().ColumnNumber()) + 1)
                    End If
                    Dim st = cell.Style
                    Dim h = st.Alignment.Horizontal
                    Dim pos = left
                    If h = XLAlignmentHorizontalValues.Right OrElse (h = XLAlignmentHorizontalValues.General AndAlso
                            (cell.DataType = XLDataType.Number OrElse cell.DataType = XLDataType.DateTime)) Then
                        pos = right - t.Length
                    ElseIf h = XLAlignmentHorizontalValues.Center OrElse h = XLAlignmentHorizontalValues.CenterContinuous Then
                        pos = (left + right - t.Length) / 2
                    End If
                    pos = Math.Max(0, pos)
                    page.Text.Append("BT /" & If(st.Font.Bold, "F2", "F1") & " " & Num(fs) & " Tf " & Num(Margin + pos * 0.6 * fs) &
                                     " " & Num(y) & " Td (" & Escape(t) & ") Tj ET" & vbLf)
                Next
                y -= lead
            Next
        End Sub

        Private Function Num(d As Double) As String
            Return d.ToString("0.##", CultureInfo.InvariantCulture)
        End Function

        Private Function Escape(t As String) As String
            Dim sb As New StringBuilder()
            For Each ch In t
                Select Case ch
                    Case "\"c, "("c, ")"c : sb.Append("\"c).Append(ch)
                    ' Characters outside 32 to 255 print as "?" here, where Excel keeps them.
                    Case Else : sb.Append(If(AscW(ch) < 32 OrElse AscW(ch) > 255, "?"c, ch))
                End Select
            Next
            Return sb.ToString()
        End Function

    End Module

End Namespace
