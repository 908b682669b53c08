Imports System.IO
Imports SeldaRio.Logging

''' <summary>
''' When the drive of Directory has less than MinFreeDiskspace bytes or MinFreeDiskspacePercentage
''' percent free, deletes the oldest matching files until both are reached again with
''' DeleteDeltaPercentage percent to spare, but always leaves MinFileCount files.
''' </summary>
Public Class FreeDiskPurgeAction
    Inherits PurgeActionBase

    Private Log As New Logger(Me.GetType.Name)

    Public Property MinFreeDiskspace As Long = 5000000000
    Public Property MinFreeDiskspacePercentage As Double = 10
    Public Property DeleteDeltaPercentage As Double = 5
    Public Property MinFileCount As Integer = 3

    Public Overrides Function Execute() As PurgeResult
        Dim result As New PurgeResult
        Dim folder As New DirectoryInfo(Directory)
        ' The drive is the mounted volume whose root is the longest start of the folder's path.
        Dim drive As DriveInfo = DriveInfo.GetDrives().Where(Function(d) folder.FullName.StartsWith(d.RootDirectory.FullName)) _
                                                    .OrderByDescending(Function(d) d.RootDirectory.FullName.Length).First()
        Dim free As Long = drive.AvailableFreeSpace
        Log.Debug(String.Format("Drive '{0}' has {1} of {2} bytes free", drive.Name, free, drive.TotalSize))
        If IsEnough(free, drive.TotalSize, 0) Then Return result

        Dim files As List(Of FileInfo) = GetFilesOldestFirst()
        For Each file In files.Take(Math.Max(0, files.Count - MinFileCount))
            If IsEnough(free + result.DeletedBytes, drive.TotalSize, DeleteDeltaPercentage) Then Exit For
            Log.Info(String.Format("Deleting file: {0}", file.FullName))
            DeleteFile(file, result)
        Next
        Return result
    End Function

    Private Function IsEnough(ByVal free As Long, ByVal total As Long, ByVal deltaPercentage As Double) As Boolean
        Return free >= MinFreeDiskspace * (1 + deltaPercentage / 100) AndAlso
               free * 100.0 / total >= MinFreeDiskspacePercentage + deltaPercentage
    End Function
End Class
