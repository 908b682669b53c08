' Gives an engineering control page buttons that back up the BatchConfig and BDE databases, clear
' configuration or historic batch data, and open test-data generator dialogs. Each destructive
' handler asks for Yes/No confirmation, then writes a backup of the affected database, then
' deletes. Status reaches the host through OnLogEvent via Log and LogSuccess, and every handler
' sends exceptions to ErrorHandler. The PLC combo box gets its connection in the Load handler, and
' the control-module delete later runs on that same connection.
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.BatchXpert.Settings
Imports SeldaRio.BatchXpert.Forms.Controls
Imports System.Data.SqlClient
Imports SeldaRio.Forms
Imports SeldaRio.SQL
Imports SeldaRio.Forms.MessageLogViewEvent
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Database
Public Class DatabaseOperations
    Inherits EngineeringControlBase


    ''' <summary>
    ''' Read once when the control is constructed. Later changes to
    ''' ApplicationSettings.Instance.BasicSettings only show here if it is the same object.
    ''' </summary>
    Private ReadOnly Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

    ''' <summary>
    ''' Both log helpers tag entries with "General" and "Database". They differ only in the event
    ''' type: plain user info here, Success below.
    ''' </summary>
    Private Sub Log(ByVal Text As String)
        OnLogEvent(Me, New EngineeringToolLogEventArgs(EnumEventType.SimpleUserInfo, Text, "General", "Database"))
    End Sub
    Private Sub LogSuccess(ByVal Text As String)
        OnLogEvent(Me, New EngineeringToolLogEventArgs(EnumEventType.Success, Text, "General", "Database"))
    End Sub

    Private Sub MakeConfigBackup()
        Dim sDestinationFolderPath As String = BxInstallation.GetBatchXpertDataBaseBackupPath()
        ' The file name holds only the day, month and year. Backups taken on the same day
        ' therefore get the same file name.
        Dim sDestinationFullFilePath As String = sDestinationFolderPath + "BatchConfig " + Now.ToString("dd_MM_yyyy") + ".bak"
        ' Checks and creates the parent of the full file path, not sDestinationFolderPath itself.
        ' This makes sure the folder the backup is written to exists first.
        If Not Microsoft.VisualBasic.FileIO.FileSystem.DirectoryExists(Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(sDestinationFullFilePath)) Then
            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(sDestinationFullFilePath))
        End If
        SQLTools.BackupDatabaseToFile(Settings.BatchConfigConnectionString, sDestinationFullFilePath)
        Log("Backup Created at: " & sDestinationFullFilePath)
    End Sub

    ''' <summary>
    ''' Same steps as MakeConfigBackup, but it uses the BDE connection string and a "BDE " file
    ''' prefix.
    ''' </summary>
    Private Sub MakeBDEBackup()
        Dim sDestinationFolderPath As String = BxInstallation.GetBatchXpertDataBaseBackupPath()
        Dim sDestinationFullFilePath As String = sDestinationFolderPath + "BDE " + Now.ToString("dd_MM_yyyy") + ".bak"
        If Not Microsoft.VisualBasic.FileIO.FileSystem.DirectoryExists(Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(sDestinationFullFilePath)) Then
            Microsoft.VisualBasic.FileIO.FileSystem.CreateDirectory(Microsoft.VisualBasic.FileIO.FileSystem.GetParentPath(sDestinationFullFilePath))
        End If
        SQLTools.BackupDatabaseToFile(Settings.BDEConnectionString, sDestinationFullFilePath)
        Log("Backup Created at: " & sDestinationFullFilePath)
    End Sub

    Private Sub Database_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Hands the combo box the shared BatchConfig connection. ButtonDeleteCM_Click builds
            ' its command on this same connection.
            PlcComboBoxCM.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonDeleteCM_Click(sender As Object, e As EventArgs) Handles ButtonDeleteCM.Click
        Try
            ' The message box tells the user, and the throw then leaves the Try. ErrorHandler
            ' therefore also handles the case, and no backup or delete runs.
            If PlcComboBoxCM.SelectedPLC Is Nothing Then
                MsgBox("no PLC Selected", vbCritical)
                Throw New ArgumentException("no PLC selected")
            End If

            Dim a As MsgBoxResult = MsgBox("WARNING the following Action will delete all selected Control Modules! Continue?", vbYesNo)
            ' Anything other than Yes exits before the backup, so a cancelled action leaves no
            ' backup file.
            If a <> MsgBoxResult.Yes Then Exit Sub
            MakeConfigBackup()
            ' One batch of eleven DELETE statements. Each reuses the single @PlcNo parameter, so
            ' only rows of the selected PLC are removed from each table.
            Dim sCommandString As String = "delete from BC_ACT where BC_PLC_NO = @PlcNo " &
                                          "delete from BC_AIN where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_DIN where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_FC where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_MSG where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_PID where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_SWITCH where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_VALUES where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_COUNTER where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_MM where BC_PLC_NO = @PlcNo " &
                                        "delete from BC_MODULX where BC_PLC_NO = @PlcNo "

            Dim cmd As New SqlCommand(sCommandString, PlcComboBoxCM.SQL)
            cmd.Parameters.Add("@PlcNo", SqlDbType.Int).Value = PlcComboBoxCM.SelectedPLC.No

            ' The connection is opened only when needed and is not closed here. It stays open on
            ' the shared connection object after the handler returns.
            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If

            cmd.ExecuteNonQuery()
            LogSuccess("All modules deleted")

        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub


    Private Sub ButtonDeleteAllProcessModules_Click(sender As Object, e As EventArgs) Handles ButtonDeleteAllProcessModules.Click
        Try
            Dim a As MsgBoxResult = MsgBox("WARNING the following Action will delete all selected Process Modules (Areas, Phases, Class,..)! Continue?", vbYesNo)
            If a <> MsgBoxResult.Yes Then Exit Sub
            MakeConfigBackup()
            ' None of these statements has a WHERE clause, so every row of each table is removed.
            ' The order runs from recipe text and recipes through steps, params, phases, units and
            ' classes, ending with areas.
            Dim sCommandString As String = "delete from BC_RECIPE_TEXT " &
                                            "delete from BC_RECIPES " &
                                            "delete from BC_STEP_SETPOINTS " &
                                            "Delete from BC_STEP_PHASES " &
                                            "delete from BC_PARAMS " &
                                            "delete from BC_PHASES " &
                                            "delete from BC_UNITs " &
                                            "delete from BC_CLASSES " &
                                            "delete from BC_AREAS "


            Dim cmd As New SqlCommand(sCommandString, Settings.BatchConfigConnection)

            If cmd.Connection.State <> ConnectionState.Open Then
                cmd.Connection.Open()
            End If
            ' Multiplies the command timeout by ten. With SqlCommand's default of 30 seconds, this
            ' gives 300 seconds for the whole batch.
            cmd.CommandTimeout = 10 * cmd.CommandTimeout
            cmd.ExecuteNonQuery()
            LogSuccess("All modules deleted")

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonConfigBackup_Click(sender As Object, e As EventArgs) Handles ButtonConfigBackup.Click
        Try
            MakeConfigBackup()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub ButtonDeleteAllBatches_Click(sender As Object, e As EventArgs) Handles ButtonDeleteAllBatches.Click
        Try
            Dim a As MsgBoxResult = MsgBox("WARNING the following Action will delete all Historic Batch Data! Continue?", vbYesNo)
            If a <> MsgBoxResult.Yes Then Exit Sub
            ' The BDE backup is written before ClearData runs. If the backup throws, ErrorHandler
            ' catches it and no batch data is cleared.
            MakeBDEBackup()

            ' The builder gets new BDE and BatchConfig objects built from the connection strings,
            ' not the shared connection objects.
            Dim BdeTestDataBuilder As New BDETestDataBuilder(New BDE(Settings.BDEConnectionString), New BatchConfig(Settings.BatchConfigConnectionString))
            BdeTestDataBuilder.ClearData()

            LogSuccess("All Batches deleted")

        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub ButtonBDEBackup_Click(sender As Object, e As EventArgs) Handles ButtonBDEBackup.Click
        Try
            MakeBDEBackup()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub ButtonTraceData_Click(sender As Object, e As EventArgs) Handles ButtonTraceData.Click
        Try
            Dim TraceDataGenerator As New BatchTraceTestDataGenerator(New BDE(Settings.BDEConnectionString))
            ' Opened as a modal dialog owned by this control. The handler waits until the
            ' generator window closes.
            TraceDataGenerator.ShowDialog(Me)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub ButtonCreateBDE_Click(sender As Object, e As EventArgs) Handles ButtonCreateBDE.Click
        Try
            ' Receives both databases, so the dialog works with BDE and BatchConfig data together.
            Dim DataGenerator As New BdeTestDataGenerator(New BDE(Settings.BDEConnectionString), New BatchConfig(Settings.BatchConfigConnectionString))
            DataGenerator.ShowDialog(Me)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub
End Class
End Namespace
