''' <summary>
''' Never shown: it holds the save dialog that GetOutFileName uses, and the help context of the
''' report being run (RptNo) for the filters' F1 keys.
''' </summary>
Public Class OneReport

    ''' <summary>
    ''' The same mapping as Main_Form.AssignHelpID: codes not listed end with 0.
    ''' </summary>
    Public Sub AssignHelpID(ByRef HelpContextID As Short)
        HelpContextID = 0               ' To cover all rubbish
        ' Money in and money out reports
        If RptNo = "SERVPERF" Then HelpContextID = 1030
        If RptNo = "FINPERF" Then HelpContextID = 1030
        If RptNo = "FINPOSN" Then HelpContextID = 1030
        If RptNo = "CFLOW" Then HelpContextID = 1030
        If RptNo = "RECPAY" Then HelpContextID = 1030
        If RptNo = "RESCOM" Then HelpContextID = 1030

        ' System reports
        If RptNo = "MYOBMAPFILE" Then HelpContextID = 1030
        If RptNo = "RPTCODEFILE" Then HelpContextID = 1030
        If RptNo = "TEMPLATE" Then HelpContextID = 1030
    End Sub
End Class
