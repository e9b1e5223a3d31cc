' Stand-in for ADODB (Microsoft ActiveX Data Objects), the Windows COM data library.
' The program makes a Connection at start and closes it at close down; Recordset is only a type.
Namespace ADODB
    Public Class Connection
        Public Sub Close()
        End Sub
    End Class

    Public Class Recordset
    End Class
End Namespace
