' Builds Simatic V5x PLC source files for the PLC picked in the combo box and writes them to the
' directory chosen in the file selection control, with extra actions for managing the template
' folder. Symbolic, data-block and TransIO generation follow the same path: check that a PLC is
' selected, run the I/O consistency check (which may stop on the user's refusal), load a generator
' with the PLC number, output path and checked control modules, then pass it to BeginWork.
' Alarm-group generation skips the consistency check and the module list. Every failure is turned
' into an exception and reported through ErrorHandler or an exception dialog.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.Data
Imports System.Windows.Forms
Imports System.IO

Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.SourceGenerator
Imports SeldaRio.BatchXpert.SourceGenerator.Tia
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Utils

Imports SeldaRio.BatchXpert.SourceGenerator.ADDin
Imports SeldaRio.BatchXpert.SourceGenerator.S7

Namespace EngineeringTools.PLC.SimaticV5
Public Class SimaticV5x : Inherits EngineeringControlBase


    ''' <summary>
    ''' a shortcut to the Settings Singleton
    ''' </summary>
    Private ReadOnly Property Settings() As BasicSettings
        Get
            Return Me._Settings
        End Get
    End Property : Private _Settings As BasicSettings
    ''' <summary>
    ''' a shortcut to the SimaticV5x Settings
    ''' </summary>
    Private ReadOnly Property S7Settings() As SimaticV5xSettings
        Get
            Return Me._S7Settings
        End Get
    End Property : Private _S7Settings As SimaticV5xSettings

    Public Sub New()


        'set the Settings Singleton
        Me._Settings = ApplicationSettings.Instance.BasicSettings
        ' Both settings objects are read from the singleton once, at construction, and later code
        ' reaches them only through these fields.
        Me._S7Settings = ApplicationSettings.Instance.SimaticV5xSettings

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


