''' <summary>
''' Builds a plain-text summary of version, folders, settings file, data source, connection and
''' report settings into TxtDetails when the form opens, and sets the debug box from DebugMode. The
''' text is a snapshot taken at load and is not refreshed. OK sets DebugMode to "ON" or "" from the
''' box. The value reaches CRMSettings.Ini only when WriteSystemFile next runs. Cancel closes the
''' form without touching DebugMode.
''' </summary>
Public Class Diagnostics
    ''' <summary>
    ''' Help > Diagnostics: what the program knows of its setup, for the user to read out to
    ''' support. DebugMode is carried by the settings file; "ON" shows the debug messages on the
    ''' next start and from here on.
    ''' </summary>
    Private Sub Diagnostics_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim SettingsFile As String = FixPath(ProgramDataFolder) & "CRMSettings.Ini"
        Dim Details As String = ""
        Dim sLocation As String

        ' Any APILocation other than "L" or "N", including an empty one, is shown as Online.
        If APILocation = "L" Then
            sLocation = "Local"
        ElseIf APILocation = "N" Then
            sLocation = "Network, server " & APIServerName
        Else
            sLocation = "Online"
        End If

        Details = Details & "Version:  " & My.Application.Info.Version.ToString & vbCrLf
        Details = Details & "Program folder:  " & My.Application.Info.DirectoryPath & vbCrLf
        Details = Details & "Operating system:  " & Environment.OSVersion.ToString & vbCrLf
        Details = Details & "Settings folder:  " & ProgramDataFolder & vbCrLf
        ' The file check runs once, at load. A missing settings or help file shows its path
        ' followed by "(not found)".
        Details = Details & "Settings file:  " & SettingsFile & IIf(IO.File.Exists(SettingsFile), "", "  (not found)") & vbCrLf
        Details = Details & "Settings lines read:  " & IniFileLinesAssigned & vbCrLf
        Details = Details & "File cache folder:  " & ProgramFileFolder & vbCrLf
        Details = Details & "Help file:  " & HelpFileName & IIf(IO.File.Exists(HelpFileName), "", "  (not found)") & vbCrLf
        Details = Details & vbCrLf
        Details = Details & "Data source:  " & DataSourceFileType & " through the " & MYOBInterface & vbCrLf
        Details = Details & "Company file location:  " & sLocation & vbCrLf
        Details = Details & "Company file ID:  " & APIFileUID & vbCrLf
        ' "(not connected)" follows the company name whenever GotCompanyInfo is False, as after a
        ' failed connection.
        Details = Details & "Company:  " & ReportCompany & IIf(GotCompanyInfo, "", "  (not connected)") & vbCrLf
        Details = Details & "User ID:  " & APIUserID & vbCrLf
        Details = Details & vbCrLf
        Details = Details & "Tier level:  " & TierLevel & vbCrLf
        Details = Details & "Report output:  " & ReportOutputType & vbCrLf
        Details = Details & "Run mode:  " & RunMode & vbCrLf
        Details = Details & "Registered to:  " & UserName & vbCrLf
        Details = Details & "Debug mode:  " & DebugMode & vbCrLf

        TxtDetails.Text = Details
        ' This puts the caret at the start with nothing selected, so the text opens from its first
        ' line.
        TxtDetails.SelectionStart = 0
        TxtDetails.SelectionLength = 0
        ChkDebug.Checked = (DebugMode = "ON")
    End Sub

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles CmdOkay.Click
        ' Only the exact value "ON" ticks the box at load. Any other stored value is replaced by
        ' "" here if the box is left clear.
        If ChkDebug.Checked Then
            DebugMode = "ON"
        Else
            DebugMode = ""
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub
End Class
