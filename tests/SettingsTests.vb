''' <summary>
''' Checks settings that outlive a restart and the tier set in Preferences. Values changed before
''' Closedown must come back from AMod1_Startup. With the password retained, showing Main_Form
''' reconnects to the saved company without the data source dialog, and SetTierButtons shows the
''' statement buttons of the current TierLevel. The last test drives Preferences through a Dialogs
''' handler that picks a tier and presses one button.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub SettingsWrittenAtCloseComeBackAtTheNextStart()
        AMod1_Startup()
        TierLevel = 4 : DatefromKeys = -1 : IncludeLastYear = -1 : SpacesforZeroValues = -1
        IncludeJournals = -1 : ReportOutputType = "Template" : APIServerName = "SRV01"
        PrintYTD = True : SortbyJob = True : IncludePaidOnly = True
        Closedown()

        ' Every setting is overwritten with a different value, so the checks below pass only if
        ' AMod1_Startup reads back what Closedown wrote.
        TierLevel = 3 : DatefromKeys = 0 : IncludeLastYear = 0 : SpacesforZeroValues = 0
        IncludeJournals = 0 : ReportOutputType = "" : APIServerName = ""
        PrintYTD = False : SortbyJob = False : IncludePaidOnly = False
        AMod1_Startup()

        Assert.Equal(4S, TierLevel)
        Assert.Equal(-1S, DatefromKeys)
        Assert.Equal(-1S, IncludeLastYear)
        Assert.Equal(-1S, SpacesforZeroValues)
        Assert.Equal(-1, IncludeJournals)
        Assert.Equal("Template", ReportOutputType)
        Assert.Equal("SRV01", APIServerName)
        Assert.True(PrintYTD)
        Assert.True(SortbyJob)
        Assert.True(IncludePaidOnly)
        ' Puts back tier 3, no server and StandAlone, and writes them with a second Closedown, so
        ' the settings file no longer holds the values above.
        TierLevel = 3 : APIServerName = "" : ReportOutputType = "StandAlone"
        Closedown()
    End Sub

    ''' <summary>
    ''' With the file and its password saved, the next start reopens the file without the dialog,
    ''' and the report buttons follow the tier.
    ''' </summary>
    <Fact>
    Public Sub TheNextStartReopensTheSavedFileAndTheButtonsFollowTheTier()
        Dim Main As Main_Form
        Using Boxes As New Dialogs
            Assert.True(Connect("Kowhai Community Trust", "kowhai"))
            Forms.Preferences.RetainPW = -1
            Closedown()
            ' Cleared so the check below passes only if showing Main_Form reads the company again
            ' from what Closedown saved.
            ReportCompany = ""
            Main = Forms.Main_Form
            Main.Show()
        End Using
        Assert.Equal("Kowhai Community Trust", ReportCompany)
        Assert.False(Forms.DataSource.Visible)

        TierLevel = 4
        Main.SetTierButtons()
        Assert.True(Main.RecPay.Visible And Main.ResCom.Visible And Main.ServPerf.Visible)
        Assert.False(Main.FinPerf.Visible Or Main.FinPos.Visible Or Main.CFlow.Visible)
        TierLevel = 3
        Main.SetTierButtons()
        Assert.True(Main.FinPerf.Visible And Main.FinPos.Visible And Main.CFlow.Visible And Main.ServPerf.Visible)
        Assert.False(Main.RecPay.Visible Or Main.ResCom.Visible)
        Main.Hide()
    End Sub

    ''' <summary>A tier changed in Preferences is kept by OK and not by Cancel.</summary>
    <Theory>
    <InlineData("Command1", 3)>
    <InlineData("Exit_Renamed", 4)>
    Public Sub ATierChangedInPreferencesIsKeptOnlyByOK(Button As String, Tier As Short)
        TierLevel = 3 : ReportOutputType = "StandAlone"
        Using Boxes As New Dialogs
            ' CmbTier index 1 is the entry that gives tier 4, as the Exit_Renamed case shows;
            ' Command1 leaves TierLevel at 3.
            Boxes.Handle("Preferences", Sub(F)
                                            CType(Find(F, "CmbTier"), System.Windows.Forms.ComboBox).SelectedIndex = 1
                                            Press(F, Button)
                                        End Sub)
            ClickMenu("MnuPrefs_Click")
        End Using
        Assert.Equal(Tier, TierLevel)
        Assert.Equal("StandAlone", ReportOutputType)
        TierLevel = 3
    End Sub
End Class
