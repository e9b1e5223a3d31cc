' Holds one shared Excel Global object for project-wide interop use.
Imports Microsoft.Office.Interop

Module UpgradeSupport

  Friend ExcelGlobal_definst As New Excel.Global

End Module
