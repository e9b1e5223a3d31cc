' Finishes a report run and saves the program's settings. MainWrapup resets the body font and
' dismisses the progress form. For Excel output it closes the file through CloseOutputFile, tells
' the user where a created file went and, unless LeaveExcelClosed is set, reopens it in Excel or
' its associated program; it then refreshes the main form's panel. WriteSystemFile rewrites
' CRMSettings.Ini in the program data folder as one Key=value line per setting, with passwords
' encrypted or blanked according to Preferences.RetainPW. Both work on module-level globals shared
' across AllCommonStuff.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Partial Module AllCommonStuff

  '------------

  'Cash Flow report
  '----------------

  'Global Excel variables
  '----------------------

  ' Set by Preferences screen
  ' =========================

  Public Sub MainWrapup()

    'Reset Common Global Variables to Defaults
    '-----------------------------------------
    BodyFont = 9

    ' The form is hidden, closed and the flag cleared, so a later wrapup does not touch it again.
    If ProgressShowing Then
      Progress.Hide()
      Progress.Close()
      ProgressShowing = False
    End If

    'exit when no data file to write
    '-------------------------------
    If OutputFilePath = "" _
    Or OutputFileName = "" Then
      ' Without both a path and a name there is no file to close or announce; this early exit also
      ' skips the CSVFile reset and the ResetPanelOne call at the end.
      Exit Sub
    End If

    'Close output file(s)
    '--------------------

    If PrintToFile And OutputFileType = "EXCEL" Then

      If OutputFileType = "EXCEL" Then

        XLRow += 1

        ' CloseOutputFile is given the Excel application, workbook and sheet plus the target path
        ' and name, and reports through iRslt; a zero result skips all the messaging and reopening
        ' below.
        CloseOutputFile(XLAPP, XLWB, XLWS, OutputFilePath, OutputFileName, iRslt)

      Else                                       'Text file
        FileClose()
        iRslt = -1
      End If

      If iRslt <> 0 Then

        ' Printer and preview output leave no file to announce or open, so only file actions
        ' continue.
        If OutputFileAction = "PRINTER" _
        Or OutputFileAction = "PREVIEW" Then
          'Do Nothing
        Else
          'Open the output file (only if something was actually printed)

          If OutputFileAction = "EXCEL" Then sX1 = "An Excel"
          ' sX1 starts the dialog sentence; an action other than EXCEL or PDF leaves whatever sX1
          ' already held.
          If OutputFileAction = "PDF" Then sX1 = "A PDF"

          ' CSV output overrides the action's label and gives an empty extension the default .CSV,
          ' so action EXCEL with CSVFile set reports "A CSV file".
          If CSVFile Then
            sX1 = "A CSV"
            If OutputFileExtension = "" Then
              OutputFileExtension = ".CSV"
            End If
          End If

          ' A run where SomethingPrinted is false makes this test zero, so no dialog is shown for
          ' it.
          If (iRslt And SomethingPrinted) Then

            sX = sX1 & " file has been created as follows:" & vbNewLine & vbNewLine
            sX = sX & "File Name   " & OutputFileName & vbNewLine & vbNewLine
            sX = sX & "Folder         " & OutputFilePath & vbNewLine & vbNewLine

            iMsgR = MsgBox(sX, vbOKOnly, "Data File Created")
          End If

          ' A new Excel instance is started rather than reusing the one given to CloseOutputFile,
          ' and XLAPP, XLWB and XLWS are replaced by it, with the first worksheet taken.
          If OutputFileAction = "EXCEL" And SomethingPrinted Then
            If Not LeaveExcelClosed Then
              'Reopen the modified EXCEL file
              'Start program and open Excel, display indicated file.
              XLAPP = New Excel.Application()
              ' Path and name are joined with no separator added, so OutputFilePath must end with
              ' its own for the workbook to be found.
              XLWB = XLAPP.Workbooks.Open(OutputFilePath & OutputFileName)
              XLWS = XLWB.Worksheets.Item(1)
              ' Only visibility is set; this code does not quit or release the new instance.
              XLAPP.Visible = True
            End If
          End If

          If OutputFileAction = "PDF" And SomethingPrinted Then
            ' The LeaveExcelClosed flag also decides whether the PDF is opened.
            If Not LeaveExcelClosed Then
              ' This opens the file with whatever program the system associates with its
              ' extension; where none is (Mono has no such association), the file is left closed.
              Try
                System.Diagnostics.Process.Start(OutputFilePath & OutputFileName)
              Catch ex As System.ComponentModel.Win32Exception
              End Try

            End If
          End If

        End If

      End If

    End If

    ' CSVFile is cleared so the next run is not treated as CSV unless set again.
    CSVFile = False

    'Reset numbers on screen and enable based on selected report
    '-----------------------------------------------------------
    Call Main_Form.ResetPanelOne()

  End Sub

