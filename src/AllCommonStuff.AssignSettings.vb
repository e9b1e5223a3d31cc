' Loads program settings from "name=value" lines, reads report data-set lines, and prepares and
' checks one report run, all through module-level state shared with the rest of the module.
' AssignValue maps one setting line onto a global, converting numeric values with Val and
' decrypting the two password settings. GetDataValues reads the company name and builds a list of
' account groups from a data-set file. InitialiseReport resets per-run globals, turns a report
' code into a report number, then runs connection, licence-type and user-access checks that can
' each clear ReportIsValid and show a message.
Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.IO
Imports Microsoft.Office.Interop
Imports MYOB.AccountRight.SDK.Contracts
Imports Newtonsoft.Json
Imports MYOB.AccountRight.SDK.Contracts.Type

Partial Module AllCommonStuff
	''' <summary>
	''' sX must contain "="; with none, InStr gives 0 and Left is called with length -1, which
	''' throws. N, sParameter and sValue are module-level, so they keep the last line's values after
	''' the call.
	''' </summary>
	Private Sub AssignValue(ByVal sX As String)

		' The split uses the first "=", so "Key=a=b" yields the value "a=b", and "Key=" yields an
		' empty value.
		N = InStr(sX, "=")
		sParameter = Left(sX, N - 1)
		sValue = Mid(sX, N + 1)

		' Every test runs with no early exit, and the names must match case exactly (only MYOBPATH
		' is compared in upper case). A name that matches nothing is ignored but still counted
		' below.
		If sParameter = "APILocation" Then APILocation = sValue
		If sParameter = "APIFileUID" Then APIFileUID = sValue
		If sParameter = "APIUserName" Then APIUsername = sValue
		If sParameter = "APIUserID" Then APIUserID = sValue
		' The stored password is encrypted, so it is decrypted as it is read. ODBCPassword below
		' works the same way.
		If sParameter = "APIPassword" Then APIPassword = MYOBODBC.Decrypt(sValue)
		If sParameter = "APIRemote" Then APIRemote = sValue
		If sParameter = "APIServerName" Then APIServerName = sValue
		' Val reads only a leading number and gives 0 for text, so "12abc" becomes 12 and "abc"
		' becomes 0.
		If sParameter = "CalculatePCSales" Then CalculatePCSales = Val(sValue)
		If sParameter = "CompanyName" Then CompanyName = sValue
		If sParameter = "CompanyAbbrev" Then CompanyAbbrev = sValue
		If sParameter = "DataSourceFileType" Then DataSourceFileType = sValue
		If sParameter = "DateFromKeys" Then DatefromKeys = Val(sValue)
		If sParameter = "BudgetPath" Then BudgetPath = sValue
		If sParameter = "BudgetFile" Then BudgetFile = sValue
		If sParameter = "CPSPDPath" Then CPSPDPath = sValue
		If sParameter = "CPSPDFile" Then CPSPDFile = sValue
		If sParameter = "OutputFilePath" Then OutputFilePath = sValue
		If sParameter = "OutputFileName" Then OutputFileName = sValue
		If sParameter = "CurrentYear" Then CurrentYear = Val(sValue)
		If sParameter = "ExcelFile" Then ExcelFile = Val(sValue)
		If sParameter = "FirstMonth" Then FirstMonth = Val(sValue)
		If sParameter = "HeadingFont" Then HeadingFont = Val(sValue)
		If sParameter = "IncludeDetails" Then IncludeDetails = Val(sValue)
		If sParameter = "IncludeJournals" Then IncludeJournals = Val(sValue)
		If sParameter = "IncludeLastYear" Then IncludeLastYear = Val(sValue)
		' Flags stored as Boolean are true for any non-zero number, so "1" and "-1" both turn the
		' flag on.
		If sParameter = "IncludePaidOnly" Then IncludePaidOnly = Val(sValue) <> 0
		If sParameter = "IncomeAccounts" Then IncomeAccounts = sValue
		If sParameter = "BodyFont" Then BodyFont = Val(sValue)
		If sParameter = "LastFromDate" Then LastFromDate = sValue
		If sParameter = "LastToDate" Then LastToDate = sValue
		If sParameter = "LSLines" Then LSLines = Val(sValue)
		If sParameter = "ReportCodePath" Then ReportCodePath = sValue
		If sParameter = "ReportCodeName" Then ReportCodeName = sValue
		If sParameter = "MapFileTier3Path" Then MapFileTier3Path = sValue
		If sParameter = "MapFileTier3Name" Then MapFileTier3Name = sValue
		If sParameter = "MapFileTier4Path" Then MapFileTier4Path = sValue
		If sParameter = "MapFileTier4Name" Then MapFileTier4Name = sValue
		If sParameter = "MYDot" Then Preferences.MyDot = Val(sValue)
		If sParameter = "MYDotChoice" Then Preferences.MyDotChoice = sValue
		If sParameter = "NewPageFlag" Then NewPageFlag = Val(sValue)

		If sParameter = "ODBCMode" Then DataSource.ODBCMode = sValue
		If sParameter = "ODBCUserID" Then DataSource.ODBCUserID = sValue
		If sParameter = "ODBCPassword" Then DataSource.ODBCPassword = MYOBODBC.Decrypt(sValue)
		If sParameter = "ODBCDataFile" Then DataSource.ODBCDataFile = sValue
		If sParameter = "ODBCProduct" Then DataSource.ODBCProduct = sValue
		If sParameter = "ODBCDriver" Then DataSource.ODBCDriver = sValue

		If sParameter = "PercentDecimals" Then PercentDecimals = Val(sValue)
		If sParameter = "PTLines" Then PTLines = Val(sValue)
		If sParameter = "PrintHeadingLeft" Then PrintHeadingLeft = Val(sValue)
		If sParameter = "PrintToPrinter" Then PrintToPrinter = Val(sValue)
		If sParameter = "PrintLastYear" Then PrintLastYear = Val(sValue)
		If sParameter = "PrintYTD" Then PrintYTD = Val(sValue) <> 0
		If sParameter = "QtyDecimals" Then QtyDecimals = Val(sValue)
		If sParameter = "ReportOutputType" Then ReportOutputType = sValue
		If sParameter = "ReportServPerfPath" Then ReportServPerfPath = sValue
		If sParameter = "ReportServPerfName" Then ReportServPerfName = sValue
		If sParameter = "ReportFinPerfPath" Then ReportFinPerfPath = sValue
		If sParameter = "ReportFinPerfName" Then ReportFinPerfName = sValue
		If sParameter = "ReportFinPosnPath" Then ReportFinPosnPath = sValue
		If sParameter = "ReportFinPosnName" Then ReportFinPosnName = sValue
		If sParameter = "ReportCFLowPath" Then ReportCFLowPath = sValue
		If sParameter = "ReportCFLowName" Then ReportCFLowName = sValue
		If sParameter = "ReportRecPayPath" Then ReportRecPayPath = sValue
		If sParameter = "ReportRecPayName" Then ReportRecPayName = sValue
		If sParameter = "ReportResComPath" Then ReportResComPath = sValue
		If sParameter = "ReportResComName" Then ReportResComName = sValue
		If sParameter = "RetainPW" Then Preferences.RetainPW = Val(sValue)
		If sParameter = "RunMode" Then RunMode = sValue
		If sParameter = "SavedFormat" Then SavedFormat = sValue
		If sParameter = "SavedRange" Then SavedRange = sValue
		If sParameter = "SavedYear" Then SavedYear = sValue
		If sParameter = "ShowMapCodes" Then ShowMapCodes = Val(sValue)
		If sParameter = "SortByDecrease" Then SortbyDecrease = Val(sValue) <> 0
		If sParameter = "SortByIncrease" Then SortbyIncrease = Val(sValue) <> 0
		If sParameter = "SortByJob" Then SortbyJob = Val(sValue) <> 0
		If sParameter = "SortByName" Then SortbyName = Val(sValue) <> 0
		If sParameter = "SpacesforZeroValues" Then SpacesforZeroValues = Val(sValue)

		If sParameter = "TemplateTier3Path" Then TemplateTier3Path = sValue
		If sParameter = "TemplateTier3Name" Then TemplateTier3Name = sValue
		If sParameter = "TemplateTier4Path" Then TemplateTier4Path = sValue
		If sParameter = "TemplateTier4Name" Then TemplateTier4Name = sValue
		If sParameter = "TierLevel" Then TierLevel = Val(sValue)
		If sParameter = "Underline" Then Underline = Val(sValue)
		If sParameter = "UseMTHValues" Then UseMTHValues = Val(sValue)
		If sParameter = "UseYTDValues" Then UseYTDValues = Val(sValue)
		If sParameter = "UserKey" Then UserKey = sValue
		If sParameter = "UserName" Then UserName = sValue
		If sParameter = "YearStarts" Then YearStarts = sValue
		If sParameter = "DebugMode" Then DebugMode = sValue
		' Both statements after Then belong to the same single-line If, so the path only gets a
		' trailing backslash when this setting matches; for example "C:\Data" becomes "C:\Data\".
		If UCase(sParameter) = "MYOBPATH" Then MyobPath = sValue : If Right(MyobPath, 1) <> "\" Then MyobPath = MyobPath + "\"

		' Counts every line passed in, whether or not its name was recognised.
		IniFileLinesAssigned = IniFileLinesAssigned + 1

	End Sub

	''' <summary>
	''' sX must contain "=", as in AssignValue. Name matching here is case-insensitive, unlike
	''' AssignValue.
	''' </summary>
	Public Sub GetDataValues(ByRef sX As String, ByRef FoundDataSetTrdsAcs As Short)

		N = InStr(sX, "=")
		Dim sParameter As String = Left(sX, N - 1)
		Dim sValue As String = Mid(sX, N + 1)

		If UCase(sParameter) = "COMPANYNAME" Then ReportCompany = sValue
		If UCase(sParameter) = "ACCOUNTGROUP" Then
			' Groups are stored from index 1 up, since the count is raised before the array is
			' resized. Starting from 2 groups, the array becomes 0..3 and the new group goes in
			' slot 3.
			TotalGroups = TotalGroups + 1
			ReDim Preserve AccountGroup(TotalGroups)
            AccountGroup(TotalGroups) = sValue
            ' Assigning True to a Short stores -1.
            FoundDataSetTrdsAcs = True
        End If

	End Sub

    ''' <summary>
    ''' Leaves ReportIsValid true only if every check passes. Later checks do not undo an earlier
    ''' failure, and several checks can show messages in one call.
    ''' </summary>
    Public Sub InitialiseReport(ByRef RptNo As String, ByRef ReportIsValid As Boolean)

        ' Resets per-run state to defaults. BodyFont and PrintToPrinter can also be loaded by
        ' AssignValue, and those values are overwritten here for every report.
        AccountsLoadedByCode = False
        AccountsLoadedByID = False
        AccumulateInvoice = 0
        OnlyFromNeeded = 0
        OnlyToNeeded = 0
        AnyDateRange = 0
        NeedInclusiveSales = False
        NoProgressBar = False
        UseOnlyToDate = 0
        UseOnlyFromDate = 0
        ReportIsValid = True
        PrintToPrinter = 0
        PrintToFile = -1
        OutputFileType = "EXCEL"
        BodyFont = 9
        TotArySub = 0
        HdgText2 = ""
		SeparateLocations = False
        ExcelOutputFile = True

        ' DebugMode comes from the settings and must be exactly "ON".
        If DebugMode = "ON" Then
            N = MsgBox("Start Initialise", MsgBoxStyle.Information, "Debug")
        End If

        'look for a matching report on Reports
        RptNbr = 0
        ' Reports, then Searches, then Tools are searched in turn, and the first match wins. A
        ' list entry matches when its first 6 characters, right-trimmed, equal RptNo; for example
        ' "AB1   " matches "AB1". The number is the 3 characters found at that list's position
        ' setting.
        If RptNbr = 0 Then
            For I = 0 To TotalReports - 1
                If RTrim(Left(RptNames(I), 6)) = RptNo Then
                    RptNbr = Val(Mid(RptNames(I), RptNbrPos, 3))
                    Exit For
                End If
            Next I
        End If

        'look for a matching report on Searchs
        If RptNbr = 0 Then
            For I = 0 To TotalSearchs - 1
                If RTrim(Left(SearchNames(I), 6)) = RptNo Then
                    RptNbr = Val(Mid(SearchNames(I), SearchRptNbrPos, 3))
                    Exit For
                End If
            Next I
        End If

        'look for a matching report on Tools
        If RptNbr = 0 Then
            For I = 0 To TotalTools - 1
                If RTrim(Left(ToolNames(I), 6)) = RptNo Then
                    RptNbr = Val(Mid(ToolNames(I), ToolRptNbrPos, 3))
                    Exit For
                End If
            Next I
        End If

        ' A code found in no list, or one whose number field reads as 0, stops the run here.
        If RptNbr = 0 Then
            iMsgR = MsgBox("Please select a report", MsgBoxStyle.Information, "Report Selection")
            ReportIsValid = False
            Exit Sub
        End If

		' Direct ODBC mode needs a data file name and non-zero RptODBC and ODBCConnected before
		' any report can run.
		If MYOBInterface = "ODBC" And DataSource.ODBCMode = "Direct" And (DataSource.ODBCDataFile = "" Or RptODBC = 0 Or ODBCConnected = 0) Then

			sX = "Please use Setup / MYOB Connection to connect your data file" & vbCrLf
			iMsgR = MsgBox(sX, MsgBoxStyle.Information, "Data File")
			ReportIsValid = False
			Exit Sub

		End If

        If MYOBInterface = "API" And GotCompanyInfo = False Then
            sX = "Please use Setup / MYOB Connection to connect your data file" & vbCrLf
            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "Data File")
            ReportIsValid = False
            Exit Sub
        End If

		' A blank version type allows report numbers up to 200 only.
		If SKVersionType = "" Then
			If RptNbr > 200 Then
				sTxt = "A trial version of CPReports includes the Reports only" & vbCrLf
				N = MsgBox(sTxt, MsgBoxStyle.Information, "Licence options")
				ReportIsValid = False
				Exit Sub
			End If
		End If

		' Number ranges pick the list to check: below 200 for Reports, 200–219 for Searches,
		' 220–299 for Tools. When APIDriver is set, the entry must carry "H" at that list's flag
		' position.
		If SKVersionType = "SK" Or SKVersionType = "PK" Then
            If RptNbr < 200 Then
                For I = 0 To TotalReports - 1
                    If RTrim(Left(RptNames(I), 6)) = RptNo Then
                        If APIDriver And Mid(RptNames(I), RptHuxPos, 1) <> "H" Then
                            sX = "This report is not ready for use with AccountRight Live" & vbCrLf
                            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "API requirements")
                            ReportIsValid = False
                        End If
                    End If
                Next I
            End If
            If RptNbr >= 200 And RptNbr <= 219 Then
                ' we have a search reference
                For I = 0 To TotalSearchs - 1
                    If RTrim(Left(SearchNames(I), 6)) = RptNo Then
                        If APIDriver And Mid(SearchNames(I), SearchRptHuxPos, 1) <> "H" Then
                            sX = "This Search option is not ready for use with AccountRight Live" & vbCrLf
                            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "API requirements")
                            ReportIsValid = False
                        End If
                    End If
                Next I
            End If
            If RptNbr >= 220 And RptNbr <= 299 Then
                For I = 0 To TotalTools - 1
                    If RTrim(Left(ToolNames(I), 6)) = RptNo Then
                        sX = Mid(ToolNames(I), ToolRptHuxPos, 1)
                        If APIDriver And Mid(ToolNames(I), ToolRptHuxPos, 1) <> "H" Then
                            sX = "This Tool option is not ready for use with AccountRight Live" & vbCrLf
                            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "API requirements")
                            ReportIsValid = False
                        End If
                    End If
                Next I
            End If
        End If

		' This type rejects numbers below 220. For numbers above 220, a Tool without the "H" flag
		' under APIDriver only produces a warning message.
		If SKVersionType = "ST" Then
			If RptNbr < 220 Then
				sTxt = "Your CPReports licence includes the Tools options only" & vbCrLf
				N = MsgBox(sTxt, MsgBoxStyle.Information, "Licence options")
				ReportIsValid = False
            End If

			If RptNbr > 220 Then
                ' we have a tool
                For I = 0 To TotalTools - 1
                    If RTrim(Left(ToolNames(I), 6)) = RptNo Then
                        If APIDriver And Mid(ToolNames(I), ToolRptHuxPos, 1) <> "H" Then
                            sX = "This feature is not ready for use with AccountRight software" & vbCrLf
                            iMsgR = MsgBox(sX, MsgBoxStyle.Information, "API requirements")
                        End If
                    End If
                Next I
			End If

		End If

		' The check applies to every user ID except ADMINISTRATOR, compared in upper case.
		If UserAccessActive Then
			sX = UCase(DataSource.ODBCUserID)
			If sX <> "ADMINISTRATOR" Then
				Okay = False
                For UserSub = 1 To TotUserSub
                    If UCase(UserIDName(UserSub)) = sX Then  ' found the user and got all report numbers in User Array
                        ' The allowed reports are packed as 3-digit numbers, so "005012201" is
                        ' read as 5, then 12, then 201. The loop stops at the first match or when
                        ' the string is used up.
                        sX1 = UserIDReport(UserSub)    ' possibly there are no reports allocated (Nothing)
                        Do Until Len(sX1) <= 0
                            N = Val(Left(sX1, 3))
                            If N = RptNbr Then Okay = True : Exit Do
                            If Len(sX1) > 3 Then
                                sX1 = Mid(sX1, 4)
                            Else
                                sX1 = ""
                            End If
                        Loop
                        If Okay = False Then
                            sTxt = "This report is not included in the report list for User: " & sX & vbCrLf & vbCrLf
                            sTxt = sTxt & "Report access is set up in CPReports by the MYOB Administrator" & vbCrLf
                            iMsgR = MsgBox(sTxt, MsgBoxStyle.Information, "User Access Control")
                            ReportIsValid = False
                        End If
                        ' Only the first entry matching the user ID is checked.
                        Exit For
                    End If
                Next UserSub
			End If
		End If

		' For these version types the final decision comes from CheckReportValid, but it can only
		' clear ReportIsValid, never set it back to true.
		If SKVersionType = "SR" Or SKVersionType = "PR" Then
			If Not CheckReportValid(RptNo) Then
				ReportIsValid = False
			End If
		End If

    End Sub

End Module
