Module SysCreateReportCodeFile

    Public Sub CreateReportCodeFile()
        NeedHdg = -1
        NewPage = 0 'Initialise the printing
        NbrWdth = 12 'always print in Portrait landscape
        PageNbr = 0 'Initialise the printing
        PrtCancelled = 0 'Initialise the printing
        ShowPrtDialog = -1 'Always allow user to choose printer
        SomethingPrinted = 0 'Initialise the printing
        TotLines = 0 'Initialise the printing

        FilterMapCodeFile.ShowDialog() ' the Share Map file to be opened
        ' Stop unless the dialog left ExitOkay True.
        If ExitOkay = False Then Exit Sub

        If ReportCodePath = "" Or ReportCodeName = "" Then
            N = MsgBox("Please enter a Name for the Report Code file",, "Report Code file Name")

        Else ' We have a valid file name
            sTxt = "We will now create a Report Code File" & vbCrLf
            N = MsgBox(sTxt,, "Report Code File") ' Extra information

            ApplicationPath = My.Application.Info.DirectoryPath
            ' Tier 3 gets its own template, and every other tier gets the Tier 4 one.
            If TierLevel = 3 Then
                CurrentFileName = "NFP-Report-Codes-Tier3.xlsx"
            Else
                CurrentFileName = "NFP-Report-Codes-Tier4.xlsx"
            End If

            If My.Computer.FileSystem.FileExists(ApplicationPath + IO.Path.DirectorySeparatorChar + CurrentFileName) Then 'Then copy this file
                FileCopy(ApplicationPath + IO.Path.DirectorySeparatorChar + CurrentFileName, ReportCodePath + IO.Path.DirectorySeparatorChar + ReportCodeName)
            Else ' The diffault data file has not been loaded into application root directory 
                sTxt = "The " + sX + "The Report Code file " + ApplicationPath + IO.Path.DirectorySeparatorChar + CurrentFileName + " does not exist." + vbCrLf
                sTxt += " " + vbCrLf
                iMsgR = MsgBox(sTxt,, "File not found")
                Exit Sub
            End If

            sTxt = "The Map Code file " + ReportCodeName + " is now in your folder " + ReportCodePath + vbCrLf
            sTxt += " " + vbCrLf
            iMsgR = MsgBox(sTxt,, "Map Code file")
        End If
    End Sub
End Module
