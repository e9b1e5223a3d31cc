' Builds and reads Excel map workbooks that give each account a set of reporting codes, for Tier 3
' or Tier 4 reporting as chosen by the shared TierLevel. CreateMapFile loads the accounts. For
' each account it takes the first digit of the account code as the account group, runs that tier's
' mapping routines against the digit, the account name and the class type, and writes one row per
' account below headings drawn by DoNewPage. ReadTheMYOBMapFile reads such a workbook back into
' per-account code arrays matched by account code. ReadAndCheckTheMYOBMapFile then checks that
' each loaded account appears in it, and ReadTheMapDescrFile separately loads code and description
' pairs. The mapping routines share state only through module fields and the shared index AcSub,
' so they must run after sCrtLD and the cleared result fields are set for that index.
Imports CharityReports.DataTransfer
Imports CharityReports.AllCommonStuff
Module SysCreateMYOBMapFile
    'Create a Excel Spreadsheet with MAP Code and Description ?????????? 

    'Used by :-     Create MYOB Map File - Button on Main App Menu 
    'LOGIC FOR THIS ROUTINE 
    'Load all the MAP Codes 
    'Load all MYOB file Accounts 
    'Load all MYOB MAP file accounts ??? Needed for previous Map routines 
    'Validate all the MAP fields from the Account file to the MAP codes 


    Private sAcClass As String
    ''' <summary>
    ''' Per-account results. Each is cleared at the start of every row in CreateMapFile, filled by
    ''' SetClass and the Map routines for the current AcSub, and then written to that row's cells,
    ''' so the other tier's fields stay empty.
    ''' </summary>
    Private sAcType As String
    Private sServPerf As String
    Private sFinPerf As String
    Private sFinPos As String
    Private sCFlow As String
    Private sRandP As String
    Private sResCom As String

    ''' <summary>
    ''' Set to 0 before each search of the loaded accounts in ReadTheMYOBMapFile, and to True once a
    ''' map row's code matches an account.
    ''' </summary>
    Private AcctFound As Int16 'Found a match
    ''' <summary>
    ''' Reset to 0 at the start of every map read and increased once for each map row whose code
    ''' matches no loaded account.
    ''' </summary>
    Private AccsNotFound As Int16 'Input file items not found
    ''' <summary>
    ''' Column letters for each output field, handed out in CreateMapFile by position from the
    ''' string A to P. On any run only the active tier's code columns are assigned, and they all
    ''' start at E.
    ''' </summary>
    Private AcClassCol As String
    Private AcTypeCol As String
    Private ServPerfCol As String
    Private FinPerfCol As String
    Private FinPosCol As String
    Private CFlowCol As String
    Private RandPCol As String
    Private ResComCol As String

    ''' <summary>
    ''' Builds the map workbook for the chosen tier. It reads every account, derives its codes from
    ''' the first digit of its code, its name and its class type, and writes one row per account
    ''' below three heading rows. The layout it writes (Number, Name and Type in columns A to C,
    ''' class in D, codes from E) is the layout ReadTheMYOBMapFile expects, so a change to column
    ''' order must be made in both.
    ''' </summary>
    Public Sub CreateMapFile()

        ' Resets the shared print state so that DoNewPage draws the headings for the first account
        ' and no page count or line total from an earlier run carries over.
        NeedHdg = True
        NewPage = False
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = False
        ShowPrtDialog = True
        SomethingPrinted = False
        TotLines = 0


        ' Modal dialog: execution waits here until it closes, and only then are ExitOkay,
        ' TierLevel and the tier's path and name read.
        FilterCreateMapFile.ShowDialog()

        'Exit if Cancel button clicked
        If ExitOkay = False Then
            Exit Sub
        End If

        Okay = True
        ' A blank path or name for the active tier stops the run before anything is read or
        ' deleted.
        If TierLevel = 3 And (MapFileTier3Path = "" Or MapFileTier3Name = "") Then Okay = False
        If TierLevel = 4 And (MapFileTier4Path = "" Or MapFileTier4Name = "") Then Okay = False
        If Okay = False Then
            N = MsgBox("Please enter a Name for the MYOB Map Code File", , "MYOB Map File Name")
            Exit Sub
        End If

        'BEGIN PROCESSING
        sTxt = "We will now create a MYOB Map Code File" & vbNewLine

        sTxt = sTxt & "  Please wait - it takes a while to read your file."
        ' The message box is modal, so the user sees the warning before the long account read
        ' begins.
        N = MsgBox(sTxt, , "MYOB Map Code File")

        sFirstDigit = "1"
        sLastDigit = ""
        ' Fills the shared account arrays. TotAcSub becomes the count for every loop below, and
        ' the arrays are read with indexes 1 to TotAcSub.
        ReadAccountsByID(AcCode, AcName, AcType, AcSubType, AcLevel, TotAcSub, MaxAcSub)

        'Escape Key pressed
        If EscapeKeyPressed Then Exit Sub

        ' With no accounts there would be nothing to write, so the run stops before a workbook is
        ' created.
        If TotAcSub = 0 Then
            N = MsgBox("No Accounts found in your data file", , "No Accounts")
            Exit Sub
        End If

        'Set up Column Letters
        sX = "ABCDEFGHIJKLMNOP"
        ' NextCol hands out letters in order: account number A, name B, type C and class D, then
        ' the code columns from E.
        NextCol = 1
        AcNbrCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        AcNameCol = Mid$(sX, NextCol, 1)
        NextCol = NextCol + 1
        AcTypeCol = Mid$(sX, NextCol, 1)

        NextCol = NextCol + 1
        AcClassCol = Mid$(sX, NextCol, 1)

        NextCol = NextCol + 1
        ' Tier 3 takes four code columns: E service performance, F financial performance, G
        ' financial position and H cash flow. The rightmost column sRightCol is therefore H.
        If TierLevel = 3 Then
            ServPerfCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            FinPerfCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            FinPosCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            CFlowCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            sRightCol = CFlowCol
        End If

        ' Tier 4 takes three code columns: E service performance, F receipts and payments, and G
        ' resources and commitments. G becomes sRightCol.
        If TierLevel = 4 Then
            ServPerfCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            RandPCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            ResComCol = Mid$(sX, NextCol, 1)
            NextCol = NextCol + 1
            sRightCol = ResComCol
        End If

        ' Sets the shared output mode for this run: to a file rather than a printer, of Excel
        ' type.
        PrintToFile = True
        PrintToPrinter = False
        OutputFileType = "EXCEL"

        ' Tier 3 writes to the Tier 3 path and name. Any other tier value uses the Tier 4
        ' settings.
        If TierLevel = 3 Then
            OutputFilePath = MapFileTier3Path
            OutputFileName = MapFileTier3Name
        Else
            OutputFilePath = MapFileTier4Path
            OutputFileName = MapFileTier4Name
        End If

        ' Removes any earlier map file of this name so the new workbook replaces it. Path and name
        ' are joined with no separator in between, so the stored path must end with one.
        If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) = True Then
            Kill(OutputFilePath & OutputFileName)
        End If


        NeedNewFile = True
        ' Opens the workbook into the shared XLAPP, XLWB and XLWS objects, which every cell write
        ' below and DoNewPage use.
        OpenExcelFile(XLAPP, XLWB, XLWS, "L") 'Open up the new spreadsheet file
        XLWS.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
        XLWS.PageSetup.Zoom = 80
        XLWS.PageSetup.FitToPagesWide = 1


        ' DoNewPage starts the headings at row 1 and leaves XLRow on the first data row.
        XLRow = 1
        ExcelFile = True
        ShowPrtDialog = False 'GET RID OF THE DIALOG BOX TO ASK WHICH  PRINTER

        ' One pass per account in the order they were loaded. Each pass writes exactly one row.
        For AcSub = 1 To TotAcSub
            ' The progress range is set on the first pass with one step per account, so its value
            ' runs from 1 to TotAcSub.
            If AcSub = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = TotAcSub
                Progress.Text = "Writing to Excel ..."
                Progress.Show()
                ProgressShowing = True

            End If
            ' Headings are drawn once, before the first account row. For Tier 3 or 4, DoNewPage
            ' moves XLRow from 1 to 4, so accounts start on row 4.
            If AcSub = 1 Then DoNewPage()

            sX = AcCode(AcSub)
            sX1 = AcClassType(AcSub)
            ' The first character of the code picks the account group that every mapping routine
            ' tests: 1 assets, 2 liabilities, 3 equity, 4 income, 5 cost of sales, 6 expenses, 8
            ' other income and 9 other expenses. For example, code 4-1000 gives 4.
            sCrtLD = Left(sX, 1) 'Current Level digit

            ' Clearing every result per account stops values leaking from the previous row. A
            ' first digit no routine handles, such as 7, leaves the class and every code empty.
            sAcClass = ""
            sAcType = ""
            sServPerf = ""
            sFinPerf = ""
            sFinPos = ""
            sCFlow = ""
            sRandP = ""
            sResCom = ""

            'Set all the heading values
            If AcType(AcSub) = "H" Then
                sAcType = "Header"
            Else
                sAcType = "Detail"
            End If

            ' Only one tier's routines run. Each reads sCrtLD and AcSub for this account, and the
            ' Tier 4 receipts routine also reads sX1.
            If TierLevel = 3 Then MapAccountTier3()
            If TierLevel = 4 Then MapAccountTier4()

            'Write items to Excel Cells
            XLWS.Cells(XLRow, AcNbrCol).Value = "'" & AcCode(AcSub)
            XLWS.Cells(XLRow, AcNameCol).Value = AcName(AcSub)

            XLWS.Cells(XLRow, AcTypeCol).Value = sAcType
            XLWS.Cells(XLRow, AcClassCol).Value = sAcClass

            If TierLevel = 3 Then
                XLWS.Cells(XLRow, ServPerfCol).Value = sServPerf
                XLWS.Cells(XLRow, FinPerfCol).Value = sFinPerf
                XLWS.Cells(XLRow, FinPosCol).Value = sFinPos
                XLWS.Cells(XLRow, CFlowCol).Value = sCFlow
            End If

            If TierLevel = 4 Then
                XLWS.Cells(XLRow, ServPerfCol).Value = sServPerf
                XLWS.Cells(XLRow, RandPCol).Value = sRandP
                XLWS.Cells(XLRow, ResComCol).Value = sResCom
            End If

            XLRow += 1

            SomethingPrinted = True
            Progress.PBar.Value = AcSub
            ' Lets the window repaint and respond between rows during the long write.
            Application.DoEvents()

        Next AcSub

        ' Hands over to the shared finishing routine once every account row is written.
        MainWrapup()

    End Sub

    ''' <summary>
    ''' Tier 3 order: SetClass must run first because MapFinPosition tests sAcClass. The other three
    ''' routines read only the digit, the name or the class type.
    ''' </summary>
    Private Sub MapAccountTier3()

        SetClass()

        MapServPerformance()
        MapFinPerformance()
        MapFinPosition()
        MapCashFlow()

    End Sub

    ''' <summary>
    ''' Tier 4 order: SetClass runs first for the Class column. The code routines read the digit and
    ''' the name, and the receipts and payments routine also reads sX1.
    ''' </summary>
    Private Sub MapAccountTier4()

        SetClass()

        MapServPerformance()
        MapReceiptsPayments()
        MapResourcesAndComittments()

    End Sub

    ''' <summary>
    ''' The class comes from the group digit. For digits 1 and 2 it is refined by the class type,
    ''' and an unlisted type keeps the group default. For example, digit 1 with type Bank gives
    ''' Bank, while digit 1 with an unlisted type gives Current Asset. Digits other than 1 to 6, 8
    ''' and 9 leave the class empty.
    ''' </summary>
    Private Sub SetClass()

        If sCrtLD = "1" Then
            sAcClass = "Current Asset"
            If AcClassType(AcSub) = "Bank" Then sAcClass = "Bank"
            If AcClassType(AcSub) = "AccountReceivable" Then sAcClass = "Accounts Receivable"
            If AcClassType(AcSub) = "OtherCurrentAsset" Then sAcClass = "Other Current Asset"
            If AcClassType(AcSub) = "FixedAsset" Then sAcClass = "Fixed Asset"
            If AcClassType(AcSub) = "OtherAsset" Then sAcClass = "Other Asset"
        End If

        If sCrtLD = "2" Then
            sAcClass = "Current Liability"
            If AcClassType(AcSub) = "CreditCard" Then sAcClass = "Credit Card"
            If AcClassType(AcSub) = "AccountsPayable" Then sAcClass = "Accounts Payable"
            If AcClassType(AcSub) = "OtherCurrentLiability" Then sAcClass = "Other Current Liability"
            If AcClassType(AcSub) = "LongTermLiability" Then sAcClass = "Long Term Liability"
            If AcClassType(AcSub) = "OtherLiability" Then sAcClass = "Other Liability"
        End If

        ' Groups 3 to 9 take a fixed class with no class type refinement.
        If sCrtLD = "3" Then sAcClass = "Equity"
        If sCrtLD = "4" Then sAcClass = "Income"
        If sCrtLD = "5" Then sAcClass = "Cost of Sales"
        If sCrtLD = "6" Then sAcClass = "Expenses"
        If sCrtLD = "8" Then sAcClass = "Other Income"
        If sCrtLD = "9" Then sAcClass = "Other Expenses"

    End Sub

    ''' <summary>
    ''' Financial performance codes apply only to income and expense groups. Within a group the
    ''' default is set first and each later keyword test overwrites it, so the last matching keyword
    ''' wins. For example, an income account named Interest on Donations gets SFPER100 from
    ''' DONATIONS and then SFPER400 from INTEREST.
    ''' </summary>
    Private Sub MapFinPerformance()

        ' Balance sheet groups carry no performance code.
        If sCrtLD = "1" Then sFinPerf = ""
        If sCrtLD = "2" Then sFinPerf = ""
        If sCrtLD = "3" Then sFinPerf = ""

        If sCrtLD = "4" Then
            sFinPerf = "SFPER300"
            ' Name tests are upper-cased substring checks, so letter case in the name does not
            ' matter and a keyword also matches inside a longer word.
            If UCase(AcName(AcSub)).Contains("DONATIONS") Then sFinPerf = "SFPER100"
            If UCase(AcName(AcSub)).Contains("COLLECTION") Then sFinPerf = "SFPER100"
            If UCase(AcName(AcSub)).Contains("SUBSCRIPTIONS") Then sFinPerf = "SFPER200"
            If UCase(AcName(AcSub)).Contains("FEES") Then sFinPerf = "SFPER200"
            If UCase(AcName(AcSub)).Contains("SERVICES") Then sFinPerf = "SFPER300"
            If UCase(AcName(AcSub)).Contains("INTEREST") Then sFinPerf = "SFPER400"
            If UCase(AcName(AcSub)).Contains("DIVIDEND") Then sFinPerf = "SFPER400"
        End If

        If sCrtLD = "5" Then sFinPerf = "SFPER700"
        ' Expenses default to SFPER700. For example, Staff Fundraising gets SFPER500 from RAISING
        ' and then SFPER600 from STAFF, because the staff test runs later.
        If sCrtLD = "6" Then 'Expenses
            sFinPerf = "SFPER700"
            If UCase(AcName(AcSub)).Contains("RAISING") Then sFinPerf = "SFPER500"
            If UCase(AcName(AcSub)).Contains("WAGES") Then sFinPerf = "SFPER600"
            If UCase(AcName(AcSub)).Contains("SALARIES") Then sFinPerf = "SFPER600"
            If UCase(AcName(AcSub)).Contains("EMPLOYEE") Then sFinPerf = "SFPER600"
            If UCase(AcName(AcSub)).Contains("STAFF") Then sFinPerf = "SFPER600"
            If UCase(AcName(AcSub)).Contains("UNIFORMS") Then sFinPerf = "SFPER600"
            If UCase(AcName(AcSub)).Contains("GRANTS") Then sFinPerf = "SFPER800"
            If UCase(AcName(AcSub)).Contains("DONATIONS") Then sFinPerf = "SFPER800"
        End If

        ' Other income defaults to SFPER490 unless the name mentions dividends or interest.
        If sCrtLD = "8" Then
            sFinPerf = "SFPER490"
            If UCase(AcName(AcSub)).Contains("DIVIDEND") Then sFinPerf = "SFPER400"
            If UCase(AcName(AcSub)).Contains("INTEREST") Then sFinPerf = "SFPER400"
        End If

        If sCrtLD = "9" Then    'Other Expenses
            sFinPerf = "SFPER900"
        End If

    End Sub

    ''' <summary>
    ''' Financial position codes apply to balance sheet groups only. Unlike the other mappers, every
    ''' test here also requires sFinPos to be still empty, so the first match wins and later tests
    ''' are skipped. Class tests come before name tests, so an asset of class Other Current Asset
    ''' named Inventory gets SFPOS190, not SFPOS130.
    ''' </summary>
    Private Sub MapFinPosition()

        If sCrtLD = "1" Then    'ASSETS
            ' Must start empty, because each test below only applies while nothing has matched
            ' yet.
            sFinPos = ""

            If sAcClass = "Bank" And sFinPos = "" Then sFinPos = "SFPOS100"
            If sAcClass = "Other Current Asset" And sFinPos = "" Then sFinPos = "SFPOS190"
            If UCase(AcName(AcSub)).Contains("CASH") And sFinPos = "" Then sFinPos = "SFPOS100"
            If UCase(AcName(AcSub)).Contains("DEBTOR") And sFinPos = "" Then sFinPos = "SFPOS120"
            If UCase(AcName(AcSub)).Contains("RECEIVABLE") And sFinPos = "" Then sFinPos = "SFPOS120"
            If UCase(AcName(AcSub)).Contains("INVENTORY") And sFinPos = "" Then sFinPos = "SFPOS130"
            If UCase(AcName(AcSub)).Contains("OTHER CURRENT ASSETS") And sFinPos = "" Then sFinPos = "SFPOS190"

            If sAcClass = "Fixed Asset" And sFinPos = "" Then sFinPos = "SFPOS200"
            If sAcClass = "Other Asset" And sFinPos = "" Then sFinPos = "SFPOS290"
            If UCase(AcName(AcSub)).Contains("LAND") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("PLANT") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("EQUIPMENT") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("FURNITURE") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("FITTINGS") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("VEHICLES") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("BUILDING") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("INVESTMENT") And sFinPos = "" Then sFinPos = "SFPOS210"
            ' Both substrings must appear. For example, Accumulated Dep Eqp matches, since the
            ' earlier EQUIPMENT test does not find EQP.
            If UCase(AcName(AcSub)).Contains("DEP") And UCase(AcName(AcSub)).Contains("EQP") And sFinPos = "" Then sFinPos = "SFPOS200"
            If UCase(AcName(AcSub)).Contains("OTHER NON") And UCase(AcName(AcSub)).Contains("ASSET") And sFinPos = "" Then sFinPos = "SFPOS290"

            If sFinPos = "" Then sFinPos = "SFPOS100" 'The Default setting

        ElseIf sCrtLD = "2" Then    'LIABILITIES
            ' Class and name tests are interleaved. For example, a Long Term Liability named Loan
            ' Payable stops at PAYABLE with SFPOS310 before the long-term class test or the LOAN
            ' test is reached.
            sFinPos = ""

            If sAcClass = "Accounts Payable" And sFinPos = "" Then sFinPos = "SFPOS310"
            If sAcClass = "Credit Card" And sFinPos = "" Then sFinPos = "SFPOS390"
            If sAcClass = "Other Current Liability" And sFinPos = "" Then sFinPos = "SFPOS390"
            If UCase(AcName(AcSub)).Contains("CREDITOR") And sFinPos = "" Then sFinPos = "SFPOS310"
            If UCase(AcName(AcSub)).Contains("PAYABLE") And sFinPos = "" Then sFinPos = "SFPOS310"
            If UCase(AcName(AcSub)).Contains("PAYE") And sFinPos = "" Then sFinPos = "SFPOS320"
            If UCase(AcName(AcSub)).Contains("PAYROLL") And sFinPos = "" Then sFinPos = "SFPOS320"
            If sAcClass = "Other Liability" And sFinPos = "" Then sFinPos = "SFPOS410"
            If sAcClass = "Long Term Liability" And sFinPos = "" Then sFinPos = "SFPOS410"
            If UCase(AcName(AcSub)).Contains("LOAN") And sFinPos = "" Then sFinPos = "SFPOS400"
            If UCase(AcName(AcSub)).Contains("OTHER NON") And UCase(AcName(AcSub)).Contains("LIAB") And sFinPos = "" Then sFinPos = "SFPOS490"
            If sFinPos = "" Then sFinPos = "SFPOS390" 'The Default setting

        ElseIf sCrtLD = "3" Then    'EQUITY
            sFinPos = ""
            ' First match wins here too. For example, Accumulated Reserves gets SFPOS920 from
            ' RESERVES, because that test comes before ACCUMULATED.
            If UCase(AcName(AcSub)).Contains("CAPITAL") And sFinPos = "" Then sFinPos = "SFPOS900"
            If UCase(AcName(AcSub)).Contains("OWNERS") And sFinPos = "" Then sFinPos = "SFPOS900"
            If UCase(AcName(AcSub)).Contains("RESERVES") And sFinPos = "" Then sFinPos = "SFPOS920"
            If UCase(AcName(AcSub)).Contains("ACCUMULATED") And sFinPos = "" Then sFinPos = "SFPOS910"
            If UCase(AcName(AcSub)).Contains("CURRENT YEAR") And sFinPos = "" Then sFinPos = "SFPOS990"

            If sFinPos = "" Then sFinPos = "SFPOS900" 'The ###Default### setting

        ElseIf sCrtLD = "4" Then    'INCOME
            ' Income and expense groups have no position code and are cleared.
            sFinPos = ""

        ElseIf sCrtLD = "5" Then    ' COST OF SALES
            sFinPos = ""

        ElseIf sCrtLD = "6" Then    'EXPENSES
            sFinPos = ""

        ElseIf sCrtLD = "8" Then    'OTHER INCOME
            sFinPos = ""

        ElseIf sCrtLD = "9" Then    'OTHER EXPENSES
            sFinPos = ""

        End If


    End Sub

    ''' <summary>
    ''' Each group gets a default cash flow code, and later matching tests overwrite earlier ones,
    ''' so the last match wins. For assets, the receivable tests read the class type, not the name:
    ''' type AccountReceivable upper-cased contains RECEIVABLE, giving SCF130.
    ''' </summary>
    Private Sub MapCashFlow()

        If sCrtLD = "1" Then
            sCFlow = "SCF950"
            If UCase(AcName(AcSub)).Contains("AT COST") Then sCFlow = "SCF510"
            If UCase(AcName(AcSub)).Contains("SOLD") Then sCFlow = "SCF430"
            If UCase(AcClassType(AcSub)).Contains("RECEIVABLE") Then sCFlow = "SCF130"
            If UCase(AcClassType(AcSub)).Contains("DEBTORS") Then sCFlow = "SCF130"

        End If

        If sCrtLD = "2" Then
            sCFlow = "SCF950"
            If UCase(AcName(AcSub)).Contains("GST") Then sCFlow = "SCF150"
            If UCase(AcName(AcSub)).Contains("CREDITORS") Then sCFlow = "SCF210"
            If UCase(AcName(AcSub)).Contains("PAYABLE") Then sCFlow = "SCF210"
            If UCase(AcName(AcSub)).Contains("NEW LOAN") Then sCFlow = "SCF440"

        End If

        If sCrtLD = "3" Then
            sCFlow = "SCF540"
            ' Owner capital accounts need all three words. A name holding both CONTRIB and REPAID
            ' ends on SCF540, because the repaid test runs last.
            If UCase(AcName(AcSub)).Contains("OWNER") And UCase(AcName(AcSub)).Contains("CAPITAL") _
                   And UCase(AcName(AcSub)).Contains("CONTRIB") Then sCFlow = "SCF450"
            If UCase(AcName(AcSub)).Contains("OWNER") And UCase(AcName(AcSub)).Contains("CAPITAL") _
                   And UCase(AcName(AcSub)).Contains("REPAID") Then sCFlow = "SCF540"
        End If

        If sCrtLD = "4" Then
            sCFlow = "SCF130"
            If UCase(AcName(AcSub)).Contains("DONATIONS") Then sCFlow = "SCF110"
            If UCase(AcName(AcSub)).Contains("COLLECTION") Then sCFlow = "SCF110"
            If UCase(AcName(AcSub)).Contains("INTEREST") Then sCFlow = "SCF140"
            If UCase(AcName(AcSub)).Contains("DIVIDEND") Then sCFlow = "SCF140"

        End If

        If sCrtLD = "5" Then
            sCFlow = "SCF210"    'Have purchases
        End If

        ' Expenses default to SCF240. For example, Depreciation - Vehicles gives SCF220, and a
        ' name with both WAGES and DONATIONS ends on SCF230.
        If sCrtLD = "6" Then
            sCFlow = "SCF240"
            If UCase(AcName(AcSub)).Contains("WAGES") Then sCFlow = "SCF210"
            If UCase(AcName(AcSub)).Contains("SALARY") Then sCFlow = "SCF210"
            If UCase(AcName(AcSub)).Contains("ALLOWANCES") Then sCFlow = "SCF210"
            If UCase(AcName(AcSub)).Contains("DEPRECIATION") Then sCFlow = "SCF220"
            If UCase(AcName(AcSub)).Contains("DONATIONS") Then sCFlow = "SCF230"

        End If

        If sCrtLD = "8" Then
            sCFlow = "SCF140"    'INTEREST OR DIVIDENDS
        End If

        If sCrtLD = "9" Then
            sCFlow = "SCF290"
        End If


    End Sub

    ''' <summary>
    ''' Only income groups 4 and 8 get SSP200. Every other handled group is set empty, and an
    ''' unhandled digit keeps the value the caller cleared.
    ''' </summary>
    Private Sub MapServPerformance()

        If sCrtLD = "1" Then sServPerf = ""
        If sCrtLD = "2" Then sServPerf = ""
        If sCrtLD = "3" Then sServPerf = ""

        If sCrtLD = "4" Then sServPerf = "SSP200"
        If sCrtLD = "5" Then sServPerf = ""

        If sCrtLD = "6" Then sServPerf = ""
        If sCrtLD = "8" Then sServPerf = "SSP200"    'INTEREST
        If sCrtLD = "9" Then sServPerf = ""

    End Sub

    ''' <summary>
    ''' Receipts and payments codes follow the last-match-wins rule. For example, an asset named
    ''' Cash Sales gets SRP310 from SALE and then SRP640 from CASH.
    ''' </summary>
    Private Sub MapReceiptsPayments()

        If sCrtLD = "1" Then 'ASSETS
            sRandP = "SRP690"
            ' sX1 is the current account's class type, copied in the CreateMapFile loop, so this
            ' is the Bank class test.
            If sX1 = "Bank" Then sRandP = "SRP610"
            If UCase(AcName(AcSub)).Contains("PURCHASE") Then sRandP = "SRP410"
            If UCase(AcName(AcSub)).Contains("SALE") Then sRandP = "SRP310"
            If UCase(AcName(AcSub)).Contains("SAVINGS") Then sRandP = "SRP620"
            If UCase(AcName(AcSub)).Contains("UNDEPOSITED FUNDS") Then sRandP = "SRP630"
            If UCase(AcName(AcSub)).Contains("CLEARING") Then sRandP = "SRP630"
            If UCase(AcName(AcSub)).Contains("CASH") Then sRandP = "SRP640"
            If UCase(AcName(AcSub)).Contains("PETTY") Then sRandP = "SRP640"

        End If

        If sCrtLD = "2" Then    'LIABILITIES
            sRandP = "SRP490"
            If UCase(AcName(AcSub)).Contains("RECEIVED") Then sRandP = "SRP310"
            If UCase(AcName(AcSub)).Contains("REPAYMENT") Then sRandP = "SRP420"
            ' The GST tests run after RECEIVED, so GST Received first gets SRP310 and then SRP150.
            If UCase(AcName(AcSub)).Contains("GST RECE") Then sRandP = "SRP150"
            If UCase(AcName(AcSub)).Contains("GST PAID") Then sRandP = "SRP260"

        End If

        If sCrtLD = "3" Then
            sRandP = "SRP490" 'EQUITY
        End If

        If sCrtLD = "4" Then 'INCOME
            sRandP = "SRP130"
            If UCase(AcName(AcSub)).Contains("DONATIONS") Then sRandP = "SRP110"
            ' SUBS also matches Subscriptions. INTEREST is tested last, so Interest on Fees ends
            ' as SRP140.
            If UCase(AcName(AcSub)).Contains("FEES") Or UCase(AcName(AcSub)).Contains("SUBS") Then
                sRandP = "SRP120"
            End If
            If UCase(AcName(AcSub)).Contains("INTEREST") Then sRandP = "SRP140"
        End If

        If sCrtLD = "5" Then
            sRandP = "SRP230"   'COST OF SALES
        End If

        If sCrtLD = "6" Then
            sRandP = "SRP230"
            If UCase(AcName(AcSub)).Contains("RAISING") Then sRandP = "SRP210"
            If UCase(AcName(AcSub)).Contains("EMPLOYEE") Or UCase(AcName(AcSub)).Contains("WAGES") Then _
                   sRandP = "SRP220"
            ' The ACC and UNIFORMS tests give the same code as the employee test. The DONATIONS,
            ' GRANTS and INTEREST tests come later and take precedence.
            If UCase(AcName(AcSub)).Contains("ACC") Or UCase(AcName(AcSub)).Contains("UNIFORMS") Then _
                    sRandP = "SRP220"
            If UCase(AcName(AcSub)).Contains("DONATIONS") Then sRandP = "SRP240"
            If UCase(AcName(AcSub)).Contains("GRANTS") Then sRandP = "SRP240"
            If UCase(AcName(AcSub)).Contains("INTEREST") Then sRandP = "SRP250"
        End If

        If sCrtLD = "8" Then    'OTHER INCOME
            sRandP = "SRP190"
        End If

        If sCrtLD = "9" Then    'OTHER EXPENSES
            sRandP = "SRP290"
            If UCase(AcName(AcSub)).Contains("INTEREST") Then sRandP = "SRP250"
        End If

        ' Header accounts never keep a receipts and payments code, whatever the tests above chose.
        ' This is the only mapper that blanks headers.
        If AcType(AcSub) = "H" Then sRandP = ""

    End Sub

    ''' <summary>
    ''' Resources and commitments codes follow the last-match-wins rule. For example, an asset named
    ''' Cash Deposit gets SRC140 from CASH and then SRC150 from DEPOSIT. A liability named GST Paid
    ''' ends on SRC320.
    ''' </summary>
    Private Sub MapResourcesAndComittments()
        If sCrtLD = "1" Then 'ASSETS
            sResCom = "SRC490"
            If UCase(AcName(AcSub)).Contains("CHEQUE") Then sResCom = "SRC110"
            If UCase(AcName(AcSub)).Contains("SAVINGS") Then sResCom = "SRC120"
            If UCase(AcName(AcSub)).Contains("UNDEPOSITED FUNDS") Then sResCom = "SRC130"
            If UCase(AcName(AcSub)).Contains("CLEARING") Then sResCom = "SRC130"
            If UCase(AcName(AcSub)).Contains("CASH") Then sResCom = "SRC140"
            If UCase(AcName(AcSub)).Contains("PETTY") Then sResCom = "SRC140"
            If UCase(AcName(AcSub)).Contains("DEBTORS") Then sResCom = "SRC310"
            If UCase(AcName(AcSub)).Contains("RECEIVABLES") Then sResCom = "SRC310"
            If UCase(AcName(AcSub)).Contains("TERM") Then sResCom = "SRC150"
            If UCase(AcName(AcSub)).Contains("DEPOSIT") Then sResCom = "SRC150"
        End If

        If sCrtLD = "2" Then 'LIABILITIES
            sResCom = "SRC590"
            If UCase(AcName(AcSub)).Contains("CREDITORS") Then sResCom = "SRC510"
            If UCase(AcName(AcSub)).Contains("PAYABLES") Then sResCom = "SRC510"
            If UCase(AcName(AcSub)).Contains("CUSTOMER DEPOSIT") Then sResCom = "SRC530"
            If UCase(AcName(AcSub)).Contains("LOAN") Then sResCom = "SRC540"
            If UCase(AcName(AcSub)).Contains("GST COLLECTED") Then sResCom = "SRC520"
            If UCase(AcName(AcSub)).Contains("GST PAID") Then sResCom = "SRC320"

        End If

        ' Equity and the income and expense groups carry no resources code.
        If sCrtLD = "3" Then
            sResCom = ""  'EQUITY
        End If

        If sCrtLD = "4" Then
            sResCom = "" 'INCOME
        End If

        If sCrtLD = "5" Then
            sResCom = ""   'COST OF SALES
        End If

        If sCrtLD = "6" Then
            sResCom = ""

        End If

        If sCrtLD = "8" Then    'OTHER INCOME
            sResCom = ""
        End If

        If sCrtLD = "9" Then    'OTHER EXPENSES
            sResCom = ""

        End If


    End Sub


    ''' <summary>
    ''' Resets the page layout. When NeedHdg is True it also writes a title row and two caption rows
    ''' from row 1, leaves XLRow on the first free row and freezes the panes above it. When NeedHdg
    ''' is False it only resets the layout and returns with XLRow unchanged. It relies on the column
    ''' letters and sRightCol set by CreateMapFile.
    ''' </summary>
    Private Sub DoNewPage()

        TotLines = 0
        HdgText = ""

        'Reset the Page Breaks
        XLWS.ResetAllPageBreaks()
        ' The vertical page break goes one column right of the last output column. For Tier 3,
        ' sRightCol is H, so 72 minus 64 plus 1 gives 9 (column I). For Tier 4, G gives 8 (column
        ' H).
        N = Asc(sRightCol) - 64 + 1 'Get ready to add the PageBreak
        XLWS.VPageBreaks.Add(XLWS.Cells(XLRow, N))

        'Allow for small amounts of data to be written to Page 1
        XLWS.PageSetup.FitToPagesTall = False
        ' Zoom must be False for Excel to apply the fit settings: one page wide and any number of
        ' pages tall.
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False

        If NeedHdg = False Then
            NewPage = False
            Exit Sub
        End If

        'Reset ZOOM level for the headings
        XLWS.PageSetup.Zoom = False
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1

        ' Cleared so that a later call skips the heading block. PageNbr and XLRow restart for the
        ' heading rows.
        NeedHdg = False
        PageNbr = 0
        XLRow = 1

        'Print the Headings
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        ' Column width applies to the whole column, so the row used in the range does not matter.
        XLWS.Range(XLWS.Cells(XLRow, AcNbrCol), XLWS.Cells(XLRow, AcNbrCol)).ColumnWidth = 15
        XLWS.Range(XLWS.Cells(XLRow, AcNameCol), XLWS.Cells(XLRow, AcNameCol)).ColumnWidth = 20

        ' Sets columns C and D, the type and class columns, together.
        XLWS.Range(XLWS.Cells(XLRow, AcClassCol), XLWS.Cells(XLRow, AcTypeCol)).ColumnWidth = 15

        If TierLevel = 3 Then
            HdgText = "Tier 3 Reporting"
        End If

        If TierLevel = 4 Then HdgText = "Tier 4 Reporting"
        ' The title row holds the tier label in A and the company name in B.
        XLWS.Cells(XLRow, "A").Value = HdgText
        XLWS.Cells(XLRow, "B").Value = CompanyName
        XLRow += 1

        ' The second and third rows split each caption over two lines, for example Financial above
        ' Position. XLRow advances only inside each tier block.
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, AcNbrCol).Value = "Account"
        XLWS.Cells(XLRow, AcNameCol).Value = "Account"
        XLWS.Cells(XLRow, AcClassCol).Value = "Account"
        XLWS.Cells(XLRow, AcTypeCol).Value = "Account"

        If TierLevel = 3 Then
            XLWS.Cells(XLRow, ServPerfCol).Value = "Service"
            XLWS.Cells(XLRow, FinPerfCol).Value = "Financial"
            XLWS.Cells(XLRow, FinPosCol).Value = "Financial"
            XLWS.Cells(XLRow, CFlowCol).Value = "Cash"
            XLRow += 1
        End If

        If TierLevel = 4 Then
            XLWS.Cells(XLRow, ServPerfCol).Value = "Service"
            XLWS.Cells(XLRow, RandPCol).Value = "Receipts"
            XLWS.Cells(XLRow, ResComCol).Value = "Resources"
            XLRow += 1
        End If

        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = True
        XLWS.Cells(XLRow, AcNbrCol).Value = "Number"
        XLWS.Cells(XLRow, AcNameCol).Value = "Name"
        XLWS.Cells(XLRow, AcClassCol).Value = "Classification"
        XLWS.Cells(XLRow, AcTypeCol).Value = "Type"


        If TierLevel = 3 Then
            XLWS.Cells(XLRow, ServPerfCol).Value = "Performance"
            XLWS.Cells(XLRow, FinPerfCol).Value = "Performance"
            XLWS.Cells(XLRow, FinPosCol).Value = "Position"
            XLWS.Cells(XLRow, CFlowCol).Value = "Flow"
            XLRow += 1
        End If

        If TierLevel = 4 Then
            XLWS.Cells(XLRow, ServPerfCol).Value = "Performance"
            XLWS.Cells(XLRow, RandPCol).Value = "Payments"
            XLWS.Cells(XLRow, ResComCol).Value = "Committments"
            XLRow += 1
        End If

        ' The first data row is set back to normal weight so the account rows are not bold.
        XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, sRightCol)).Font.Bold = False


        ' Selecting A4 and freezing there keeps the three heading rows visible while scrolling.
        sX = "A" & XLRow
        XLWS.Range(sX, sX).Select()  'Freeze the Panes
        XLAPP.ActiveWindow.FreezePanes = True  ' this freezes the Column and column heading

    End Sub

    ''' <summary>
    ''' Loads the map workbook, then checks that each loaded account code is listed in it. A
    ''' completed check sets MapFileHasBeenRead. The accounts must already be loaded, since the
    ''' reader sizes its arrays by TotAcSub.
    ''' </summary>
    Public Sub ReadAndCheckTheMYOBMapFile()

        'Check that a MAP file has been selected
        If TierLevel = 3 Then

            If MapFileTier3Path = "" Or MapFileTier3Name = "" Then
                N = MsgBox("Please select a Map File", , "No Map File")
                Exit Sub
            End If
            'A Tier 4 MYOB Map file has been selected
        Else
            If MapFileTier4Path = "" Or MapFileTier4Name = "" Then
                N = MsgBox("Please select a Map File", , "No Map File")
                Exit Sub
            End If
        End If

        ' Fills the per-account code arrays and the MapFileAcCode list searched below. When the
        ' reader returns ExitOkay False, the check ends here.
        ReadTheMYOBMapFile()
        If ExitOkay = False Then Exit Sub

        ExitOkay = True
        ' Each account is searched for in the whole map list, so the work grows with accounts
        ' times map rows. Codes must match exactly, and the map side has been right-trimmed.
        For AcSub = 1 To TotAcSub
            Okay = False
            For M = 1 To TotMapSub
                If MapFileAcCode(M) = AcCode(AcSub) Then

                    Okay = True
                    Exit For
                End If
            Next M

            If Okay = False Then
                sTxt = "Account number " & AcCode(AcSub) & " is not in the Map file" & vbNewLine
                sTxt = sTxt & "  You will need to (a) Add it to your existing Map file or (b) Create an new Map file."
                sTxt = sTxt & "  Do you wish to continue?"
                N = MsgBox(sTxt, vbYesNo, "Missing Account")

                ' ExitOkay goes False only when the user chooses to stop. Going on keeps it True,
                ' so the report runs and leaves out the account, which has no codes.
                If N = vbNo Then ExitOkay = False : Exit For
            End If
        Next AcSub

        ' When the user stops, MapFileHasBeenRead is left as it was.
        If ExitOkay = True Then MapFileHasBeenRead = True

    End Sub

    ''' <summary>
    ''' Loads code and description pairs from the first worksheet of the code workbook into
    ''' AryMapCode and AryMapCodeDescr, indexed 1 to TotMapCodeSub. Rows are skipped until column A
    ''' reads TIER 3 or TIER 4 for the active tier. The marker row itself is not stored, and from
    ''' the next row each non-blank column A adds an entry with column B as its description.
    ''' </summary>
    Public Sub ReadTheMapDescrFile()

        Dim iCurrID As Int16 = 0
        Dim iMaxMapCodeCol As Int16 = 3 ' CAN VARY. MapCode MapDescr
        ' Indexes 1 to 3 hold columns A to C. Index 0 is unused, and column C is read but not
        ' stored.
        Dim sMapCodeRow(iMaxMapCodeCol) As String

        TotMapCodeSub = 0
        MaxMapCodeSub = 0
        ' The arrays restart at size 0, so entries from an earlier read are dropped.
        ReDim AryMapCode(MaxMapCodeSub)
        ReDim AryMapCodeDescr(MaxMapCodeSub)

        ' Path and name are joined directly, so ReportCodePath must end with a separator.
        If My.Computer.FileSystem.FileExists(ReportCodePath & ReportCodeName) = True Then
            N = 0
        Else
            sTxt = "The Map Code file " & ReportCodeName & " does not exist." & vbNewLine
            sTxt = sTxt & " " & vbNewLine
            iMsgR = MsgBox(sTxt, , "File not found")
            ExitOkay = False
            Exit Sub
        End If

        ' A fresh Excel instance is started for this read and released at the end of this routine.
        XLAPP = New Microsoft.Office.Interop.Excel.Application
        XLWB = XLAPP.Workbooks.Open(ReportCodePath & ReportCodeName)
        RecCount = 0 'for records read
        SheetNbr = 0
        SheetStarted = 0
        SheetNbr += 1

        Progress.Text = "Reading the Map Codes ..."

        XLWS = XLWB.Worksheets(SheetNbr)
        ' The last used cell's row bounds the loop. The progress bar counts rows, not codes.
        LastRow = XLWS.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Row

        Started = 0
        SheetStarted = 0
        SheetName = XLWB.Worksheets(SheetNbr).Name

        For RowNbr = 1 To LastRow
            If RowNbr = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = LastRow
                Progress.Text = "Reading Map Codes ..."
                Progress.Show()
                ProgressShowing = True
            End If

            RowFields = 0
            For ColNbr = 1 To iMaxMapCodeCol
                If ColNbr > iMaxMapCodeCol Then Exit For
                sMapCodeRow(ColNbr) = XLWS.Cells(RowNbr, ColNbr).Value
                sMapCodeRow(ColNbr) = RTrim(sMapCodeRow(ColNbr))
            Next ColNbr

            If SheetStarted Then
                sX = sMapCodeRow(1)
                If sX <> "" Then
                    TotMapCodeSub += 1
                    ' Capacity grows in blocks of 200. For example, the 201st code raises the size
                    ' to 400 and keeps the existing entries.
                    If TotMapCodeSub > MaxMapCodeSub Then
                        MaxMapCodeSub += 200
                        ReDim Preserve AryMapCode(MaxMapCodeSub)
                        ReDim Preserve AryMapCodeDescr(MaxMapCodeSub)
                    End If
                    AryMapCode(TotMapCodeSub) = sX
                    AryMapCodeDescr(TotMapCodeSub) = sMapCodeRow(2)
                End If
                iCurrID = iCurrID + 1
            Else
                If TierLevel = 3 Then
                    ' The marker must match exactly, in upper case, after the right trim.
                    If sMapCodeRow(1) = "TIER 3" Then SheetStarted = True
                ElseIf TierLevel = 4 Then
                    If sMapCodeRow(1) = "TIER 4" Then SheetStarted = True
                End If
            End If

            'Progress bar
            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
        Next RowNbr

        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If


        ' Releases the worksheet, workbook and application COM objects after closing and quitting
        ' so the Excel process can end. The workbook and application references are then set to
        ' Nothing.
        If Runtime.InteropServices.Marshal.IsComObject(XLWS) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLWS)
        XLWB.Close()
        If Runtime.InteropServices.Marshal.IsComObject(XLWB) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLWB)
        XLWB = Nothing
        XLAPP.Quit()
        If Runtime.InteropServices.Marshal.IsComObject(XLAPP) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLAPP)
        XLAPP = Nothing
        MapCodesHaveBeenRead = True

    End Sub

    ''' <summary>
    ''' Reads the active tier's map workbook in the layout CreateMapFile writes. Rows are skipped
    ''' until a header with Number, Name and Type in columns A to C. After that, each row whose code
    ''' has a hyphen as its second character is an account row. Its codes are copied to the matching
    ''' loaded account's index, and its code is added to MapFileAcCode for
    ''' ReadAndCheckTheMYOBMapFile. A map row with no matching account prompts the user, who may
    ''' stop the read.
    ''' </summary>
    Public Sub ReadTheMYOBMapFile()

        Dim iCurrID As Int16 = 0
        Dim iMaxMapCol As Int16 = 8 'default setting

        If TierLevel = 3 Then
            iMaxMapCol = 9
            MapFilePath = MapFileTier3Path
            MapFileName = MapFileTier3Name
        Else
            MapFilePath = MapFileTier4Path
            MapFileName = MapFileTier4Name
        End If

        Dim sMapRow(iMaxMapCol) As String

        ' Sized by TotAcSub, so the accounts must already be loaded. Accounts missing from the map
        ' keep no code.
        ReDim AcServPerfCode(TotAcSub)
        ReDim AcFinPerfCode(TotAcSub)
        ReDim AcFinPosnCode(TotAcSub)
        ReDim AcCFlowCode(TotAcSub)
        ReDim AcRecPayCode(TotAcSub)
        ReDim AcResComCode(TotAcSub)
        AccsNotFound = 0

        TotMapSub = 0
        MaxMapSub = 0
        ' Starts True and goes False on a missing file, when the user chooses to stop, or when no
        ' header row is found.
        ExitOkay = True

        If My.Computer.FileSystem.FileExists(MapFilePath & MapFileName) = True Then
            N = 0
        Else
            sTxt = "The Map file " & MapFileName & " does not exist." & vbNewLine
            sTxt = sTxt & " " & vbNewLine
            iMsgR = MsgBox(sTxt, , "File not found")

            ExitOkay = False
            ' Skips the reading. The summary below is also skipped because ExitOkay is False, and
            ' the close attempt runs inside the Try.
            GoTo CloseAndExit
        End If

        'Read the MYOB Map File
        XLAPP = New Microsoft.Office.Interop.Excel.Application
        XLWB = XLAPP.Workbooks.Open(MapFilePath & MapFileName)
        RecCount = 0 'for records read
        SheetNbr = 0
        SheetStarted = 0
        SheetNbr += 1

        Progress.Text = "Reading the Map File ..."

        XLWS = XLWB.Worksheets(SheetNbr)
        LastRow = XLWS.Cells.SpecialCells(Microsoft.Office.Interop.Excel.XlCellType.xlCellTypeLastCell).Row

        Started = 0
        SheetStarted = 0
        SheetName = XLWB.Worksheets(SheetNbr).Name

        For RowNbr = 1 To LastRow
            If RowNbr = 1 Then
                Progress.PBar.Minimum = 0
                Progress.PBar.Maximum = LastRow
                Progress.Text = "Reading Map Settings ..."
                Progress.Show()
                ProgressShowing = True
            End If

            RowFields = 0
            For ColNbr = 1 To iMaxMapCol
                If ColNbr > iMaxMapCol Then Exit For
                sMapRow(ColNbr) = XLWS.Cells(RowNbr, ColNbr).Value
                sMapRow(ColNbr) = RTrim(sMapRow(ColNbr))
            Next ColNbr

            If SheetStarted Then
                sX = sMapRow(1)
                ' Account rows are told apart by the hyphen, as in 1-1100. Other rows after the
                ' header fail this test and are only counted in iCurrID.
                If Mid$(sX, 2, 1) = "-" Then
                    TotMapSub += 1
                    If TotMapSub > MaxMapSub Then
                        MaxMapSub += 200
                        ' MapFileAcCode grows in blocks of 200, keeping the entries already
                        ' stored.
                        ReDim Preserve MapFileAcCode(MaxMapSub)
                    End If
                    MapFileAcCode(TotMapSub) = sX

                    sCrtLD = Left(sX, 1)

                    AcctFound = 0 'Assume that the input item was not found
                    ' The first loaded account with the same code takes the row. Tier 3 copies
                    ' columns E to H and Tier 4 columns E to G, matching the layout CreateMapFile
                    ' writes.
                    For AcSub = 1 To TotAcSub
                        If AcCode(AcSub) = sX Then
                            If TierLevel = 3 Then
                                AcServPerfCode(AcSub) = sMapRow(5)
                                AcFinPerfCode(AcSub) = sMapRow(6)
                                AcFinPosnCode(AcSub) = sMapRow(7)
                                AcCFlowCode(AcSub) = sMapRow(8)
                            End If

                            If TierLevel = 4 Then
                                AcServPerfCode(AcSub) = sMapRow(5)
                                AcRecPayCode(AcSub) = sMapRow(6)
                                AcResComCode(AcSub) = sMapRow(7)
                            End If

                            AcctFound = True
                            Exit For
                        End If

                    Next AcSub
                    'Warn the User if an account in the Map is not found 
                    If AcctFound = False Then
                        AccsNotFound += 1
                        sTxt = "Account number " & sX & " in the MYOB Map file was not found in the MYOB Data file. " &
                                                                                                                    vbNewLine
                        sTxt = sTxt & "  You could remove it from the Map file if you wish." & vbNewLine & vbNewLine
                        sTxt = sTxt & "  Do you want to continue?"
                        iMsgR = MsgBox(sTxt, vbYesNo, "Account not found")
                        If iMsgR = vbNo Then
                            ExitOkay = False
                            ' Leaves the row loop, so no later map rows are read.
                            Exit For
                        End If
                    End If
                End If
                iCurrID = iCurrID + 1
            Else
                ' Header detection needs exact, case-sensitive text in columns A to C, as written
                ' in the third heading row by CreateMapFile.
                If sMapRow(1) = "Number" And sMapRow(2) = "Name" And sMapRow(3) = "Type" Then SheetStarted = True
            End If

            'Progress bar
            RecCount += 1
            Progress.PBar.Value = RecCount
            Application.DoEvents()
        Next RowNbr

