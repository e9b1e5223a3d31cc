Public Class StartTests
    ''' <summary>
    ''' The first start writes the default settings file; the next start reads it back.
    ''' </summary>
    <Fact>
    Public Sub FirstStartWritesTheSettingsFileAndTheNextStartReadsIt()
        Dim settings = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "CharityReports", "CRMSettings.Ini")
        If File.Exists(settings) Then File.Delete(settings)

        AMod1_Startup()
        Assert.True(File.Exists(settings))
        Assert.Equal(-1S, NoIniFile)
        Assert.Contains("APIFileUID=", File.ReadAllText(settings))

        AMod1_Startup()
        Assert.Equal(0S, NoIniFile)
        Assert.Equal("Administrator", APIUserID)
    End Sub
End Class
