' Start page of the engineering tool: it swaps in branding logos when available and opens the
' new-project dialog either empty, prefilled from a chosen .bxbak backup, or prefilled from the
' current installation.
Imports System.IO
Imports SeldaRio.BatchXpert.Forms

Public Class Home
    Inherits EngineeringControlBase
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Dim logoIntegrator = Branding.TryGetIntegratorLogo

        ' Without an integrator logo, the image set in the designer stays.
        If Not logoIntegrator Is Nothing Then
            PictureBox1.Image = logoIntegrator
        End If

        Dim logoSystem = Branding.TryGetSystemLogo

        If Not logoSystem Is Nothing Then
            PictureBox2.Image = logoSystem
        End If
    End Sub

    Private Sub ButtonNewProject_Click(sender As Object, e As EventArgs)
        Dim testPrjFile As New BatchXpert_Project_Engineering_Tool.NewProjectFile()
        testPrjFile.ShowDialog()
    End Sub

    Private Sub ButtonCreateProjectFromBak_Click(sender As Object, e As EventArgs)
        Dim dlg As New OpenFileDialog
        dlg.Filter = "BatchXert Backup files|*.bxbak"
        dlg.InitialDirectory = "C:\Daten\Backup"

        Dim res As DialogResult = dlg.ShowDialog()

        ' Cancelling the file dialog opens no project dialog.
        If res = DialogResult.OK Then
            Dim testPrjFile As New BatchXpert_Project_Engineering_Tool.NewProjectFile()
            testPrjFile.FillFormFromBxBackupFile(New FileInfo(dlg.FileName))
            testPrjFile.ShowDialog()
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        Dim testPrjFile As New BatchXpert_Project_Engineering_Tool.NewProjectFile()
        ' Prefills the dialog from the installation on this machine before showing it.
        testPrjFile.FillFromCurrentInstallation()
        testPrjFile.ShowDialog()
    End Sub

End Class
