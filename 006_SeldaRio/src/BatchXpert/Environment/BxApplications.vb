Namespace BatchXpert.Environment
''' <summary>
''' The programs of the BatchXpert SDK and the command lines they take.
''' </summary>
Public Class BxApplications

    ''' <summary>
    ''' Backs a project up into a BatchXpert backup file (.bxbak) and restores one into a folder.
    ''' </summary>
    Public Class ProjectAdministrationTool

        Public Shared ReadOnly Property ExeFilename As String
            Get
                Return BxInstallation.GetBatchXpertSDKPath() & "BatchXpert Project Administration Tool.exe"
            End Get
        End Property

        ''' <summary>Backup of the given content ("all", "db" or "visu") into backupFileName.</summary>
        Public Shared Function ConstructBackupArguments(ByVal backupFileName As String, ByVal content As String, ByVal showWindow As Boolean, ByVal closeWhenDone As Boolean) As String
            Return String.Format("-backup ""{0}"" -content {1}{2}{3}", backupFileName, content, If(showWindow, " -gui", ""), If(closeWhenDone, " -close", ""))
        End Function

        ''' <summary>Restore of the given content of backupFileName as files into directory.</summary>
        Public Shared Function ConstructRestorToDirArguments(ByVal backupFileName As String, ByVal directory As String, ByVal content As String, ByVal showWindow As Boolean) As String
            Return String.Format("-restoretodir ""{0}"" -dir ""{1}"" -content {2}{3}", backupFileName, directory, content, If(showWindow, " -gui", ""))
        End Function
    End Class
End Class
End Namespace
