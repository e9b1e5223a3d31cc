''' <summary>
''' The result of a licence check handed to RegNbr.GotResultsOfLicenseCheck.
''' </summary>
Public Class LicenseSummary
    Public State As Short
    Public Owning As Decimal
End Class
