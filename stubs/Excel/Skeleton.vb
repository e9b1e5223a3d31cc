Namespace Microsoft.Office.Interop.Excel
    Public Class Application
    End Class
    Public Class Workbook
    End Class
    Public Class Worksheet
    End Class
    Public Class [Global]
    End Class
End Namespace
Namespace Microsoft.Office.Core
    Public Class Placeholder
    End Class
End Namespace
