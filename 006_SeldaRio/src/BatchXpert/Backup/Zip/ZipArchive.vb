Namespace BatchXpert.Backup.Zip
''' <summary>
''' Unpacks the zip files of BatchXpert (templates, backups) into a folder.
''' </summary>
Public Class ZipArchive

    Public Sub ExtractAll(ByVal zipFile As IO.FileInfo, ByVal directory As IO.DirectoryInfo)
        ExtractAll(zipFile.FullName, directory.FullName)
    End Sub

    Public Sub ExtractAll(ByVal zipFileName As String, ByVal directoryName As String)
        IO.Compression.ZipFile.ExtractToDirectory(zipFileName, directoryName)
    End Sub
End Class
End Namespace
