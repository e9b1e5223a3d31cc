Namespace MYOB.AccountRight.SDK
    Public Class ApiConfiguration
        Public Sub New(uri As String)
        End Sub
    End Class
    Public Class CompanyFileCredentials
        Public Sub New(user As String, password As String)
        End Sub
    End Class
    Public Interface IOAuthKeyService
    End Interface
End Namespace
Namespace MYOB.AccountRight.SDK.Contracts
    Public Class CompanyFile
    End Class
End Namespace
Namespace MYOB.AccountRight.SDK.Services
    Public Class CompanyFileService
        Public Sub New(config As ApiConfiguration, client As Object, keyService As IOAuthKeyService)
        End Sub
    End Class
End Namespace
