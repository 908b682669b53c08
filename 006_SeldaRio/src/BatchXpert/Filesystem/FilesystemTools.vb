Namespace BatchXpert.Filesystem
Public Class FilesystemTools

    ''' <summary>
    ''' Makes every file below the folder writable, as GraphPic and the SQL Server need for the
    ''' files unpacked from a backup.
    ''' </summary>
    Public Shared Sub FixGraphPicFileAccesses(ByVal directory As IO.DirectoryInfo)
        For Each file As IO.FileInfo In directory.GetFiles("*", IO.SearchOption.AllDirectories)
            If file.IsReadOnly Then file.IsReadOnly = False
        Next
    End Sub
End Class
End Namespace
