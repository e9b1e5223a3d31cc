' Loads the program's settings from CRMSettings.Ini in the program data folder into module-level
' state when ReadINIFile is called. If the file is missing, it first writes a default file of
' Key=Value lines and sets a flag, then reads the file line by line in a fixed order. Each raw
' line is handed to AssignValue, which is the only place that turns text into setting values. The
' file is opened on file number 1, so no other file may hold that number while the method runs.
' Because it is a partial module, its members share state with the rest of the module.
Partial Module AllCommonStuff
#Region "Global Variables"


    ' Determine if last year prior year rows added
    ' Income account set in Set Mapping
    ' See if all lines are in ini file because an extra has been added
    ' Lines per Landscape page for column

    ' Lines per Portrait page for row

#End Region

#Region "         + Setup Settings"




#End Region


    ''' <summary>
    ''' Runs in two phases: create the settings file with defaults if it is absent, then read it
    ''' back. Both phases use the same path, so a freshly created file is read through exactly the
    ''' same code as an existing one.
    ''' </summary>
    Private Sub ReadINIFile()

        ' Cleared on every call so the flag reflects only this run; it becomes -1 below only when
        ' the file had to be created.
        NoIniFile = 0
        ' Reset before any line is read, so whatever count AssignValue or other code keeps here
        ' starts from zero on each call rather than adding to a previous read.
        IniFileLinesAssigned = 0
        ' GotError is passed along with the path so the existence check can report a failure
        ' without throwing. Any false result, including one from an error, leads to a new default
        ' file being written.
        If Not FileExists(FixPath(ProgramDataFolder) & "CRMSettings.Ini", GotError) Then
            ' -1 is the Visual Basic value of True, the same convention the default file uses for
            ' its on/off settings.
            NoIniFile = -1
            ' OpenMode.Output creates the file, or empties it if it exists. It is reached only
            ' when the check above found no file, so an existing settings file is never
            ' overwritten here.
            FileOpen(1, FixPath(ProgramDataFolder) & "CRMSettings.Ini", OpenMode.Output)
            ' Every entry is written as Key=Value, and a blank after "=" leaves that setting
            ' without a value. The order written here is the order the trailing comments of the
            ' read blocks below follow, so a new file lines up with them.
            PrintLine(1, "APIFileUID=")
            PrintLine(1, "APILocation=")
            PrintLine(1, "APIUserName=")
            PrintLine(1, "APIUserID=")
            PrintLine(1, "APIPassword=")
            PrintLine(1, "APIRemote=")
            PrintLine(1, "APIServerName=")
            ' On/off settings are stored as numbers in text, with -1 meaning True and 0 meaning
            ' False, matching Visual Basic's Boolean conversion.
            PrintLine(1, "CalculatePCSales=-1")
            PrintLine(1, "CompanyName=")
            PrintLine(1, "CompanyAbbrev=")
            PrintLine(1, "DataSourceFileType=MYOB")
            PrintLine(1, "DateFromKeys=")
            PrintLine(1, "BudgetPath=")
            PrintLine(1, "BudgetFile=")
            PrintLine(1, "CPSPDPath=")
            PrintLine(1, "CPSPDFile=")
            PrintLine(1, "OutputFilePath=")
            PrintLine(1, "OutputFileName=")
            PrintLine(1, "CurrentYear=")
            PrintLine(1, "ExcelFile=")
            ' Numeric defaults are stored as plain text. Any conversion to numbers happens only
            ' when the line is handed to AssignValue.
            PrintLine(1, "FirstMonth=4")
            PrintLine(1, "HeadingFont=11")
            PrintLine(1, "IncludeDetails=")
            PrintLine(1, "IncludeJournals=")
            PrintLine(1, "IncludeLastYear=")
            PrintLine(1, "IncludePaidOnly=")
            PrintLine(1, "IncomeAccounts=")
            PrintLine(1, "BodyFont=9")
            PrintLine(1, "LastFromDate=")
            PrintLine(1, "LastToDate=")
            ' A new file starts with 58 lines for a landscape page here and 68 for a portrait page
            ' in PTLines further down.
            PrintLine(1, "LSLines=58")

            ' Folder and file name are kept as separate entries in pairs, Path first and then
            ' Name, for each report, map and template file.
            PrintLine(1, "ReportCodePath=")
            PrintLine(1, "ReportCodeName=")

            PrintLine(1, "MapFileTier3Path=")
            PrintLine(1, "MapFileTier3Name=")

            PrintLine(1, "MapFileTier4Path=")
            PrintLine(1, "MapFileTier4Name=")

            PrintLine(1, "MYDot=0")
            PrintLine(1, "MYDotChoice=")
            PrintLine(1, "NewPageFlag=")
            PrintLine(1, "ODBCMode=")
            PrintLine(1, "ODBCUserID=")
            PrintLine(1, "ODBCPassword=")
            PrintLine(1, "ODBCDataFile=")
            PrintLine(1, "ODBCProduct=")
            PrintLine(1, "ODBCDriver=")
            PrintLine(1, "PercentDecimal)s=0")
            PrintLine(1, "PTLines=68")
            PrintLine(1, "PrintHeadingLeft=-1")
            PrintLine(1, "PrintToPrinter=0")
            PrintLine(1, "PrintLastYear=0")
            PrintLine(1, "PrintYTD=0")
            PrintLine(1, "QtyDecimals=0")
            PrintLine(1, "ReportOutputType=")
            PrintLine(1, "ReportServPerfPath=")
            PrintLine(1, "ReportServPerfName=")
            PrintLine(1, "ReportFinPerfPath=")
            PrintLine(1, "ReportFinPerfName=")
            PrintLine(1, "ReportFinPosnPath=")
            PrintLine(1, "ReportFinPosnName=")
            PrintLine(1, "ReportCFLowPath=")
            PrintLine(1, "ReportCFLowName=")
            PrintLine(1, "ReportRecPayPath=")
            PrintLine(1, "ReportRecPayName=")
            PrintLine(1, "ReportSResComPath=")
            PrintLine(1, "ReportResComName=")
            PrintLine(1, "RetainPW=")
            PrintLine(1, "Runmode=")
            PrintLine(1, "SavedFormat=AO")
            PrintLine(1, "SavedRange=CMB")
            PrintLine(1, "SavedYear=2016")
            PrintLine(1, "ShowMapCodes=")
            PrintLine(1, "SortByDecrease=0")
            PrintLine(1, "SortByIncrease=0")
            PrintLine(1, "SortByJob=-1")
            PrintLine(1, "SortByName=0")
            PrintLine(1, "SpacesForZeroes=0")

            PrintLine(1, "TemplateTier3Path=")
            PrintLine(1, "TemplateTier3Name=")
            PrintLine(1, "TemplateTier4Path=")
            PrintLine(1, "TemplateTier4Name=")

            PrintLine(1, "TierLevel=3")
            PrintLine(1, "Underline=2")
            PrintLine(1, "UseMTHValues=")
            PrintLine(1, "UseYTDValues=")
            PrintLine(1, "Userkey=")
            PrintLine(1, "YearStarts=31-03-2016")
            PrintLine(1, "DebugMode=")
            ' The file must be closed before number 1 is opened again for input below. Opening a
            ' file number that is still open raises a run-time error.
            FileClose(1)
        End If
        ' Reached whether or not the file was just created, so the defaults written above are
        ' loaded through the same reading code as a user's saved file.
        FileOpen(1, FixPath(ProgramDataFolder) & "CRMSettings.Ini", OpenMode.Input)

        ' Each read is guarded by EOF, so a short file stops cleanly instead of raising a
        ' read-past-end error. For example, a file of 10 lines feeds the first 10 blocks, and
        ' every later block is skipped, leaving those settings as they were before this call.
        If Not EOF(1) Then
            ' LineInput returns one whole line without its line terminator, so sX still carries
            ' the key text before the "=" as well as the value.
            sX = LineInput(1)
            ' The blocks are identical and carry no key of their own. Nothing in this method ties
            ' a block to a particular setting; only the text given to AssignValue can do that.
            AssignValue(sX)
        End If

        ' The trailing comments beside these blocks name settings and carry running numbers. Those
        ' numbers skip and repeat in places, so they are not a reliable count of lines in the
        ' file.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  ' Line 1     APIFileUID=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '2     APILocation=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '3     APIUserName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '4     APIUserID=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '5     APIPassword=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '6     APIRemote=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '7     APIServerName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '8     CalculatePCSales=-1
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '9     CompanyName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '10    CompanyAbbrev=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '11    DataSourceFileType=MYOB
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '12    DateFromKeys=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '13 BudgetPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '14 BudgetFile=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '15 CPSPDPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '16 CPSPDFile=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '17 OutputFilePath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '18 OutputFileName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '20    CurrentYear=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '21    ExcelFile=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '22    FirstMonth=4
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '23    HeadingFont=11
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '24    IncludeDetails=-1
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '25    IncludeJournals=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '26    IncludeLastYear=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '27    IncludePaidOnly=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '28    IncomeAccounts=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '29	BodyFont=9
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '30	LastFromDate=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '31	LastToDate=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '32	LSLines=58
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '33    ReportCodePath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '34 ReportCodeName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '37    MapFileTier3Path=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '38 MapFileTier3Name=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '39	MapFileTier4Path=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '40 MapFileTier4Name=
        ' Lines are read strictly one after another. A line added or removed anywhere in the file
        ' shifts every later line onto the following block, while each line's text still goes to
        ' AssignValue unchanged.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '51    MYDot=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '52    MYDotChoice=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '53    NewPageFlag=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '54    ODBCMode=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '55    ODBCUserID=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '56    ODBCPassword=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '57    ODBCDataFile=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '59    ODBCProduct=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '59    ODBCDriver=
        ' This block reads whatever text stands at this position in the file. If the file has a
        ' key here that AssignValue does not expect, that is handled only inside AssignValue.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '60    PercentDecimal)s=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '61    PTLines=68
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '62    PrintHeadingLeft=-1
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '63    PrintToPrinter=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '64    PrintLastYear=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '65    PrintYTD=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '66    QtyDecimals=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '67    ReportOutputType=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '68    ReportServPerfPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '69    ReportServPerfName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '70    ReportFinPerfPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '71    ReportFinPerfName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '72    ReportFinPosnPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '73    ReportFinPosnName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '74    ReportCFLowPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '75    ReportCFLowName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '76    ReportRecPayPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '77    ReportRecPayName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '78	ReportSResComPath=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '79	ReportResComName=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '80    RetainPW=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '81    Runmode=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '82    SavedFormat=AO
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '83    SavedRange=CMB
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '84    SavedYear=2016
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '85    ShowMapCodes=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '86    SortByDecrease=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '87    SortByIncrease=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '88    SortByJob=-1
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '89    SortByName=0
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '90    SpacesForZeroes=0
        ' The template entries come after the sort and zero-display settings, following the same
        ' order the default file uses.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '82	TemplateTier3Path=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '83	TemplateTier3Name=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '84	TemplateTier4Path=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '85	TemplateTier4Name	=

        ' The remaining blocks cover the last entries of the default file, ending with the one
        ' that controls the debug message below.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '93    TierLevel=3
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '94    Underline=2
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '95    UseMTHValues=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '96    UseYTDValues=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '97    Userkey=
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '98    YearStarts=31-03-2016
        ' Last read. Any lines after this point in the file are never read, because no loop reads
        ' to the end of the file.
        If Not EOF(1) Then
            sX = LineInput(1)
            AssignValue(sX)
        End If  '99    DebugMode=
        ' Releases file number 1 in both the create and the existing-file paths, so other code can
        ' use that number afterwards.
        FileClose(1)
        ' Tested only after the file is closed, so the message appears only once a full read has
        ' finished. It shows only when the DebugMode value equals "ON"; a blank or any other value
        ' shows nothing.
        If DebugMode = "ON" Then
            MsgBox("Read Ini file", vbOKOnly + vbInformation)
        End If
    End Sub

End Module
