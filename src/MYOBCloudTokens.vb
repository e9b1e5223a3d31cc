''' <summary>
''' The sign-in for the online company files: what every service takes as its third argument.
''' Made by DataSource.DS_SetupCloudAPIConfig, it signs in once with the program's client ID,
''' secret and scope and keeps the tokens in APIAccessToken and APIRefreshToken.
''' </summary>
Public Class MYOBCloudTokens
    Implements MYOB.AccountRight.SDK.IOAuthKeyService

    Private Tokens As MYOB.AccountRight.SDK.OAuthTokens

    Public Sub New()
        Tokens = New MYOB.AccountRight.SDK.Services.OAuthService(APIConfig).SignIn(APIClientID, APICLientSecret, APIScope)
        APIAccessToken = Tokens.AccessToken
        APIRefreshToken = Tokens.RefreshToken
    End Sub

    Public ReadOnly Property AccessToken As String Implements MYOB.AccountRight.SDK.IOAuthKeyService.AccessToken
        Get
            Return Tokens.AccessToken
        End Get
    End Property
End Class
