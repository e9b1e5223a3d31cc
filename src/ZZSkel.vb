Public Class MYOBCloudTokens
    Implements MYOB.AccountRight.SDK.IOAuthKeyService
End Class
Public Class LicenseSummary
End Class