#Region "Write System File"

  ''' <summary>
  ''' Rewrites the settings file on each call, so any key not printed here is dropped from it.
  ''' </summary>
  Public Sub WriteSystemFile()

    Dim ODBCEncrypted As String
    Dim APIPW As String

    APIPW = ""
    ODBCEncrypted = ""

    ' Closing all open file numbers first leaves number 1 free for FileOpen below.
    FileClose()

    ' Unretained passwords are blanked in memory as well as in the file, so the rest of the
    ' session sees them empty; when retained, only encrypted copies are written and the in-memory
    ' values stay as they were.
    If Not Preferences.RetainPW Then
      APIPassword = ""
      DataSource.ODBCPassword = ""
    Else
      ODBCEncrypted = Encrypt(DataSource.ODBCPassword)
      APIPW = Encrypt(APIPassword)
    End If

    ' OpenMode.Output replaces any existing CRMSettings.Ini.
    FileOpen(1, FixPath(ProgramDataFolder) & "CRMSettings.Ini", OpenMode.Output)

    PrintLine(1, "APILocation=" & APILocation)
    PrintLine(1, "APIFileUID=" & APIFileUID)
    PrintLine(1, "APIUserName=" & APIUsername)
    PrintLine(1, "APIUserID=" & APIUserID)
    ' APIPW holds the encrypted password, or stays empty when passwords are not retained.
    PrintLine(1, "APIPassword=" & APIPW)
    PrintLine(1, "APIRemote=" & APIRemote)
    PrintLine(1, "APIServerName=" & APIServerName)

    PrintLine(1, "CalculatePCSales=" & CalculatePCSales)
    PrintLine(1, "CompanyName=" & CompanyName)
    PrintLine(1, "CompanyAbbrev=" & CompanyAbbrev)

    PrintLine(1, "DataSourceFileType=" & DataSourceFileType)
    PrintLine(1, "DateFromKeys=" & DatefromKeys)

    PrintLine(1, "BudgetPath=" & BudgetPath)
    PrintLine(1, "BudgetFile=" & BudgetFile)
    PrintLine(1, "CPSPDPath=" & CPSPDPath)
    PrintLine(1, "CPSPDFile=" & CPSPDFile)

    PrintLine(1, "OutputFilePath=" & OutputFilePath)
    PrintLine(1, "OutputFileName=" & OutputFileName)

    PrintLine(1, "CurrentYear=" & CurrentYear)
    PrintLine(1, "ExcelFile=" & ExcelFile)
    PrintLine(1, "FirstMonth=" & FirstMonth)
    PrintLine(1, "HeadingFont=" & HeadingFont)
    PrintLine(1, "IncludeDetails=" & IncludeDetails)
    PrintLine(1, "IncludeJournals=" & IncludeJournals)
    PrintLine(1, "IncludeLastYear=" & IncludeLastYear)
    ' Boolean settings are written as -1 or 0, as the default file has them, for Val to read back.
    ' Short and Integer settings are written as digits.
    PrintLine(1, "IncludePaidOnly=" & CShort(IncludePaidOnly))
    PrintLine(1, "IncomeAccounts=" & IncomeAccounts)
    PrintLine(1, "BodyFont=" & BodyFont)
    PrintLine(1, "LastFromDate=" & LastFromDate)
    PrintLine(1, "LastToDate=" & LastToDate)
    PrintLine(1, "LSLines=" & LSLines)

    'Program related settings (debugging)
    '------------------------------------
    PrintLine(1, "ReportCodePath=" & ReportCodePath)      'Used for Debug Output files
    PrintLine(1, "ReportCodeName=" & ReportCodeName)

    PrintLine(1, "MapFileTier3Path=" & MapFileTier3Path)
    PrintLine(1, "MapFileTier3Name=" & MapFileTier3Name)
    PrintLine(1, "MapFileTier4Path=" & MapFileTier4Path)
    PrintLine(1, "MapFileTier4Name=" & MapFileTier4Name)

    PrintLine(1, "MYDot=" & Preferences.MyDot)
    PrintLine(1, "MYDotChoice=" & Preferences.MyDotChoice)
    PrintLine(1, "NewPageFlag=" & NewPageFlag)
    PrintLine(1, "ODBCMode=" & DataSource.ODBCMode)
    PrintLine(1, "ODBCUserID=" & DataSource.ODBCUserID)

    PrintLine(1, "ODBCPassword=" & ODBCEncrypted)
    PrintLine(1, "ODBCDataFile=" & DataSource.ODBCDataFile)
    PrintLine(1, "ODBCProduct=" & DataSource.ODBCProduct)
    PrintLine(1, "ODBCDriver=" & DataSource.ODBCDriver)

    PrintLine(1, "PercentDecimals=" & PercentDecimals)

    PrintLine(1, "PTLines=" & PTLines)
    PrintLine(1, "PrintHeadingLeft=" & PrintHeadingLeft)
    PrintLine(1, "PrintToPrinter=" & PrintToPrinter)
    PrintLine(1, "PrintLastYear=" & PrintLastYear)
    PrintLine(1, "PrintYTD=" & CShort(PrintYTD))
    PrintLine(1, "QtyDecimals=" & QtyDecimals)

    'Note: ReportOutputType may be obsolete
    PrintLine(1, "ReportOutputType=" & ReportOutputType)

    PrintLine(1, "ReportServPerfPath=" & ReportServPerfPath)
    PrintLine(1, "ReportServPerfName=" & ReportServPerfName)
    PrintLine(1, "ReportFinPerfPath=" & ReportFinPerfPath)
    PrintLine(1, "ReportFinPerfName=" & ReportFinPerfName)
    PrintLine(1, "ReportFinPosnPath=" & ReportFinPosnPath)
    PrintLine(1, "ReportFinPosnName=" & ReportFinPosnName)
    PrintLine(1, "ReportCFLowPath=" & ReportCFLowPath)
    PrintLine(1, "ReportCFLowName=" & ReportCFLowName)
    PrintLine(1, "ReportRecPayPath=" & ReportRecPayPath)
    PrintLine(1, "ReportRecPayName=" & ReportRecPayName)
    PrintLine(1, "ReportResComPath=" & ReportResComPath)
    PrintLine(1, "ReportResComName=" & ReportResComName)

    ' RetainPW is saved alongside the passwords it decided to encrypt or blank.
    PrintLine(1, "RetainPW=" & Preferences.RetainPW)   'Save or clear Passwords

    PrintLine(1, "RunMode=" & RunMode)                 'Last Mode Used - Data Input or Reports?
    PrintLine(1, "SavedFormat=" & SavedFormat)         'Last Format Saved
    PrintLine(1, "SavedRange=" & SavedRange)
    PrintLine(1, "SavedYear=" & SavedYear)


    PrintLine(1, "ShowMapCodes=" & ShowMapCodes)

    'Ignore - this was for Reporting Tool Sort
    PrintLine(1, "SortByDecrease=" & CShort(SortbyDecrease))
    PrintLine(1, "SortByIncrease=" & CShort(SortbyIncrease))
    PrintLine(1, "SortByJob=" & CShort(SortbyJob))
    PrintLine(1, "SortByName=" & CShort(SortbyName))

    PrintLine(1, "SpacesforZeroValues=" & SpacesforZeroValues)

    'Note: For Template import
    PrintLine(1, "TemplateTier3Path=" & TemplateTier3Path)
    PrintLine(1, "TemplateTier3Name=" & TemplateTier3Name)
    PrintLine(1, "TemplateTier4Path=" & TemplateTier4Path)
    PrintLine(1, "TemplateTier4Name=" & TemplateTier4Name)

    PrintLine(1, "TierLevel=" & TierLevel)
    PrintLine(1, "Underline=" & Underline)
    PrintLine(1, "UseMTHValues=" & UseMTHValues)
    PrintLine(1, "UseYTDValues=" & UseYTDValues)

    PrintLine(1, "UserKey=" & UserKey)
    PrintLine(1, "UserName=" & UserName)

    PrintLine(1, "YearStarts=" & YearStarts)

    PrintLine(1, "DebugMode=" & DebugMode)

    'Close file
    '----------
    FileClose(1)

  End Sub

#End Region

End Module
