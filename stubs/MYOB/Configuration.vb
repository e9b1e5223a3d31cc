' Stand-in for the MYOB AccountRight API SDK: its configuration, company file credentials and the
' sign-in (OAuth) key service that the online API asks for. Written from the program's calls.
Namespace MYOB.AccountRight.SDK

    ''' <summary>
    ''' Where the API is: "http://localhost:8080/accountright" for this computer, the same with a
    ''' server's name for a network server, an https address for the online API.
    ''' </summary>
    Public Class ApiConfiguration
        Public Sub New(apiBaseUrl As String)
            Me.ApiBaseUrl = apiBaseUrl
        End Sub

        Public ReadOnly Property ApiBaseUrl As String

        ''' <summary>The online API is reached over https and needs a signed-in key service.</summary>
        Friend ReadOnly Property IsOnline As Boolean
            Get
                Return ApiBaseUrl IsNot Nothing AndAlso ApiBaseUrl.StartsWith("https:", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property
    End Class

    ''' <summary>The company file's own user name and password, checked on every read.</summary>
    Public Class CompanyFileCredentials
        Public Sub New(username As String, password As String)
            Me.Username = username
            Me.Password = password
        End Sub

        Public ReadOnly Property Username As String
        Public ReadOnly Property Password As String
    End Class

    ''' <summary>
    ''' What a service is given for the online API: the access token of a sign-in.
    ''' </summary>
    Public Interface IOAuthKeyService
        ReadOnly Property AccessToken As String
    End Interface

    ''' <summary>The tokens a sign-in gives.</summary>
    Public Class OAuthTokens
        Public Property AccessToken As String
        Public Property RefreshToken As String
        Public Property ExpiresIn As Integer
    End Class

End Namespace
