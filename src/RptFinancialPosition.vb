Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Report
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel

Module RptFinancialPosition

    ''' <summary>
    ''' Slot 1 holds this year and slot 2 last year; slot 0 is unused. The ReDim at the start of
    ''' each run clears it.
    ''' </summary>
    Dim NetAssets() As Decimal

    ''' <summary>
    ''' This is module-level, so it keeps its value between runs and is reset at the start of
    ''' FinancialPosition.
    ''' </summary>
    Dim LiabHdgPrinted As Int16

    ''' <summary>
    ''' This builds the Statement of Financial Position in Excel. Dialogs and loaders report failure
    ''' through ExitOkay, and the routine exits at the first failure.
    ''' </summary>
    Sub FinancialPosition(ByRef RptNo As String)

        ' Routine to produce a Statement of Financial Position
        ' This routine will have an array of MapCodes with its
        ' own upper and lower bounds. It adds all values from
        ' the Balance Sheet into the relevant controling account in the Map Array
        ' And any other accounts not recognised will go into a 'General' code
        ' Upper and lower limits of the Balance Sheet must be provided
        '     to enable other Map Details to be shown

        ReDim NetAssets(2)

        ' Set some common general variables

        AllCommonStuff.IncludeGJ = -1        ' Set to off - do not include GJ entries
        AllCommonStuff.PrintAcNbrs = 0       ' If 0 then don't show Account Number to left of description
        AllCommonStuff.PrintToPrinter = 0    ' -1 if printing/displaying to printer is required
        AllCommonStuff.PrintToFile = 1       ' -1 if outputting to a file - displaying a Preview
        AllCommonStuff.OutputFileType = "EXCEL" ' Should be TEXT or EXCEL - based on Report required
        ' "Excel" will not allow any inserts of any nature - may want FONT or such - if it does then ExcelFile Flag must be set = -1

        AllCommonStuff.sLastJobCode = ""
        AllCommonStuff.sLastLD = ""

        AllCommonStuff.EscapeKeyPressed = False
        AllCommonStuff.ExcelFile = 0       ' -1 if we are building an Excel Output array to be saved as a csv file
        AllCommonStuff.FmtBrktFound = 0    ' Set to True if any record has Formating element in first two or three columns
        AllCommonStuff.Finished = 0
        LiabHdgPrinted = 0
        AllCommonStuff.NoMore = 0          ' If NOMORE=0 or is not initially set to 0 then the first Print Header will fail
        AllCommonStuff.NeedHdg = -1        ' Global flag to indicate next Print needs a heading
        AllCommonStuff.NewPage = 0
        AllCommonStuff.NbrWdth = 12
        AllCommonStuff.PageNbr = 0         ' Incremented within PrintReportHeading - sent as blank initially for Page 1
        AllCommonStuff.PrtCancelled = 0
        AllCommonStuff.RoyaltyOnly = True
        AllCommonStuff.ShowPrtDialog = -1  ' Set so PrintDialogForm will be invoked
        AllCommonStuff.SomethingPrinted = 0    ' initially set to 0 after we've done the printing, set to -1
        AllCommonStuff.TotArySub = 0
        AllCommonStuff.TotLines = 0

        DataTransfer.TotalAmountThisYear = 0
        DataTransfer.TotalCRAssetThisYear = 0
        DataTransfer.TotalNCAssetThisYear = 0
        DataTransfer.TotalCRLiabThisYear = 0
        DataTransfer.TotalNCLiabThisYear = 0
        DataTransfer.TotalEquityThisYear = 0

        DataTransfer.TotalAmountLastYear = 0
        DataTransfer.TotalCRAssetLastYear = 0
        DataTransfer.TotalNCAssetLastYear = 0
        DataTransfer.TotalCRLiabLastYear = 0
        DataTransfer.TotalNCLiabLastYear = 0
        DataTransfer.TotalEquityLastYear = 0

        AllCommonStuff.sLastAcType = ""
        AllCommonStuff.sReportType = ""

        AllCommonStuff.Testing = False

        If AllCommonStuff.PercentDecimals = 0 Then
            AllCommonStuff.PCDecimals = -1
        Else
            AllCommonStuff.PCDecimals = AllCommonStuff.PercentDecimals
        End If

        If AllCommonStuff.TierLevel = 4 Then
            ' This report not available at Tier 4
            AllCommonStuff.sTxt = "Your current Tier Level = 4" & vbCrLf & vbCrLf
            AllCommonStuff.sTxt = AllCommonStuff.sTxt & "Please change your Tier level in 'Preferences'"
            AllCommonStuff.N = MsgBox(AllCommonStuff.sTxt, vbOKOnly, "Tier Level")
            Exit Sub
        End If

        ' Write a File Filter form

        FilterReportFile.ShowDialog()
        ' ExitOkay is shared by every dialog and loader below, so each test must come directly
        ' after its call.
        If AllCommonStuff.ExitOkay = False Then
            ' Operator cancelled out of this condition
            Exit Sub
        End If

        AllCommonStuff.OnlyToNeeded = -1

        ' Routine for specifing a date range which can include NOW or FWD dates

        If Not AllCommonStuff.DatefromKeys Then
            DateRangeMth.ShowDialog()
            If AllCommonStuff.ExitOkay = False Then
                DateRangeMth.Dispose()
                Exit Sub
            Else
                AllCommonStuff.sFromDate = DateRangeMth.FromDateX
                AllCommonStuff.sToDate = DateRangeMth.ToDateX
                AllCommonStuff.sStartFY = AllCommonStuff.StartFinancialYear
                AllCommonStuff.sEndFY = AllCommonStuff.EndFinancialYear
                DateRangeMth.Dispose()
            End If
        Else
            ' DateRange specifies a To and From Date - dates can be interchanged to suit
            DateRange.ShowDialog()
            If AllCommonStuff.ExitOkay = False Then
                ' Operator cancelled out of this condition
                Exit Sub
            Else
                AllCommonStuff.sFromDate = DateRange.FromDateX
                AllCommonStuff.sToDate = DateRange.ToDateX
                AllCommonStuff.sStartFY = AllCommonStuff.StartFinancialYear
                AllCommonStuff.sEndFY = AllCommonStuff.EndFinancialYear
            End If
        End If

        ' Check for valid dates and set date details - FromDate, ToDate and FinancialStart dates

        AllCommonStuff.SetDatesForODBC(AllCommonStuff.sFromDate, AllCommonStuff.sToDate,
                        AllCommonStuff.sODBCStartDate, AllCommonStuff.sODBCFromDate,
                        AllCommonStuff.sODBCToDate, AllCommonStuff.sFromYMD, AllCommonStuff.sToYMD,
                        AllCommonStuff.sStartFY, AllCommonStuff.sEndFY,
                        AllCommonStuff.sStartYMD, AllCommonStuff.sEndYMD, AllCommonStuff.ReportDate)

        AllCommonStuff.GetFlippedDates(AllCommonStuff.sFromDate, AllCommonStuff.sToDate,
                            AllCommonStuff.sFlippedFromDate, AllCommonStuff.sFlippedToDate,
                            AllCommonStuff.sFlippedStartFinYear, AllCommonStuff.sFlippedEndFinYear)

        ' Now read a balance Sheet

        AllCommonStuff.sFirstDigit = "1"
        ' Only accounts beginning with this digit will be printed - if blank, all will be printed
        AllCommonStuff.sLastDigit = ""
        ' Not currently used here - these will change once the Map Files have been read

        ' First read the Map.Xml file

        ' NOTE: You MUST have the corresponding MapTiered.xml file - IT IS OKAY NOT to have a Map file in IT Docs

        ' First read the Account Codes into an array

        If AllCommonStuff.AccountsLoadedByID = False Then

            ' Account arrays already loaded by an earlier run are reused. The TotAcSub test below
            ' runs either way.
            CommonRoutines.ReadAccountsByID(
                DataTransfer.AcCode, DataTransfer.AcName,
                DataTransfer.AcType, DataTransfer.AcSubType, DataTransfer.AcLevel,
                AllCommonStuff.TotAcSub, AllCommonStuff.MaxAcSub)

            If AllCommonStuff.EscapeKeyPressed Then
                Exit Sub
            End If

        End If

        If AllCommonStuff.TotAcSub = 0 Then
            AllCommonStuff.N = MsgBox("No Accounts found in your data file", vbOKOnly, "No Accounts")
            Exit Sub
        End If

        ' Map descriptions are read once per session, but the map file itself is read and checked
        ' on every run.
        If AllCommonStuff.MapCodesHaveBeenRead = False Then
            ' Routine to Read the file containing the MapCode Descriptions - MapDescr.xml
            SysCreateMYOBMapFile.ReadTheMapDescrFile()
            If AllCommonStuff.ExitOkay = False Then
                Exit Sub
            End If
        End If

        SysCreateMYOBMapFile.ReadAndCheckTheMYOBMapFile()      ' Contained in Module SysCreateMyobMapFile
        If AllCommonStuff.ExitOkay = False Then
            Exit Sub
        End If

        ' Now ensure that all accounts have a MapCode and that the MapCode exists in the Map file

        For AllCommonStuff.AcSub = 1 To AllCommonStuff.TotAcSub
            ' Every account with a non-blank map code must match a code in the map before anything
            ' is written, and the first miss ends the run. Accounts with a blank code are skipped
            ' here and in the totals below, so they never appear on the statement.
            AllCommonStuff.sCrtAcCode = DataTransfer.AcCode(AllCommonStuff.AcSub)
            AllCommonStuff.sX = DataTransfer.AcFinPosnCode(AllCommonStuff.AcSub)
            If AllCommonStuff.sX <> "" Then
                ' This code should exist on the Map file
                AllCommonStuff.Okay = False
                For AllCommonStuff.I = 1 To DataTransfer.TotMapCodeSub
                    If DataTransfer.AryMapCode(AllCommonStuff.I) = AllCommonStuff.sX Then
                        AllCommonStuff.Okay = True
                    End If
                Next
                If AllCommonStuff.Okay = False Then
                    AllCommonStuff.N = MsgBox("The Map Code " & AllCommonStuff.sX & " for Account " _
                                              & AllCommonStuff.sCrtAcCode & " can not be found in your Map file",
                                              vbOKOnly, "MapCode not Valid")
                    Exit Sub
                End If
            End If
        Next

        ' These arrays are recreated on each run so balances from an earlier report don't carry
        ' over. Slots 1 to TotAcSub line up with the account arrays, and slot 0 is unused.
        ReDim AllCommonStuff.BalSheetAcCode(AllCommonStuff.TotAcSub)
        ReDim AllCommonStuff.BalSheetBalanceThisYear(AllCommonStuff.TotAcSub)
        ReDim AllCommonStuff.BalSheetBalanceLastYear(AllCommonStuff.TotAcSub)
        ReDim AllCommonStuff.BalSheetCurrency(AllCommonStuff.TotAcSub)
        ReDim AllCommonStuff.BalSheetIsFunds(AllCommonStuff.TotAcSub)

        ' We ignore any P and L accounts
        ' Set up the sToDate that we must balance to - in the form YYYY-MM-DD as expected to BalanceSheet
        ' May need to read both years for Excel Reports - set appropriate flags

        AllCommonStuff.sX = AllCommonStuff.sToDate
        ' sToDate is read by position: day in characters 1-2, month in 4-5, year in 7-10. It is
        ' rebuilt as yyyy-mm-dd for ReadBalanceSheet, so any other layout gives a wrong balance
        ' date.
        AllCommonStuff.sYY = Mid(AllCommonStuff.sX, 7, 4)
        AllCommonStuff.sMM = Mid(AllCommonStuff.sX, 4, 2)
        AllCommonStuff.sDD = Mid(AllCommonStuff.sX, 1, 2)
        AllCommonStuff.sBalanceDate = AllCommonStuff.sYY & "-" & AllCommonStuff.sMM & "-" & AllCommonStuff.sDD

        ' ReadingLastYear must be 0 for the current-year read and -1 for the prior-year read, and
        ' the current year is read first.
        AllCommonStuff.ReadingLastYear = 0
        ' If last Year is required then this Year must be read first
        CommonRoutines.ReadBalanceSheet()
        If AllCommonStuff.ExitOkay = False Then
            Exit Sub
        End If

        ' Ladies and Gentlemen, please note - this routine is similar to
        '   Routine MapCharitiesData (Trial Balance - with MapCodes) in Module
        '   RprtFundBalance
        ' That routine reads over the two years in one loop whereas THIS routine
        '   does it in bursts so that you can print both years in 2 separate columns

        If AllCommonStuff.IncludeLastYear <> 0 Then
            ' Now we ad 1 to the Year and go back a year in time
            ' If this report is being flipped for Xls then we will also be looking at Last Year

            AllCommonStuff.YY = Val(AllCommonStuff.sYY)
            ' Only the year changes. Day and month are reused from the current-year date built
            ' above, so this block must follow it.
            AllCommonStuff.YY = AllCommonStuff.YY - 1
            AllCommonStuff.sYY = CStr(AllCommonStuff.YY)
            AllCommonStuff.sBalanceDate = AllCommonStuff.sYY & "-" & AllCommonStuff.sMM & "-" & AllCommonStuff.sDD
            AllCommonStuff.ReadingLastYear = -1
            ' If Last Year is selected, Balance Sheets will also read Last Year values
            CommonRoutines.ReadBalanceSheet()
            If AllCommonStuff.ExitOkay = False Then
                Exit Sub
            End If

        End If

        ' Data in the ReportCode Array will be transferred into a NEW (smaller) Array based on
        '    Reporting Codes - the output arrays (MapCode > ReportCode), and will be printed
        '    in Order of ReportCodes

        DataTransfer.TotReportSub = 0 ' Number in Array - will be less than TotMapCodeSub
        DataTransfer.MaxReportSub = 0 ' Max size of Array
        ' ReDim without Preserve clears the report rows left by an earlier run, since these arrays
        ' live in a shared module.
        ReDim DataTransfer.ReportCode(DataTransfer.TotReportSub)
        ReDim DataTransfer.ReportDescr(DataTransfer.TotReportSub)
        ReDim DataTransfer.ReportAmountThisYear(DataTransfer.TotReportSub)
        ReDim DataTransfer.ReportAmountLastYear(DataTransfer.TotReportSub)
        ReDim DataTransfer.ReportAcType(DataTransfer.TotReportSub)

        ' Now run through the array of Trial Balance accounts - accumulating accounts to the appropriate MapCodes
        ' If optioms are selected then other array structures may be used

        For AllCommonStuff.AcSub = 1 To AllCommonStuff.TotAcSub
            AllCommonStuff.sCrtAcCode = DataTransfer.AcCode(AllCommonStuff.AcSub)
            AllCommonStuff.sCrtLD = Left(AllCommonStuff.sCrtAcCode, 1)     ' Only accounts beginning with this digit will be printed
            AllCommonStuff.sX = DataTransfer.AcFinPosnCode(AllCommonStuff.AcSub) ' This is the DEFAULT MapCode
            If AllCommonStuff.sX <> "" Then
                ' Using sX as the MapCode, search for the code in the MapCode array - find appropriate ReportCode, add to array
                ' And title

                DataTransfer.MapCodeSub = 0
                For AllCommonStuff.I = 1 To DataTransfer.TotMapCodeSub
                    ' This loop does not stop at the first match, so every map entry equal to the
                    ' account's code adds the balance again. A map code listed twice would count
                    ' the account twice.
                    If DataTransfer.AryMapCode(AllCommonStuff.I) = AllCommonStuff.sX Then
                        ' CShort limits the map index to 32767; a larger index would overflow
                        ' here.
                        DataTransfer.MapCodeSub = CShort(AllCommonStuff.I)
                        DataTransfer.ReportSub = 0
                        For AllCommonStuff.J = 1 To DataTransfer.TotReportSub
                            ' ReportCode holds the map code itself. The statement therefore has
                            ' one line per distinct map code in use, and accounts sharing a code
                            ' are summed into that line.
                            If DataTransfer.ReportCode(AllCommonStuff.J) = AllCommonStuff.sX Then
                                DataTransfer.ReportSub = CShort(AllCommonStuff.J)
                            End If
                        Next
                        If DataTransfer.ReportSub = 0 Then
                            ' Need to add an entry to the Array of Reporting Codes
                            DataTransfer.TotReportSub = DataTransfer.TotReportSub + 1
                            ' All five report arrays are indexed by the same ReportSub and must
                            ' grow together. They grow 100 slots at a time, and ReDim Preserve
                            ' keeps the totals already added while new amount slots start at zero.
                            If DataTransfer.TotReportSub > DataTransfer.MaxReportSub Then
                                DataTransfer.MaxReportSub = DataTransfer.MaxReportSub + 100
                                ReDim Preserve DataTransfer.ReportCode(DataTransfer.MaxReportSub)
                                ReDim Preserve DataTransfer.ReportDescr(DataTransfer.MaxReportSub)
                                ReDim Preserve DataTransfer.ReportAmountThisYear(DataTransfer.MaxReportSub)
                                ReDim Preserve DataTransfer.ReportAmountLastYear(DataTransfer.MaxReportSub)
                                ReDim Preserve DataTransfer.ReportAcType(DataTransfer.MaxReportSub)
                            End If
                            DataTransfer.ReportSub = DataTransfer.TotReportSub
                            DataTransfer.ReportCode(DataTransfer.ReportSub) = DataTransfer.AryMapCode(DataTransfer.MapCodeSub)
                            DataTransfer.ReportDescr(DataTransfer.ReportSub) = DataTransfer.AryMapCodeDescr(DataTransfer.MapCodeSub)
                        End If

                        ' Add to ReportCode Totals in THIS year
                        DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub) = DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub) + AllCommonStuff.BalSheetBalanceThisYear(AllCommonStuff.AcSub)
                        ' Add to ReportCode Totals in LAST year
                        DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub) = DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub) + AllCommonStuff.BalSheetBalanceLastYear(AllCommonStuff.AcSub)

                        ' The type is set again for every account added to this entry. All those
                        ' accounts share the entry's code, so the result is the same each time.
                        AllCommonStuff.sX = DataTransfer.ReportCode(DataTransfer.ReportSub)
                        ' Characters 6 to 8 of the code decide its section. A code shorter than 6
                        ' characters gives "", which is below "100" and gets no type.
                        AllCommonStuff.sX1 = Mid(AllCommonStuff.sX, 6, 3)        ' represents 1 through 5 of code

                        ' The following section should test whether the ReportCode lookup is relevant.

                        If AllCommonStuff.sX1 >= "100" And AllCommonStuff.sX1 < "200" Then
                            ' These tests compare text, not numbers. "100" to "199" is current
                            ' assets, "200" to "299" non-current assets, "300" to "399" current
                            ' liabilities, "400" to "499" non-current liabilities, and "600"
                            ' upward equity. A value from "500" to "599" matches none and leaves
                            ' the type empty. A shorter value compares by its leading characters,
                            ' so "25" falls in the "200" range.
                            DataTransfer.ReportAcType(DataTransfer.ReportSub) = "CRASSET"
                        End If
                        If AllCommonStuff.sX1 >= "200" And AllCommonStuff.sX1 < "300" Then
                            DataTransfer.ReportAcType(DataTransfer.ReportSub) = "NCASSET"
                        End If
                        If AllCommonStuff.sX1 >= "300" And AllCommonStuff.sX1 < "400" Then
                            DataTransfer.ReportAcType(DataTransfer.ReportSub) = "CRLIAB"
                        End If
                        If AllCommonStuff.sX1 >= "400" And AllCommonStuff.sX1 < "500" Then
                            DataTransfer.ReportAcType(DataTransfer.ReportSub) = "NCLIAB"
                        End If
                        If AllCommonStuff.sX1 >= "600" Then
                            DataTransfer.ReportAcType(DataTransfer.ReportSub) = "EQUITY"
                        End If
                    End If
                Next
            End If

        Next

        ' Reporting Codes are copied from the Map File and were in MapCode sequence - from 101000 to 409000
        ' We want to sort them into the required Reporting Sequence order and put into a different array

        If DataTransfer.TotReportSub = 0 Then
            AllCommonStuff.N = MsgBox("No Map Codes found in your Map file", vbOKOnly, "No MapCodes")
            Exit Sub
        End If

        ' In case we've used the INI file in the past, mimic the default font

        If AllCommonStuff.BodyFont = 0 Then
            AllCommonStuff.BodyFont = 9
        End If

        AllCommonStuff.sX = "ABCDEFGHIJKLMNO"
        AllCommonStuff.NextCol = 1        ' easy to change the starting column if we add something up top

        ' Both output types use the same columns. AmountLastYrCol is set only when the prior year
        ' is included. sRightCol is the right edge used for bold ranges and borders. If
        ' ReportOutputType is neither value, the columns keep whatever an earlier run left.
        If AllCommonStuff.ReportOutputType = "StandAlone" Then
            AllCommonStuff.MapCodeCol = "A"
            AllCommonStuff.DescrCol = "B"
            AllCommonStuff.NotesCol = "C"
            AllCommonStuff.AmountThisYrCol = "D"
            AllCommonStuff.sRightCol = AllCommonStuff.AmountThisYrCol
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.AmountLastYrCol = "E"
                AllCommonStuff.sRightCol = AllCommonStuff.AmountLastYrCol
            End If
        End If

        If AllCommonStuff.ReportOutputType = "Template" Then
            AllCommonStuff.MapCodeCol = "A"
            AllCommonStuff.DescrCol = "B"
            AllCommonStuff.NotesCol = "C"
            AllCommonStuff.AmountThisYrCol = "D"
            AllCommonStuff.sRightCol = AllCommonStuff.AmountThisYrCol
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.AmountLastYrCol = "E"
                AllCommonStuff.sRightCol = AllCommonStuff.AmountLastYrCol
            End If
        End If

        ' Sort ALL account details into Account Sequence

        AllCommonStuff.SortLen = 20

        AllCommonStuff.TotSortSub = 0
        ReDim AllCommonStuff.SortArray(DataTransfer.TotReportSub)

        For DataTransfer.ReportSub = 1 To DataTransfer.TotReportSub
            ' Characters 1 to 15 hold the code part and 16 to 20 the report index.
            AllCommonStuff.SortArray(DataTransfer.ReportSub) = Space(AllCommonStuff.SortLen)
            AllCommonStuff.sX = DataTransfer.ReportCode(DataTransfer.ReportSub) ' eg 101001
            AllCommonStuff.sX1 = Left(AllCommonStuff.sX, 5)        ' 101
            ' The code is split after its fifth character. A one-character tail is padded to two
            ' digits so that a tail of 9 sorts before a tail of 10. For example, "101009" becomes
            ' "1010009", which sorts ahead of "1010010".
            AllCommonStuff.sX2 = Mid(AllCommonStuff.sX, 6)        ' leaves 00N where N is 0 to 9
            If Len(AllCommonStuff.sX2) = 1 Then
                AllCommonStuff.sX2 = "0" & AllCommonStuff.sX2
            End If
            AllCommonStuff.sX3 = AllCommonStuff.sX1 & AllCommonStuff.sX2     ' ensures we have 6 digits
            ' The Mid statement writes only as many characters as sX3 holds, up to 15. The rest of
            ' the first 15 places keep the spaces from Space(SortLen).
            Mid(AllCommonStuff.SortArray(DataTransfer.ReportSub), 1, 15) = AllCommonStuff.sX3
            ' The index is left-aligned in five places, so indexes up to 99999 fit. SortLen must
            ' stay 20 for this slot and the Right(…, 5) read below to line up.
            Mid(AllCommonStuff.SortArray(DataTransfer.ReportSub), 16, 5) = CStr(DataTransfer.ReportSub)

        Next

        ' QSort works on entries 1 to TotSortSub; SortArray(0) is unused.
        AllCommonStuff.TotSortSub = DataTransfer.TotReportSub     ' We've only sorted the Reporting codes
        ' sort length must = 20

        AllCommonStuff.QSort(AllCommonStuff.SortArray, 1, AllCommonStuff.TotSortSub, "A")

        ' This forces Excel file output, overriding the values set at the start of the routine.
        AllCommonStuff.PrintToFile = -1
        AllCommonStuff.PrintToPrinter = 0
        AllCommonStuff.OutputFileType = "EXCEL"
        AllCommonStuff.OutputFilePath = AllCommonStuff.ReportOutputPath
        AllCommonStuff.OutputFileName = AllCommonStuff.ReportOutputName

        If AllCommonStuff.ReportOutputType = "StandAlone" Then
            AllCommonStuff.OpenExcelFile(AllCommonStuff.XLAPP, AllCommonStuff.XLWB, AllCommonStuff.XLWS, "P")
            AllCommonStuff.XLWS.PageSetup.Orientation = XlPageOrientation.xlPortrait
            ' DoNewPage later sets Zoom to False so the one-page-wide setting applies, which
            ' replaces this 80.
            AllCommonStuff.XLWS.PageSetup.Zoom = 80

            AllCommonStuff.XLWS.PageSetup.FitToPagesWide = 1

            AllCommonStuff.XLRow = 1
            AllCommonStuff.ExcelFile = -1
            AllCommonStuff.ShowPrtDialog = 0
        End If

        If AllCommonStuff.ReportOutputType = "Template" Then
            ' Data will be written to an Excel Template sheet - (copy of the sheet).
            ' The side panel in the Task Pane gives us the Excel Template spreadsheet name and the
            '   open button goes to the required sheet and prints it

            ' We copy that file into our MyOB Reports\Current IT Year folder  OutputFilePath
            ' We will copy the file, not move. They must choose the current year's worksheet from
            '   the Currrent Year group

            ' If you wish to do something like put Headings in use exactly the same basic functions that we use for Word

            If My.Computer.FileSystem.FileExists(AllCommonStuff.OutputFilePath & AllCommonStuff.OutputFileName) Then
                ' The copy keeps the template as it was. Data is written into the original, which
                ' is the file opened below.
                AllCommonStuff.sX = "Copy of " & AllCommonStuff.OutputFileName
                FileCopy(AllCommonStuff.OutputFilePath & AllCommonStuff.OutputFileName, AllCommonStuff.OutputFilePath & AllCommonStuff.sX)
            Else
                AllCommonStuff.sTxt = "The Template file " _
                                & AllCommonStuff.OutputFileName & " does not exist." & vbCrLf
                AllCommonStuff.sTxt = AllCommonStuff.sTxt & " " & vbCrLf
                AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sTxt, vbOKOnly, "File not found")
                Exit Sub
            End If

            ' Do any updating to the Template sheet
            ' If you want it in a different Folder then you will need to 'Move' the Template File -
            '   you may still want to copy it. Don't know whether Excel uses Global variables

            AllCommonStuff.XLAPP = New Microsoft.Office.Interop.Excel.Application
            ' Smarts Workbook detection - allows for .xls and .xlsx
            AllCommonStuff.XLWB = AllCommonStuff.XLAPP.Workbooks.Open(AllCommonStuff.OutputFilePath & AllCommonStuff.OutputFileName)

            ' Now we look for an Excel WorkSheet named 'Data'

            AllCommonStuff.SheetNbr = 0
            AllCommonStuff.TotalSheets = AllCommonStuff.XLWB.Worksheets.Count
            ' A template must hold at least two worksheets, checked before SFPOS is looked for.
            If AllCommonStuff.TotalSheets < 2 Then
                AllCommonStuff.sTxt = "There are not enough Work Sheets in Template file " _
                                & AllCommonStuff.OutputFileName & vbCrLf
                AllCommonStuff.sTxt = AllCommonStuff.sTxt & " " & vbCrLf
                AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sTxt, vbOKOnly, "Sheet not found")
                AllCommonStuff.XLWB.Close(False) : AllCommonStuff.XLAPP.Quit()
                Exit Sub
            End If

            AllCommonStuff.SheetFound = 0
            For AllCommonStuff.I = 1 To AllCommonStuff.TotalSheets
                AllCommonStuff.SheetNbr = AllCommonStuff.SheetNbr + 1
                AllCommonStuff.SheetName = AllCommonStuff.XLWB.Worksheets(AllCommonStuff.SheetNbr).Name
                ' The name match ignores case, and the first sheet named SFPOS is used.
                If UCase(AllCommonStuff.SheetName) = "SFPOS" Then
                    ' Remmember we want MapCode totals and not ReportCodes
                    AllCommonStuff.XLWS = AllCommonStuff.XLWB.Worksheets(AllCommonStuff.SheetNbr)
                    AllCommonStuff.SheetFound = -1
                    Exit For
                End If
            Next

            ' SheetFound holds 0 or -1, and Not is bitwise on integers: Not -1 is 0 and Not 0 is
            ' -1. A true value of 1 would give Not 1 = -2, which still counts as true.
            If Not AllCommonStuff.SheetFound Then
                AllCommonStuff.sTxt = "The Work Sheet 'SFPOS' in Template file " _
                                & AllCommonStuff.OutputFileName & " can not be found." & vbCrLf
                AllCommonStuff.sTxt = AllCommonStuff.sTxt & " " & vbCrLf
                AllCommonStuff.iMsgR = MsgBox(AllCommonStuff.sTxt, vbOKOnly, "Sheet not found")
                AllCommonStuff.XLWB.Close(False) : AllCommonStuff.XLAPP.Quit()
                Exit Sub
            End If

            ' So we now have 'AllCommonStuff.XLWS pointing somewhere!

            AllCommonStuff.SheetAbbreviation = "SFPOS"
            ' In Template mode, DoNewPage starts writing at StartRow and writes the report heading
            ' only when StartRow is 1.
            CommonRoutines.FindStartRow()
            If AllCommonStuff.ExitOkay = False Then
                AllCommonStuff.XLWB.Close(False) : AllCommonStuff.XLAPP.Quit()
                Exit Sub
            End If


        End If


        ' Now we printing to a file, so we select the file in which we want to save it

        For AllCommonStuff.SortSub = 1 To AllCommonStuff.TotSortSub
            ' The sort key holds the report index in characters 16 to 20, and Val skips the spaces
            ' after it. Example: code part "SFPOS100" with index 7 gives "SFPOS100       7    ".
            ' Right 5 of that is "7    ", which Val reads as 7.
            DataTransfer.ReportSub = Val(Right(AllCommonStuff.SortArray(AllCommonStuff.SortSub), 5))
            ' holds the correct ReportCode value

            If AllCommonStuff.SortSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = AllCommonStuff.TotSortSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                AllCommonStuff.ProgressShowing = True
            End If

            ' This counts positions in the sorted list, skipped zero rows included, so the limit
            ' can stop output before ten rows are printed. The notice goes one row below the next
            ' empty row, leaving a blank row.
            If AllCommonStuff.RunMode <> "Reg" And AllCommonStuff.SortSub > 10 And Not AllCommonStuff.Lorlaro Then
                AllCommonStuff.sX = "Printing ceased for unregistered version"
                AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A").Value = AllCommonStuff.sX
                AllCommonStuff.PrtCancelled = -1
                Exit For
            End If

            ' The heading and page setup are written once, before the first entry, however many
            ' rows follow.
            If AllCommonStuff.SortSub = 1 Then
                ' ready to write to an Excel file
                DoNewPage()
            End If

            ' EXCLUDE ZERO BALANCES UNLESS PRIOR YEAR BALANCE IS NON-ZERO
            If Not AllCommonStuff.IncludeLastYear Then
                ' The Not test on IncludeLastYear above agrees with the <> 0 tests elsewhere only
                ' while the flag holds 0 or -1. With 1, Not gives -2, which reads as true.
                If DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub) = 0 Then
                    GoTo SkipAcct
                End If

            Else
                If DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub) = 0 _
                        And DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub) = 0 Then
                    GoTo SkipAcct
                End If

            End If

            ' sLastAcType is "" only until the first row is written, so the date heading goes in
            ' once, before the first non-zero row.
            If AllCommonStuff.sLastAcType = "" And AllCommonStuff.ReportOutputType = "Template" Then
                ' Place a Date heading in the Template
                CommonRoutines.PrintDateHeading()
            End If

            AllCommonStuff.sCrtAcType = DataTransfer.ReportAcType(DataTransfer.ReportSub)
            If AllCommonStuff.sCrtAcType <> AllCommonStuff.sLastAcType Then
                ' The account group is changing. If it's a type of Assets then we need to
                ' print a Total of non current assets

                ' ENTRY HAS FOUND A NEW ACCOUNT GROUP

                If AllCommonStuff.sLastAcType = "" Then
                    ' Just printed Header - write a label CURRENT ASSETS

                    AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol)).Font.Bold = True
                    ' The first printed row always gets the "Assets" and "Current Assets"
                    ' headings, whatever its type. The type-specific headings further down are
                    ' written only on later group changes.
                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Assets"
                    AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1
                    AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol)).Font.Bold = True

                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Current Assets"

                    AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1

                    AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol)).Font.Bold = False

                Else
                    If AllCommonStuff.sLastAcType <> "" Then
                        ' Printing something other than the first group

                        If Not AllCommonStuff.IncludeLastYear Then
                            ' TotalAmountThisYear and TotalAmountLastYear hold the sum since
                            ' PrintLastTotal last zeroed them. A group that nets to zero gets no
                            ' subtotal, and because its sum is then not reset, it carries into the
                            ' next group's test.
                            If DataTransfer.TotalAmountThisYear <> 0 Then
                                PrintLastTotal()
                            End If
                        Else
                            If DataTransfer.TotalAmountThisYear <> 0 _
                                    Or DataTransfer.TotalAmountLastYear <> 0 Then
                                PrintLastTotal()
                            End If
                        End If

                    End If


                    ' Total Assets appears only when a non-current assets group is closed by a
                    ' following group. With no non-current asset rows printed, there is no Total
                    ' Assets line.
                    If AllCommonStuff.sLastAcType = "NCASSET" Then
                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).Font.Bold = True

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).NumberFormat = "$##,###,###,##0;[Red]($###,###,##0)"

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
                                            = "Total Assets"

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                        = CStr(DataTransfer.TotalCRAssetThisYear + DataTransfer.TotalNCAssetThisYear)

                        If AllCommonStuff.IncludeLastYear <> 0 Then
                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).NumberFormat = "$##,###,###,##0;[Red]($###,###,##0)"

                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                            = CStr(DataTransfer.TotalCRAssetLastYear + DataTransfer.TotalNCAssetLastYear)
                        End If

                        AllCommonStuff.XLRow = AllCommonStuff.XLRow + 2

                    End If

                    ' Starting the equity group writes Total Liabilities, Net Assets and the
                    ' Accumulated Funds heading. This is the only place NetAssets is set.
                    If AllCommonStuff.sCrtAcType = "EQUITY" Then
                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).Font.Bold = True
                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).NumberFormat = "$##,###,###,##0;[Red]($###,###,##0)"

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
                                            = "Total Liabilities"

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                        = CStr(DataTransfer.TotalCRLiabThisYear + DataTransfer.TotalNCLiabThisYear)

                        If AllCommonStuff.IncludeLastYear <> 0 Then
                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).NumberFormat = "$##,###,###,##0;[Red]($###,###,##0)"

                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                            = CStr(DataTransfer.TotalCRLiabLastYear + DataTransfer.TotalNCLiabLastYear)
                        End If

                        AllCommonStuff.XLRow = AllCommonStuff.XLRow + 2

                        ' Now we put Net Assets in place (Assets-Liabilities)

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
                                            = "Net Assets"

                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).Font.Bold = True

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).NumberFormat = "$##,###,###,##0;[Red]($###,###,##0)"

                        ' Example: current assets 5,000 plus non-current assets 20,000 is 25,000.
                        ' Less current liabilities 3,000 and non-current liabilities 2,000, this
                        ' gives net assets of 20,000.
                        NetAssets(1) = (DataTransfer.TotalCRAssetThisYear + DataTransfer.TotalNCAssetThisYear) _
                                    - (DataTransfer.TotalCRLiabThisYear + DataTransfer.TotalNCLiabThisYear)

                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value =
                                        CStr(NetAssets(1))

                        If AllCommonStuff.IncludeLastYear <> 0 Then

                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).NumberFormat = "$##,###,###,##0;[Red]($###,###,##0)"

                            NetAssets(2) = (DataTransfer.TotalCRAssetLastYear + DataTransfer.TotalNCAssetLastYear) _
                                        - (DataTransfer.TotalCRLiabLastYear + DataTransfer.TotalNCLiabLastYear)

                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value =
                                                        CStr(NetAssets(2))
                        End If

                        ' This draws a single line under the Total Liabilities row above and,
                        ' next, a double line under Net Assets.
                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.AmountThisYrCol),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.sRightCol)). _
                                    Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)). _
                                    Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble

                        AllCommonStuff.XLRow = AllCommonStuff.XLRow + 2

                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).Font.Bold = True
                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Accumulated Funds"
                        AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1

                        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                    AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).Font.Bold = False

                    End If

                    ' Don't really want two columns on the Assets Section - leave it blank.

                    AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol)).Font.Bold = True

                    If AllCommonStuff.sCrtAcType = "CRASSET" Then
                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Current Assets"
                    End If

                    If AllCommonStuff.sCrtAcType = "NCASSET" Then
                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Non-Current Assets"
                    End If

                    If AllCommonStuff.sCrtAcType = "CRLIAB" Or AllCommonStuff.sCrtAcType = "NCLIAB" Then
                        ' LiabHdgPrinted keeps the "Liabilities" heading to one, even when both
                        ' liability groups print.
                        If LiabHdgPrinted = 0 Then
                            AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).Font.Bold = True
                            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Liabilities"
                            AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1

                            LiabHdgPrinted = -1
                        End If

                    End If

                    ' Both liability types first get "Current Liabilities". For NCLIAB the next
                    ' test overwrites the same cell, so only "Non-Current Liabilities" remains.
                    If AllCommonStuff.sCrtAcType = "CRLIAB" Or AllCommonStuff.sCrtAcType = "NCLIAB" Then
                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Current Liabilities"
                    End If

                    If AllCommonStuff.sCrtAcType = "NCLIAB" Then
                        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Non-Current Liabilities"
                    End If

                    ' Equity gets no sub-heading and no extra row. Its first row is written on the
                    ' current row, directly below "Accumulated Funds" when that heading was
                    ' written.
                    If AllCommonStuff.sCrtAcType <> "EQUITY" Then
                        AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1
                    End If

                    AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A")).Font.Bold = False

                    AllCommonStuff.sLastAcType = AllCommonStuff.sCrtAcType

                End If
            End If

            ' Detail rows use a format without a currency sign; the total rows use the $ formats.
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).NumberFormat = "##,##,###,##0;[Red](###,###,##0)"

            ' Roundup runs before the amount is written and before it is added into the group and
            ' section totals. Subtotals are therefore built from the amounts as they stand after
            ' this call.
            AllCommonStuff.Roundup(DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub), 0)

            If AllCommonStuff.ShowMapCodes <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.MapCodeCol).Value = DataTransfer.ReportCode(DataTransfer.ReportSub)
            End If

            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
                = DataTransfer.ReportDescr(DataTransfer.ReportSub)

            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                 = CStr(DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub))

            ' For Last year

            If AllCommonStuff.IncludeLastYear <> 0 Then
                ' Print LastYear Amount
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).NumberFormat = "##,##,###,##0;[Red](###,###,##0)"
                AllCommonStuff.Roundup(DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub), 0)

                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                         = CStr(DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub))
            End If

            ' if we are printing both years, select both amounts from the array

            If AllCommonStuff.sCrtAcType = "CRASSET" Then
                ' Prior-year totals are accumulated even when the prior year isn't shown; they are
                ' written only when IncludeLastYear is non-zero.
                DataTransfer.TotalCRAssetThisYear = DataTransfer.TotalCRAssetThisYear + DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub)
                DataTransfer.TotalCRAssetLastYear = DataTransfer.TotalCRAssetLastYear + DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub)
            End If

            If AllCommonStuff.sCrtAcType = "NCASSET" Then
                DataTransfer.TotalNCAssetThisYear = DataTransfer.TotalNCAssetThisYear + DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub)
                DataTransfer.TotalNCAssetLastYear = DataTransfer.TotalNCAssetLastYear + DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub)
            End If

            If AllCommonStuff.sCrtAcType = "CRLIAB" Then
                DataTransfer.TotalCRLiabThisYear = DataTransfer.TotalCRLiabThisYear + DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub)
                DataTransfer.TotalCRLiabLastYear = DataTransfer.TotalCRLiabLastYear + DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub)
            End If

            If AllCommonStuff.sCrtAcType = "NCLIAB" Then
                DataTransfer.TotalNCLiabThisYear = DataTransfer.TotalNCLiabThisYear + DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub)
                DataTransfer.TotalNCLiabLastYear = DataTransfer.TotalNCLiabLastYear + DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub)
            End If

            If AllCommonStuff.sCrtAcType = "EQUITY" Then
                DataTransfer.TotalEquityThisYear = DataTransfer.TotalEquityThisYear + DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub)
                DataTransfer.TotalEquityLastYear = DataTransfer.TotalEquityLastYear + DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub)
            End If

            ' This is the running sum for the current group only. PrintLastTotal zeroes it, and
            ' its value decides whether the group's subtotal is printed.
            DataTransfer.TotalAmountThisYear = DataTransfer.TotalAmountThisYear + DataTransfer.ReportAmountThisYear(DataTransfer.ReportSub)
            DataTransfer.TotalAmountLastYear = DataTransfer.TotalAmountLastYear + DataTransfer.ReportAmountLastYear(DataTransfer.ReportSub)

            AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1
            AllCommonStuff.SomethingPrinted = -1

            ' Rows skipped for zero balances never reach here. A group whose rows are all zero
            ' therefore gets neither a heading nor a total.
            AllCommonStuff.sLastAcType = AllCommonStuff.sCrtAcType

