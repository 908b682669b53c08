Imports System.IO
Imports SeldaRio.Logging

''' <summary>
''' Keeps at most MaxFileCountToKepp matching files, the newest ones. Files younger than MinAge
''' are never deleted, and at least MinFilecountToKepp files always stay.
''' </summary>
Public Class FileCountPurgeAction
    Inherits PurgeActionBase

    Private Log As New Logger(Me.GetType.Name)

    Public Property MaxFileCountToKepp As Integer = 10
    Public Property MinAge As TimeSpan = New TimeSpan(7, 0, 0, 0)
    Public Property MinFilecountToKepp As Integer = 3

    Public Overrides Function Execute() As PurgeResult
        Log.Debug(String.Format("Start Purging for directory '{0}' and file-pattern '{1}'", Directory, FilePattern))
        Dim files As List(Of FileInfo) = GetFilesOldestFirst()
        Dim result As New PurgeResult
        Dim toDelete As Integer = files.Count - Math.Max(MaxFileCountToKepp, MinFilecountToKepp)
        Log.Debug(String.Format("Found {0} files", files.Count))

        For Each file In files
            If result.DeletedFiles >= toDelete Then Exit For
            If Now.Subtract(file.LastWriteTime) <= MinAge Then Continue For
            Log.Info(String.Format("Deleting file: {0}", file.FullName))
            DeleteFile(file, result)
        Next
        Return result
    End Function
End Class
