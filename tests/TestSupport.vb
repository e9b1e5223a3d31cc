Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Answers the program's message boxes and dialogs while a test runs, as a user would, and keeps the
''' message boxes' texts. A test makes one around the code that may ask, tells it how to answer each
''' dialog (by the form's class name), and disposes of it at the end.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Private ReadOnly Handlers As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly Answered As New HashSet(Of Form)
    Private WithEvents Watch As New Timer With {.Interval = 50}

    Public Sub New(Optional Answer As DialogResult = DialogResult.OK)
        Me.Answer = Answer
        Watch.Start()
    End Sub

    ''' <summary>Each time a form of this class comes up, Handler fills it in and closes it.</summary>
    Public Sub Handle(FormName As String, Handler As Action(Of Form))
        Handlers(FormName) = Handler
    End Sub

    Private Sub Watch_Tick(sender As Object, e As EventArgs) Handles Watch.Tick
        Answered.RemoveWhere(Function(Shown) Not Shown.Visible)
        For Each Shown As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Shown.Visible Or Answered.Contains(Shown) Then Continue For
            If Shown.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(Shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Shown)))
                Shown.DialogResult = Answer
            ElseIf Handlers.ContainsKey(Shown.GetType().Name) Then
                Answered.Add(Shown)
                ' Answered after this tick, so that a dialog the answer opens is answered too
                ' (the timer does not tick again while its handler runs).
                Dim Handler = Handlers(Shown.GetType().Name)
                Shown.BeginInvoke(New MethodInvoker(Sub() Handler(Shown)))
            End If
        Next
    End Sub

    Public Function Said(Part As String) As Boolean
        Return Texts.Any(Function(Text) Text.Contains(Part))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Watch.Stop()
        Watch.Dispose()
    End Sub
End Class

Friend Module Program
    ''' <summary>The program's default form instances, as its own code reaches them.</summary>
    Public ReadOnly Property Forms As Global.CharityReports.My.MyProject.MyForms
        Get
            Return Global.CharityReports.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Starts the program's settings and connects to a sample company file as the connection
    ''' dialog does. Returns whether the company was read.
    ''' </summary>
    Public Function Connect(CompanyName As String, Password As String) As Boolean
        AMod1_Startup()
        APILocation = "L"
        Forms.DataSource.SetUpCompanyFileService()
        APIDataFile = APICompanyFileService.GetRange().First(Function(File) File.Name = CompanyName)
        APIUserID = "Administrator"
        APIPassword = Password
        APICredentials = New MYOB.AccountRight.SDK.CompanyFileCredentials(APIUserID, APIPassword)
        Dim GotCompanyInfo As Boolean
        Forms.DataSource.MakeAPIConnection(GotCompanyInfo)
        Return GotCompanyInfo
    End Function
End Module
