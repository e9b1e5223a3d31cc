''' <summary>
''' Never shown: the caller sets Text (what the file is for) and TargetPath, TargetFile and
''' TargetType, then calls ChgFile_Click, which lets the user pick an existing file and hands the
''' choice back in TargetPath and TargetFile. A cancelled pick leaves both as they were.
''' </summary>
Public Class FilePath

    Public Sub ChgFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sFullFile As String
        CDLOpen.Title = Me.Text
        CDLOpen.InitialDirectory = ""
        If TargetPath <> "" Then
            If My.Computer.FileSystem.DirectoryExists(TargetPath) Then CDLOpen.InitialDirectory = TargetPath
        End If
        CDLOpen.FileName = TargetFile
        If TargetType = "EXCEL" Then
            CDLOpen.Filter = "Excel files (*.xlsx;*.xls)|*.xlsx;*.xls;*.XLSX;*.XLS|All files (*.*)|*.*"
        Else
            CDLOpen.Filter = "All files (*.*)|*.*"
        End If
        CDLOpen.FilterIndex = 1
        If CDLOpen.ShowDialog() <> DialogResult.OK Then Exit Sub
        sFullFile = CDLOpen.FileName
        ' The path keeps its closing separator, so TargetPath & TargetFile is the whole name.
        ExtractPathAndFile(sFullFile, TargetPath, TargetFile)
    End Sub
End Class
