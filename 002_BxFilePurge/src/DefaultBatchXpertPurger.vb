''' <summary>
''' The default rules for BatchXpert backups (*.bxbak) and database backups (*.bak) in Directory:
''' for each kind, a FileCountPurgeAction and then an OldFilePurgeAction with their defaults.
''' </summary>
Public Class DefaultBatchXpertPurger
    Inherits PurgeActionBase

    Public Overrides Function Execute() As PurgeResult
        Dim total As New PurgeResult
        For Each pattern In {"*.bxbak", "*.bak"}
            For Each action As PurgeActionBase In {New FileCountPurgeAction(), New OldFilePurgeAction()}
                action.Directory = Directory
                action.IncludeSubdirectories = IncludeSubdirectories
                action.FilePattern = pattern
                Dim result As PurgeResult = action.Execute()
                total.DeletedFiles += result.DeletedFiles
                total.DeletedBytes += result.DeletedBytes
            Next
        Next
        Return total
    End Function
End Class
