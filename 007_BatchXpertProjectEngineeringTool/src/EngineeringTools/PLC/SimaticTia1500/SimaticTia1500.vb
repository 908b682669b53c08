' Lets the user pick a PLC and a set of control modules, then produces Simatic TIA 1500 output
' (symbol table, data blocks, TransIO blocks, alarm groups) by configuring a generator object and
' passing it to BeginWork. Each generate button calls a Generate method that first requires a
' selected PLC. All but the alarm-group run then run an IO consistency check that the user can
' abort. The generator is then given the PLC number, the output directory and, where used, the
' checked modules. Loading sets the output directory and the PLC list connection, and further
' buttons copy default templates from the SDK or open the template folder.
Option Explicit On 
Option Strict On

Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Forms.Controls
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.Active
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck

Namespace EngineeringTools.PLC.SimaticTia1500
''' <summary>
'''  The main Form to generate Logics blocks, symbolic table and alarm groups for
''' Simatic TIA 1500
''' </summary>
Partial Public Class SimaticTia1500
    Inherits EngineeringControlBase
    Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Generic settings
    ''' </summary>
    Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
    Private ReadOnly Property Settings As BasicSettings
        Get
            Return _Settings
        End Get
    End Property

    ''' <summary>
    ''' Same instance that SettingsButton_Click opens in the property grid, so edits made there act
    ''' on this object directly.
    ''' </summary>
    Private _S7Settings As SimaticTIA1500Settings = ApplicationSettings.Instance.SimaticTia1500Settings
    Private ReadOnly Property S7Settings As SimaticTIA1500Settings
        Get
            Return _S7Settings
        End Get
    End Property

    ''' <summary>
    ''' Generates Simatic TIA 1500 Symbolic table based on selected PLC and Control modules
    ''' </summary>
    Private Sub GenerateSymbolic()
        Try
            ' Checked before ValidateConfiguration, so no consistency dialog appears when nothing
            ' could be generated; the exception lands in the local Catch and goes to ErrorHandler.
            If PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If
            ' Throws ApplicationException if the user declines after inconsistencies are shown,
            ' which skips the rest of the Try so no generator is started.
            ValidateConfiguration()

            Dim Generator As New SimaticTIA1500SymbolicGenerator
            Generator.PLCNo = PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(FileNameSelection.DirectoryName.FullName)
            ' Clear then AddRange leaves exactly the modules checked right now; with nothing
            ' checked the list stays empty and is passed on as is.
            Generator.ModulesToGenerate.Clear()
            Generator.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)

            Me.BeginWork(Generator)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Generates Simatic TIA 1500 Datablocks based on selected PLC and Control modules
    ''' </summary>
    Private Sub GenerateDataBlocks()
        Try
            If PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If
            ValidateConfiguration()

            Dim Generator As New SimaticTIA1500DataBlockGenerator
            Generator.PLCNo = PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(FileNameSelection.DirectoryName.FullName)
            Generator.ModulesToGenerate.Clear()
            Generator.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)

            Me.BeginWork(Generator)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Generates Simatic TIA 1500 TransIO blocks based on selected PLC and Control modules
    ''' </summary>
    Private Sub GenerateTransIO()
        Try
            If PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If
            ValidateConfiguration()

            Dim Generator As New TransIOGenerator
            Generator.PLCNo = PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(FileNameSelection.DirectoryName.FullName)
            Generator.ModulesToGenerate.Clear()
            Generator.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)

            Me.BeginWork(Generator)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Generates all Alarms groups in Simatic TIA 1500
    ''' </summary>
    Private Sub GenerateAlarmGroup()
        Try
            If PlcComboBox.SelectedPLC Is Nothing Then
                Throw New ArgumentException("no PLC selected")
            End If

            ' Unlike the other three runs, no consistency check is made and no module list is set;
            ' the generator receives only the PLC number and output path.
            Dim Generator As New SimaticTIA1500AlarmGroupGenerator
            Generator.PLCNo = PlcComboBox.SelectedPLC.No
            Generator.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(FileNameSelection.DirectoryName.FullName)

            Me.BeginWork(Generator)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a fresh BatchConfig on each call and runs the IO configuration check on its DataSet.
    ''' With zero errors it returns silently. Otherwise it lists the errors in a modal dialog and
    ''' then asks Yes/No. Yes returns normally so generation continues; No throws, and the calling
    ''' Generate method's Catch reports it through ErrorHandler.
    ''' </summary>
    Private Sub ValidateConfiguration()
        Dim BatchConfig As New SeldaRio.BatchXpert.DataBase.BatchConfig
        BatchConfig.Load()
        Dim Errors = BatchConfigConsistencyChecker.IOConfigurationCheck(BatchConfig.DataSet)
        If Errors.Count > 0 Then
            Using d As New BatchConfigConsistencyDialog(BatchConfig.DataSet, Errors)
                d.ShowDialog()
            End Using
            If (MessageBox.Show("Found inconsistencies in Control module configuration. This may lead to generated source files that can not be compiled, however you can repair them manually." & Environment.NewLine & Environment.NewLine & "Do you want to generate sources anyway?",
                    "Generate anyway",
                    MessageBoxButtons.YesNo) = DialogResult.No) Then
                Throw New ApplicationException("The user aborted the source generation due to inconsistency errors")
            End If
        End If
    End Sub

    Private Sub ButtonGenerateSymbolic_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGenerateSymbolic.Click
        ' The Generate methods already catch their own exceptions, so this outer Try only sees
        ' failures inside ErrorHandler calls or the call itself.
        Try
            GenerateSymbolic()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonGenerateDB_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGenerateDB.Click
        Try
            GenerateDataBlocks()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonGenerateTransIO_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGenerateTransIO.Click
        Try
            GenerateTransIO()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub


    Private Sub SettingsButton_Click(sender As System.Object, e As System.EventArgs) Handles SettingsButton.Click
        Try
            ' Shown modally with this control as owner; the dialog is disposed when the Using
            ' block ends.
            Using d As New PropertyGridDialog(S7Settings)
                d.ShowDialog(Me)
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' WorkingDirectory becomes the initial output folder; the Generate methods read
            ' whatever FileNameSelection holds at click time.
            FileNameSelection.DirectoryName = New System.IO.DirectoryInfo(WorkingDirectory)
            ' Gives the PLC combo box the database connection it uses to list PLCs.
            PlcComboBox.SQL = Settings.BatchConfigConnection
            LabelTemplatePath.Text = SimaticTia1500TemplateBase.TemplatePath
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-applies the connection so the PLC list follows the current BatchConfigConnection after a
    ''' settings change.
    ''' </summary>
    Private Sub SimaticV5x_SettingsChanged(sender As System.Object, e As System.EventArgs) Handles Me.SettingsChanged
        Try
            PlcComboBox.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonHelpAlarm_Click(sender As System.Object, e As System.EventArgs) Handles ButtonHelpAlarm.Click
        ' No Try here, so a failure while opening the help form is not routed to ErrorHandler.
        Dim frm As New SimaticV5xHelp
        frm.ShowDialog(Me)
    End Sub

    Private Sub ButtonGenAlarmGroups_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGenAlarmGroups.Click
        ' No Try needed around this call because GenerateAlarmGroup catches its own exceptions.
        Me.GenerateAlarmGroup()
    End Sub

    Private Sub ButtonCopyDefTemplates_Click(sender As System.Object, e As System.EventArgs) Handles ButtonCopyDefTemplates.Click
        Try
            ' Source folder of the shipped default templates inside the SDK path.
            Dim TemplateDir As String = System.IO.Path.Combine(SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertSDKPath, "Simatic TIA 1500 Templates")
            ' Creates the user template folder on first use so the copies below have a target.
            If Not System.IO.Directory.Exists(SimaticTia1500TemplateBase.TemplatePath) Then
                System.IO.Directory.CreateDirectory(SimaticTia1500TemplateBase.TemplatePath)
            End If

            For Each file As System.IO.FileInfo In New System.IO.DirectoryInfo(TemplateDir).GetFiles
                Dim destinationFile As String = System.IO.Path.Combine(SimaticTia1500TemplateBase.TemplatePath, file.Name)
                ' Existing files are never overwritten. Each clash is reported through
                ' ErrorHandler and the loop moves on. For example, with three templates and one
                ' already present, two are copied and one message is shown.
                If Not System.IO.File.Exists(destinationFile) Then
                    System.IO.File.Copy(file.FullName, destinationFile)
                Else
                    ErrorHandler(New System.IO.IOException(String.Format("file '{0}' already exists, please delete it manually first", file.Name)))
                End If
            Next

        Catch ex As Exception
            ' Errors that end the loop, such as GetFiles throwing when the source folder does not
            ' exist, are shown in an ExceptionDialog rather than through ErrorHandler.
            Dim dialog As New ExceptionDialog(ex)
            dialog.ShowDialog(Me)
        End Try
    End Sub

    Private Sub ButtonOpenTemplateDir_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOpenTemplateDir.Click
        Try
            ' Passing a directory path to Process.Start opens that folder in the Windows shell.
            System.Diagnostics.Process.Start(SimaticTia1500TemplateBase.TemplatePath)
        Catch ex As Exception
            Dim dialog As New ExceptionDialog(ex)
            dialog.ShowDialog(Me)
        End Try
    End Sub
End Class
End Namespace