#Region "Generate Source"

    Private Sub GenerateSymbolic()
        Try
            'Check if a PLC is selected
            If Me.PlcComboBox.SelectedPLC Is Nothing Then
                ' This exception is caught by the method's own Catch and passed to ErrorHandler,
                ' so nothing is generated without a selected PLC.
                Throw New ArgumentException("no PLC selected")
            End If
            ' If the user refuses to continue, ValidateConfiguration throws, and the Catch below
            ' ends the routine before any generator is created.
            Me.ValidateConfiguration() 'if inconsistency errors are ignored, then an exception will be thrown 

            Dim Generator As New SimaticV5xSymbolicGenerator
            Generator.PLCNo = Me.PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(Me.FileNameSelection.DirectoryName.FullName)

            ' The list is cleared before AddRange so the generator holds exactly the modules
            ' checked now and nothing else.
            Generator.ModulesToGenerate.Clear()
            Generator.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)

            Me.BeginWork(Generator)

        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try

    End Sub

    Private Sub GenerateDataBlocks()
        Try
            'Check if a PLC is selected
            If Me.PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If

            'Display a warning if the current AMOUNT of modules is above the limits. If they use A structure than limit is 750, if an Array is used, then that error should not exist.
            If (Me.S7Settings.DataBlockSettings.AmountActInDB > 750) Or (Me.S7Settings.DataBlockSettings.AmountDInInDB > 750) Then
                If MsgBox("You have selected to create an data-block with more than 750 modules! the Simatic manager is not capable of handling blocks of this size. In order to be able to load the blocks into the S7 Project you must lower its value in the SETTINGS." & System.Environment.NewLine & System.Environment.NewLine &
                          "To be able to have more modules in an plc, you must use an Actuator data block that is based on an Array, instead of individual structures." &
                          System.Environment.NewLine & System.Environment.NewLine & "Continue anyway?",
                     MsgBoxStyle.Critical Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
                    ' A plain Exception is used so the user's refusal goes through the same
                    ' ErrorHandler path as real errors.
                    Throw New Exception("Operation aborted by the user")
                End If
            End If

            Me.ValidateConfiguration() 'if inconsistency errors are ignored, then an exception will be thrown 

            Dim Generator As New SimaticV5xDataBlockGenerator
            Generator.PLCNo = Me.PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(Me.FileNameSelection.DirectoryName.FullName)

            Generator.ModulesToGenerate.Clear()
            Generator.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)

            Me.BeginWork(Generator)
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub GenerateTransIO()
        Try
            ' Unlike the other routines, validation runs before the PLC check here, so the user
            ' may go through the consistency dialogs and only then get the "no PLC selected"
            ' error.
            Me.ValidateConfiguration() 'if inconsistency errors are ignored, then an exception will be thrown 

            'Check if a PLC is selected
            If Me.PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If

            ' The TransIO generator comes from the SimaticTia1500 namespace, but it is configured
            ' the same way as the V5x generators.
            Dim Generator As New SimaticTia1500.TransIOGenerator
            Generator.PLCNo = Me.PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(Me.FileNameSelection.DirectoryName.FullName)

            Generator.ModulesToGenerate.Clear()
            Generator.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)

            Me.BeginWork(Generator)
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub GenerateAlarmGroup()
        Try
            'Check if a PLC is selected
            If Me.PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If

            ' Only the PLC number and output path are set. No consistency check runs and no module
            ' list is filled for alarm groups.
            Dim Generator As New SimaticV5xAlarmGroupGenerator
            Generator.PLCNo = Me.PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(Me.FileNameSelection.DirectoryName.FullName)

            Me.BeginWork(Generator)
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ValidateConfiguration()


        ' A fresh BatchConfig is loaded on every call, so the check sees the currently stored
        ' configuration rather than cached data.
        Dim config As New BatchConfig
        config.Load()

        ' do a consistency check to verify if the control modules are correctly configured
        Dim errorList As List(Of ConsistencyError) = BatchConfigConsistencyChecker.IOConfigurationCheck(config.DataSet)

        ' An empty error list returns silently and generation proceeds without any dialog.
        If errorList.Count > 0 Then
            ' show the error report to the user
            Dim Reporter As New BatchConfigConsistencyDialog(config.DataSet, errorList)
            ' The report is modal and shown before the Yes/No question, so the user sees the
            ' errors before deciding.
            Reporter.ShowDialog()

            ' ask for continue to create a SOURCE
            Dim dialogReulst As DialogResult = MessageBox.Show("Found inconsistencies in Control module configuration. This may lead to generated source files that can Not be compiled, however you can repair them manually." _
                                  & System.Environment.NewLine & System.Environment.NewLine & _
                                  "Do you want to generate sources anyway?", "Generate anyway", MessageBoxButtons.YesNo)

            ' Only No aborts. Yes continues, and the caller's generator still runs despite the
            ' reported inconsistencies.
            If dialogReulst = DialogResult.No Then
                Throw New ApplicationException("The user aborted the source generation due to inconsistency errors")
            End If
        End If

    End Sub

    Private Sub ButtonGenerateSymbolic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonGenerateSymbolic.Click
        Try
            ' GenerateSymbolic catches its own exceptions, so this outer Catch only sees anything
            ' that escapes that inner handler.
            Me.GenerateSymbolic()
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonGenerateDB_Click(sender As Object, e As EventArgs) Handles ButtonGenerateDB.Click
        Try
            Me.GenerateDataBlocks()
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonGenerateTransIO_Click(sender As Object, e As EventArgs) Handles ButtonGenerateTransIO.Click
        Try
            Me.GenerateTransIO()
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "Form"

    Private Sub SettingsButton_Click(sender As Object, e As EventArgs) Handles SettingsButton.Click
        Try
            ' The dialog is shown modally with this control as its owner, and the Using block
            ' disposes it once it closes.
            Using Dialog As New SeldaRio.Forms.PropertyGridDialog(Me.S7Settings)

                Dialog.ShowDialog(Me)
            End Using

        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The output directory starts at the base class WorkingDirectory. The user may change
            ' it, and the generate routines read it again on each run.
            Me.FileNameSelection.DirectoryName = New DirectoryInfo(Me.WorkingDirectory)
            ' Giving the combo box the batch configuration connection lets it list the PLCs. The
            ' SettingsChanged handler below repeats this so the list follows a changed connection.
            Me.PlcComboBox.SQL = Me.Settings.BatchConfigConnection

            'update the Template directory label
            Me.LabelTemplatePath.Text = SimaticV5xTemplateBase.TemplatePath

        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

    Private Sub SimaticV5x_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
        Try
            ' Only the PLC source is refreshed here. The settings fields read in the constructor
            ' are not re-read.
            Me.PlcComboBox.SQL = Me.Settings.BatchConfigConnection
        Catch ex As Exception
            Me.ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region " Help "

    Private Sub ButtonHelpAlarm_Click(sender As Object, e As EventArgs) Handles ButtonHelpAlarm.Click
        Dim helpForm = New SimaticV5xHelp
        helpForm.ShowDialog(Me)
    End Sub

    Private Sub ButtonGenAlarmGroups_Click(sender As Object, e As EventArgs) Handles ButtonGenAlarmGroups.Click
        ' There is no Try here because GenerateAlarmGroup already handles its own exceptions.
        Me.GenerateAlarmGroup()
    End Sub


    ''' <summary>
    ''' copies templates from the Defaults SDK templates to the users template folder
    ''' </summary>
    Private Sub ButtonCopyDefTemplates_Click(sender As Object, e As EventArgs) Handles ButtonCopyDefTemplates.Click
        Try
            'check if template files already exist 
            Dim defaultTemplatesPath As String = Path.Combine(BxInstallation.GetBatchXpertSDKPath, "Simatic V5x Templates")

            ' The user template folder is created if it is missing, so the copy loop always has a
            ' target.
            If Not Directory.Exists(SimaticV5xTemplateBase.TemplatePath) Then
                Directory.CreateDirectory(SimaticV5xTemplateBase.TemplatePath)
            End If

            ' GetFiles without options lists only top-level files, so subfolders of the SDK
            ' template folder are not copied.
            For Each templateFile As FileInfo In (New DirectoryInfo(defaultTemplatesPath)).GetFiles
                Dim newFilePath As String = Path.Combine(SimaticV5xTemplateBase.TemplatePath, templateFile.Name)
                ' Existing files are never overwritten. Each clash is reported on its own and the
                ' loop moves on, so one click can show several errors while the remaining files
                ' are still copied.
                If File.Exists(newFilePath) Then
                    Me.ErrorHandler(New IOException(String.Format("file '{0}' already exists, please delete it manually first", templateFile.Name)))
                    Continue For
                Else
                    'if a new file has to be created...
                    File.Copy(templateFile.FullName, newFilePath)
                End If

            Next

        Catch ex As Exception
            ' Failures that end the whole copy, such as a missing SDK template folder, are shown
            ' in an exception dialog instead of ErrorHandler.
            Dim dialog As New SeldaRio.Forms.ExceptionDialog(ex)
            dialog.ShowDialog(Me)
        End Try
    End Sub

    ''' <summary>
    ''' opens the templates directory
    ''' </summary>
    Private Sub ButtonOpenTemplateDir_Click(sender As Object, e As EventArgs) Handles ButtonOpenTemplateDir.Click
        Try

            ' Passing a directory path to Process.Start makes the shell open that folder. A
            ' missing folder ends up in the Catch below.
            Process.Start(SimaticV5xTemplateBase.TemplatePath)

        Catch ex As Exception
            Dim dialog As New SeldaRio.Forms.ExceptionDialog(ex)
            dialog.ShowDialog(Me)
        End Try
    End Sub
#End Region

End Class

End Namespace
