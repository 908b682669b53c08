''' <summary>
''' Taglist start page whose handlers each open the new-project dialog modally: empty, prefilled
''' from a chosen backup file, or prefilled from the current installation.
''' </summary>
Public Class TaglistHome
    Inherits EngineeringControlBase

    Private Sub ButtonNewProject_Click(sender As Object, e As EventArgs)
        Dim ProjectFile As NewProjectFile = New NewProjectFile()
        ProjectFile.ShowDialog()
    End Sub

    Private Sub ButtonCreateProjectFromBak_Click(sender As Object, e As EventArgs)
        Dim fod As OpenFileDialog = New OpenFileDialog() With {
            .Filter = "BatchXert Backup files|*.bxbak",
            .InitialDirectory = "C:\Daten\Backup"
        }
        ' Cancelling the file dialog returns without creating a project dialog.
        If (fod.ShowDialog() = DialogResult.OK) Then
            Dim ProjectFile As NewProjectFile = New NewProjectFile()
            ProjectFile.FillFormFromBxBackupFile(New System.IO.FileInfo(fod.FileName))
            ProjectFile.ShowDialog()
        End If
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim ProjectFile As NewProjectFile = New NewProjectFile()
        ' Filling happens before ShowDialog, so the form opens with the values already in place.
        ProjectFile.FillFromCurrentInstallation()
        ProjectFile.ShowDialog()
    End Sub

End Class
