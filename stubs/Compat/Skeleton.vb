Namespace ADODB
    Public Class Connection
    End Class
    Public Class Recordset
    End Class
End Namespace
Namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
    Public Class Printer
    End Class
End Namespace
