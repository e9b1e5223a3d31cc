''' <summary>
''' The MYOB connection dialog (File > Open, Setup > MYOB Connection): where the company file is
''' (APILocation "L" this computer, "N" a network server named APIServerName, "C" online), the
''' company files found there, the file's user ID and password. Connect reads the company
''' through MakeAPIConnection and closes the dialog only when that succeeds.
''' </summary>
Public Class DataSource
    Public ODBCMode As String
    Public ODBCUserID As String
    Public ODBCPassword As String
    Public ODBCDataFile As String
    Public ODBCProduct As String
    Public ODBCDriver As String
    Public TryAgain As Short

    Private ListedFiles() As MYOB.AccountRight.SDK.Contracts.CompanyFile     ' Files shown in LstFiles, from 1
    Private OldLocation As String                       ' Location and server when the dialog opened
    Private OldServerName As String
    Private Connected As Boolean
    Private Loading As Boolean

    Private Sub DataSource_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        OldLocation = APILocation
        OldServerName = APIServerName
        Connected = False
        TxtServer.Text = APIServerName
        TxtUserID.Text = APIUserID
        TxtPassword.Text = APIPassword
        Loading = True
        If APILocation = "N" Then
            OptNetwork.Checked = True
        ElseIf APILocation = "C" Then
            OptOnline.Checked = True
        Else
            OptLocal.Checked = True
        End If
        Loading = False
        ListCompanyFiles()
    End Sub

    Private Function ChosenLocation() As String
        If OptNetwork.Checked Then Return "N"
        If OptOnline.Checked Then Return "C"
        Return "L"
    End Function

    ''' <summary>
    ''' Lists the company files of the chosen location, selecting the one last used.
    ''' </summary>
    Private Sub ListCompanyFiles()
        LstFiles.Items.Clear()
        ReDim ListedFiles(0)
        TxtServer.Enabled = OptNetwork.Checked
        If OptNetwork.Checked And Trim(TxtServer.Text) = "" Then Exit Sub
        APILocation = ChosenLocation()
        APIServerName = Trim(TxtServer.Text)
        Me.Cursor = Cursors.WaitCursor
        Try
            SetUpCompanyFileService()
            For Each CoFile As MYOB.AccountRight.SDK.Contracts.CompanyFile In APICompanyFileService.GetRange()
                ReDim Preserve ListedFiles(UBound(ListedFiles) + 1)
                ListedFiles(UBound(ListedFiles)) = CoFile
                LstFiles.Items.Add(CoFile.Name)
                If CoFile.Id.ToString = APIFileUID Then LstFiles.SelectedIndex = LstFiles.Items.Count - 1
            Next
        Catch ex As Exception
            MsgBox("No company files could be listed from this location." & vbNewLine & ex.Message, , "MYOB Connection")
        End Try
        Me.Cursor = Cursors.Default
        If LstFiles.SelectedIndex < 0 And LstFiles.Items.Count > 0 Then LstFiles.SelectedIndex = 0
    End Sub

    Private Sub OptLocation_CheckedChanged(sender As Object, e As EventArgs) Handles OptLocal.CheckedChanged, OptNetwork.CheckedChanged, OptOnline.CheckedChanged
        If sender.Checked And Not Loading Then ListCompanyFiles()
    End Sub

    Private Sub CmdList_Click(sender As Object, e As EventArgs) Handles CmdList.Click
        ListCompanyFiles()
    End Sub

    Private Sub CmdConnect_Click(sender As Object, e As EventArgs) Handles CmdConnect.Click
        If LstFiles.SelectedIndex < 0 Then
            MsgBox("Please choose a company file", , "MYOB Connection")
            Exit Sub
        End If
        APILocation = ChosenLocation()
        APIServerName = Trim(TxtServer.Text)
        SetUpCompanyFileService()
        APIDataFile = ListedFiles(LstFiles.SelectedIndex + 1)
        APIUserID = TxtUserID.Text
        APIPassword = TxtPassword.Text
        APICredentials = New MYOB.AccountRight.SDK.CompanyFileCredentials(APIUserID, APIPassword)
        Me.Cursor = Cursors.WaitCursor
        MakeAPIConnection(GotCompanyInfo)
        Me.Cursor = Cursors.Default
        If GotCompanyInfo Then
            Connected = True
            Main_Form.MainFormPanelUpdate()
            Me.Close()
        Else
            TxtPassword.Focus()
            TxtPassword.SelectAll()
        End If
    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Leaving without connecting puts back the location the program was using.
    ''' </summary>
    Private Sub DataSource_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Connected Then Exit Sub
        If APILocation = OldLocation And APIServerName = OldServerName Then Exit Sub
        APILocation = OldLocation
        APIServerName = OldServerName
        Try
            SetUpCompanyFileService()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds APIConfig for APILocation and the company file service on it. A network server is
    ''' reached by the local address with the server's name in place of localhost.
    ''' </summary>
    Public Sub SetUpCompanyFileService()
        If APILocation = "N" Then
            APIConfigText = Replace("http://localhost:8080/accountright", "localhost", APIServerName)
            APIConfig = New MYOB.AccountRight.SDK.ApiConfiguration(APIConfigText)
        ElseIf APILocation = "C" Then
            DS_SetupCloudAPIConfig()
        Else
            APIConfig = New MYOB.AccountRight.SDK.ApiConfiguration("http://localhost:8080/accountright")
        End If
        APICompanyFileService = New MYOB.AccountRight.SDK.Services.CompanyFileService(APIConfig, Nothing, APITokens)
    End Sub

    ''' <summary>
    ''' The online API configuration, and the sign-in that gives APITokens (once a run).
    ''' </summary>
    Public Sub DS_SetupCloudAPIConfig()
        APIWebAddress = "https://api.myob.com/accountright/"
        APIConfig = New MYOB.AccountRight.SDK.ApiConfiguration(APIWebAddress)
        APIClientID = APIKey
        APICLientSecret = APISecret
        APIScope = "CompanyFile"
        If APITokens Is Nothing Then APITokens = New MYOBCloudTokens     ' the sign-in
    End Sub

    ''' <summary>
    ''' Reads the company of APIDataFile with APICredentials: its details (GetCompanyInformation),
    ''' the licence's file limit (CheckRegistration) and its linked accounts (ReadLinkedAccounts).
    ''' GotCompanyInfo is True when the company was read.
    ''' </summary>
    Public Sub MakeAPIConnection(ByRef GotCompanyInfo As Boolean)
        NewDataSource = True
        GetCompanyInformation(GotCompanyInfo)
        If GotCompanyInfo Then
            CheckRegistration()
            ReadLinkedAccounts()
        Else
            ReportCompany = "Select a data file ..."
            If ProgressShowing Then
                Progress.Close()
                ProgressShowing = False
            End If
        End If
        NewDataSource = False
    End Sub
End Class
