Imports SeldaRio.BatchXpert.Configuration

Namespace BatchXpert.Environment
''' <summary>
''' The BatchXpert project of the installation.
''' </summary>
Public Class Project

    ''' <summary>The project file that the installation's settings name, or Nothing.</summary>
    Public Shared Function GetCurrentlyStartedOrConfiguredProject() As BatchXpertProjectFile
        Return GeneralBatchXpertSettings.Instance.ProjectFile
    End Function
End Class
End Namespace
