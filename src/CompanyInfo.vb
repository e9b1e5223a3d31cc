''' <summary>
''' Setup > Company Information: the connected company's details and linked accounts, and the
''' choice of phone (P) and fax (F) in report headings, kept in ContactDetails.
''' The Linked*AcCode fields are filled by ReadLinkedAccounts when a company file is connected.
''' </summary>
Public Class CompanyInfo
    ''' <summary>
    ''' When the form loads, it fills two list views, one row per setting, with the caption in the
    ''' first column and the value beside it. Company details come from module-wide values, and
    ''' linked account codes come from this form's own public fields. The phone and fax check boxes
    ''' start from ContactDetails. Only OK writes the ticks back, so Cancel or closing the window
    ''' leaves ContactDetails unchanged.
    ''' </summary>
    Public ContactDetails As String
    Public LinkedReceivablesAcCode As String
    Public LinkedPayablesAcCode As String
    Public LinkedReceivablesDepositsAcCode As String
    Public LinkedReceivablesDiscountsAcCode As String
    Public LinkedReceivablesFreightAcCode As String
    Public LinkedPayablesDepositsAcCode As String
    Public LinkedPayablesDiscountsAcCode As String
    Public LinkedCurrentEarningsAcCode As String
    Public LinkedRetainedEarningsAcCode As String

    Private Sub CompanyInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LvwCompany.Items.Clear()
        ShowLine(LvwCompany, "Company", ReportCompany)
        For AdrLine As Integer = 1 To 5
            If Address(AdrLine) <> "" Then ShowLine(LvwCompany, "Address", Address(AdrLine))
        Next
        ShowLine(LvwCompany, "Phone", DBasePhone)
        ShowLine(LvwCompany, "Fax", DBaseFax)
        ShowLine(LvwCompany, "Serial number", CompanySerialNumber)
        ShowLine(LvwCompany, "Company file", CompanyFileName)
        ShowLine(LvwCompany, "Product", CompanyFileProduct)
        ShowLine(LvwCompany, "Version", CompanyFileVersion)
        ShowLine(LvwCompany, "File type", CompanyFileType)

        LvwLinked.Items.Clear()
        ShowLine(LvwLinked, "Trade debtors", LinkedReceivablesAcCode)
        ShowLine(LvwLinked, "Customer deposits", LinkedReceivablesDepositsAcCode)
        ShowLine(LvwLinked, "Sales discounts", LinkedReceivablesDiscountsAcCode)
        ShowLine(LvwLinked, "Sales freight", LinkedReceivablesFreightAcCode)
        ShowLine(LvwLinked, "Trade creditors", LinkedPayablesAcCode)
        ShowLine(LvwLinked, "Supplier deposits", LinkedPayablesDepositsAcCode)
        ShowLine(LvwLinked, "Purchase discounts", LinkedPayablesDiscountsAcCode)
        ShowLine(LvwLinked, "Current earnings", LinkedCurrentEarningsAcCode)
        ShowLine(LvwLinked, "Retained earnings", LinkedRetainedEarningsAcCode)

        ' InStr gives 0 when the letter is absent or ContactDetails is empty, so both boxes start
        ' unticked. For example, "F" ticks only Fax.
        ChkPhone.Checked = InStr(ContactDetails, "P") > 0
        ChkFax.Checked = InStr(ContactDetails, "F") > 0
    End Sub

    Private Sub ShowLine(ByVal Lvw As ListView, ByVal Caption As String, ByVal Value As String)
        ' Items.Add returns the new row, so the value lands in the second column of that same row.
        Lvw.Items.Add(Caption).SubItems.Add(Value)
    End Sub

    Private Sub CmdOkay_Click(sender As Object, e As EventArgs) Handles CmdOkay.Click
        ' The value is rebuilt from nothing, and P always comes before F. Both ticked gives "PF",
        ' and neither gives "".
        ContactDetails = ""
        If ChkPhone.Checked Then ContactDetails = ContactDetails & "P"
        If ChkFax.Checked Then ContactDetails = ContactDetails & "F"
        Me.Close()
    End Sub

    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
End Class
