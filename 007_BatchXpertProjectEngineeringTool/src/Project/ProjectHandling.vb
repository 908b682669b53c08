' Offers three ways to start a project, each through the modal NewProjectFile dialog: blank,
' filled from a chosen .bxbak backup, or filled from the current installation. Each Using block
' disposes its dialog once it closes.
Namespace Project
Public Class ProjectHandling
    Inherits EngineeringControlBase

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub ButtonNewProject_Click(sender As Object, e As EventArgs) Handles ButtonNewProject.Click
        Using form As New NewProjectFile
            form.ShowDialog()
        End Using
    End Sub

    Private Sub ButtonCreateProjectFromBak_Click(sender As Object, e As EventArgs) Handles ButtonCreateProjectFromBak.Click
        Using fd As New OpenFileDialog()

            fd.Filter = "BatchXert Backup files|*.bxbak"
            fd.InitialDirectory = "C:\Daten\Backup"
            ' Cancelling the file picker returns without opening a project dialog.
            If fd.ShowDialog() = DialogResult.OK Then
                Using t As New NewProjectFile()
                    ' The form is filled before ShowDialog, because ShowDialog blocks until the
                    ' dialog closes and filling afterwards would come too late.
                    t.FillFormFromBxBackupFile(New IO.FileInfo(fd.FileName))
                    t.ShowDialog()
                End Using
            End If
        End Using
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Using f As New NewProjectFile()
            f.FillFromCurrentInstallation()
            f.ShowDialog()
        End Using
    End Sub
End Class
End Namespace
