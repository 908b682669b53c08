' Imports a prepared tag list into the BatchConfig database for one PLC. The tag list is a set of
' DataTables, one per control-module type. ExecuteTask optionally backs up the database first,
' then walks every row of every table. Each row is cleaned in place by SanitizeModuleData and sent
' to an upload routine chosen by module type. That routine inserts the module or updates the
' existing one with the same NO and PLC number, and UploadUnitAssignment then links the module to
' its units. Rows that fail are logged and counted rather than stopping the run, and a per-type
' summary of uploaded and failed rows is logged at the end.
Imports System.Data.SqlClient
Imports BatchXpert_Project_Engineering_Tool.ApplicationSettings
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Environment

Namespace EngineeringTools.Taglist.Import
    ''' <summary>
    ''' Every row in a run is written under the single PLCNo held here. Subclasses can change which
    ''' tables are imported by overriding GetModulesToImport.
    ''' </summary>
    Friend Class TaglistImporter
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Auto-property initializers run once at construction, so settings are captured when the
        ''' importer is created.
        ''' </summary>
        Private ReadOnly Property Settings As BasicSettings = Instance.BasicSettings
        ''' <summary>
        ''' The import settings control how missing units of measurement are handled, the length
        ''' limits, truncation, the default unit and whether a backup is made before the upload.
        ''' </summary>
        Private ReadOnly Property TaglistSettings As ImportTaglistSettings = Instance.TagListImportSettings

        ''' <summary>
        ''' Goes into BC_PLC_NO for every module and is the default PLC for unit assignments.
        ''' Neither constructor sets it, so it stays 0 unless the caller assigns it before
        ''' ExecuteTask.
        ''' </summary>
        Public Property PLCNo As Integer
        ''' <summary>
        ''' Maps each module type to the table of tag-list rows for that type. The dictionary key
        ''' picks the upload routine and the database table.
        ''' </summary>
        Public Property Modules As Dictionary(Of EnumControlModules, DataTable)

        ''' <summary>
        ''' Unlike the parameterless constructor, this one does not set WorkerSupportsCancellation
        ''' and leaves it as the base class initializes it.
        ''' </summary>
        Public Sub New(modules As Dictionary(Of EnumControlModules, DataTable))
            Me.Modules = modules
        End Sub

        ''' <summary>
        ''' Modules stays Nothing here. It must be assigned, or GetModulesToImport overridden,
        ''' before ExecuteTask runs, because ExecuteTask reads .Keys from the result.
        ''' </summary>
        Public Sub New()
            WorkerSupportsCancellation = True
        End Sub

#Region "---[ Check ]---"

#Region "Modules"

        ''' <summary>
        ''' The base version returns the Modules property unchanged. ExecuteTask works only from
        ''' what this returns.
        ''' </summary>
        Protected Overridable Function GetModulesToImport() As Dictionary(Of EnumControlModules, DataTable)
            Return Modules
        End Function

#End Region

#End Region

#Region "---[ Import ]---"

        ''' <summary>
        ''' Order matters here: the backup, if enabled, finishes before any row is written, so a
        ''' partly failed import can be rolled back from that file.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            Progress = 0
            Dim Modules = GetModulesToImport()
            ' One step per module type plus one for preparation. For example, 3 types give a total
            ' of 4, or 5 with the backup, and Progress reaches the total once every type has been
            ' processed.
            ProgressTotal = Modules.Keys.Count + 1

            ' Counts the preparation step, so progress is non-zero before the first table is
            ' uploaded.
            Progress += 1

            ' The backup adds its own step to both ProgressTotal and Progress, which keeps them in
            ' line.
            If TaglistSettings.BackupDatabaseBeforeImport Then
                ProgressTotal += 1
                ' The file name carries only the day, so a second import on the same day produces
                ' the same backup file name.
                Dim backupFile As String = BxInstallation.GetBatchXpertDataBaseBackupPath() & "BatchConfig " & Now.ToString("dd_MM_yyyy") & ".bak"

                ' The parent folder is created when missing so the backup call gets a folder that
                ' exists.
                If Not FileIO.FileSystem.DirectoryExists(FileIO.FileSystem.GetParentPath(backupFile)) Then
                    FileIO.FileSystem.CreateDirectory(FileIO.FileSystem.GetParentPath(backupFile))
                End If
                SeldaRio.SQL.SQLTools.BackupDatabaseToFile(Settings.BatchConfigConnectionString, backupFile)
                LogInfo("Created Backup at: " & backupFile)
                Progress += 1
            End If

            LogInfo("Exporting modules to Server")
            ' Per-row errors are caught inside the upload, so this call returns normally even when
            ' many rows fail, and the summary below reports them.
            Dim uploadStatistics = UploadAllModulesToServer(Modules)
            ' A type appears in the statistics only if at least one of its rows was attempted.
            ' Empty tables and types skipped by an abort produce no summary line.
            For Each control In uploadStatistics.Keys
                'Logging for what was achieved
                Dim text As String = String.Format("{0} Modules of type {1} where exported to the server", uploadStatistics(control).UploadedModules, control.ToString())
                LogInfo(text, "Summary")
                ' The error line is logged only when failures exist, so a clean run logs only the
                ' success count per type.
                If (uploadStatistics(control).FailedModules > 0) Then
                    text = String.Format("{0} Modules of type {1} failed to exported to the server", uploadStatistics(control).FailedModules, control.ToString())
                    LogError(text, "Summary")
                End If
            Next

        End Sub

