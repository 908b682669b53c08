' Lets the user pick a PLC, an output folder and a set of checked control modules, then packs them
' into a symbolic generator job that is handed to BeginWork. The PLC combo box gets its connection
' from the basic settings, once at load and again whenever the settings change. The settings
' button edits the TIA 1200 settings in a property grid dialog, and the help button shows a modal
' help form.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools
Imports SeldaRio.BatchXpert.DataBase.DataBaseModels
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC.SimaticTiaSymbolicSettings
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.Forms.Controls

Namespace EngineeringTools.PLC.SimaticTIA1200

Public Class SimaticTIA1200


#Region "Properties"
    ''' <summary>
    ''' Both settings properties are read from the shared ApplicationSettings instance when the form
    ''' is built.
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
    Private ReadOnly Property S7Settings As SimaticTIA1200Settings = ApplicationSettings.Instance.SimaticTIA1200Settings

#End Region

#Region "Methodes"

    Private Sub GenerateSymbolic()
        Try

            ' Throwing here stops before any job is created; the Catch below reports it through
            ' ErrorHandler.
            If PlcComboBox.SelectedPLC Is Nothing Then Throw New ArgumentException("no PLC selected")
            Dim tmp As New SimaticTIASymbolicGenerator
            tmp.PLCNo = PlcComboBox.SelectedPLC.No
            ' The generator appends its file name directly, so the folder ends with a separator.
            tmp.OutputPath = SeldaRio.BatchXpert.Environment.BxInstallation.WithSeparator(FileNameSelection.DirectoryName.FullName)
            ' Clearing first makes the job hold only the modules checked right now, with no
            ' duplicates from earlier entries.
            tmp.ModulesToGenerate.Clear()
            tmp.ModulesToGenerate.AddRange(ControlModuleList.CheckedModules)
            BeginWork(tmp)

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
#End Region

#Region "EventsHandlers"


    Private Sub ButtonGenerateSymbolic_Click(sender As Object, e As EventArgs) Handles ButtonGenerateSymbolic.Click
        Try
            ' GenerateSymbolic catches its own errors, so this Try only sees what escapes it.
            GenerateSymbolic()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub SettingsButton_Click(sender As Object, e As EventArgs) Handles SettingsButton.Click
        Try
            ' The grid edits S7Settings in place, so changes apply without copying back.
            Using SettingsDialog As New PropertyGridDialog(S7Settings)
                SettingsDialog.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The output folder starts at the working directory until the user picks another.
            FileNameSelection.DirectoryName = New DirectoryInfo(WorkingDirectory)
            PlcComboBox.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub Simatic_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
        Try
            ' Keeps the PLC list on the same connection as the updated settings.
            PlcComboBox.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonHelpAlarm_Click(sender As Object, e As EventArgs) Handles ButtonHelpAlarm.Click

        ' Create an instance of the form to be displayed
        Using form2 As New SimatictiaHelp()
            form2.ShowDialog()
        End Using


    End Sub


#End Region


End Class

Public Class SimaticTIA1200Settings
    Inherits Component

#Region "Properties"
    ''' <summary>
    ''' The category groups the symbolic settings under one heading in the property grid.
    ''' </summary>
    <Category("Simatic TIA Portal")>
    Public Property SymbolicSettings As New SimaticTIASymbolicSettings
#End Region

End Class
End Namespace