CloseAndExit:
        If ProgressShowing = True Then
            Progress.Hide()
            Progress.Close()
            ProgressShowing = False
        End If

        ' Reached only while ExitOkay is still True. Any row read after the header makes iCurrID
        ' non-zero and the read succeeds. With no header row, iCurrID stays 0 and, since Started
        ' was set to 0 above, the invalid-format message is shown.
        If ExitOkay = True Then
            sTxt = ""
            If iCurrID Then
                ExitOkay = True
            ElseIf Started Then
                sTxt = "Some Accounts in the Map file were not found in the " & DataSourceFileType & " file." _
                     & vbNewLine
                sX = "Missing Accounts"
                ExitOkay = False
            Else
                sTxt = "Invalid format for the Map file." & vbNewLine
                sTxt = sTxt & vbNewLine & "Column headings required: "
                sTxt = sTxt & vbNewLine & "'Account Name'..'Account Number'.. 'Account Type'..'Account Class'...etc"
                sTxt = sTxt & " " & vbNewLine
                ExitOkay = False
            End If
            If sTxt <> "" Then iMsgR = MsgBox(sTxt, , "Map File")
        End If

        ' Closing is wrapped because no workbook was opened in this call on the missing-file path,
        ' and any failure here is ignored.
        Try
            XLWB.Close()
            XLAPP.Quit()
            If Runtime.InteropServices.Marshal.IsComObject(XLWS) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLWS)
            If Runtime.InteropServices.Marshal.IsComObject(XLWB) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLWB)
            If Runtime.InteropServices.Marshal.IsComObject(XLAPP) Then Runtime.InteropServices.Marshal.ReleaseComObject(XLAPP)
            XLWB = Nothing
            XLAPP = Nothing
        Catch ex As Exception
            'If a problem occurs - nothing can be done
        End Try

    End Sub

End Module
