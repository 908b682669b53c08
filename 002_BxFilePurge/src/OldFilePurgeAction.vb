' Deletes files older than MaxAge from the configured directory, walking them oldest first and
' keeping at least MinFileCount of the listed files.
Imports System.IO
Imports SeldaRio.Logging

Public Class OldFilePurgeAction
    Inherits PurgeActionBase


    Private Log As New Logger(Me.GetType.Name)

    Public Property MaxAge As TimeSpan = New TimeSpan(365, 0, 0, 0)
    Public Property MinFileCount As Integer = 3

    Public Overrides Function Execute() As PurgeResult
        Log.Debug(String.Format("Start Purging for directory '{0}' and file-pattern '{1}'", Directory, FilePattern))

        Dim filesToCheck As IEnumerable(Of FileInfo) = GetFilesOldestFirst()

        Dim result As New PurgeResult
        Dim numFiles As Integer = filesToCheck.Count

        Log.Debug(String.Format("Found {0} files", numFiles))

        ' With 3 files and MinFileCount 3, nothing is deleted; with 10 files, at most 7 may go.
        If numFiles <= MinFileCount Then Return result

        Dim maxFilesToDelete As Integer = numFiles - MinFileCount

        ' Files are checked oldest first, so when the limit is hit the youngest files survive.
        For Each file In filesToCheck
            If result.DeletedFiles >= maxFilesToDelete Then Exit For

            Dim ts As DateTime = file.LastWriteTime
            ' Age is taken from the earlier of write and creation time, the same key
            ' GetFilesOldestFirst sorts by, so a copied file with a fresh creation time still
            ' counts as old.
            If ts > file.CreationTime Then ts = file.CreationTime


            If Now.Subtract(ts) > MaxAge Then
                Log.Info(String.Format("Deleting file: {0}", file.FullName))

                ' The counters rise before Delete, so a delete that throws leaves the file counted
                ' and ends the loop.
                result.DeletedFiles += 1
                result.DeletedBytes += file.Length

                file.Delete()
            End If

        Next

        Log.Debug(String.Format("Deleted files: {0}", result.DeletedFiles))
        Log.Debug(String.Format("Deleted Bytes: {0}", result.DeletedBytes))

        Return result

    End Function
End Class
