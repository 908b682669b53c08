' Holds the directory, pattern and recursion settings that purge actions share, and gives
' subclasses a file listing, an oldest-first ordering of it and a helper that deletes one file
' while counting it.
Imports System.IO

Public MustInherit Class PurgeActionBase
    Public Property Directory As String = "C:\Daten\Backup\"
    Public Property FilePattern As String = "*.*"
    Public Property IncludeSubdirectories As Boolean = False


    Public MustOverride Function Execute() As PurgeResult

    Protected Function GetFiles() As IEnumerable(Of FileInfo)

        Dim directoryInfo As New DirectoryInfo(Me.Directory)

        Dim result As New List(Of FileInfo)

        ' IIf returns Object, which is converted back to SearchOption; the files are copied into a
        ' list, so later sorting and counting work on one fixed snapshot.
        For Each item As FileInfo In directoryInfo.GetFiles(FilePattern, IIf(IncludeSubdirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            result.Add(item)
        Next

        Return result

    End Function

    ''' <summary>
    ''' The files of GetFiles, oldest first, by the earlier of their write and creation times.
    ''' </summary>
    Protected Function GetFilesOldestFirst() As List(Of FileInfo)
        Return GetFiles().OrderBy(Function(f) If(f.LastWriteTime < f.CreationTime, f.LastWriteTime, f.CreationTime)).ToList()
    End Function

    Protected Sub DeleteFile(ByVal file As FileInfo, ByVal result As PurgeResult)
        result.DeletedFiles += 1
        ' Length is read before Delete and the counters are raised first, so a delete that throws
        ' leaves the file already counted in result.
        result.DeletedBytes += file.Length
        file.Delete()
    End Sub


End Class
