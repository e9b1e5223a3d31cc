Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.Odbc
Imports System.Threading

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.ApplicationServices

Imports MYOB.AccountRight.SDK
Imports MYOB.AccountRight.SDK.Services
Imports MYOB.AccountRight.SDK.Services.Sale
Imports MYOB.AccountRight.SDK.Contracts
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Contracts.Sale
Imports MYOB.AccountRight.SDK.Communications
Imports MYOB.AccountRight.SDK.Exceptions


Partial Module AllCommonStuff

    ' Common Stuff for Reports

    Public CrLf As String

    ''' <summary>
    ''' Every field in this module is one copy shared by the whole program for as long as it runs. A
    ''' value set while producing one report is still there for the next unless something resets it.
    ''' Until assigned, numbers are 0, Booleans False and Strings Nothing, so every Short flag
    ''' starts off.
    ''' </summary>
    Public AbortHits As Short                                 ' Tries to read locked record
    Public AccountsLoadedByCode As Boolean                    ' Main Accounts have been read by code
    Public AccountsLoadedByID As Boolean                      ' Main Accounts have been read by ID
    ''' <summary>
    ''' Short flags like this one compare against 1. Assigning True to a Short stores -1, which a
    ''' test for 1 reads as off, so set these with 1 and 0 rather than True and False.
    ''' </summary>
    Public AccumulateInvoice As Short                         ' 1 = Accumulate Sales on Invoices
    Public AnyDateRange As Short                              ' =1 is Use Dates in reports
    Public AnyTwelveMonths As Short                           ' =1 is Use previous 12 months
    Public AnyYearOkay As Boolean                             ' true = any year is allowed to be selected
    Public ApplicationPath As String                          ' Path to Applications_Path.ini
    Public APIDriver As Boolean
    Public APISub As Integer
    Public AppDrive As String                                 ' Drive letter for app
    Public AppHelpFile As String                              ' Full path name for help file
    Public AutoLogin As Boolean                               ' True = Automatic login
    Public BodyFont As Short                                  ' Standard font for body of text in Label files
    Public CalculatePCSales As Short                          ' 1 = Calculate sales from Extended prices
    Public CardType As String                                 ' The Category Type of Cards for Consolidation
    Public CashBasis As Short                                 ' GL report on Cash basis
    Public CategoryDefinition As String
    Public CheckSaleDates As Short                            ' Reports should check Sales for Dates
    Public Clearwater As Short                                ' 1 = Clearwater app
    Public ClosedSalesOnly As Boolean                         ' Read only closed sales
    ''' <summary>
    ''' On a cash flow statement, closing cash is opening cash plus the net cash movement. Opening
    ''' 5,000.00 with a net inflow of 1,200.00 gives closing 6,200.00. The this-year and last-year
    ''' pairs each follow that rule on their own.
    ''' </summary>
    Public ClosingCashThisYear As Decimal                     ' Closing Cash this year for Cash Flow Report
    Public ClosingCashLastYear As Decimal                     ' Closing Cash last year for Cash Flow report
    Public CombineSubCodes As Short
    Public CompanyName As String                              ' Full Company Name in file being read or printed
    Public CompanyAbbrev As String                            ' Name used on reports
    Public CompanyFileName As String                          ' Name of file currently being used
    ''' <summary>
    ''' With the month before the year, these four characters do not sort by date. Swap them to YYMM
    ''' before ordering files by this number.
    ''' </summary>
    Public CompanyFileNumber As String                        ' MMYY File Number in CompanyFileName
    Public CompanyFileVersion As String                       ' MYOB Version Number of the company file
    Public CompanyFileProduct As String                       ' MYOB Version of the company file
    Public CompanyFileType As String                          ' CSV, Sage50, MYOB, or Xero
    Public CompanyFileUID As String
    Public CompanySerialNumber As String                      ' MYOB Serial Number of the company file
    Public ConsGroupName As String
    Public ConsReportName As String
    Public ConsolidateFiles As Boolean                        ' Consolidate files
    Public ConsolidateGroupName As String
    Public ConsolidateHoldingCompany As String
    Public ConsolidateReportHeading As String
    Public ConvertToLocal As Short                            ' Convert currency to local amounts
    Public COSInclOpBal As Short                              ' 1 = Include OpBal for Cost Of Sales
    Public COSGroup1Ac As String                              ' Account nbr for 1st COS Group
    Public COSGroup2Ac As String                              ' Account nbr for 2nd COS Group
    Public COSGroup3Ac As String                              ' Account nbr for 3rd COS group
    Public COSGroup1Name As String                            ' Description for 1st COS Group
    Public COSGroup2Name As String                            ' Description for 2nd COS Group
    Public COSGroup3Name As String                            ' Description for 3rd COS Group
    Public COSGroup3Max As String
    Public CurrentFileName As String                          ' file name last read
    Public CSVFile As Boolean                                 ' .CSV data file loaded
    Public CustomersHaveBeenReadByID As Boolean
    Public CustomListsCustomerLoaded As Boolean
    Public CustomListsItemLoaded As Boolean
    Public CustomListsSupplierLoaded As Boolean
    Public DateTypedIn As Short                               ' 1 = Dates has been typed in
    Public DataItems() As String                              ' Items defined in .CSV setting file
    Public DataSetFileName As String                          ' Selected Datafile Name
    Public DataSourceFileType As String                       ' Type of datafile selected
    Public DBaseContact As String                             ' Database contact person
    Public DBaseCountry As String
    Public DBaseVersion As String
    Public DBaseFax As String                                 ' Database Fax number
    Public DBasePhone As String                               ' Database Phone number
    Public DefaultPrinter As String                           ' User(Menu) default printer for printer
    Public DefaultSourceAc As String                          ' Account Nbr to be used as Sales Source
    Public DontOPenExcel As Boolean
    Public DoubleSpacing As Short                             ' 1 = Doublespace on Excel sheet
    Public EscapeKeyPressed As Boolean
    Public EventInterval As Integer
    Public EventItems As Integer
    Public Excel2003 As Boolean
    Public ExcelFile As Short                                 ' 1 = Send output to Excel file
    ''' <summary>
    ''' An XLS sheet holds at most 65,536 rows by 256 columns, while an XLSX sheet holds 1,048,576
    ''' by 16,384. The extension therefore decides how large an output sheet can grow.
    ''' </summary>
    Public ExcelExtension As String                           ' Input .CSV or output Xls or Xlsx file extension
    Public ExcelFileOpen As Short                             ' 1 = Excel program is running
    Public ExcelInputFile As Boolean                          ' True when reading an Excel File
    Public ExcelOutputFile As Boolean                         ' True when Excel File is sent to Excel
    Public ExcludeCustomers As Short
    Public ExcludeSubTotals As Short
    Public ExitOkay As Boolean
    Public File1File As String
    Public File1Path As String
    Public File2File As String
    Public File2Path As String
    Public File3File As String
    Public File3Path As String
    Public FileType As String                                 ' XLSX, XLS. CSV, .... depending on input
    Public Finished As Short
    Public FirstCheck As Short
    Public FirstMonthForReporting As Short
    Public FixedPath As String                                ' 1 = Use Fixed Path for Label files
    Public FoundType8 As Short                                ' Layout spec (ordered columns)
    Public FoundType9 As Short                                ' Header Type
    Public FoundAddr2 As Short                                ' Second line in address found on Debtor cards
    Public FoundAddr3 As Short                                ' Third line is address found on Debtor cards
    Public FoundAddr4 As Short                                ' Fourth line in address found on Debtor cards
    Public FoundType4 As Short                                ' Contact person found on Debtor cards
    Public FoundType5 As Short                                ' Phone number 1 found on Debtor cards
    Public FoundType6 As Short                                ' EMail found on Debtor cards
    Public FranchiseesOnly As Boolean                         ' Override Include Codes for Franchisee Report
    Public FullCustCodeLen As Short                           ' length of full Cust Code
    Public FullCustNameLen As Short                           ' length of custom list name field
    Public FullItemCodeLen As Short                           ' Full length of Item Code
    Public FullItemNameLen As Short                           ' Length of Item Custom List Name field
    Public FullItemsHaveBeenRead As Boolean
    Public FullJobsHaveBeenRead As Boolean
    Public FstMthNbr As Short
    Public FstMthPd As Short
    Public LstMthPd As Short
    Public FstMthYtd As Short
    Public LstMthYtd As Short
    Public FstYear As Short
    Public LstYear As Short
    Public GotCompanyInfo As Boolean
    Public GotLocations As Boolean
    ''' <summary>
    ''' Decimal keeps cents exact: 0.10 + 0.20 is exactly 0.30 here, where Double gives
    ''' 0.30000000000000004. Money totals therefore stay in Decimal fields like this one.
    ''' </summary>
    Public GrTotal As Decimal
    Public GotError As Short                                   ' Return code for GetSalesData
    Public GroupByIdent As Short                              ' Sort on Group Identifier
    Public GroupByList As Short                               ' Sort on CustomList field
    Public GroupDefinitionCustomer As String                  ' Customer header Group Identifier
    Public GroupDefinitionItem As String                      ' Item header Group Identifier
    Public GroupDefinitionSupplier As String                  ' Supplier header Group Identifier
    Public GroupType As String                                ' Item Group Type
    Public GSTName As String                                  ' Name used for GST
    Public HeadingFont As Short                               ' Standard font for heading in Label files
    Public HelpContextID As Short
    Public HelpFileName As String                             ' Name of Help File
    Public HourlyRate As Double                               ' Hourly rate
    Public IncludeBalances As Short
    Public IncludeBudgets As Short                            ' 1 = Update and display budget figures
    Public IncludeCardDetails As Short                        ' 1 = Include Phone, FAX, Email,...
    Public IncludeCents As Boolean
    Public IncludeDebtor As Short                             ' Include Debtor cards on label file
    Public IncludeDescription As Short                        ' 1 =  Include Job description
    Public IncludeFeeSummary As Short                         ' Show single fee summary
    Public IncludeGJ As Short
    Public IncludeGrandTots As Short                           ' 1 = Grand Total desired for each column
    Public IncludeGSTCol As Short
    Public IncludeInvNo As Short
    Public IncludeItemOnly As Boolean
    Public IncludeJournals As Integer
    Public IncludeLastYear As Short
    Public IncludeMthCols As Short                            ' 1 = Include month Column Number
    Public IncludeNoSales As Short                            ' Include items with no sales
    Public IncludeNoSP As Short                               ' Include TBill Items with No SP
    Public IncludeODBC As Boolean                             ' Tru = Dates for ODBC Data
    Public IncludeOpBal As Short                              ' 1 = Include OpBal
    Public IncludeOrders As Short                             ' 1 = Include Processed orders
    Public IncludePaidOnly As Boolean                         ' Report on paid invoices only
    ''' <summary>
    ''' A percentage change is (this year - last year) / last year x 100, so 120 against 100 gives
    ''' 20. Computed in Decimal, a last-year value of 0 throws DivideByZeroException instead of
    ''' giving Infinity as Double would. Check for a zero base before dividing.
    ''' </summary>
    Public IncludePercentCols As Boolean                      ' True = Include Percentage Change Column
    Public IncludePrice As Short                              ' Include Inventory Selling Price
    Public IncludeQty As Short                                ' 1 = Include Quantity
    Public IncludeSales As Short                              ' 1 = Sales amount needed (data')
    Public IncludeUnitSales As Short                          ' 1 =Include Unit Sales
    Public IncludeVarPercent As Short
    Public IncomeAccounts As String                           ' Defines income accounts in Consolidation
    Public IniFileLinesAssigned As Short                      ' Nbr of .CYS setting entries read
    Public InventoryItemsHaveBeenRead As Boolean
    Public InventoryOnly As Boolean                           ' True = Only include Items records in item report
    Public ItemCustomListsLoaded As Boolean
    Public ItemCustomList1Name As String
    Public ItemCustomList2Name As String
    Public ItemCustomList3Name As String
    Public ItemList1 As String
    Public ItemList2 As String
    Public ItemList3 As String
    Public JnlSub As Integer
    Public JobBgtFileExists As Short                          ' 1 = The Budget file for MYOB9 & 10 checked
    Public JobLyrFileExists As Short                          ' 1 = The Prev Month file for MYOB9 & 10 checked
    Public JobDefinition As String
    Public JobsRead As Boolean                                ' The Jobs list has been loaded
    Public LabelsToPrint As Short                             ' Nbr of labels to print this run
    ''' <summary>
    ''' Skipping 5 labels on a fresh sheet starts the output at the sixth label position.
    ''' </summary>
    Public LabelsToSkip As Short                              ' Nbr of labels to skip at start of run
    Public LastCheck As Short
    Public LastFromDate As String                             ' Start date of last Activity List
    Public LastToDate As String                               ' End date of last avtivity list
    Public LastMonthInYear As Short
    Public LicenceExpired As Short                            ' 1 = Licence has expired
    Public LinkedAccountsRead As Boolean
    Public List1ID As Integer                                 ' ID for Customer List 1
    Public List2ID As Integer                                 ' ID for Customer List 2
    Public List3ID As Integer                                 ' ID for Customer List 3
    Public LongestItemCode As Short                           ' Longest Item Code
    Public LongestItemName As Short                           ' Longest Item Name List Item
    Public LowestAcLD As String                               ' Lowest account level description
    Public LSLines As Short                                   ' Nbr lines per Layby Lesson label file
    Public MainCardsHaveBeenRead As Boolean
    Public MainItemsHaveBeenRead As Boolean
    Public MakeChart As Short                                 ' 1 = Insert a chart after total lines
    Public MakeNewLogin As Boolean                            ' True = Ok to make a new login
    Public MapCodesHaveBeenRead As Boolean
    Public MapFileHasBeenRead As Boolean
    Public MaxNbrfiles As Short                               ' Max files for Consolidation
    Public MergeCols As String
    Public MultipleLocations As Boolean
    Public MultiPeriodReport As Short                         ' Report can display multiple periods
    Public MyobFile As String                                 ' The company file name read by MYOB
    Public MyobPath As String
    Public MYOBInterface As String                            ' Type of interface starting report
    Public MYOBReport1 As String                              ' 1st report number
    Public MYOBReport2 As String                              ' 2nd report number
    Public MYOBReport3 As String                              ' 3rd report number
    ''' <summary>
    ''' A line with n delimiters has n + 1 fields, so "a,b,c" has 2 commas and 3 fields.
    ''' </summary>
    Public NbrDelimiters As Short                             ' Nbr of commas in .CSV setting file
    Public NbrFiles As Short                                  ' Nbr of files for Consolidation
    Public NbrItems As Short                                  ' Nbr of Tickbox items selected
    Public NbrSelected As Short
    Public NbrMthsPd As Short
    Public NbrMthsYtd As Short
    Public NbrTimes As Short
    Public NeedInclusiveSales As Boolean
    Public NeedCustomLists As Boolean
    Public NeedNewAPIToken As Boolean                         ' True = get a new token
    Public NeedRGB As Boolean
    Public NeedSubTotal As Short                              ' Set when value needs to be subtotalled in Labels
    Public NewPageFlag As Short
    Public NextCol As Short
    Public NoCompanyHeading As Boolean
    Public NoDisplayLoading As Short                          ' 1 = no Loading message
    Public NoIniFile As Short                                 ' No setup file found
    Public NoPageNbr As Short                                 ' no page number in Label file header
    Public NoProgressBar As Boolean
    Public NoReportDate As Short                              ' no report date in Label file header
    Public NoSecondColumn As Short                            ' Suppress 2nd column of values
    Public NoTotalPercent As Short
    Public ODBCDSName As String                               ' name of created MYOB ODBC Data Source
    Public Oncloud As Boolean
    Public OnlyFromNeeded As Short                            ' 1 = Only need a From Date
    Public OnlyToNeeded As Short                              ' 1 = Only needs a To Date
    Public OpeningCashThisYear As Decimal                     ' Opening Cash this year for Cash Flow Report
    Public OpeningCashLastYear As Decimal                     ' Opening Cash last year for Cash Flow report
    Public OutputFileExtension As String
    Public OutputFilePath As String
    Public OutputFileName As String
    Public OutputFileNameNoExtension As String
    Public OutputFileType As String                           ' Type of output file
    Public PageBreakAcs As String                             ' Account types to be printed on separate page
    Public PageBreakFlag As Short
    Public PageSkipV As Integer                               ' # lines to skip on a new page
    Public PageTopV As Integer                                ' # lines to skip to get past the header on new page
    Public PageNbr As Short
    Public PartialSelection As Boolean                        'Defines Set of Tickboxes VS selection from Listboxes
    Public PercentAbove100 As Short                           ' Print Percents above 100% is asterisks
    Public PreLoadCust As Short                               ' 1 = load Customer Information
    Public ProgramDataFolder As String
    Public ProgramFileFolder As String
    Public PrintAcNbrs As Short                               ' Print nbrs and descriptions for Accounts 
    Public PrintBalance As Short
    Public PrintLevel As Short
    Public PrintLastYear As Short
    Public PrintMonthName As Short
    Public PrintToFile As Short                               ' 1 = Print results to file
    Public PrintToPrinter As Short                            ' 1 = Print to Printer
    Public PrintYTD As Boolean                                ' Print YTD amounts on "MTD" reports
    Public PrnCancelled As Short
    Public PrnCopies As Short
    Public PrnOrient As Short
    Public PrnSpacing As Short
    Public ProdCatName As String
    Public ProfitV As Decimal
    Public ProgressShowing As Boolean
    Public PTLines As Short                                   ' Nbr lines per Plantation Sales label file
    Public QtyDecimals As Short
    Public ReadingLastYear As Short                           ' 1 = Reading previous years data
    Public RecCount As Integer
    Public RegisteredToName As String                         ' Name user has registered to. Used for selecting data
    ''' <summary>
    ''' Like every unbounded array in this module, this one is Nothing until ReDim. TotalReports,
    ''' TotalSearchs and TotalTools are separate counts, so keep each count within the bound of
    ''' RptNames/RptSub, SearchNames and ToolNames respectively.
    ''' </summary>
    Public RptNames() As String
    Public RptSub() As Short
    Public Lorlaro As Boolean                                 ' read by the demo limits; never set
    Public RegOkay As Short                                   ' 1 = User is Registered
    Public RepeatHeadings As Short                            ' 1 = repeat headings at start of each page
    Public ReportbyCustomer As Short
    Public ReportFinPerfPath As String
    Public ReportFinPerfName As String
    Public ReportFinPosnPath As String
    Public ReportFinPosnName As String
    Public ReportCFLowPath As String
    Public ReportCFLowName As String
    Public ReportRecPayPath As String
    Public ReportRecPayName As String
    Public ReportResComPath As String
    Public ReportResComName As String
    Public ReportServPerfPath As String
    Public ReportServPerfName As String
    Public MapFilePath As String
    Public MapFileName As String
    Public ReportCodePath As String
    Public ReportCodeName As String
    Public MapFileTier3Path As String
    Public MapFileTier3Name As String
    Public MapFileTier4Path As String
    Public MapFileTier4Name As String
    Public TemplateTier3Path As String
    Public TemplateTier3Name As String
    Public TemplateTier4Path As String
    Public TemplateTier4Name As String
    Public ReportOutputPath As String                         ' Output path for standard reports
    Public ReportOutputName As String                         ' Default output file name
    Public ReportIsValid As Boolean                           ' FALSE indicates an invalid report
    Public ReportZone As Short                                ' Printing Zone for current item
    Public RetainAPIToken As Boolean                          ' True = keep existing token on saved logins
    Public RetainCurrency As Short                            ' Retain currency data (Taken out)
    Public RHTXPos As Short
    Public RHTYPos As Short
    Public RHBXPos As Short
    Public RHBYPos As Short
    Public RoyaltyOnly As Boolean                             ' True = Only include royalty cards in Serv Design report
    Public RptNbr As Short                                    ' Report Sheet number
    Public RptNbrPos As Short                                 ' The position in the report arrays.
    Public RptFavPos As Short                                 ' Point in array for Favourite Label files
    Public RptHuxPos As Short
    Public RptNamePos As Short                                ' Location in array for report name
    Public RptODBC As Short
    Public RptODBCPos As Short
    Public SearchRptNbrPos As Short                           ' Sheet number Array positions for searches
    Public SearchRptHuxPos As Short
    Public SearchRptNamePos As Short                          ' Name Array positions for searches
    Public ToolRptNbrPos As Short                             ' Label Projects Sheet number Array positions
    Public ToolRptHuxPos As Short
    Public ToolRptNamePos As Short                            ' Label Projects Name Array positions
    Public SearchNames() As String                            ' Array of Search Names
    Public SeparateLocations As Boolean
    Public SectionNbr As Short
    Public SectionTotal() As Decimal
    Public SelectDebtor As Integer
    Public SelectedCardID As Integer
    Public SelectedCardUID As String
    Public SelectedGroupNbr As Short
    Public SelectedList As Short                              ' Customer list used in .CSV settings file
    Public SelectedListID As Integer
    Public SelectedYear As Short
    Public SelectedMonth As Short
    Public SelectedWeek As Short
    Public SheetAbbreviation As String
    Public ShowList As Short                                  ' Customer List to show
    Public ShowListID As Integer
    Public ShowMapCodes As Short                              ' Show Parent Account Mapping Codes
    Public SideKickMode As Short                              ' 1 = Sidekick app
    Public SingleJobDefinition As String                      ' Field identifier for job codes
    Public SKReport1 As Short                                 ' Sidekick report number
    Public SKReport2 As Short                                 ' Second sidekick report number
    ''' <summary>
    ''' A Single cannot hold most decimal fractions exactly, so a version such as 10.1 is stored as
    ''' an approximation. Compare these values after rounding, or within a tolerance, rather than
    ''' with =.
    ''' </summary>
    Public SKVersionNbr As Single                             ' Version nbr of sidekick data
    Public SampleContextID As Short
    Public SortArray() As String
    ''' <summary>
    ''' Each sort option is a separate Boolean, so nothing here stops two of them from being True at
    ''' the same time.
    ''' </summary>
    Public SortbyAverage As Boolean                           ' Sort by Average
    Public SortByCurrency As Boolean                          ' True = sort by currency
    Public SortbyCustomer As Boolean                          ' True = sort by Customer Code
    Public SortbyCustID As Boolean                            ' True = sort by Customer ID
    Public SortbyCustItem As Boolean
    Public SortbyDate As Boolean                              ' True = sort by date requested
    Public SortbyDecrease As Boolean
    Public SortByGroup As Boolean                             ' True = sort by group definition
    Public SortbyIncrease As Boolean
    Public SortByInvoice As Boolean                           ' True = sort by invoice number
    Public SortbyItem As Boolean
    Public SortbyJob As Boolean
    Public SortByLocation As Boolean
    Public SortByMargin As Boolean
    Public SortByProfit As Boolean
    Public SortbyDueDate As Boolean
    Public SortbyPrmDate As Boolean
    Public SortbyReference As Boolean
    Public SortbySales As Boolean
    Public SortBySalesPerson As Boolean
    Public SortByState As Boolean
    Public SortbyAvailable As Boolean                         ' Sort by quantity available
    Public SortbyName As Boolean
    Public SortBySupplier As Boolean
    Public SortByTurnover As Boolean
    Public SortList As Short
    Public SortListID As Integer                              ' ID of CustomList to be sorted on
    Public SortOption As Short                                ' number order sorting field option
    Public SortListName As String                             ' Name of sort list
    Public StartingUp As Boolean                              ' Program is starting
    Public StartRow As Short                                  ' Row number to start row increments
    Public SpacesforZeroValues As Short
    Public SubTotal As Decimal
    Public SubTotalLastYear As Decimal
    Public SubTotalsOnly As Short                             ' 1 = print sub-totals only
    Public SubTotalThisYear As Decimal
    Public SupplierCustomListsLoaded As Boolean
    Public SupplierTerm As String
    Public TabComma As String                                 ' Current delimiter in .CSV settings file
    Public TableError As Boolean
    Public TargetPath As String                               ' Path name of destination app for export
    Public TargetFile As String                               ' Filename of destination app for export
    Public TargetTable As String                              ' Access Table Name for file destination
    Public TargetType As String                               ' Type of target file (Access, Excel, etc)
    Public TaxCodesRead As Boolean
    Public Testing As Boolean
    ''' <summary>
    ''' Resize TickBoxID and TickBoxUID together so that one tickbox subscript reaches both an ID
    ''' and a UID.
    ''' </summary>
    Public TickBoxID() As Integer                             ' ID numbers of the setup file access codes
    Public TickBoxUID() As String                             ' UID of the setup file access codes
    Public TierLevel As Short
    Public TimeOutError As Short                              ' Error return time out occurred
    Public TMLines As Short
    Public ToolAction As String                               ' Command given by the calling program 
    Public ToolNames() As String
    Public TotAmtV As Decimal
    Public TotGST As Decimal
    Public TotListSub As Short                                ' Nbr of Custom Lists defined
    Public TotLinkedTaxSub As Short
    Public TotSales As Decimal
    Public TotSortSub As Integer                              ' Nbr of Sort Customer Lists defined
    Public TotalGroups As Short                               ' Nbr of Item Groups defined
    Public TotalReports As Short                              ' Nbr of standard reports available
    Public TotalSearchs As Short                              ' Nbr of searches available (for Help)
    Public TotalSheets As Short                               ' Approximate Nbr of Sheets in the label files
    Public TotalTools As Short                                ' Nbr of label tools available
    Public TotYTD As Decimal                                  ' YTD total for "MTD" reports
    Public TotThisYr As Decimal
    Public TotLastYr As Decimal
    Public TrnExclAmt As Decimal
    Public TrnInclAmt As Decimal
    Public TrnTotal As Decimal
    ''' <summary>
    ''' This field holds a single shared recordset reference, and opening a new recordset into it
    ''' drops the reference to the previous one. Close any recordset still open here before
    ''' reassigning, and treat Trn2RecordSet the same way.
    ''' </summary>
    Public TrnRecordset As ADODB.Recordset
    Public Trn2RecordSet As ADODB.Recordset
    Public TwoFinancialYears As Short                         ' set to 1 for MYOB to read current and previous year
    Public Underline As Short
    Public UniqueFileID As String                             ' Unique File ID for .ini & settup files. Read from file during registration
    Public UseAddress As Short                                ' Use the appropriate address line on the card
    Public UseCalendarYear As Short
    Public UserAccessActive As Boolean
    Public UseExcelColour As Boolean                          ' Turns cell colours on or off
    ''' <summary>
    ''' This is a String, so the codes are the text "1" and "2". Comparing it with the numbers 1 and
    ''' 2 depends on implicit conversion.
    ''' </summary>
    Public UserCountry As String                              ' 1 = Australian accounting. 2 = NZ version
    Public UserLockNbr As String                              ' Licence lock number of logged in user
    Public UserKey As String
    Public UseItmBoth As Short
    Public UseInvDescr As Short
    Public UseItmDescr As Short
    Public UseItmNbr As Short
    Public UseJobDetail As Short
    Public UseJobHeader As Short
    Public UseJobBalance As Short
    Public UseJobLevel As Short
    Public UseLoadFactor As Boolean                           ' True = We want to use the Load Factor in Pt Sales reports
    Public UseOnlyFromDate As Short                           ' 1 = Only Use FromDate in reports
    Public UseOnlyToDate As Short                             ' 1 = Only Use ToDate in reports
    Public UsingCustGroup As Short
    Public UsingItemGroup As Short
    Public UseMTHValues As Short
    Public UseYTDValues As Short
    Public UseLastCost As Short
    Public UserName As String                                 ' Name of logged in user
    Public UserSub As Short                                   ' File Nbr of CurrentTB user
    Public UseShippingAddress As Short                        ' 1 = Use Shipping Address from Debtor Cards
    Public UsingForeignCurrency As Short                      ' Indicates if foreign currencies have been entered
    ''' <summary>
    ''' The common application data folder exists once per machine and is shared by every Windows
    ''' user. Settings written there apply to all users of that PC.
    ''' </summary>
    Public UsingProgramDataFolder As Boolean                  ' is using \CommonAppData\ Folder
    Public WindowsVersion As String
    Public YearStarts As String

    Public AccountGroup() As String                           ' Get and store Account Code part of Transaction
    Public iFound As Short
    Public L As Integer
    Public O As Integer
    Public DD As Short                                        ' Myob Date for Normal report
    Public MM As Short
    Public MMV As Short
    Public YY As Short
    Public YYV As Short
    Public AcFoodFromTo As String
    Public AcFreeIssueSales As String                         ' Free Issue Sales Account Number
    Public AcFreeIssuePurchases As String                     ' Free Issue Purchases Account Nbr
    Public AcServiceFee As String                             ' Account Nbr for Service Fee
    Public AcWagesFromTo As String
    Public BudgetPath As String
    Public BudgetFile As String
    Public BGTFileOkay As Short                               ' Flag to show file ok for updating Budget
    Public CPSPDPath As String                                ' Path to  CPSPD file
    Public CPSPDFile As String                                ' Name of CPSPD file
    Public CPSFileOkay As Short                               ' 1 = CPSPD file is ok (exists)
    Public CrtMthPeriod As Integer
    Public CrtYtdPeriod As Integer
    Public Decimals As Integer
    Public FoodFrom As String                                 ' Source account for Food Sales
    Public FoodTo As String                                   ' Corresponding food costs
    Public ListNbr As Short                                   ' Note there may be more than one list per report
    Public NeedItemDetails As Short                           ' Item details needed in sort order
    Public PCDecimals As Integer
    Public RptPeriod As Integer
    Public Percentage As Double                               ' Update value for growth %
    Public PeriodNbr As Integer                               ' 1 =Annual Data, 2 = Semi-annual data, ... 
    Public PeriodRange As String                              ' Annual, Quarterly, or Monthly
    Public PercentDecimals As Integer
    Public PreviousYear As Integer
    Public PurchasesFrom As String
    Public PurchasesTo As String
    Public ReportFormat As String                             ' Wide or Tall format
    Public RunMode As String                                  ' STD or SK to identify source of call
    Public SalesFrom As String                                ' Budget Account for Sales
    Public SalesTo As String                                  ' Budget Account for Costs
    Public SavedFormat As String                              ' T = Tall, W = Wide, R = Reverse, B = Blank
    Public SavedRange As String                               ' A = Annual, M = Monthly, Q = Quarterly
    Public SavedYear As String                                ' A = All, N = ?, P = ?, U = User/Consultant selects
    Public SheetNbr As Short                                  ' Current sheet nbr for settings
    Public ShowLastYearAsBGT As Short
    Public ShowLastYearBoth As Short
    Public ShowLastYearCol As Short
    Public ShowLastYearMth As Short                           ' 1 = Show last year monthly figures
    Public ShowLastYearVar As Short
    Public ShowLastYearYTD As Short
    Public ShowOnRight As Short                               ' 1 = Show these columns on right side
    Public ShowSelectedYTD As Short                           ' 1 = Show YTD values for selected month
    Public ShowVarLastYear As Short
    Public ThisID As Integer                                  ' Job ID for CoMFree report
    Public ValidJob As Short
    Public V1 As Integer
    Public V2 As Integer
    Public WagesFrom As String                                ' Budget account for Wages
    Public WagesTo As String                                  ' Corresponding Wages total

    ''' <summary>
    ''' These custom list arrays are Nothing until ReDim. Give them equal bounds so that one entry's
    ''' ID, text, list number, name and type share a subscript.
    ''' </summary>
    Public CustomListID() As Integer                          ' Combined ID number of the 3 Custom Lists (max 254)
    Public CustomListText() As String                         ' First 80 characters in combined Custom List text
    Public CustomListNbr() As Short                           ' Map of 3 lists to CustomListID (values 1-3)
    Public CustomListName() As String
    Public CustomListType() As String
    Public LinkedTaxSub As Integer                            ' Current Linked Account being read/assigned
    Public LinkedGSTCodes As Short                            ' Nbr of GST Code Records on file
    ''' <summary>
    ''' These per-code arrays are Nothing until ReDim. Keep their bounds equal and large enough for
    ''' LinkedGSTCodes entries, so that a subscript valid for LinkedGSTCode is also valid for the
    ''' ID, UID, linked accounts and rate.
    ''' </summary>
    Public LinkedGSTCodeID() As Integer                       ' ID # of each GST code in file
    Public LinkedGSTCodeUID() As String                       ' UID of each GST code in file
    Public LinkedGSTCollectedID() As Integer                  ' GSTCollected Account ID Nbr linked to code
    Public LinkedGSTCollectedAcCode() As String               ' Account Code of the GST Collected linked account
    Public LinkedGSTPaidID() As Integer                       ' GSTPaid Account ID Nbr linked to code
    Public LinkedGSTPaidAcCode() As String                    ' Account Code of the GST Paid linked account
    Public LinkedCurrCodes As Short                           ' NBr of currency codes used in this file
    Public UserIDName() As String                             ' Current names in UserIDReport
    Public UserIDReport() As String                           ' Names from setting file to overwrite UserIDName

    Public AcExchID As Integer
    Public AcNameLen As Short
    Public AcNbr As Short
    Public AcSub As Short
    Public ActivitiesRead As Boolean
    Public ActiveOnly As Short
    Public AmtV As Decimal
    Public AmtThisYr As Decimal
    Public AmtLastYr As Decimal
    Public AnnOkay As Short                                   ' 0 = report does not include values for whole year
    Public PdOkay As Short
    Public YtdOkay As Short
    ''' <summary>
    ''' This array holds a Short per customer rather than a Boolean, so test entries for 1. The
    ''' array is Nothing until ReDim, and a customer subscript beyond its bound throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public AryShipCustSelected() As Short                     ' =1 if this customer has been selected for processing
    Public ArySCItemSelected() As Short
    Public AryTBItemSelected() As Short
    Public ArySub As Integer
    Public AryTBoxName() As String
    Public BPFlag As String                                   ' Definves file as BalanceSHeet or P&L
    Public BSAcsLoaded As Boolean
    Public CardSub As Short
    Public CatgySub As Integer
    Public ColNbr As Short
    Public ColumnsWeekly As Short
    Public Coms As Short                                      ' 1 = create a commas file
    Public Consolidate As Short                               ' 1 = consolidating files
    Public CreditV As Decimal 
    Public CrtAccountID As Integer
    Public CrtAcLevel As Short
    Public CrtAmt As Decimal
    Public CrtJobID As Integer
    Public CrtSub As Integer
    Public Currsn As String
    Public CustListItems As Short                             ' Nbr of custom list items
    Public CustSub As Short                                   ' Sub file of Debtors selected for Labels
    Public cX As Decimal
    Public DebitV As Decimal
    Public DebitEntry As Short                                ' 1 = in a DR section when reading a transfer journal
    Public CreditEntry As Short                               ' 1 = in a CR section with reading a transfer journal
    Public DontNeedSP As Short
    Public EmplSub As Short
    Public EmployeeCardsRead As Boolean
    Public FilterByCustGroup As Short
    Public FilterByItemGroup As Short
    Public FmtBrktFound As Short
    Public FmtDecimals As Short
    Public FmtDlsn As Short
    Public FullItemsRead As Boolean
    Public GetActualsforLastYear As Integer
    Public GroupSub As Short                                  ' Items per Ticbox item
    Public HdgTabs As Short                                   ' Nbr of tabs above header levels
    Public HdgText As String
    Public HdgText2 As String
    Public IsCreditValue As Boolean
    Public isEnterprise As Boolean                            ' True = Enterprise version
    Public iSub As Integer
    Public IncludeDetails As Short                            ' 1 = Include details when Consolidating,...
    Public InventoryReqd As Short
    Public InvTypeNbr As Short
    Public IssuingAcID As Integer
    Public IssuingAcCode As String
    Public ItemSub As Integer
    Public JobSub As Integer
    Public JnlRecNbr As Short
    Public KeepExcelFile As Short                             ' 1 = do not erase Excel file
    Public LastArySub As Short
    Public LastSourceID As Integer
    Public LastSourceUID As String
    Public LastCol As Short
    ''' <summary>
    ''' Short holds at most 32,767, which is fewer rows than an XLS sheet (65,536) or an XLSX sheet
    ''' (1,048,576) allows. Assigning a larger row number throws OverflowException, and the same
    ''' limit applies to RowNbr, XLRow and StartRow.
    ''' </summary>
    Public LastRow As Short
    Public LeaveExcelClosed As Boolean
    Public LeftXLCol As Short
    Public Level As Short                                     ' Indicates level of Job code to be used
    Public LineNbr As Short                                   ' Count of items to a line
    Public LHS As Short
    Public LHS1 As Short
    Public LHS2 As Short
    Public RHS As Short
    Public RHS1 As Short
    Public RHS2 As Short
    Public LocnSub As Short
    Public LongestCustName As Short
    Public LongestJobCode As Short
    Public LscpLines As Short                                 ' Nbr lines per Layby Sales label file
    Public MainAccountsRead As Boolean
    Public MainActivitysRead As Boolean
    Public MainCardsRead As Boolean
    Public MainItemsRead As Boolean
    Public MainJobsRead As Boolean
    Public MaxDispenserSub As Short
    Public MaxLocnSub As Short
    Public MaxMainAcSub As Short
    Public MaxMainActSub As Short
    Public MaxMainCrdSub As Short
    Public MaxMainItemSub As Integer
    Public MaxMainJobSub As Short
    Public MaxPriceSub As Short
    Public MaxPurchSub As Short
    Public MaxSPSub As Short
    Public MaxShipSub As Short
    Public MaxSupplSub As Short
    Public MaxTaxSub As Short
    Public MaxTBItems As Short
    Public MaxUserSub As Integer
    Public MthAmt As Decimal
    Public MthNbr As Short
    Public N1 As Short
    Public N2 As Short
    Public NbrWdth As Short
    Public NeedHdg As Short
    Public NeedNewFile As Short
    Public NewDataSource As Boolean
    Public NewPage As Short
    Public NoDateStamp As Short                               ' 1 = Do not include Label set up date stamp
    Public NoMore As Short
    Public NShort As Short
    Public Okay As Boolean
    Public OutputFileAction As String                        ' APPEND or OVERWRITE CSV File
    Public PercentV As Decimal
    Public PrintHeadingLeft As Short
    Public PriceLevel As Short                               ' 1 =  Item has 1 selling price.
    Public PriceSub As Short
    Public PrintMessage As String                            ' Reason for failure of printing
    Public PrtCancelled As Short
    Public Purchsub As Short
    Public PtrtLines As Short                                ' Nbr lines per Plantation Sales lbel file
    ''' <summary>
    ''' Single carries about seven significant digits, so 1234567.89 is held as 1234567.875. Copying
    ''' the value into a Double such as TotQtySold afterwards does not bring the lost digits back.
    ''' </summary>
    Public QtyV As Single
    Public RecipientAcID As Integer
    Public RecipientAcCode As String
    Public RecNbr As Short
    Public ReportByCustGroup As Short
    Public ReportByCategory As Short
    Public ReportByDate As Short
    Public ReportByItem As Short
    Public ReportByItemGroup As Short
    Public ReportByJob As Short
    Public ReqdPriceLevel As Short                           ' Report includes selected Selling Price
    Public RightXLCol As Short
    Public RowNbr As Short
    Public RowFields As Short                                ' Nbr of fields in the current row
    Public RptCustNameLen As Short
    Public RptItemCodeLen As Short
    Public RptItemNameLen As Short
    Public RptLines As Short
    Public SalesByDate As Boolean
    Public SalesBySource As Boolean
    Public SalesV As Decimal
    Public SelectedPriceLevel As Short                       ' 1 ... 10 = Selling Price Level #
    Public Started As Short
    Public SheetFound As Short                               ' 1 = Label Sheet has been found
    Public ShowFiles As Short
    Public ShowPrtDialog As Short
    Public SomethingPrinted As Short                         ' 1 = Something has been printed
    Public SheetName As String
    Public SheetStarted As Short
    Public SortLen As Short
    Public SortListNbr As Short
    Public SortSub As Short
    Public SPMaxSub As Short
    Public SPSub As Short
    Public Tabs As Short                                     ' Nbr of labels across on a page
    Public TBItemSub As Integer
    Public TempTot As Decimal
    Public TempV As Decimal                                  ' a temporary value
    Public TotAcSub As Short
    Public TotAmount As Decimal
    Public TotAmountThisYear As Decimal
    Public TotAmountLastYear As Decimal
    Public TotalV As Decimal
    Public TotDispenserSub As Short
    Public TotPercent As Decimal
    Public TotProfit As Decimal
    Public TotQtySold As Double
    Public TotSalesPersons As Short
    Public TotSPSub As Short
    Public TotSupplSub As Short
    Public TotTBItems As Short
    Public TotTaxSub As Short
    Public TotUnits As Decimal
    Public TotUserSub As Integer
    Public TotV As Decimal
    Public YtdV As Decimal
    ''' <summary>
    ''' Long is 64-bit here, wider than the Integer IDs elsewhere. Moving this value into an Integer
    ''' field such as XAcID throws OverflowException above 2,147,483,647.
    ''' </summary>
    Public GSTCollectedID As Long
    Public GSTPaidID As Long
    Public sCollUID As String
    Public sPaidUID As String
    Public sTaxCode As String
    Public sCollectedCode As String
    Public sPaidCode As String
    Public XAmt As Decimal                                   ' a filtered variable for a variable amount
    Public XQty As Double
    Public XFinYr As Short
    Public XPeriod As Short


    ' These relate to a MYOB Transaction file
    Public XAcID As Integer                                  ' Account ID to be written
    Public XAcParentID As Integer                            ' Account ID's parent account number
    ''' <summary>
    ''' The sign carries the side. A debit of 250.00 is held as -250.00 and a credit of 250.00 as
    ''' 250.00, so summing every line of a balanced journal gives 0. Totals built from this already
    ''' carry the sign and must not negate debits a second time.
    ''' </summary>
    Public XAmount As Decimal                                ' Debit (Negative) and Credit (Positive) amounts
    Public XAmtApplied As Decimal                            ' Amount applied (allocated) to the cost center
    Public XAcLevel As Short                                 ' Account Level Value from MYOB file
    Public XBalance As Decimal                               ' Current Account balance in the MYOB file
    Public XCardSub As Integer                               ' Points TimeBilling to Cards file
    Public sCardUID As String
    Public XCrtAcGuid As Guid                                ' Consultants department account
    Public XCrtGuid As Guid                                  ' UID of the cost center being used
    Public XLCol As Short
    ''' <summary>
    ''' Like LastRow, this is a Short, so row numbers above 32,767 throw OverflowException.
    ''' </summary>
    Public XLRow As Short
    ''' <summary>
    ''' Every procedure shares this one Excel instance through this field. It is a COM object held
    ''' for the life of the program, so the Excel process keeps running while this field, XLWB or
    ''' XLWS still refers to it. Release the worksheet, then the workbook, then the application, and
    ''' set all three to Nothing.
    ''' </summary>
    Public XLAPP As Excel.Application                        ' Excel Application variable
    Public XLWB As Excel.Workbook
    Public XLWS As Excel.Worksheet
    Public XExpenseAcCode As String
    Public XCostofSalesAcID As Integer
    Public XCostofSalesAcCode As String                         ' P&L Code number 50-99
    Public XIncomeAcCode As String
    Public XIncomeAcID As Integer
    Public XExpenseAcID As Integer
    Public XInventoryAcCode As String
    Public XInventoryAcID As Integer
    Public XAccountID As Integer
    Public XAccountUID As String
    Public XCardID As Integer                                ' Debtor/Creditor ID for a transaction
    Public XCardUID As String
    Public XCatgyID As Integer
    Public XCOS As Decimal
    Public XGST As Decimal                                   ' Amount of GST assigned to this transaction
    Public XCurrID As Integer
    Public XCrtID As Integer
    Public XCustID As Integer                                ' Customer ID for a sale
    Public XCustUID As String
    Public XDouble As Double
    ''' <summary>
    ''' This is a Double, and a Decimal amount multiplied by it yields a Double in Visual Basic.
    ''' Convert the product back with CDec before storing it in a Decimal field such as XAmount; the
    ''' same applies to XCurrRate and XTaxRate.
    ''' </summary>
    Public XExchRate As Double
    Public XGroupID As Integer
    Public XGSTAmt As Decimal                                ' GST amount on a line item
    Public XExclAmt As Decimal                               ' Excluding Tax amount of a line item
    ''' <summary>
    ''' On one line, the including amount equals the excluding amount plus the GST. For example,
    ''' 100.00 excluding with 10.00 GST is 110.00 including. Keep the three in step whenever one of
    ''' them is adjusted.
    ''' </summary>
    Public XInclAmt As Decimal                               ' Including Tax amount of a line item
    Public XInclTot As Decimal                               ' Total ecluding GST and Including tax
    Public XItemID As Integer
    Public XItemUID As String
    Public XJobID As Integer
    Public XJobUID As String
    Public XJobLevel As Short
    Public XJobParentID As Integer
    Public XLDescr As String
    Public XLFile As String
    Public XLPath As String
    Public XListID As Integer                                ' Source account ID number
    Public XList1ID As Integer
    Public XList2ID As Integer
    Public XList3ID As Integer
    Public XLocnID As Integer
    ''' <summary>
    ''' This is a 32-bit Integer, with a range of -2,147,483,648 to 2,147,483,647.
    ''' </summary>
    Public XLong As Integer
    Public XMth As Short
    Public XPercent As Double
    Public XRoyalty As Decimal
    Public XSaleID As Integer
    Public XSaleUID As String
    Public XSalespersonID As Integer
    Public XSalespersonUID As String
    Public XSourceID As Integer
    Public XSourceUID As String
    Public XSupplierID As Integer
    Public XSupplierUID As String
    Public XTaxCodeID As Integer
    Public XTotalLines As Decimal
    Public XTotalTax As Decimal
    Public XUnitPrice As Double
    Public XYear As Short
    Public XDiscount As Decimal
    Public XCurrRate As Double

    Public AmountThisYrCol As String                         ' Number of month Total Amount column
    Public AmountLastYrCol As String                         ' Number of month Total % column
    Public AcNbrCol As String
    Public AcNameCol As String
    Public DescrCol As String
    Public MapCodeCol As String
    Public NameCol As String
    Public NotesCol As String

    ' Account details
    Public BalSheetAcCode() As String                        ' code for BalSheet Account (code)
    ''' <summary>
    ''' These arrays are declared without bounds, so they are Nothing until ReDim, and UBound or any
    ''' index on them throws before then. Resize them to the same bound as BalSheetAcCode so that
    ''' one subscript reaches a matching code, balance, currency and funds flag. Use ReDim Preserve
    ''' to keep entries already loaded.
    ''' </summary>
    Public BalSheetBalanceThisYear() As Decimal              ' Balance of account
    Public BalSheetBalanceLastYear() As Decimal
    Public BalSheetCurrency() As String                      ' Currency of account
    Public BalSheetIsFunds() As Boolean                      ' BalSheet Funds Accounts contains X (Code)
    Public ProfitLossAcCode() As String                      ' code for Profit&Loss Account (Code)
    ''' <summary>
    ''' The rule for the balance sheet arrays applies here too. These are Nothing until ReDim and
    ''' are resized together with ProfitLossAcCode, so one subscript gives a matching code, balances
    ''' and currency.
    ''' </summary>
    Public ProfitLossThisYear() As Decimal                   ' Balance of account
    Public ProfitLossLastYear() As Decimal
    Public ProfitLossCurrency() As String

    ''' <summary>
    ''' Each component runs from 0 to 255. The three combine as red + green x 256 + blue x 65,536,
    ''' the form used by the Visual Basic RGB function and Excel's Color property. For example,
    ''' components 10, 20 and 30 give 1,971,210.
    ''' </summary>
    Public RGBC1 As Short                                    ' RGB colour values
    Public RGBC2 As Short
    Public RGBC3 As Short
    Public RGBVLG1 As Short                                  ' Very Light Green value
    Public RGBVLG2 As Short
    Public RGBVLG3 As Short

    ' Used for API transfers
    Public AllowAPI As Boolean
    ''' <summary>
    ''' Under OAuth an access token expires after a short time, and the refresh token is what
    ''' obtains a replacement. Keep the access token and refresh token from the same grant together,
    ''' and replace both when a new pair arrives.
    ''' </summary>
    Public APIAccessToken As String                          ' Current access token
    Public APIConfig As ApiConfiguration                     ' Used to access the API 
    Public APIConfigText As String                           ' API Configuration Text
    Public APICLientSecret As String
    Public APIClientID As String
    Public APICloud As Boolean                               ' True = MYOB AccountRight Cloud
    Public APIDataFile As Contracts.CompanyFile
    Public APIFile As Contracts.CompanyFile
    Public APIFileUID As String
    Public APIKey As String
    Public APILocation As String
    Public APIPassword As String
    Public APIRefreshToken As String
    Public APIRemote As String
    Public APIScope As String
    Public APISecret As String
    Public APIServerName As String
    Public APITokenURL As String
    Public APIUserID As String
    Public APIUsername As String
    Public APIUserURL As String
    Public APIWebAddress As String

    Public BoxWidth As Double                                ' Standard width for Labels
    Public BoxDepth As Double                                ' Standard Depth for Labels
    Public CrtXPos As Short
    Public CrtYPos As Short
    Public LHBXPos As Short
    Public LHBYPos As Short
    Public LHTXPos As Short
    Public LHTYPos As Short

    ' Used for Label printing
    Public InvcShowValues As Short
    ''' <summary>
    ''' The number of labels on one page is LblsPerRow x LblsPerCol, so 3 across by 7 down gives 21.
    ''' </summary>
    Public LblsPerRow As Short                               ' Standard Arrangement of Multiple labels
    Public LblsPerCol As Short
    Public LblFontSize As Short                              ' Font size for standard output
    Public LblFontBold As Short
    Public LblNameTab As Short
    Public LblCodeGap As Short
    Public LblNameGap As Short
    Public LblTopMargin As Single                            ' Margin for Labels
    Public LblLeftMargin As Single
    Public LblHeight As Single
    Public LblWidth As Single
    Public LblAlignment As String
    Public LblHeadingWidth As Single
    Public LblLineFontSizes As String
    Public LblLineFontHeights As String
    Public LblConvertPrice As Short
    Public LblEject As String                                ' Any new page commands
    Public LblLineSpaces As Short

    ''' <summary>
    ''' Because only the first 30 characters are kept, two list names that differ after character 30
    ''' show the same text here.
    ''' </summary>
    Public SelectedList1Text As String                       ' First 30 chars of List1 name
    Public SelectedList2Text As String                       ' First 30 chars of List2 name
    Public SelectedList3Text As String                       ' First 30 chars of List3 name
    Public ShowListText As String
    Public SortListText As String

    Public sAcInDent As String
    ''' <summary>
    ''' This holds one day before the From date, so a filter using strict "greater than" against it
    ''' still includes the From date itself.
    ''' </summary>
    Public sAPIFromDateLessOne As String                     ' API From DateLessOne
    ''' <summary>
    ''' This holds one day after the To date, so a filter using strict "less than" against it still
    ''' includes the To date itself.
    ''' </summary>
    Public sAPIToDatePlusOne As String                       ' API to Date PLus One
    Public sBalanceDate As String
    Public sCategoryCode As String
    Public sCeasePrinting As String                          ' Used to identify reason for not printing
    Public sCrtAcUID As String
    Public sCrtAcCode As String
    Public sCrtAcNbr As String
    Public sCrtAcName As String
    Public sCrtAcType As String
    Public sCrtActivityDescr As String
    Public sCrtActivityName As String
    Public sCrtActivityUID As String
    Public sCrtAcLevel As Short
    Public sCrtAddress As String
    Public sCrtAddr1 As String
    Public sCrtAddr2 As String
    Public sCrtAddr3 As String
    Public sCrtAddr4 As String
    Public sCrtAddr5 As String
    Public sCrtAmount As String
    Public sCrtCode As String
    Public sCrtContact As String
    Public sCrtCost As String
    Public sCrtCustName As String
    Public sCrtDate As String
    Public sCrtDescr As String
    Public sCrtEmail As String
    Public sCrtField1 As String                              ' used on FTB Cards
    Public sCrtField2 As String                              ' used on FTB Cards
    Public sCrtField3 As String                              ' used for Lectures on FTB Cards
    Public sCrtHeading As String
    Public sCrtIdent As String
    Public sCrtID As String
    Public sCrtIdentifiers As String
    Public sCrtItemCode As String
    Public sCrtItemDescr As String
    Public sCrtItemName As String
    Public sCrtJobDescr As String
    Public sCrtJobName As String
    Public sCrtJobUID As String
    Public sCrtLD As String
    Public sCrtLastName As String
    Public sCrtFirstName As String
    Public sCrtCountry As String                             ' Country
    Public sCrtState As String                               ' State
    Public sCrtCity As String                                ' City
    Public sCrtPostCode As String                            ' Postal Code
    Public sCrtList1 As String                               ' Card List Value (Community)
    Public sCrtList2 As String
    Public sCrtList3 As String                               ' Card List Value
    Public sCrtName As String                                ' Name of Card record
    Public sCrtNotes As String                               ' Used to identify reason for not printing label
    Public sCrtPhone1 As String                              ' Phone1 number
    Public sCrtPhone2 As String                              ' Phone2 number
    Public sCrtPhone3 As String
    Public sCrtRef As String
    Public sCrtQty As String
    Public sCrtRegion As String                              ' Address Region field
    Public sCrtSalutation As String
    Public sCrtSalesPersonUID As String
    Public sCrtStatus As String
    Public sCrtStreet As String
    Public sCrtSuburb As String                              ' Used to extract Suburb and State from a string
    Public sCrtLineMemo As String
    Public sCrtSupplUID As String
    Public sCrtSupplName As String
    Public sCrtTaxCodeUID As String
    Public sCrtTBName As String
    Public sCrtUID As String
    Public sEntryType As String
    Public sFirstDigit As String                             ' First digit in a test string
    Public sFromYMD As String                                ' Start Date if data is to be extracted
    Public sHdg As String                                    ' Temporary file for Acccount headings
    Public sIncomeAcCode As String
    Public sExpenseAcCode As String
    ''' <summary>
    ''' This is a String, not a Boolean, so the flag is compared as text. Under a binary comparison
    ''' "true" and "True" are different values.
    ''' </summary>
    Public sInclusive As String                              ' True = Show Inclusive (GST included) Prices
    Public sInventoryAcCode As String
    Public sInvoiceStatus As String
    Public sInvoiceType As String
    Public sJournalType As String
    Public sLastAcCode As String
    Public sLastAcType As String
    Public sLastYearFrom As String
    Public sThisYearFlippedFrom As String
    Public sLastYearFlippedFrom As String
    Public sLastYearTo As String
    Public sThisYearFlippedTo As String
    Public sLastYearFlippedTo As String
    Public sLastCardName As String
    Public sLastCode As String
    Public sLastCol As String
    Public sLastDigit As String                              ' last digit in a test string
    Public sLastGSTCode As String                            ' Stores value of LastGSTCode.Text
    Public sLastHeading As String                            ' Account heading heading for y-t-d reports
    Public sLastJobCode As String                            ' Job Code of the last job file read
    Public sLastLD As String
    Public sLastMemo As String
    Public sLastLineMemo As String
    Public sLastRef As String                                ' Reference nbr used in last transaction
    Public sLastSplit As String                              ' Last Split number
    Public sLastSrce As String                               ' Source Account used in last entry
    Public sLastUID As String
    Public sLastYear As String
    Public sLeftCol As String                                ' Left "Source" column limit
    Public sList1Text As String                              ' Text for must fields in Customer List 1
    Public sList2Text As String
    Public sList3Text As String
    Public sListType As String                               ' Used for Create file subroutine
    ''' <summary>
    ''' Excel column letters run A to Z for columns 1 to 26, then AA for 27 and AB for 28. Comparing
    ''' these letters as text misorders them, because "Z" sorts after "AA"; compare column numbers
    ''' instead.
    ''' </summary>
    Public sMergeLeftCol As String                           ' Left Column letter stored before a month heading is assigned
    Public sMergeRightCol As String
    Public sODBCStartDate As String
    Public sParameter As String                              ' Designates start and end dates Label param file
    Public sPeriodType As String
    Public sPriceLevelID As String
    Public sPurchaseUID As String
    Public sPercent As String
    Public sQtrFromYMD As String                             ' From date of the quarter being displayed
    Public sQtrLYFromYMD As String                           ' From date of same quarter last year
    Public sQtrLYToYMD As String                             ' To date of same quarter last year
    Public sRightCol As String                               ' Right column (Money) limit
    Public sReportingBasis As String
    Public sSaleUID As String
    Public sShipCust As String
    Public sSplitAddr() As String
    Public sSortOrder As String
    Public sSQL As String
    Public sStartYMD As String                               ' Start date for reporting period
    Public sStartFY As String                                ' Start Year Date
    Public sSupplierUID As String
    Public sTransType As String
    Public sToYMD As String                                  ' End Date if data is to be extracted
    Public sTrnCardName As String
    Public sTrnDate As String
    Public sTrnJob As String
    Public sTrnMemo As String
    Public sTrnLineMemo As String
    Public sTrnRef As String
    Public sTrnSrce As String                                ' source account used in last entry
    Public sTxt As String
    Public sValue As String
    Public sXBought As String
    Public sXDatePaid As String
    Public sXDateYMD As String
    Public sXDescr As String
    Public sXGroup As String
    Public sXPONbr As String                                 ' purchase order number
    Public sXInvDate As String
    Public sXInvNo As String
    Public sXInvTypeID As String                             ' Invoice Type being reported
    Public sXItemGroup As String
    Public sXItemNbr As String
    Public sXItemCode As String
    Public sXItemName As String
    Public sXInventory As String                             ' RGB code of Inventory Account 
    Public sXJob As String
    Public sXLineMemo As String
    Public sXMemo As String
    Public sXMonth As String
    Public sXName As String
    Public sXPerCentFormat As String
    Public sXPrmDate As String
    ''' <summary>
    ''' This field holds a Double, unlike the String fields around it. sXRate, the next field, is a
    ''' Decimal.
    ''' </summary>
    Public sXQty As Double
    Public sXRate As Decimal
    Public sXRef As String
    Public sXSalesPerson As String
    Public sXSold As String                                  ' Current Value of sXSrce
    Public sXSrce As String                                  ' Account Code to use as Source Account
    Public sXSub As String
    Public sXTypeID As String
    Public sXThisDate As String                              ' Current date read
    Public sXFromDate As String
    Public sXToDate As String
    Public sXYear As String

    ''' <summary>
    ''' Pass this as uCommand to HtmlHelp to open a topic by context number, with that number
    ''' supplied in dwData.
    ''' </summary>
    Public Const HH_HELP_CONTEXT As Integer = 15

    ''' <summary>
    ''' Declared Ansi with the HtmlHelpA entry point, so pszFile is converted to a single-byte
    ''' string in the system code page. Characters in the help file path that fall outside that code
    ''' page do not survive the conversion. dwData is an Integer, so a Short such as HelpContextID
    ''' widens into it without loss.
    ''' </summary>
    Private Declare Ansi Function HtmlHelpA Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer

    ''' <summary>
    ''' Every help call comes here. Where hhctrl.ocx cannot be loaded the failure is left in Err
    ''' instead of raising: Help &gt; Contents reports it from there, F1 goes on without help.
    ''' </summary>
    Public Function HtmlHelp(ByVal hwndCaller As Integer, ByVal pszFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
        On Error Resume Next
        HtmlHelp = HtmlHelpA(hwndCaller, pszFile, uCommand, dwData)
    End Function

End Module
