' Shared helpers for Excel report output through COM automation, account lookups in module-level
' arrays, string sorting and box drawing on the printer. OpenExcelFile prepares a workbook and
' returns its first worksheet. CloseOutputFile later saves it, produces PDF, print or preview
' output, quits Excel and releases the COM objects, so the two calls bracket the report writing.
' The account lookups leave the found index in the module-level AcSub, using BinarySearch when
' AccountsLoadedByID is True and a linear scan otherwise. Several routines overwrite module-level
' variables such as sX and AcSub.
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.IO
Imports MYOB.AccountRight.SDK.Communication
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility
Partial Module AllCommonStuff

    ''' <summary>
    ''' Merges row XLRow between the first and last characters of MergeCols and centres it,
    ''' returning the columns through the last two arguments. For example, "B-D" merges B to D, and
    ''' an empty MergeCols falls back to F and H.
    ''' </summary>
    Public Sub MergeCells(ByRef XLWS As Object, ByRef MergeCols As String, ByRef sMergeLeftCol As String, ByRef sMergeRightCol As String)

        sMergeLeftCol = Left(MergeCols, 1) 'Merge Columns F-H (passed via MergeCols)
        If sMergeLeftCol = "" Then sMergeLeftCol = "F"
        sMergeRightCol = Right(MergeCols, 1)
        If sMergeRightCol = "" Then sMergeRightCol = "H"
        XLWS.Range(XLWS.Cells(XLRow, sMergeLeftCol), XLWS.Cells(XLRow, sMergeRightCol)).Mergecells = True
        XLWS.Cells(XLRow, sMergeLeftCol).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter

    End Sub

    ''' <summary>
    ''' Returns an account's code and name through the ByRef arguments. With APIDriver the key is
    ''' sCrtAcCode, otherwise CrtAccountID. The binary search assumes the searched array is sorted
    ''' over 1 to TotAcSub.
    ''' </summary>
    Public Sub FindAccountFromID(ByRef AcID() As Integer, ByRef CrtAccountID As Integer, ByRef sCrtAcCode As String, ByRef sCrtAcName As String)
        'Assume AccountID=0 is "NO ACCOUNT for charity account details (contact details)
        AcSub = 0 'Assume no account for charity account details (contact details)

        If APIDriver = True Then
            If AccountsLoadedByID = True Then
                AcSub = BinarySearch(DataTransfer.AcCode, sCrtAcCode, TotAcSub)
            Else
                    ' The first match wins, so duplicate keys resolve to the lowest index.
                    For I = 1 To TotAcSub 'Just search linearly
                        If AcCode(I) = sCrtAcCode Then
                            AcSub = I
                            Exit For
                        End If
                    Next I
            End If
        Else
            If AccountsLoadedByID = True Then
                AcSub = BinarySearch(AcID, CrtAccountID, TotAcSub)
            Else
                    For I = 1 To TotAcSub 'Just search linearly
                        If AcID(I) = CrtAccountID Then
                            AcSub = I
                            Exit For
                        End If
                    Next I
            End If
        End If

        ' BinarySearch reports a miss as one below the array's lower bound, so only a positive
        ' AcSub counts as found. On a miss both strings are blanked.
        If AcSub > 0 Then 'Assigns account values to sCrtAcCode
                sCrtAcCode = AcCode(AcSub)
                sCrtAcName = AcName(AcSub)
        Else
            sCrtAcCode = ""
            sCrtAcName = ""
        End If
    End Sub

    ''' <summary>
    ''' Unlike FindAccountFromID, a miss leaves both strings as passed, so callers must test AcSub.
    ''' </summary>
    Public Sub FindAccountSub_FromCodeBinary(ByRef sCrtAcCode As String, ByRef sCrtAcName As String)
        AcSub = BinarySearch(DataTransfer.AcCode, sCrtAcCode, TotAcSub)

        If AcSub > 0 Then 'Assigns account values to sCrtAcCode
                sCrtAcCode = AcCode(AcSub)
                sCrtAcName = AcName(AcSub)
        End If
    End Sub

    ''' <summary>
    ''' Linear lookup for unsorted codes; AcSub stays 0 on a miss.
    ''' </summary>
    Public Sub FindAccountSub_FromCodeLoop(ByRef sCrtAcCode As String, ByRef sCrtAcName As String)

        AcSub = 0 'Assume no account for charity account details (contact details)

            For I = 1 To TotAcSub 'Just search linearly
                If AcCode(I) = sCrtAcCode Then
                    AcSub = I
                    Exit For
                End If
            Next I

        If AcSub > 0 Then 'Assigns account values to sCrtAcCode
                sCrtAcCode = AcCode(AcSub)
                sCrtAcName = AcName(AcSub)
        End If
    End Sub

    ''' <summary>
    ''' In-place, non-recursive quicksort of NumOfElements entries from StartElement. "" or "A"
    ''' sorts ascending and any other value sorts descending. Elements is a stack of (start, end)
    ''' pairs, pushed two slots at a time from Ptr = 1.
    ''' </summary>
    Public Sub QSort(ByRef SortArray() As String, ByRef StartElement As Short, ByRef NumOfElements As Short, ByRef sSortOrder As String)
        Dim Pivot As String
        Dim Elements(NumOfElements) As Object
        Dim Ptr As Short, j As Short, I As Short, First As Short, Last As Short

        Ptr = 1 : First = StartElement : Last = StartElement + NumOfElements - 1
        Do
            Pivot = SortArray((Last + First) \ 2)
            I = First : j = Last
            Do
                If sSortOrder = "" Or sSortOrder = "A" Then
                    Do While SortArray(I) < Pivot : I = I + 1 : Loop
                    Do While SortArray(j) > Pivot : j = j - 1 : Loop
                Else
                    Do While SortArray(I) > Pivot : I = I + 1 : Loop
                    Do While SortArray(j) < Pivot : j = j - 1 : Loop
                End If
                If I <= j Then
                    If I < j Then
                        ' The module-level sX is the swap temporary and is overwritten.
                        sX = SortArray(I)
                        SortArray(I) = SortArray(j)
                        SortArray(j) = sX
                    End If
                    I = I + 1 : j = j - 1
                End If
            Loop Until I > j
            ' Pushes the right part I..Last and continues with First..j, popping a pair when fewer
            ' than two items remain. In the example, (2,3) is pushed, then popped, and one swap
            ' gives "A","B","C".
            If I < Last Then
                Elements(Ptr) = I
                Elements(Ptr + 1) = Last
                Ptr += 2
            End If
            Last = j
            If First < Last Then GoTo Line190
            If Ptr = 1 Then Exit Do Else Ptr -= 2
            First = CShort(Elements(Ptr))
            Last = CShort(Elements(Ptr + 1))
Line190:
        Loop

        Array.Clear(Elements, 0, Elements.Length)

    End Sub

    ''' <summary>
    ''' Late-bound binary search from LBound(arr) to LastEl for ascending or descending data. Gtmp
    ''' is True when the first element exceeds the last, and the Xor flips each step's direction. It
    ''' returns the matching index, or LBound(arr) - 1 when nothing matches.
    ''' </summary>
    Function BinarySearch(ByRef arr As Object, ByRef search As Object, ByRef LastEl As Short) As Short

        Dim Ltmp As Integer
        Dim Ftmp As Integer
        Dim BetweenFandL As Integer
        Dim Gtmp As Boolean
        If IsNothing(LastEl) Then LastEl = UBound(arr)

        Ltmp = LBound(arr)
        Ftmp = LastEl
        Gtmp = (arr(Ltmp) > arr(Ftmp))
        BinarySearch = Ltmp - 1

        Do

            ' Searching "E" in "A","C","E","G" at 0 to 3: mid 1 holds "C", so Ltmp becomes 2, and
            ' mid 2 matches. Searching "D" ends with Ltmp 2 and Ftmp 1 and returns -1.
            BetweenFandL = (Ltmp + Ftmp) \ 2

            If arr(BetweenFandL) = search Then
                BinarySearch = BetweenFandL
                Exit Do
            Else
                If (arr(BetweenFandL) < search) Xor Gtmp Then
                    Ltmp = BetweenFandL + 1
                Else
                    Ftmp = BetweenFandL - 1
                End If
            End If

            If Ltmp > Ftmp Then Exit Do

        Loop

    End Function

    ''' <summary>
    ''' Draws the box sides named in sX (T, L, R, B) from the top-left corner and size. Only the
    ''' module-level corners the requested sides need are computed, so "TB" draws just the top and
    ''' bottom.
    ''' </summary>
    Public Sub PrintBox(ByRef LHTXPos, ByRef LHTYPos, ByRef BoxWidth, ByRef BoxDepth, ByRef sX)

        Printer.DrawWidth = Underline

        If InStr(sX, "T") > 0 Or InStr(sX, "R") > 0 Then
            RHTXPos = LHTXPos + BoxWidth
            RHTYPos = LHTYPos
        End If
        If InStr(sX, "L") > 0 Or InStr(sX, "B") > 0 Then
            LHBXPos = LHTXPos
            LHBYPos = LHTYPos + BoxDepth
        End If
        If InStr(sX, "R") > 0 Or InStr(sX, "B") Then
            RHBXPos = LHTXPos + BoxWidth
            RHBYPos = LHTYPos + BoxDepth
        End If

        If InStr(sX, "T") > 0 Then Call Printer.Line(LHTXPos, LHTYPos, RHTXPos, RHTYPos)
        If InStr(sX, "L") > 0 Then Call Printer.Line(LHTXPos, LHTYPos, LHBXPos, LHBYPos)
        If InStr(sX, "R") > 0 Then Call Printer.Line(RHTXPos, RHTYPos, RHBXPos, RHBYPos)
        If InStr(sX, "B") > 0 Then Call Printer.Line(LHBXPos, LHBYPos, RHBXPos, RHBYPos)

    End Sub

    ''' <summary>
    ''' Reads the Windows product name from the registry through WScript.Shell, or returns a fixed
    ''' message on any error.
    ''' </summary>
    Public Function WinVer() As String

        'Does not work on 64 bit Windows, but not of real interest - also it is not a critical function

        On Error GoTo Line002

        Dim WSHShell

        WSHShell = CreateObject("WScript.Shell")
        WinVer = WSHShell.regread("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProductName")
        Exit Function

Line002:

        WinVer = "Windows OS function not available"

    End Function

    ''' <summary>
    ''' Returns the first worksheet in XLWS, landscape when sX = "L". A failed Workbooks.Add shows a
    ''' message and returns with ExitOkay False and XLWB set to Nothing.
    ''' </summary>
    Public Sub OpenExcelFile(ByRef XLAPP As Object, ByRef XLWB As Object, ByRef XLWS As Object, ByRef sX As String)

        ExcelFileOpen = 0

        ExitOkay = False

        ' Otherwise no Excel is started and no workbook added here: XLWB must already hold an open
        ' workbook, in the Excel that XLAPP holds.
        If NeedNewFile Or ReportOutputType = "StandAlone" Or RptNo = "TEMPLATE" Then
            XLAPP = New Microsoft.Office.Interop.Excel.Application
            Try
                XLWB = XLAPP.Workbooks.Add
                ExcelFileOpen = True
                ExitOkay = True
            Catch ex As Exception
                XLWB = Nothing
                sTxt = "Unable to open the Excel file " & vbCrLf
                iMsgR = MsgBox(sTxt, vbOKOnly, "File not found")
                Exit Sub
            End Try
        End If

        XLAPP.Visible = True

        XLWS = XLWB.Worksheets(1)
        If sX = "L" Then XLWS.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlLandscape
        XLWS.Range("A1", "Z200").Font.Size = 10
        If CompanySerialNumber = "617957909600" Then XLWS.Range("A1", "Z200").Font.Size = 12

        ' Later calls then reuse the open workbook unless the report is StandAlone or TEMPLATE.
        NeedNewFile = False 'First time we have opened the workbook after clicking on the toolbar
        Exit Sub

    End Sub

    ''' <summary>
    ''' Saves the workbook, produces the output that OutputFileAction names, then quits Excel. A
    ''' failed save shows the interpreted error, sets Okay False and returns with iRslt False and
    ''' Excel still open.
    ''' </summary>
    Public Sub CloseOutputFile(ByRef XLAPP As Object, ByRef XLWB As Object, ByRef XLWS As Object, ByRef OutputFilePath As String, ByRef OutputFileName As String, ByRef iRslt As Short)

        Dim oWorkbook As Microsoft.Office.Interop.Excel.Workbook
        oWorkbook = XLWB
        iRslt = False 'Assume a failure to close the file

        ' Everything from the first dot is dropped, so "Sales.v2.xlsx" becomes "Sales".
        N = InStr(OutputFileName, ".")
        If N > 0 Then OutputFileName = Left(OutputFileName, N - 1) 'Remove any extension added to File Name 

        If Excel2003 = True Then
            OutputFileExtension = ".XLS"
            ExcelExtension = ".XLS"
            sX = ".XLS"
        Else
            OutputFileExtension = ".XLSX"
            ExcelExtension = ".XLSX"
            sX = ".XLSX"
        End If

        OutputFileNameNoExtension = OutputFileName
        OutputFileName = OutputFileName & OutputFileExtension

        If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) Then
        End If

        Try
            XLWB.SaveAs(OutputFilePath & OutputFileName)
        Catch ex As Exception
            sX = "Error while saving Excel file " & vbCrLf
            sX = sX & (SelreliaExceptionInterpreter.InterpretMYOBException(ex))
            MessageBox.Show(sX, "An Error has occured ", MessageBoxButtons.OK)
            Okay = False
            Exit Sub
        End Try

        ' Any other action is treated as EXCEL, which decides below whether the saved file is
        ' kept.
        If OutputFileAction <> "PDF" And OutputFileAction <> "PRINTER" And OutputFileAction <> "PREVIEW" Then OutputFileAction = "EXCEL"

        If OutputFileAction = "PDF" Then 'New 20 June 2023
            OutputFileExtension = ".PDF"
            oWorkbook.ExportAsFixedFormat(Microsoft.Office.Interop.Excel.XlFixedFormatType.xlTypePDF, OutputFilePath & OutputFileNameNoExtension & OutputFileExtension)
        End If

        If OutputFileAction = "PRINTER" Then
            oWorkbook.PrintOut()
        End If
        If OutputFileAction = "PREVIEW" Then
            oWorkbook.PrintPreview()
        End If

        ' Closing first, then releasing the worksheet, workbook and, after Quit, the application
        ' stops these references from holding Excel open.
        XLWB.Close()

        If Marshal.IsComObject(XLWS) Then Marshal.ReleaseComObject(XLWS)
        If Marshal.IsComObject(XLWB) Then Marshal.ReleaseComObject(XLWB)
        XLWS = Nothing
        XLWB = Nothing

        XLAPP.Quit()
        If Marshal.IsComObject(XLAPP) Then Marshal.ReleaseComObject(XLAPP)
        XLAPP = Nothing

        ExcelFileOpen = 0
        iRslt = True 'Success

        ' For PDF, printer and preview output, the saved Excel file is deleted unless
        ' KeepExcelFile is set. The reset makes that flag apply to one call only.
        If OutputFileAction = "EXCEL" Then
        Else
            If Not KeepExcelFile Then 'If the value of False then remove the Excel file after PDF or printer output 
                If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileNameNoExtension & ExcelExtension) Then
                    Kill(OutputFilePath & OutputFileNameNoExtension & ExcelExtension)
                End If
            End If

            KeepExcelFile = 0
        End If

        ' The returned name is "Sales.PDF" for PDF, and carries the Excel extension otherwise.
        OutputFileName = OutputFileNameNoExtension & OutputFileExtension

        If OutputFileAction = "EXCEL" Then
        End If

    End Sub

End Module