#Region "Modules"

        ''' <summary>
        ''' Opens the shared BatchConfig connection if it is closed and leaves it open, because
        ''' every upload helper issues its commands on that same connection object.
        ''' </summary>
        Private Function UploadAllModulesToServer(Modules As Dictionary(Of EnumControlModules, DataTable)) As Dictionary(Of EnumControlModules, ModuleUploadStatistic)
            Dim uploadStatistics As Dictionary(Of EnumControlModules, ModuleUploadStatistic) = New Dictionary(Of EnumControlModules, ModuleUploadStatistic)
            ' Only the Closed state is checked, so a connection in any other state is used as it
            ' is.
            If Settings.BatchConfigConnection.State = ConnectionState.Closed Then
                Settings.BatchConfigConnection.Open()
            End If

            ' Types are processed in dictionary order, and Progress is advanced before the abort
            ' check, so an aborted type still counts as a step.
            For Each ModuleType As EnumControlModules In Modules.Keys
                Progress += 1

                ' Abort is checked once per module type, not per row, so a started table is always
                ' finished before the loop stops.
                If ShouldAbort("Uploading") Then
                    Exit For
                End If

                Dim Table = Modules(ModuleType)

                ' Each row gets its own Try block, so one bad row is logged and counted while the
                ' rest of the table continues.
                For Each DataRow As DataRow In Table.Rows
                    Try
                        UploadSingleModuleToServer(ModuleType, DataRow)
                        ' The statistic entry is created lazily on the first row of a type, on
                        ' either the success or the failure path.
                        If Not uploadStatistics.ContainsKey(ModuleType) Then uploadStatistics.Add(ModuleType, New ModuleUploadStatistic())
                        uploadStatistics(ModuleType).UploadedModules += 1

                    Catch ex As Exception
                        ' The log context uses the row's NO column. The row must have that column,
                        ' or building this message throws from inside the Catch block.
                        LogError(ex, "Import of " & ModuleType.ToString() & " " & DataRow("NO"))
                        If Not uploadStatistics.ContainsKey(ModuleType) Then uploadStatistics.Add(ModuleType, New ModuleUploadStatistic())
                        uploadStatistics(ModuleType).FailedModules += 1

                    End Try
                Next
            Next
            Return uploadStatistics
        End Function

        ''' <summary>
        ''' Per-type counters that are filled while uploading and read once for the summary in
        ''' ExecuteTask.
        ''' </summary>
        Private Class ModuleUploadStatistic
            Public Property UploadedModules As Integer = 0
            Public Property FailedModules As Integer = 0
        End Class

        ''' <summary>
        ''' Runs one row through cleaning, the type-specific upsert and then the unit assignment.
        ''' Any exception goes back to UploadAllModulesToServer, which counts the row as failed.
        ''' </summary>
        Private Sub UploadSingleModuleToServer(ModuleType As EnumControlModules, DataRow As DataRow)
            Try
                ' Cleaning changes the DataRow in place, so the caller's table keeps the trimmed,
                ' filled-in or truncated texts and symbol after the import.
                SanitizeModuleData(DataRow, ModuleType)

                ' Several types share a routine. Pump, Relay and ProcessValue use the digital
                ' routine, both analog range types use the analog I/O routine, DigitalInputBIV
                ' uses the digital-input routine and Groupdriver uses the unit routine. Each
                ' routine is pointed at its own table through the module type.
                If ModuleType = EnumControlModules.Actuator Then
                    UploadActuator(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.DigitalInput Then
                    UploadDigitalInputsModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.AnalogInput_Range Then
                    UploadAnalogIOModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.AnalogOutput_Range Then
                    UploadAnalogIOModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.Pump Then
                    UploadDigitalModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.Relay Then
                    UploadDigitalModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.AnalogInput Then
                    UploadAnalogModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.AnalogOutput Then
                    UploadAnalogModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.ProcessValue Then
                    UploadDigitalModules(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.DigitalInputBIV Then
                    UploadDigitalInputsModules(DataRow, ModuleType, Settings.BatchConfigConnection) 'same in our case 
                ElseIf ModuleType = EnumControlModules.Unit Then
                    UploadUnit(DataRow, ModuleType, Settings.BatchConfigConnection)
                ElseIf ModuleType = EnumControlModules.Groupdriver Then
                    UploadUnit(DataRow, ModuleType, Settings.BatchConfigConnection) 'same in our case 
                Else
                    ' Any type not listed here is counted as a failed row for each of its rows
                    ' rather than being skipped silently.
                    Throw New ArgumentException("this Module type is not supported")
                End If

                ' Runs for every supported type after the module row exists, so assignments always
                ' refer to a module that has just been inserted or updated.
                UploadUnitAssignment(DataRow, ModuleType, Settings.BatchConfigConnection)
            Catch ex As Exception
                'Good style would require some information about the tag in this exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Upserts an actuator row, including maintenance limits, station data and two feedback I/O
        ''' addresses.
        ''' </summary>
        Private Sub UploadActuator(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)

            Try
                'Create Query
                Dim ModuleQuery As String = "IF EXISTS (SELECT * FROM {0} WHERE NO=@NO AND BC_PLC_NO=@PLCNo) UPDATE {0} SET BC_PLC_NO=@PLCNo, CODE=@CODE, TEXT_0=@TEXT_0, TEXT_1=@TEXT_1, TEXT_2=@TEXT_2, MAINT_SW=@SW, MAINT_RUNTIME=@RT, IO_ADRESS=@IO, STATION_ADRESS=@SA, STATION_NAME=@SN, COMMENT=@COMMENT, FBA1_IO_ADRESS=@FB1, FBA2_IO_ADRESS=@FB2  WHERE NO=@NO AND BC_PLC_NO=@PLCNo ELSE INSERT INTO {0} (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME, MAINT_SW_VAL, MAINT_RUNTIME_VAL, IO_ADRESS, STATION_ADRESS, STATION_NAME, COMMENT, FBA1_IO_ADRESS, FBA2_IO_ADRESS) VALUES (@PLCNo,@NO,@CODE,@TEXT_0,@TEXT_1,@TEXT_2,@SW,@RT,0,0, @IO, @SA, @SN, @COMMENT, @FB1, @FB2 )"
                ' The statement is an upsert keyed on NO plus BC_PLC_NO. The table name comes from
                ' the module type through String.Format, while every value is passed as a
                ' parameter. MAINT_SW_VAL and MAINT_RUNTIME_VAL are set to 0 only on insert, so
                ' re-importing an existing actuator keeps its current values there.
                Dim Command As New SqlCommand(String.Format(ModuleQuery, ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)
                'Substitute Parameters
                Command.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
                ' NO, CODE and the three texts are passed as they are. SanitizeModuleData has
                ' already checked that NO is numeric and that CODE is not empty.
                Command.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("NO")

                Command.Parameters.Add("@CODE", SqlDbType.NVarChar).Value = DataRow("CODE")
                Command.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")
                Command.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")
                Command.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")
                Command.Parameters.Add("@IO", SqlDbType.NVarChar).Value = DataRow("IO")
                ' A missing, empty or non-numeric Switch value becomes 0. For example "abc" gives
                ' 0 and "500" gives 500.
                If DataRow.IsNull("Switch") OrElse String.IsNullOrEmpty(CStr(DataRow("Switch"))) OrElse Not IsNumeric(DataRow("Switch")) Then
                    Command.Parameters.Add("@SW", SqlDbType.Int).Value = 0
                Else
                    Command.Parameters.Add("@SW", SqlDbType.Int).Value = DataRow("Switch")
                End If

                ' Runtime follows the same rule as Switch but is sent as a float, so a value such
                ' as "12.5" keeps its fraction.
                If DataRow.IsNull("Runtime") OrElse String.IsNullOrEmpty(CStr(DataRow("Runtime"))) OrElse Not IsNumeric(DataRow("Runtime")) Then
                    Command.Parameters.Add("@RT", SqlDbType.Float).Value = 0
                Else
                    Command.Parameters.Add("@RT", SqlDbType.Float).Value = DataRow("Runtime")
                End If

                Dim stationAddressProperty = "Station Address"
                ' Tag lists that spell the column "Station Adress" are accepted as well. When that
                ' column exists it is used instead of "Station Address".
                If DataRow.Table.Columns.Contains("Station Adress") Then stationAddressProperty = "Station Adress" 'Possible Fix for older versions

                If DataRow.IsNull(stationAddressProperty) OrElse String.IsNullOrEmpty(CStr(DataRow(stationAddressProperty))) Then
                    Command.Parameters.Add("@SA", SqlDbType.NVarChar).Value = ""
                Else
                    Command.Parameters.Add("@SA", SqlDbType.NVarChar).Value = DataRow(stationAddressProperty)
                End If

                If DataRow.IsNull("Station") OrElse String.IsNullOrEmpty(CStr(DataRow("Station"))) Then
                    Command.Parameters.Add("@SN", SqlDbType.NVarChar).Value = ""
                Else
                    Command.Parameters.Add("@SN", SqlDbType.NVarChar).Value = DataRow("Station")
                End If

                If DataRow.IsNull("Comment") OrElse String.IsNullOrEmpty(CStr(DataRow("Comment"))) Then
                    Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = ""
                Else
                    Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = DataRow("Comment")
                End If

                ' FB2 is read only when FB1 exists, so a table that has FB1 but no FB2 column
                ' fails here. Tables without FB1 send empty strings for both.
                If DataRow.Table.Columns.Contains("FB1") Then 'Added for import missing columns without error
                    If DataRow.IsNull("FB1") OrElse String.IsNullOrEmpty(CStr(DataRow("FB1"))) Then
                        Command.Parameters.Add("@FB1", SqlDbType.NVarChar).Value = ""
                    Else
                        Command.Parameters.Add("@FB1", SqlDbType.NVarChar).Value = DataRow("FB1")
                    End If

                    If DataRow.IsNull("FB2") OrElse String.IsNullOrEmpty(CStr(DataRow("FB2"))) Then
                        Command.Parameters.Add("@FB2", SqlDbType.NVarChar).Value = ""
                    Else
                        Command.Parameters.Add("@FB2", SqlDbType.NVarChar).Value = DataRow("FB2")
                    End If
                Else
                    Command.Parameters.Add("@FB1", SqlDbType.NVarChar).Value = ""
                    Command.Parameters.Add("@FB2", SqlDbType.NVarChar).Value = ""
                End If


                'Execute Query
                Command.ExecuteNonQuery()

            Catch ex As Exception
                Throw
            End Try

        End Sub

        ''' <summary>
        ''' Upserts an analog range I/O module after making sure its engineering unit exists in
        ''' BC_ENG_UNITS. The unit check and the missing-unit handling are identical to
        ''' UploadAnalogModules.
        ''' </summary>
        Private Sub UploadAnalogIOModules(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)
            'Second Verify that there is an unit of measurement with the name given in the tag-list, and add it if it doesn't exists.
            Dim Command = New SqlCommand("Select * from BC_ENG_UNITS where TEXT_0 = @EngUnit", Settings.BatchConfigConnection)
            ' EngUnit is never empty here, because SanitizeModuleData has already replaced a blank
            ' value with the configured default unit.
            Command.Parameters.Add("@EngUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
            ' ExecuteScalar returns Nothing when the lookup finds no row, which is what marks the
            ' unit as missing.
            If Command.ExecuteScalar() Is Nothing Then
                ' The configured behaviour decides what happens to a missing unit. AbortOperation
                ' fails this row, Import adds the unit, and UserConfirmation asks with a message
                ' box. Each path either inserts the unit or throws, so the module upsert below
                ' runs only when the unit row exists.
                Select Case TaglistSettings.UnitOfMeasurementBehaviour
                    Case ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.AbortOperation
                        Throw New Exception(String.Format("The Unit of Measurement '{0}' is not configured yet", DataRow("EngUnit")))
                    Case ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.Import
                        Command = New SqlCommand("IF NOT EXISTS (Select * from BC_ENG_UNITS where TEXT_0 = @EngUnit) INSERT INTO BC_ENG_UNITS VALUES (@EngUnit)", Settings.BatchConfigConnection)
                        Command.Parameters.Add("@EngUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
                        Command.ExecuteNonQuery()
                    Case ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.UserConfirmation
                        ' The insert runs only when the dialog returns Yes. No throws the
                        ' user-aborted message, and any other result fails the row with the
                        ' not-configured message.
                        Dim d = MsgBox(String.Format("The Unit of Measurement '{0}' is not configured yet. Configure now?", DataRow("EngUnit")), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
                        Select Case d
                            Case MsgBoxResult.Yes
                                Command = New SqlCommand("IF NOT EXISTS (Select * from BC_ENG_UNITS where TEXT_0 = @EngUnit) INSERT INTO BC_ENG_UNITS VALUES (@EngUnit)", Settings.BatchConfigConnection)
                                Command.Parameters.Add("@EngUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
                                Command.ExecuteNonQuery()
                            Case MsgBoxResult.No
                                Throw New Exception(String.Format("Import of Unit of Measurement of '{0}' aborted by the user", DataRow("EngUnit")))
                            Case Else
                                Throw New Exception(String.Format("The Unit of Measurement '{0}' is not configured yet", DataRow("EngUnit")))
                        End Select

                    Case Else
                        Throw New ArgumentException("Invalid UnitOfMeasurement Behavior")
                End Select
            End If

            'Create Query
            Dim ModuleQuery As String = "IF EXISTS (SELECT * FROM {0} WHERE NO=@NO AND BC_PLC_NO=@PLCNo) UPDATE {0} SET BC_PLC_NO=@PLCNo, CODE=@CODE, TEXT_0=@TEXT_0, TEXT_1=@TEXT_1, TEXT_2=@TEXT_2, BC_ENG_UNIT_TEXT=@ENGUnit, IO_ADRESS=@IO, STATION_ADRESS=@SA, STATION_NAME=@SN, COMMENT=@COMMENT, IO_TYPE=@IO_TYPE WHERE NO=@NO AND BC_PLC_NO=@PLCNo ELSE INSERT INTO {0} (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, BC_ENG_UNIT_TEXT, IO_ADRESS, STATION_ADRESS, STATION_NAME, COMMENT, IO_TYPE) VALUES (@PLCNo,@NO,@CODE,@TEXT_0,@TEXT_1,@TEXT_2,@ENGUnit, @IO, @SA, @SN, @COMMENT, @IO_TYPE )"
            ' The same NO plus BC_PLC_NO upsert pattern, with the engineering unit text and
            ' IO_TYPE added to the columns.
            Command = New SqlCommand(String.Format(ModuleQuery, ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)

            'Substitute Parameters
            Command.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
            Command.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("NO")

            Command.Parameters.Add("@CODE", SqlDbType.NVarChar).Value = DataRow("CODE")
            Command.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")
            Command.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")
            Command.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")
            Command.Parameters.Add("@ENGUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
            Command.Parameters.Add("@IO", SqlDbType.NVarChar).Value = DataRow("IO")


            Dim stationAddressProperty = "Station Address"
            If DataRow.Table.Columns.Contains("Station Adress") Then stationAddressProperty = "Station Adress" 'Possible Fix for older versions

            If DataRow.IsNull(stationAddressProperty) OrElse String.IsNullOrEmpty(CStr(DataRow(stationAddressProperty))) Then
                Command.Parameters.Add("@SA", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@SA", SqlDbType.NVarChar).Value = DataRow(stationAddressProperty)
            End If

            If DataRow.IsNull("Station") OrElse String.IsNullOrEmpty(CStr(DataRow("Station"))) Then
                Command.Parameters.Add("@SN", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@SN", SqlDbType.NVarChar).Value = DataRow("Station")
            End If

            If DataRow.IsNull("Comment") OrElse String.IsNullOrEmpty(CStr(DataRow("Comment"))) Then
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = DataRow("Comment")
            End If

            ' An empty IO Type is stored as 0. Otherwise the text is parsed as a name or numeric
            ' string of EnumControlModuleIOType, and Enum.Parse throws for an unknown value, which
            ' fails the whole row.
            If DataRow.IsNull("IO Type") OrElse String.IsNullOrEmpty(CStr(DataRow("IO Type"))) Then
                Command.Parameters.Add("@IO_TYPE", SqlDbType.Int).Value = 0
            Else
                Command.Parameters.Add("@IO_TYPE", SqlDbType.Int).Value = CInt([Enum].Parse(GetType(EnumControlModuleIOType), CStr(DataRow("IO Type")))) 'set value
            End If
            'Execute Query
            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Upserts a digital input with I/O address, station and comment. DigitalInputBIV rows use
        ''' this routine too, written to their own table.
        ''' </summary>
        Private Sub UploadDigitalInputsModules(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)

            'First create Query
            Dim ModuleQuery As String = "IF EXISTS (SELECT * FROM {0} WHERE NO=@NO AND BC_PLC_NO=@PLCNo) UPDATE {0} SET BC_PLC_NO=@PLCNo, CODE=@CODE, TEXT_0=@TEXT_0, TEXT_1=@TEXT_1, TEXT_2=@TEXT_2, IO_ADRESS=@IO, STATION_ADRESS=@SA, STATION_NAME=@SN, COMMENT=@COMMENT  WHERE NO=@NO AND BC_PLC_NO=@PLCNo ELSE INSERT INTO {0} (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, IO_ADRESS, STATION_ADRESS, STATION_NAME, COMMENT) VALUES (@PLCNo,@NO,@CODE,@TEXT_0,@TEXT_1,@TEXT_2, @IO, @SA, @SN, @COMMENT )"
            ' The table name placed into {0} depends on ModuleType, so the same statement serves
            ' each type routed here.
            Dim Command As New SqlCommand(String.Format(ModuleQuery, ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)

            'Substitute Parameters
            Command.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
            Command.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("NO")

            Command.Parameters.Add("@CODE", SqlDbType.NVarChar).Value = DataRow("CODE")
            Command.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")
            Command.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")
            Command.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")
            Command.Parameters.Add("@IO", SqlDbType.NVarChar).Value = DataRow("IO")

            Dim stationAddressProperty = "Station Address"
            If DataRow.Table.Columns.Contains("Station Adress") Then stationAddressProperty = "Station Adress" 'Possible Fix for older versions

            If DataRow.IsNull(stationAddressProperty) OrElse String.IsNullOrEmpty(CStr(DataRow(stationAddressProperty))) Then
                Command.Parameters.Add("@SA", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@SA", SqlDbType.NVarChar).Value = DataRow(stationAddressProperty)
            End If

            If DataRow.IsNull("Station") OrElse String.IsNullOrEmpty(CStr(DataRow("Station"))) Then
                Command.Parameters.Add("@SN", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@SN", SqlDbType.NVarChar).Value = DataRow("Station")
            End If

            If DataRow.IsNull("Comment") OrElse String.IsNullOrEmpty(CStr(DataRow("Comment"))) Then
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = DataRow("Comment")
            End If


            'Execute Query
            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Upserts only identity, texts and comment. Pump, Relay and ProcessValue rows use this
        ''' routine and carry no I/O or station columns.
        ''' </summary>
        Private Sub UploadDigitalModules(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)
            'Create Query
            Dim ModuleQuery As String = "IF EXISTS (SELECT * FROM {0} WHERE NO=@NO AND BC_PLC_NO=@PLCNo) UPDATE {0} SET BC_PLC_NO=@PLCNo, CODE=@CODE, TEXT_0=@TEXT_0, TEXT_1=@TEXT_1, TEXT_2=@TEXT_2, COMMENT=@COMMENT  WHERE NO=@NO AND BC_PLC_NO=@PLCNo ELSE INSERT INTO {0} (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT) VALUES (@PLCNo,@NO,@CODE,@TEXT_0,@TEXT_1,@TEXT_2, @COMMENT )"
            ' Any I/O, station or unit columns present in the row are ignored by this statement.
            Dim Command As New SqlCommand(String.Format(ModuleQuery, ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)

            'Substitute Parameters
            Command.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
            Command.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("NO")

            Command.Parameters.Add("@CODE", SqlDbType.NVarChar).Value = DataRow("CODE")
            Command.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")
            Command.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")
            Command.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")

            If DataRow.IsNull("Comment") OrElse String.IsNullOrEmpty(CStr(DataRow("Comment"))) Then
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = DataRow("Comment")
            End If


            'Execute Query
            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Same as UploadAnalogIOModules, except that the upsert below has no I/O address, station
        ''' or IO_TYPE columns.
        ''' </summary>
        Private Sub UploadAnalogModules(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)
            'Second Verify that there is an unit of measurement with the name given in the tag-list, and add it if it doesn't exists.
            Dim Command = New SqlCommand("Select * from BC_ENG_UNITS where TEXT_0 = @EngUnit", Settings.BatchConfigConnection)
            Command.Parameters.Add("@EngUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
            If Command.ExecuteScalar() Is Nothing Then
                Select Case TaglistSettings.UnitOfMeasurementBehaviour
                    Case ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.AbortOperation
                        Throw New Exception(String.Format("The Unit of Measurement '{0}' is not configured yet", DataRow("EngUnit")))
                    Case ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.Import
                        Command = New SqlCommand("IF NOT EXISTS (Select * from BC_ENG_UNITS where TEXT_0 = @EngUnit) INSERT INTO BC_ENG_UNITS VALUES (@EngUnit)", Settings.BatchConfigConnection)
                        Command.Parameters.Add("@EngUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
                        Command.ExecuteNonQuery()
                    Case ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.UserConfirmation
                        Dim d = MsgBox(String.Format("The Unit of Measurement '{0}' is not configured yet. Configure now?", DataRow("EngUnit")), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
                        Select Case d
                            Case MsgBoxResult.Yes
                                Command = New SqlCommand("IF NOT EXISTS (Select * from BC_ENG_UNITS where TEXT_0 = @EngUnit) INSERT INTO BC_ENG_UNITS VALUES (@EngUnit)", Settings.BatchConfigConnection)
                                Command.Parameters.Add("@EngUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")
                                Command.ExecuteNonQuery()
                            Case MsgBoxResult.No
                                Throw New Exception(String.Format("Import of Unit of Measurement of '{0}' aborted by the user", DataRow("EngUnit")))
                            Case Else
                                Throw New Exception(String.Format("The Unit of Measurement '{0}' is not configured yet", DataRow("EngUnit")))
                        End Select

                    Case Else
                        Throw New ArgumentException("Invalid UnitOfMeasurement Behavior")
                End Select
            End If

            'Create Query
            Dim ModuleQuery As String = "IF EXISTS (SELECT * FROM {0} WHERE NO=@NO AND BC_PLC_NO=@PLCNo) UPDATE {0} SET BC_PLC_NO=@PLCNo, CODE=@CODE, TEXT_0=@TEXT_0, TEXT_1=@TEXT_1, TEXT_2=@TEXT_2, BC_ENG_UNIT_TEXT=@ENGUnit, COMMENT=@COMMENT  WHERE NO=@NO AND BC_PLC_NO=@PLCNo ELSE INSERT INTO {0} (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, BC_ENG_UNIT_TEXT, COMMENT) VALUES (@PLCNo,@NO,@CODE,@TEXT_0,@TEXT_1,@TEXT_2,@ENGUnit, @COMMENT)"
            ' The upsert stores BC_ENG_UNIT_TEXT as the unit's text, which matches the unit
            ' verified or inserted just above.
            Command = New SqlCommand(String.Format(ModuleQuery, ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)

            'Substitute Parameters
            Command.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
            Command.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("NO")

            Command.Parameters.Add("@CODE", SqlDbType.NVarChar).Value = DataRow("CODE")
            Command.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")
            Command.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")
            Command.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")
            Command.Parameters.Add("@ENGUnit", SqlDbType.NVarChar).Value = DataRow("EngUnit")

            If DataRow.IsNull("Comment") OrElse String.IsNullOrEmpty(CStr(DataRow("Comment"))) Then
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = DataRow("Comment")
            End If
            'Execute Query
            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Upserts a unit or group driver. Its class number is worked out from the row's Class
        ''' column before the statement runs.
        ''' </summary>
        Private Sub UploadUnit(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)
            'Create Query
            Dim CommandText As String = "IF EXISTS (SELECT * FROM {0} WHERE NO=@NO AND BC_PLC_NO=@PLCNo) UPDATE {0} SET BC_PLC_NO=@PLCNo, BC_CLASS_NO=@ClassNo, CODE=@CODE, TEXT_0=@TEXT_0, TEXT_1=@TEXT_1, TEXT_2=@TEXT_2, COMMENT=@COMMENT  WHERE NO=@NO AND BC_PLC_NO=@PLCNo ELSE INSERT INTO {0} (BC_PLC_NO, BC_CLASS_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT) VALUES (@PLCNo,@ClassNo,@NO,@CODE,@TEXT_0,@TEXT_1,@TEXT_2, @COMMENT)"
            Dim Command As New SqlCommand(String.Format(CommandText, ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)

            'Substitute Parameters
            Command.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
            Command.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("NO")
            ' FindClassNoForUnit may throw when no class matches. In that case the row fails
            ' before anything is written.
            Command.Parameters.Add("@ClassNo", SqlDbType.Int).Value = FindClassNoForUnit(DataRow, Sql)

            Command.Parameters.Add("@CODE", SqlDbType.NVarChar).Value = DataRow("CODE")
            Command.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")
            Command.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")
            Command.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")

            If DataRow.IsNull("Comment") OrElse String.IsNullOrEmpty(CStr(DataRow("Comment"))) Then
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = ""
            Else
                Command.Parameters.Add("@COMMENT", SqlDbType.NVarChar).Value = DataRow("Comment")
            End If

            'Execute Query
            Command.ExecuteNonQuery()
        End Sub

        ''' <summary>
        ''' Turns the Class column into a BC_CLASSES number. A numeric value is used directly.
        ''' Otherwise the text is looked up, either as a class name alone or as "area.class", where
        ''' the area narrows the search.
        ''' </summary>
        Private Function FindClassNoForUnit(DataRow As DataRow, Sql As SqlConnection) As Integer
            ' A numeric Class is trusted as an ID without checking that the class exists. "12"
            ' returns 12 directly.
            If IsNumeric(DataRow("Class")) Then
                Return Integer.Parse(CStr(DataRow("Class")))
            Else
                Dim CommandText As String
                Dim Command As SqlCommand
                ' A dot switches to the area-qualified search. For "Mixing.Tank", the area text is
                ' "Mixing" and the class text is "Tank".
                If DataRow("Class").ToString().Contains(".") Then
                    ' Split the input string into parts
                    Dim parts As String() = DataRow("Class").ToString().Split("."c)
                    Dim AreaText As String = parts(0)
                    ' Only the first two parts of the split are used. A value with more dots, such
                    ' as "A.B.C", searches area "A" and class "B", and a value ending in a dot
                    ' searches for an empty class text.
                    Dim ClassText As String = parts(1)

                    CommandText = "Select BC_CLASSES.NO as NO from BC_CLASSES inner join BC_AREAS on BC_CLASSES.BC_AREA_NO = BC_AREAS.NO 
                                                    where (BC_AREAS.TEXT_0 = @AreaText or BC_AREAS.TEXT_1 = @AreaText or BC_AREAS.TEXT_2 = @AreaText) 
                                                    and (BC_CLASSES.TEXT_0 = @Text or BC_CLASSES.TEXT_1 = @Text or BC_CLASSES.TEXT_2 = @Text)"

                    Command = New SqlCommand(CommandText, Sql)
                    Command.Parameters.Add("@AreaText", SqlDbType.NVarChar).Value = AreaText
                    Command.Parameters.Add("@Text", SqlDbType.NVarChar).Value = ClassText
                Else
                    CommandText = "Select NO from BC_CLASSES where TEXT_0 = @Text or TEXT_1 = @Text or TEXT_2 = @Text"
                    Command = New SqlCommand(CommandText, Sql)
                    Command.Parameters.Add("@Text", SqlDbType.NVarChar).Value = DataRow("Class")
                End If
                Dim Data = New DataTable()
                Dim SQLAdapter = New SqlDataAdapter(Command)
                SQLAdapter.Fill(Data)

                If Data.Rows.Count = 0 Then
                    ' An unmatched class text fails the row with a message naming the unit NO, the
                    ' PLC and the text that was searched for.
                    Throw New Exception(String.Format("Class with text {2} in unit {0} of PLC {1} could not be found. Please enter either the Class ID or Class name into the CLASS column of the Tag-list", DataRow("NO"), PLCNo, DataRow("Class")))
                End If
                ' When several classes share the text in any of the three language columns, the
                ' first returned row wins. SQL Server does not guarantee which row that is without
                ' an ORDER BY.
                Return Integer.Parse(CStr(Data.Rows(0)("NO")))
            End If
        End Function

        ''' <summary>
        ''' Links the module to the units listed in its "Unit Assignment" column. Links are only
        ''' ever added, so units left out of a re-import keep any earlier link.
        ''' </summary>
        Private Sub UploadUnitAssignment(DataRow As DataRow, ModuleType As EnumControlModules, Sql As SqlConnection)
            If Not DataRow.IsNull("Unit Assignment") Then
                ' Entries are separated by semicolons. Entries that are not numeric, such as the
                ' empty piece after a trailing ";", are skipped by the IsNumeric check below.
                Dim Units As String() = CStr(DataRow("Unit Assignment")).Split(";"c)
                Dim ModuleNo As Integer = CInt(DataRow("NO"))
                Dim ModulePLCNo As Integer = PLCNo
                ' The table name loses its first three characters, so a name of the form BC_X is
                ' stored in MOD_TYPE as X.
                Dim ModuleType2 As String = ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType).Remove(0, 3) 'remove "BC_"
                For Each UnitNo As String In Units
                    If IsNumeric(UnitNo) Then
                        ' A number above 1000 carries a PLC number in its thousands. For example,
                        ' 2003 gives unit 3 on PLC 2, while 5 stays unit 5 on the current PLC.
                        Dim UnitNo2 As Integer = UnitNo Mod 1000
                        Dim UnitPLCNo As Integer = PLCNo
                        ' Math.Floor of 2003 / 1000 = 2.003 gives PLC 2.
                        If UnitNo > 1000 Then
                            UnitPLCNo = Math.Floor(UnitNo / 1000)
                        End If

                        Dim Command As SqlCommand
                        ' The insert runs only when the exact link row is not already there, so
                        ' importing the same tag list twice does not create duplicate links.
                        Command = New SqlCommand(String.Format("IF not EXISTS (SELECT * FROM [BC_UNIT_CM] WHERE [UNIT_PLC_NO]=@UNIT_PLC_NO AND [UNIT_NO]=@UNIT_NO AND [MOD_PLC_NO]=@MOD_PLC_NO AND [MOD_NO]=@MOD_NO AND [MOD_TYPE]=@MOD_TYPE) 
                                                                    INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (@UNIT_PLC_NO,@UNIT_NO,@MOD_PLC_NO,@MOD_NO,@MOD_TYPE)", ControlModuleTableNameConverter.GetDataBaseTableName(ModuleType)), Sql)

                        Command.Parameters.Add("@UNIT_PLC_NO", SqlDbType.Int).Value = UnitPLCNo
                        Command.Parameters.Add("@UNIT_NO", SqlDbType.Int).Value = UnitNo2
                        Command.Parameters.Add("@MOD_PLC_NO", SqlDbType.NVarChar).Value = ModulePLCNo
                        Command.Parameters.Add("@MOD_NO", SqlDbType.NVarChar).Value = ModuleNo
                        Command.Parameters.Add("@MOD_TYPE", SqlDbType.NVarChar).Value = ModuleType2
                        Command.ExecuteNonQuery()

                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Checks that the row has a numeric NO and a non-empty CODE, and throws otherwise. It then
        ''' normalises the three texts, fills blank texts and a blank EngUnit, and applies the
        ''' length limits. Every row must have NO, CODE, Text_0..Text_2 and EngUnit columns, because
        ''' each is read here whatever the module type.
        ''' </summary>
        Private Sub SanitizeModuleData(DataRow As DataRow, ModuleType As EnumControlModules)
            'Validate module No
            If Not IsNumeric(DataRow("NO")) Then
                Throw New Exception("An module with an invalid module number was found")
            End If
            'Validate CODE
            If IsDBNullOrEmpty(DataRow("CODE")) Then
                Throw New Exception("An module without an tag was found")
            End If

            'Cut :=  new line / carriage return/  leading or trailing whitespaces
            DataRow("Text_0") = SanitizeText(DataRow("Text_0"))
            DataRow("Text_1") = SanitizeText(DataRow("Text_1"))
            DataRow("Text_2") = SanitizeText(DataRow("Text_2"))

            ' DataTable column lookup ignores case, so Text_0 here is the same column the upload
            ' routines read as TEXT_0.
            If IsDBNullOrEmpty(DataRow("Text_0")) OrElse IsDBNullOrEmpty(DataRow("Text_1")) OrElse IsDBNullOrEmpty(DataRow("Text_2")) Then
                Dim DistributeText As String = ""
                ' The first non-empty text in the order Text_0, Text_1, Text_2 is copied into the
                ' empty ones. For example, blank, "Valve", blank becomes "Valve" in all three.
                ' When all three are empty they stay empty and only a warning is logged.
                If Not IsDBNullOrEmpty(DataRow("Text_0")) Then
                    DistributeText = CStr(DataRow("Text_0"))
                ElseIf Not IsDBNullOrEmpty(DataRow("Text_1")) Then
                    DistributeText = CStr(DataRow("Text_1"))
                ElseIf Not IsDBNullOrEmpty(DataRow("Text_2")) Then
                    DistributeText = CStr(DataRow("Text_2"))
                Else
                    LogWarning(String.Format("The module '{0}' has no descriptive texts assigned", DataRow("CODE")))
                End If
                If IsDBNullOrEmpty(DataRow("Text_0")) Then DataRow("Text_0") = DistributeText
                If IsDBNullOrEmpty(DataRow("Text_1")) Then DataRow("Text_1") = DistributeText
                If IsDBNullOrEmpty(DataRow("Text_2")) Then DataRow("Text_2") = DistributeText
            End If

            ' This runs for every type, so even module types whose upload ignores EngUnit get the
            ' default unit written into their row.
            If IsDBNullOrEmpty(DataRow("EngUnit")) Then
                DataRow("EngUnit") = TaglistSettings.DefaultUnitOfMeasurement
            End If

            ' The limit is checked on each text separately. One text that is too long is enough to
            ' log a warning or to truncate all three.
            If DataRow("Text_0").ToString.Length > TaglistSettings.MaximumDescriptionLength Or DataRow("Text_1").ToString.Length > TaglistSettings.MaximumDescriptionLength Or DataRow("Text_2").ToString.Length > TaglistSettings.MaximumDescriptionLength Then
                ' When the flag is off, only a warning is logged and the full-length value is
                ' uploaded.
                If TaglistSettings.AutomaticTruncateLongDescriptions Then
                    LogWarning(String.Format("The module '{0}' has an descriptive Text that is too long and will be truncated automatically to {1}", DataRow("CODE"), TaglistSettings.MaximumDescriptionLength))

                    ' Substring with Math.Min leaves texts within the limit unchanged. With a
                    ' limit of 40, a 55-character text keeps its first 40 characters and a
                    ' 30-character one stays whole.
                    DataRow("Text_0") = DataRow("Text_0").ToString.Substring(0, Math.Min(DataRow("Text_0").ToString.Length, TaglistSettings.MaximumDescriptionLength))
                    DataRow("Text_1") = DataRow("Text_1").ToString.Substring(0, Math.Min(DataRow("Text_1").ToString.Length, TaglistSettings.MaximumDescriptionLength))
                    DataRow("Text_2") = DataRow("Text_2").ToString.Substring(0, Math.Min(DataRow("Text_2").ToString.Length, TaglistSettings.MaximumDescriptionLength))
                Else
                    LogWarning(String.Format("The module '{0}' has an descriptive Text that is too long. Maximum length is {1}", DataRow("CODE"), TaglistSettings.MaximumDescriptionLength))
                End If
            End If
            ' The symbol limit works like the description limit: a warning is always logged, and
            ' truncation happens only when AutomaticTruncateLongSymbols is on.
            If DataRow("CODE").ToString.Length > TaglistSettings.MaximumSymbolLength Then
                If TaglistSettings.AutomaticTruncateLongSymbols Then
                    LogWarning(String.Format("The module '{0}' has an Symbol (CODE) that is too long and will be truncated automatically to {1}", DataRow("CODE"), TaglistSettings.MaximumSymbolLength))
                    ' The row's CODE changes, so the database and the caller's table both receive
                    ' the shortened symbol.
                    DataRow("CODE") = DataRow("CODE").ToString.Substring(0, Math.Min(DataRow("CODE").ToString.Length, TaglistSettings.MaximumSymbolLength))
                Else
                    LogWarning(String.Format("The module '{0}' has Symbol (CODE) that is too long. Maximum length is {1}", DataRow("CODE"), TaglistSettings.MaximumSymbolLength))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Nothing, DBNull and any value whose text is "" count as empty. Whitespace-only text does
        ''' not count as empty.
        ''' </summary>
        Private Function IsDBNullOrEmpty(obj As Object) As Boolean
            If obj Is Nothing Then Return True
            If TypeOf obj Is DBNull Then Return True
            If obj.ToString() = "" Then Return True

            Return False
        End Function

        ''' <summary>
        ''' Empty values come back as "" rather than DBNull, so callers can then write a plain
        ''' string back into the row.
        ''' </summary>
        Private Function SanitizeText(obj As Object) As String
            If IsDBNullOrEmpty(obj) Then Return ""
            Dim U = TryCast(obj, String)
            If U Is Nothing Then Return obj
            ' A CR-LF pair becomes a space, while a lone LF or CR is removed, and the result is
            ' trimmed. For example, "Line1" & vbCrLf & "Line2" & vbLf becomes "Line1 Line2".
            Return U.Replace(vbCrLf, " ").Replace(vbLf, "").Replace(vbCr, "").Trim()
        End Function

#End Region


#End Region

    End Class
End Namespace
