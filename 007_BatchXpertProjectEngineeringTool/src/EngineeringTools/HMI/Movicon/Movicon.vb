' Builds Movicon alarm-message lists and text lists for control modules and process modules of the
' PLC picked in the combo box. Each generate button handler calls a Generate method inside a Try
' block that passes failures to ErrorHandler. Each Generate method fills a new generator with the
' folder from the text box, the PLC number and either the checked control modules or the
' process-module flags, then passes it to BeginWork. The PLC list reads from the batch
' configuration connection, which is set on load and again whenever settings change.
Imports System.IO
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.HMI.Movicon
Imports SeldaRio.BatchXpert.DataBase.ControlModules
Imports SeldaRio.BatchXpert.Forms

Namespace EngineeringTools.HMI.Movicon
Public Class Movicon
    Inherits EngineeringControlBase

    ''' <summary>
    ''' The initializer runs once when the form is constructed, so this keeps the BasicSettings
    ''' object that existed then.
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

    Private Sub GenerateAlarmLists()
        ' A PLC is demanded before any generator is built, since its number is always read.
        If (PlcComboBox.SelectedPLC Is Nothing) Then
            Throw New ArgumentException("no PLC selected")
        End If

        Dim generator As New MoviconAlarmMessageGenerator
        generator.OutputPath = TextBoxFileName.Text
        generator.PlcNo = PlcComboBox.SelectedPLC.No
        ' Clearing first means the generator receives only the modules checked at click time.
        generator.ModulesToExport.Clear()
        generator.ModulesToExport.AddRange(Me.ControlModuleList.CheckedModules)
        BeginWork(generator)
    End Sub
    Private Sub GenerateControlModuleTextLists()
        If (PlcComboBox.SelectedPLC Is Nothing) Then
            Throw New ArgumentException("no PLC selected")
        End If
        Dim generator As New MoviconCMTextlistGenerator
        generator.OutputPath = TextBoxFileName.Text
        generator.PlcNo = PlcComboBox.SelectedPLC.No
        generator.ModulesToExport.Clear()
        generator.ModulesToExport.AddRange(Me.ControlModuleList.CheckedModules)
        BeginWork(generator)
    End Sub

    Private Sub GenerateProcessModuleTextLists()
        If (PlcComboBox.SelectedPLC Is Nothing) Then
            Throw New ArgumentException("no PLC selected")
        End If
        Dim generator As New MoviconProcessTextlistGenerator
        generator.OutputPath = TextBoxFileName.Text
        generator.PlcNo = PlcComboBox.SelectedPLC.No
        ' Process-module export takes three on/off flags instead of a module list.
        generator.ExportPhaseNames = ProcessModuleList.PhasesChecked
        generator.ExportRecipeNames = ProcessModuleList.RecipesChecked
        generator.ExportParameterNames = ProcessModuleList.ParametersChecked
        BeginWork(generator)
    End Sub


    ''' <summary>
    ''' Exceptions, including the missing-PLC one, are shown through ErrorHandler instead of
    ''' escaping the click event.
    ''' </summary>
    Private Sub ButtonGenerate_Click(sender As Object, e As EventArgs) Handles ButtonGenerateAlarmLists.Click
        Try
            GenerateAlarmLists()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    'Select Folder
    Private Sub ButtonFileName_Click(sender As Object, e As EventArgs) Handles ButtonFileName.Click
        ' Seeding the dialog with the current text opens it at that folder; only OK writes back,
        ' which re-triggers the colour check.
        FolderBrowserDialog.SelectedPath = TextBoxFileName.Text
        If FolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            TextBoxFileName.Text = FolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Setting the text raises TextChanged, so the box is coloured as soon as the form
            ' loads.
            TextBoxFileName.Text = WorkingDirectory

            PlcComboBox.SQL = Settings.BatchConfigConnection

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub TextBoxFileName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFileName.TextChanged
        Try
            ' FileInfo treats the text as a file path, so this tests its parent, e.g. "C:\Out"
            ' checks "C:\". Empty text or a root path throws or yields no parent, which the Catch
            ' turns salmon.
            If New FileInfo(TextBoxFileName.Text).Directory.Exists Then
                TextBoxFileName.BackColor = Color.LightGreen
            Else
                TextBoxFileName.BackColor = Color.Salmon
            End If
        Catch ex As Exception
            TextBoxFileName.BackColor = Color.Salmon
        End Try
    End Sub

    Private Sub ButtonGenerateTextList_Click(sender As Object, e As EventArgs) Handles ButtonGenerateCMTextList.Click
        Try
            GenerateControlModuleTextLists()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub


    Private Sub AlarmMessageSettingsButton_Click(sender As Object, e As EventArgs) Handles AlarmMessageSettingsButton.Click
        Try
            ' The grid edits the shared MoviconSettings object directly, and Using disposes the
            ' dialog after it closes.
            Using settingsForm As New SeldaRio.Forms.PropertyGridDialog(ApplicationSettings.Instance.MoviconSettings)
                settingsForm.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub WinCCTIAPortal_SettingsChanged(sender As Object, e As EventArgs) Handles MyBase.SettingsChanged
        Try
            ' Reassigning SQL makes the PLC list follow a changed connection string.
            PlcComboBox.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
    Private Sub ButtonGeneratePMTextList_Click(sender As Object, e As EventArgs) Handles ButtonGeneratePMTextList.Click
        Try
            GenerateProcessModuleTextLists()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
    Private Sub ButtonHelpAlarm_Click(sender As Object, e As EventArgs) Handles ButtonHelpAlarm.Click
        Dim frmHelp As MoviconHelp = New MoviconHelp()
        frmHelp.ShowDialog()
    End Sub
End Class
End Namespace