SkipAcct:
            ' SkipAcct sits before this line, so the bar also advances for skipped rows and ends
            ' at TotSortSub. DoEvents lets the progress form repaint during the loop.
            Progress.PBar.Value = AllCommonStuff.SortSub
            System.Windows.Forms.Application.DoEvents()

        Next

        If AllCommonStuff.ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            AllCommonStuff.ProgressShowing = False
        End If

        ' No PrintLastTotal runs after the loop, so the last group gets no subtotal of its own;
        ' PrintSummary writes the closing line.
        PrintSummary()

        AllCommonStuff.MainWrapup()

    End Sub

    ''' <summary>
    ''' This writes the subtotal for the group named in sLastAcType on the current row, with a line
    ''' under the row above. It then moves down two rows and zeroes the running group sum. EQUITY
    ''' has no branch here, so it gets the border and the two-row gap but no label or amount.
    ''' </summary>
    Private Sub PrintLastTotal()
        ' sLastActype = Last account type - total to be printed

        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.AmountThisYrCol),
                                  AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.sRightCol)). _
                               Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).NumberFormat = "$##,###,##0;[Red]($###,###,##0)"

        If AllCommonStuff.IncludeLastYear <> 0 Then
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).NumberFormat = "$##,##,###,##0;[Red]($###,###,##0)"
        End If

        ' In Order Assets, Liabilities, Net Assets (as calculated), and then Accumulated Funds

        If AllCommonStuff.sLastAcType = "CRASSET" Then
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
            = "Total Current Assets"
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                = CStr(DataTransfer.TotalCRAssetThisYear)
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                    = CStr(DataTransfer.TotalCRAssetLastYear)
            End If

        End If

        If AllCommonStuff.sLastAcType = "NCASSET" Then
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
            = "Total Non-Current Assets"
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                = CStr(DataTransfer.TotalNCAssetThisYear)
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                    = CStr(DataTransfer.TotalNCAssetLastYear)
            End If

        End If

        If AllCommonStuff.sLastAcType = "CRLIAB" Then
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
            = "Total Current Liabilities"
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                = CStr(DataTransfer.TotalCRLiabThisYear)
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                    = CStr(DataTransfer.TotalCRLiabLastYear)
            End If


        End If

        If AllCommonStuff.sLastAcType = "NCLIAB" Then
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
            = "Total Non-Current Liabilities"
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                = CStr(DataTransfer.TotalNCLiabThisYear)
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                    = CStr(DataTransfer.TotalNCLiabLastYear)
            End If


        End If

        AllCommonStuff.XLRow = AllCommonStuff.XLRow + 2

        DataTransfer.TotalAmountThisYear = 0
        DataTransfer.TotalAmountLastYear = 0

    End Sub

    ''' <summary>
    ''' This closes the statement with a line above and a double line under the current row; the
    ''' borders are drawn whether or not the total is written. Total Accumulated Funds is written
    ''' only when the last printed group was equity. It shows NetAssets, not a sum of the equity
    ''' rows.
    ''' </summary>
    Private Sub PrintSummary()

        ' These are put back to their start-of-report values.
        AllCommonStuff.PageNbr = 0
        AllCommonStuff.NeedHdg = -1
        AllCommonStuff.NewPage = -1

        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol),
                                  AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol)). _
                               Font.Bold = True
        AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).NumberFormat = "$##,##,###,##0;[Red]($###,###,##0)"

        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.AmountThisYrCol),
                                  AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.sRightCol)). _
                               Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous

        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol),
                                  AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)). _
                               Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlDouble


        If AllCommonStuff.sLastAcType = "EQUITY" Then
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value _
            = "Total Accumulated Funds"
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value _
                = CStr(NetAssets(1))
            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).NumberFormat = "$##,##,###,##0;[Red]($###,###,##0)"
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value _
                    = CStr(NetAssets(2))
            End If


            AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1


        End If


    End Sub


    ''' <summary>
    ''' This underlines the previous row from column A to sRightCol.
    ''' </summary>
    Private Sub DrawExcelLine()
        AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, "A"),
                                  AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow - 1, AllCommonStuff.sRightCol)). _
           Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
    End Sub

    Private Sub DoNewPage()

        AllCommonStuff.TotLines = 0
        AllCommonStuff.HdgText = "Statement of Financial Position "

        AllCommonStuff.MergeCols = "BE"

        ' TEMPORARY UNTIL A PROPER SCHEME CAN BE WORKED OUT
        ' Temporarily (until Solution designed) put PageBreak
        ' just to see if totals are printing correctly

        AllCommonStuff.XLWS.ResetAllPageBreaks()
        AllCommonStuff.XLWS.ResetAllPageBreaks()

        ' A vertical break goes to the left of the given cell, so only column 18 (R) sets its
        ' position.
        AllCommonStuff.XLWS.VPageBreaks.Add(AllCommonStuff.XLWS.Cells(52, 18))

        AllCommonStuff.XLWS.PageSetup.FitToPagesTall = False
        AllCommonStuff.XLWS.PageSetup.FitToPagesWide = 1

        ' FitToPagesWide and FitToPagesTall take effect only when Zoom is False. FitToPagesTall =
        ' False leaves the number of pages down the sheet unlimited.
        AllCommonStuff.XLWS.PageSetup.Zoom = False


        ' If we've just written a Total then we don't want another
        ' heading, job code or page header . We want to continue our print, but have
        ' the CURRENT line counted as the first counted on the next page

        If AllCommonStuff.NeedHdg = 0 Then
            AllCommonStuff.NewPage = 0

        Else
            ' Do new heading

            AllCommonStuff.XLWS.PageSetup.Zoom = False
            AllCommonStuff.XLWS.PageSetup.FitToPagesTall = False
            AllCommonStuff.XLWS.PageSetup.FitToPagesWide = 1

            AllCommonStuff.NeedHdg = -1
            AllCommonStuff.PageNbr = 0

            AllCommonStuff.NoDateStamp = -1 ' Required to avoid datestamp in STD 2003+ output

            AllCommonStuff.Okay = True        ' Assume we've got the Sheet we want

            If AllCommonStuff.ReportOutputType = "Template" Then
                AllCommonStuff.XLRow = AllCommonStuff.StartRow  ' This should have been set by selecting the correct Template worksheet
                ' When StartRow is above 1, no report heading is written, and the rows above
                ' StartRow stay as the template has them.
                If AllCommonStuff.StartRow = 1 Then
                    AllCommonStuff.Okay = True
                Else
                    AllCommonStuff.Okay = False
                End If
            End If

            If AllCommonStuff.Okay = True Then


                AllCommonStuff.ReportHeading(AllCommonStuff.ShowPrtDialog, AllCommonStuff.NeedHdg,
                                             AllCommonStuff.NewPage, AllCommonStuff.HdgText,
                                             AllCommonStuff.HdgTabs, AllCommonStuff.MergeCols,
                                             AllCommonStuff.NoDateStamp,
                                             AllCommonStuff.TotLines,
                                             AllCommonStuff.PrnCopies,
                                             AllCommonStuff.PrtCancelled)

                ' A cancelled heading jumps past the column widths and column titles; only the
                ' pane freeze still runs.
                If AllCommonStuff.PrtCancelled <> 0 Then
                    GoTo FreezeThePanes
                End If

            End If


            ' For Excel, this line merely sets up the size of the first column

            ' Actually no - there should have been a global variable set by ReportControl.ReportHeading noting
            '   the heading has already been written and what number column to put it in etc.

            AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol),
                                      AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol)). _
               ColumnWidth = 50

            ' ColumnWidth set through a single cell applies to the whole column. The description
            ' column gets 50 and each amount column 12.
            AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol),
                                      AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)). _
                ColumnWidth = 12

            AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                      AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)). _
                                Font.Bold = True
            AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol),
                                      AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)).
                                          HorizontalAlignment = Excel.Constants.xlRight

            ' Any further headings to go into the WorkSheet
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.DescrCol).Value = "Description"
            AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountThisYrCol).Value = "This Year"

            If AllCommonStuff.IncludeLastYear <> 0 Then
                AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.AmountLastYrCol).Value = "Last Year"
            End If

            AllCommonStuff.XLRow = AllCommonStuff.XLRow + 1
            AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                      AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, AllCommonStuff.sRightCol)). _
                                                         Font.Bold = False

            If AllCommonStuff.ReportOutputType = "Template" Then
                ' In Template mode, a rule is drawn under the column-title row.
                DrawExcelLine()
            End If

FreezeThePanes:
            Try
                ' Freezing panes with column A of the first data row selected keeps the heading
                ' and column titles visible while scrolling. Select fails if the sheet isn't
                ' active; that exception is ignored so the report still finishes.
                AllCommonStuff.XLWS.Range(AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A"),
                                          AllCommonStuff.XLWS.Cells(AllCommonStuff.XLRow, "A")).Select()
                AllCommonStuff.XLAPP.ActiveWindow.FreezePanes = True

            Catch ex As Exception ' Was happening when I was playing with more than one worksheet
            End Try

        End If

    End Sub

End Module
