''' <summary>
''' Builds a blank Excel reporting template for tier 3 or tier 4, using global state shared with the
''' rest of the program. CreateTemplate takes the tier and output location from the
''' FilterCreateTemplate dialog and, after confirmation, deletes any existing file of that name. It
''' then opens a workbook through OpenExcelFile and names one sheet per report section (eight for
''' tier 3, seven for tier 4). For each sheet it calls DoNewPage, which applies page setup and a
''' heading through ReportHeading, and then writes that section's fixed heading rows and policy
''' text. MainWrapup runs last.
''' </summary>
Module SysCreateTemplate


    Sub CreateTemplate()


        ' Resets the shared print-state globals, using -1 as True and 0 as False, so no flags are
        ' left over from an earlier report run.
        NeedHdg = -1
        NewPage = 0
        NbrWdth = 12
        PageNbr = 0
        PrtCancelled = 0
        ShowPrtDialog = -1
        SomethingPrinted = 0
        TotLines = 0

        ' Column letters used by DoNewPage and by every write below; the hard-coded "B" in the
        ' WrapText calls further down also has to match DescrCol.
        DescrCol = "B"
        NotesCol = "C"
        AmountThisYrCol = "D"


        ' The dialog sets ExitOkay, TierLevel and the template path and name globals, so all of
        ' them must be read only after it closes.
        FilterCreateTemplate.ShowDialog()
        If ExitOkay = False Then Exit Sub

        ' Tier 3 needs both its path and its name set. Any other tier value falls through to the
        ' tier 4 check.
        If TierLevel = 3 Then
            If TemplateTier3Path = "" Or TemplateTier3Name = "" Then
                N = MsgBox("Please enter a Name for the Map File", , "Map File Name")
                Exit Sub
            End If
        Else
            If TemplateTier4Path = "" Or TemplateTier4Name = "" Then
                N = MsgBox("Please enter a Name for the Map File", , "Map File Name")
                Exit Sub
            End If
        End If

    
        PrintToFile = -1
        PrintToPrinter = 0


        OutputFileType = "EXCEL"

        ' The same tier test picks the output location: for example, TierLevel 3 copies
        ' TemplateTier3Path and TemplateTier3Name into OutputFilePath and OutputFileName.
        If TierLevel = 3 Then
            OutputFilePath = TemplateTier3Path
            OutputFileName = TemplateTier3Name
        Else
            OutputFilePath = TemplateTier4Path
            OutputFileName = TemplateTier4Name
        End If

        ' Path and name are joined with no separator, so the stored path must already end in one
        ' for this check and the Kill below to find the file.
        If My.Computer.FileSystem.FileExists(OutputFilePath & OutputFileName) = True Then
            sTxt = "The Template File " & OutputFileName & " exists" & vbCrLf
            sTxt = sTxt & "Do you want to delete it"
            N = MsgBox(sTxt, MsgBoxStyle.YesNo, "Report File")
            ' Any answer other than Yes leaves the existing file untouched and ends the run. If
            ' the delete throws, the run also ends before Excel is opened.
            If N = vbYes Then
                Try
                    Kill(OutputFilePath & OutputFileName)
                Catch ex As Exception
                    N = MsgBox("Unable to delete the file", MsgBoxStyle.YesNo, "Report File")
                    Exit Sub
                End Try
            Else
                Exit Sub
            End If
        End If


        ' ExitOkay is checked again because OpenExcelFile reports its own failure through that
        ' global.
        OpenExcelFile(XLAPP, XLWB, XLWS, "L")
        If ExitOkay = False Then Exit Sub


        ' This setup applies to whatever sheet XLWS holds at this point. DoNewPage sets scaling
        ' again for each sheet inside the loop.
        XLWS.PageSetup.Orientation = Microsoft.Office.Interop.Excel.XlPageOrientation.xlPortrait
        XLWS.PageSetup.Zoom = 80
        XLWS.PageSetup.FitToPagesWide = 1

        XLRow = 1
        ExcelFile = -1

        ' Cleared before the loop, so DoNewPage passes 0 to ReportHeading for the first sheet.
        ShowPrtDialog = 0


        ' Each Add puts the new sheet after the current last one. When the workbook starts with
        ' one sheet, the next Sheets(n) therefore renames the sheet just added.
        If TierLevel = 3 Then
            With XLWB
                .Sheets(1).Name = "Contents"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(2).Name = "Entity Info"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(3).Name = "SSP"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(4).Name = "SFPER"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(5).Name = "SFPOS"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(6).Name = "SCF"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(7).Name = "POLICIES"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(8).Name = "NOTES"
            End With
        End If

        If TierLevel = 4 Then
            With XLWB
                .Sheets(1).Name = "Contents"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(2).Name = "Entity Info"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(3).Name = "SSP"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(4).Name = "SRP"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(5).Name = "SRC"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(6).Name = "POLICIES"
                .Worksheets.Add(After:=XLWB.Worksheets(XLWB.Worksheets.Count))
                .Sheets(7).Name = "NOTES"
            End With
        End If

        ' SheetNbr rises in step with I, so pass n of the loop works on the nth sheet named above.
        SheetNbr = 0
        TotalSheets = XLWB.Worksheets.Count
        SheetFound = 0

        If TierLevel = 3 Then
            ' NbrTimes must equal the number of sheets created for the tier. A larger value would
            ' index a sheet that does not exist.
            NbrTimes = 8
        Else
            NbrTimes = 7
        End If

        For I = 1 To NbrTimes
            SheetNbr = SheetNbr + 1
            ' Switching XLWS here matters because DoNewPage and all the cell writes below act on
            ' XLWS and not on a sheet passed to them.
            XLWS = XLWB.Worksheets(SheetNbr)
            SheetName = XLWB.Worksheets(SheetNbr).Name
            ' Setting NeedHdg to -1 makes DoNewPage take its heading branch for every sheet.
            NeedHdg = -1
            DoNewPage()
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True

            ' The contents sheet lists the same sections in the same order as the sheet names
            ' created for each tier, with one blank row between entries.
            If SheetNbr = 1 Then
                XLWS.Cells(XLRow, DescrCol).Value = "CONTENTS"
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Non-Financial Information"
                XLRow = XLRow + 2
                XLWS.Cells(XLRow, DescrCol).Value = "   Entity Information"
                XLRow = XLRow + 2
                XLWS.Cells(XLRow, DescrCol).Value = "   Statement of Service Performance"
                XLRow = XLRow + 2
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Financial Information"
                XLRow = XLRow + 2
                If TierLevel = 3 Then
                    XLWS.Cells(XLRow, DescrCol).Value = "   Statement of Financial Performance"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Statement of Financial Position"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Statement of Cash Flows"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Accounting Policies"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Notes"
                    XLRow = XLRow + 2

                End If
                If TierLevel = 4 Then
                    XLWS.Cells(XLRow, DescrCol).Value = "   Statement of Receipts and Payments"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Statement of Resources and Committments"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Accounting Policies"
                    XLRow = XLRow + 2
                    XLWS.Cells(XLRow, DescrCol).Value = "   Notes"
                    XLRow = XLRow + 2

                End If
            End If

            ' Entity info labels go one per row in column B, with the values left for the user to
            ' fill in.
            If SheetNbr = 2 Then
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "ENTITY INFORMATION"
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Legal Name:"
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Type of Entity:"

                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Charity Registration No:"
                XLRow = XLRow + 1
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "Our Mission:"
                XLRow = XLRow + 1
            End If

            If SheetNbr = 3 Then
                XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                XLWS.Cells(XLRow, DescrCol).Value = "SERVICE PERFORMANCE"
                XLRow = XLRow + 1

            End If

            ' Sheet numbers 4 to 8 mean different sections per tier, so each tier has its own
            ' block. For example, sheet 7 is the policies sheet in tier 3 but the notes sheet in
            ' tier 4.
            If TierLevel = 3 Then
                If SheetNbr = 4 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "FINANCIAL PERFORMANCE"
                    XLRow = XLRow + 1
                End If

                If SheetNbr = 5 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "FINANCIAL POSITION"
                    XLRow = XLRow + 1
                End If

                If SheetNbr = 6 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "CASH FLOWS"
                    XLRow = XLRow + 1
                End If

                If SheetNbr = 7 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "ACCOUNTING POLICIES"
                    XLRow = XLRow + 2

                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Basis of Preparation"
                    XLRow = XLRow + 1

                    ' Tier 3 policy text describes accrual-basis reporting under PBE SFR-A. The
                    ' matching tier 4 block below uses cash-basis wording.
                    sTxt = "Our Entity is permitted by law to apply PBE SFR-A (NFP) Public Benefit Entity Simple Format Reporting. "

                    XLWS.Cells(XLRow, DescrCol).Value = sTxt
                    ' WrapText keeps long policy sentences inside the 60-wide column B that
                    ' DoNewPage sets, rather than spilling across columns C and D.
                    XLWS.Range("B" & XLRow).WrapText = True

                    XLRow = XLRow + 1

                    sTxt = "The reports are prepared on an Accrual basis. All transactions in the Performance Report are reported using the accrual basis of accounting. The Performance Report is prepared under the assumption that the entity will continue to operate in the foreseeable future."

                    XLWS.Cells(XLRow, DescrCol).Value = sTxt
                    XLWS.Range("B" & XLRow).WrapText = True

                    XLRow = XLRow + 2
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Goods and Services Tax (GST)"
                    XLRow = XLRow + 1

                    sTxt = "Our Entity Is registered For GST. All amounts are recorded exclusive of GST, except for Debtors and Creditors which are stated inclusive of GST."

                    XLWS.Cells(XLRow, DescrCol).Value = sTxt
                    XLWS.Range("B" & XLRow).WrapText = True

                    XLRow = XLRow + 1

                End If

                If SheetNbr = 8 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "NOTES"
                    XLRow = XLRow + 2
                End If
            End If

            If TierLevel = 4 Then
                If SheetNbr = 4 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "RECEIPTS AND PAYMENTS"
                    XLRow = XLRow + 1
                End If

                If SheetNbr = 5 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "RESOURCES & COMMITTMENTS"
                    XLRow = XLRow + 1
                End If

                If SheetNbr = 6 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "ACCOUNTING POLICIES"
                    XLRow = XLRow + 2

                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Basis of Preparation"
                    XLRow = XLRow + 1

                    ' Tier 4 policies cite PBE SFR-C and cash-basis reporting, and point GST
                    ' balances to the Statement of Resources and Commitments sheet.
                    sTxt = "Our Entity is permitted by law to apply PBE SFR-C (NFP) Public Benefit Entity Simple Format Reporting."

                    XLWS.Cells(XLRow, DescrCol).Value = sTxt
                    XLWS.Range("B" & XLRow).WrapText = True

                    XLRow = XLRow + 1

                    sTxt = "The reports are therefore prepared on a Cash (Not-For-Profit) basis. All transactions are reported in the Statement of Receipts and Payments and related Notes to the Performance Report on a cash basis."

                    XLWS.Cells(XLRow, DescrCol).Value = sTxt
                    XLWS.Range("B" & XLRow).WrapText = True

                    XLRow = XLRow + 2

                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "Goods and Services Tax (GST)"
                    XLRow = XLRow + 1

                    sTxt = "Our Entity Is registered For GST. Therefore amounts recorded In the Performance Report are exclusive Of GST (if any). GST owing, Or GST refunds due As at balance Date are shown In the Statement Of Resources And Commitments."

                    XLWS.Cells(XLRow, DescrCol).Value = sTxt
                    XLWS.Range("B" & XLRow).WrapText = True

                    XLRow = XLRow + 1


                End If

                If SheetNbr = 7 Then
                    XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True
                    XLWS.Cells(XLRow, DescrCol).Value = "NOTES"
                    XLRow = XLRow + 2
                End If
            End If

            ' Clears bold on the row the next write would use, so bold set earlier on that row
            ' does not carry over.
            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = False

        Next I


        ' Flags that output was produced before MainWrapup is called.
        SomethingPrinted = -1
        MainWrapup()


    End Sub
    ''' <summary>
    ''' Applies page layout to the current XLWS sheet and, when NeedHdg is nonzero, writes a report
    ''' heading through ReportHeading. It then sets column widths and moves XLRow past the heading.
    ''' It resets TotLines and the heading text each call and uses MergeCols "BE" for the heading
    ''' merge range.
    ''' </summary>
    Private Sub DoNewPage()

        TotLines = 0
        HdgText = ""
        MergeCols = "BE"

        XLWS.ResetAllPageBreaks()
        XLWS.ResetAllPageBreaks()
        ' Cells(52, 18) is column R, so the vertical break falls to the left of column R.
        XLWS.VPageBreaks.Add(XLWS.Cells(52, 18))

        ' With Zoom set to False, Excel scales by the FitToPages settings: one page wide, and
        ' FitToPagesTall False for no limit on height.
        XLWS.PageSetup.FitToPagesTall = False
        XLWS.PageSetup.FitToPagesWide = 1
        XLWS.PageSetup.Zoom = False

        ' With NeedHdg 0, only the layout above is applied and no heading or column setup happens.
        If NeedHdg = 0 Then
            NewPage = 0
            Exit Sub
        Else
            XLWS.PageSetup.Zoom = False
            XLWS.PageSetup.FitToPagesTall = False
            XLWS.PageSetup.FitToPagesWide = 1
            NeedHdg = -1
            ' PageNbr counts headings across all sheets of the run, because it was reset only once
            ' in CreateTemplate.
            PageNbr = PageNbr + 1

            NoDateStamp = -1
            ReportHeading(ShowPrtDialog, NeedHdg, NewPage, HdgText, HdgTabs, MergeCols, NoDateStamp, TotLines, PrnCopies, PrtCancelled)
            ' A cancel returns before the column widths are set. CreateTemplate does not check
            ' PrtCancelled, so its loop still goes on to the next sheet.
            If PrtCancelled Then Exit Sub


            ' ColumnWidth on a single cell sets the whole column, so column B becomes 60 wide and
            ' column D 15 wide. The right alignment applies only to the D cell on this row.
            XLWS.Range(XLWS.Cells(XLRow, DescrCol), XLWS.Cells(XLRow, DescrCol)).ColumnWidth = 60

            XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).ColumnWidth = 15
            XLWS.Range(XLWS.Cells(XLRow, AmountThisYrCol), XLWS.Cells(XLRow, AmountThisYrCol)).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = True

            ' Moves past the heading row and removes bold from the row below, so the caller's
            ' first write starts unbolded.
            XLRow = XLRow + 1

            XLWS.Range(XLWS.Cells(XLRow, "A"), XLWS.Cells(XLRow, "D")).Font.Bold = False

        End If

    End Sub

   

End Module
