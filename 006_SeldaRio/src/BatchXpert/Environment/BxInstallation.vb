Imports SeldaRio.BatchXpert.Configuration

Namespace BatchXpert.Environment
''' <summary>
''' The folders of the BatchXpert installation, from the general settings; each ends with a
''' backslash so a file name can be appended.
''' </summary>
Public Class BxInstallation

    Public Shared Function GetEngineeringPath() As String
        Return WithSeparator(GeneralBatchXpertSettings.Instance.EngineeringPath)
    End Function

    Public Shared Function GetBatchXpertSDKPath() As String
        Return WithSeparator(GeneralBatchXpertSettings.Instance.SDKPath)
    End Function

    Public Shared Function GetBatchXpertDataBaseBackupPath() As String
        Return WithSeparator(GeneralBatchXpertSettings.Instance.DataBaseBackupPath)
    End Function

    Public Shared Function WithSeparator(ByVal path As String) As String
        If path.EndsWith("\") OrElse path.EndsWith("/") Then Return path
        Return path & "\"
    End Function
End Class
End Namespace
