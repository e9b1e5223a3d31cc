Imports System.Windows.Forms
Imports ClosedXML.Excel

''' <summary>
''' Maintenance > Create a MYOB Map File on the Kowhai sample company file, the seed report code
''' files the program copies for Create a Report Code File, and the data files it renames and reads.
''' </summary>
Public Class MaintenanceTests
    ''' <summary>
    ''' The map file gives each class of account its default codes for the tier (class, then SSP,
    ''' SFPER, SFPOS, SCF at tier 3 or SSP, SRP, SRC at tier 4), reopens as a workbook, is read back
    ''' by the statements' own check with no question, and every code it gives is in the seed file.
    ''' </summary>
    <Theory>
    <InlineData(3, "1-1110=Bank|||SFPOS100|SCF950", "1-1200=Accounts Receivable|||SFPOS120|SCF130",
                "1-1300=Other Current Asset|||SFPOS190|SCF950", "1-2110=Fixed Asset|||SFPOS200|SCF510",
                "2-1100=Credit Card|||SFPOS390|SCF950", "2-1200=Accounts Payable|||SFPOS310|SCF210",
                "2-1400=Other Current Liability|||SFPOS390|SCF210", "2-2100=Long Term Liability|||SFPOS410|SCF950",
                "3-1000=Equity|||SFPOS900|SCF540", "4-0000=Income|SSP200|SFPER300||SCF130",
                "4-1300=Income|SSP200|SFPER100||SCF110", "4-2100=Income|SSP200|SFPER200||SCF130",
                "5-1000=Cost of Sales||SFPER700||SCF210", "6-1100=Expenses||SFPER600||SCF210",
                "6-3600=Expenses||SFPER700||SCF220", "8-1000=Other Income|SSP200|SFPER400||SCF140",
                "9-2000=Other Expenses||SFPER900||SCF290")>
    <InlineData(4, "1-1110=Bank||SRP610|SRC110", "1-1130=Bank||SRP640|SRC140",
                "1-1200=Accounts Receivable||SRP690|SRC310", "2-1310=Other Current Liability||SRP490|SRC520",
                "2-1320=Other Current Liability||SRP260|SRC320", "2-2100=Long Term Liability||SRP490|SRC540",
                "3-8000=Equity||SRP490|", "4-1300=Income|SSP200|SRP110|", "4-2100=Income|SSP200|SRP120|",
                "6-0000=Expenses|||", "6-1100=Expenses||SRP220|", "8-1000=Other Income|SSP200|SRP190|",
                "9-1000=Other Expenses||SRP290|")>
    Public Sub TheMapFileGivesEachClassOfAccountItsDefaultCodes(Tier As Short, ParamArray Expected As String())
        Dim Folder = Path.Combine(Path.GetTempPath(), "MaintenanceTests-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        Directory.CreateDirectory(Folder)
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
            TierLevel = Tier
            LeaveExcelClosed = True
            MapFileTier3Path = Folder : MapFileTier3Name = "MAP.XLSX"
            MapFileTier4Path = Folder : MapFileTier4Name = "MAP.XLSX"
            Boxes.Handle("FilterCreateMapFile", Sub(F) Press(F, "CmdOkay"))
            SysCreateMYOBMapFile.CreateMapFile()
            Assert.True(Boxes.Said("An Excel file has been created"))
        End Using

        Dim Rows As New Dictionary(Of String, String)
        Using Book As New XLWorkbook(Folder & "MAP.XLSX")
            For Each Row In Book.Worksheet(1).RowsUsed().Skip(3)
                Rows(Row.Cell(1).GetString()) = String.Join("|", Enumerable.Range(4, If(Tier = 3, 5, 4)).Select(Function(C) Row.Cell(C).GetString()))
            Next
        End Using
        Assert.Equal(TotAcSub, Rows.Count)
        For Each Line In Expected
            Assert.Equal(Line, Line.Split("="c)(0) & "=" & Rows(Line.Split("="c)(0)))
        Next

        ReportCodePath = BesideTheProgram
        ReportCodeName = "NFP-Report-Codes-Tier" & Tier & ".xlsx"
        Using Boxes As New Dialogs
            MapFileHasBeenRead = False
            ReadAndCheckTheMYOBMapFile()
            ReadTheMapDescrFile()
            Assert.Empty(Boxes.Texts)
        End Using
        Assert.True(MapFileHasBeenRead)
        Dim Given = AcServPerfCode.Concat(If(Tier = 3, AcFinPerfCode.Concat(AcFinPosnCode).Concat(AcCFlowCode), AcRecPayCode.Concat(AcResComCode)))
        Assert.Empty(Given.Where(Function(Code) Code <> "" And Not AryMapCode.Contains(Code)).Distinct())
    End Sub

    ''' <summary>
    ''' A seed report code file reads from the row after its tier's marker: code in column A, its
    ''' description in column B.
    ''' </summary>
    <Theory>
    <InlineData(3, 43, "SFPOS200", "Property, plant and equipment")>
    <InlineData(4, 41, "SRP410", "Purchase of resources")>
    Public Sub TheSeedReportCodeFileReadsForItsTier(Tier As Short, Count As Integer, Code As String, Descr As String)
        TierLevel = Tier
        ReportCodePath = BesideTheProgram
        ReportCodeName = "NFP-Report-Codes-Tier" & Tier & ".xlsx"
        Using Boxes As New Dialogs
            ReadTheMapDescrFile()
            Assert.Empty(Boxes.Texts)
        End Using
        Assert.Equal(Count, TotMapCodeSub)
        Assert.Equal("SSP200", AryMapCode(1))
        Assert.Equal(Descr, AryMapCodeDescr(Array.IndexOf(AryMapCode, Code)))
    End Sub

    ''' <summary>
    ''' A renamed data file's name holds the month and day it was last written, also where the short
    ''' date is month first without leading zeros.
    ''' </summary>
    <Theory>
    <InlineData("2024-11-25", "Nov25")>
    <InlineData("2024-03-05", "Mar05")>
    Public Sub ARenamedDataFileHoldsTheMonthAndDayItWasWritten(Written As String, Stamp As String)
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Dim Data = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".myo")
        File.WriteAllText(Data, "")
        File.SetLastWriteTime(Data, Date.ParseExact(Written, "yyyy-MM-dd", Nothing).AddHours(19))
        AMod1_Startup()
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            WinDateFormat = "MDY"
            MyobPath = Path.GetTempPath()
            Dim NewName As String = ""
            AddFileDateTime(Data, NewName, "Trust")
            Assert.StartsWith(MyobPath & "Trust-" & Stamp & "-", NewName)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
            File.Delete(Data)
        End Try
    End Sub

    ''' <summary>In a comma separated line a $ amount without cents ends at its comma; a thousands comma does not end one.</summary>
    <Fact>
    Public Sub ACommaAfterADollarAmountWithoutCentsEndsTheItem()
        Dim Items(4) As String, Count As Short = 4
        ParseCommas("$100,Hall,$1,250.00,GST", Items, Count)
        Assert.Equal({"$100", "Hall", "$1250.00", "GST"}, Items.Skip(1))
    End Sub
End Class
