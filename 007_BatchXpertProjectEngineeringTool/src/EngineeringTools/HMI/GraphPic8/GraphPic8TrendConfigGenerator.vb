' Builds trend configuration files for the HMI trending from the batch configuration database. It
' produces one data-logger XML that lists every trended variable and its archive, plus one
' chart-view XML per module and per unit. ExecuteTask loads an existing configuration DataSet or
' the embedded empty template. For each enabled module kind it first adds or updates rows in the
' variable table, then writes views that find those rows by VarId to read their Guid. Archive rows
' are created on demand and cached in per-run fields. Unit views run last because they read the
' analog input, counter and frequency converter rows. Any exception inside a generator is
' rethrown, which stops the run.
Imports System.IO
Imports System.Xml
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
Imports System.Data.SqlClient
Imports System.Drawing.Color

Namespace EngineeringTools.HMI.GraphPic8

    ''' <summary>
    ''' Runs as an engineering task. PlcNo and the include flags choose what is generated, and the
    ''' inherited OutputPath receives every file: the main config directly, the views in its
    ''' Measure1 subfolder.
    ''' </summary>
    Public Class GraphPic8TrendConfigGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' These three table names are looked up throughout; every generator and row factory
        ''' expects all of them to exist in the loaded DataSet, and the data-logger table must hold
        ''' at least one row.
        ''' </summary>
        Private Const VariableConfigTableName As String = "MRSVariableConfig"
        Private Const ArchiveConfigTableName As String = "ArchiveConfig"
        Private Const DataLoggerConfigTableName As String = "MRSConfig"

        ''' <summary>
        ''' Colours are stored as the decimal string of ToArgb, which is signed. This setpoint
        ''' colour is 0xFF008080 and is written as "-16744320".
        ''' </summary>
        Private SetpointColor As Color = Color.FromArgb(0, 128, 128)
        Private CurrentValueColor As Color = Color.Green
        ''' <summary>
        ''' Color.Blue is 0xFF0000FF, stored as "-16776961". It marks PID outputs and frequency
        ''' converter value rows.
        ''' </summary>
        Private OutputColor As Color = Color.Blue

        ''' <summary>
        ''' Path of a previously generated config to update. Only when it is set and the file exists
        ''' are existing rows reused, so their Guid, archive and IdInArchive stay stable between
        ''' runs.
        ''' </summary>
        Public Property ExistingProjectConfigFile As String = ""
        ''' <summary>
        ''' The PLC whose modules and units are read. It also goes into module variable ids, unit
        ''' archive names and unit view file names.
        ''' </summary>
        Public Property PlcNo As Integer = 1
        ''' <summary>
        ''' Each include flag skips both the variable rows and the views of one module kind. Unit
        ''' views are built anyway, but they only find rows created in this run or read from the
        ''' loaded file.
        ''' </summary>
        Public Property includeAIn As Boolean = True
        Public Property includePID As Boolean = True
        Public Property includeCnt As Boolean = True
        Public Property includeFC As Boolean = True

        ''' <summary>
        ''' GenerateOnlyExistingModules limits the module loops to numbers present in the database.
        ''' SetStandardColors gates both the colour defaults and the min/max/hysteresis defaults.
        ''' </summary>
        Private ReadOnly Property Settings As GraphPic8Settings = ApplicationSettings.Instance.GraphPic8Settings

        ''' <summary>
        ''' This Dictionary holds already created Unit archives
        ''' </summary>
        ''' <remarks></remarks>
        Private ReadOnly _UnitArchives As New Dictionary(Of Integer, DataRow)

        ''' <summary>
        ''' Order is fixed. Within each kind, configurations come before views because the views
        ''' read Guids from the variable table, and unit views come last. Progress counts five steps
        ''' and advances even for skipped kinds, so it always ends at 5.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            ' The cached archive rows belong to the DataSet of a previous run. Clearing them
            ' makes the archive getters look each archive up again in the config loaded now.
            _UnitArchives.Clear()
            ' The cached archive rows also belong to the previous DataSet; nulling them means new
            ' rows reference archives of the config loaded below.
            _LongTermAchiveData = Nothing
            _ShortTermAchiveData = Nothing
            _FConvArchiveData = Nothing

            ''' The configuration file for Graphpic trending:
            ''' - It stores the trends of the values (mainly from A-, C- and P-Modules)
            ''' - It stroes, which values should be represented (trended) in a module specific standard view
            ''' 
            ''' The trend-files and block view files are xml files stored in the USER_DAT/Mesaure1/ folder of each client
            ''' 
            ''' How the config file has to be created?
            ''' 
            '''  1. First the configuration "frame" is created based on an existing template
            '''  2. Then all A-modules are added to the file and a specific view is generated for each module
            '''  3. Then all C-modules are added to the file and a specific view is generated for each module
            '''  4. Then all P-modules are added to the file and a specific view is generated for each module
            '''  5. and at last a view for each unit is generated 


            ' Load Default Config and empty some tables
            Dim config As DataSet
            ' An empty path and a path to a file that does not exist are treated alike: the
            ' template is used and no error is raised.
            If ExistingProjectConfigFile = "" OrElse Not File.Exists(ExistingProjectConfigFile) Then
                LogInfo("No Existing Config file defined, or file does not exist. Creating new empty file")
                config = ConfigFromEmptyTemplate()
            Else
                LogInfo("Using existing configuration file")
                config = New DataSet
                ' The final WriteXml call below writes no schema, so when such a file is read
                ' back, columns are inferred from the data. A column no row used may therefore be
                ' absent, which is why the generators add the display columns before writing them.
                config.ReadXml(ExistingProjectConfigFile)
                ' Fewer than three tables means the variable, archive and data-logger tables
                ' cannot all be present. The file is discarded and the template used, so none of
                ' its rows are kept.
                If config.Tables.Count < 3 Then
                    config = ConfigFromEmptyTemplate()
                End If
            End If

            ' Create Output Folder if needed
            Dim strOutputFolder As String = OutputPath & "Measure1\"
            ' Every view generator writes into this folder with WriteXml. Creating it up front
            ' keeps those writes from failing on a missing directory.
            Dim diOutputFolder As New DirectoryInfo(strOutputFolder)
            If Not diOutputFolder.Exists Then
                diOutputFolder.Create()
            End If

            ' Five sections follow, each counting one step.
            ProgressTotal = 5
            Progress = 0

            ' Add new Config rows and create View for Analog inputs
            Progress += 1
            ' AIn rows and views come first; AIn rows may land in unit archives, which the unit
            ' views later read.
            If includeAIn Then
                GenerateAInConfigurations(config, PlcNo)
                GenerateAInView(config, PlcNo)
            End If


            ' Add new Config rows and create View for PID-Modules
            Progress += 1
            If includePID Then
                GeneratePIDConfigurations(config, PlcNo)
                GeneratePIDView(config, PlcNo)
            End If

            ' Add new Config rows and create View for Counter
            Progress += 1
            If includeCnt Then
                GenerateCntConfigurations(config, PlcNo)
                GenerateCntView(config, PlcNo)
            End If

            ' Add new Config rows and create View for Frequency Converters
            Progress += 1
            If includeFC Then
                GenerateFConvConfigurations(config, PlcNo)
                GenerateFConvView(config, PlcNo)
            End If

            ' Create Views for the more important Trends of each Unit
            Progress += 1
            ' Not controlled by any include flag. A kind that was skipped and has no rows in a
            ' loaded file just contributes no series.
            GenerateUnitViews(config, PlcNo)

            ' Write File to disk
            config.WriteXml(OutputPath & "MRSConfig.xml")
        End Sub

        ''' <summary>
        ''' Loads the embedded template and empties the variable and archive tables. It keeps the
        ''' data-logger row, whose Guid each new variable and archive row copies into MrsGuid.
        ''' </summary>
        Private Function ConfigFromEmptyTemplate() As DataSet
            Dim config As New DataSet
            ' The resource holds XML text rather than a file path, so it is wrapped in a
            ' StringReader for ReadXml.
            config.ReadXml(New StringReader(My.Resources.GP8_Default_TrendConfigTemplate))
            config.Tables(VariableConfigTableName).Rows.Clear()
            config.Tables(ArchiveConfigTableName).Rows.Clear()
            Return config
        End Function

        ''' <summary>
        ''' Walks module numbers 1 to 480 instead of only the database modules, so that with
        ''' GenerateOnlyExistingModules off a row exists for every possible number. A row already
        ''' present for a VarId is reused: its Guid, archive and IdInArchive stay, while name, unit,
        ''' colour and limits are refreshed.
        ''' </summary>
        Public Sub GenerateAInConfigurations(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                ' Add all Analog Inputs from DB to config file
                LogInfo("Start Generation of Analog Inputs", "AIn")

                Dim exCount As Integer = 0
                ' A duplicate module number makes Dictionary.Add throw. The catch passes it to
                ' HandleError, which rethrows and aborts the whole run.
                Dim dictExistingMods = New Dictionary(Of Integer, AIn)
                For Each [mod] In plcNode.GetAnalogInputs
                    dictExistingMods.Add([mod].No, [mod])
                Next

                For iModNo = 1 To 480
                    Dim dbMod As AIn = Nothing
                    ' Or, not OrElse, so TryGetValue runs every time and dbMod is filled whenever
                    ' the module exists. For example, with the setting False and module 5 absent,
                    ' TryGetValue returns False and Not False is True. The number is still
                    ' processed, dbMod stays Nothing, and the row is named after its VarId.
                    If dictExistingMods.TryGetValue(iModNo, dbMod) Or Not Settings.GenerateOnlyExistingModules Then
                        Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.AIn, iModNo, PlcNo) & ".Val"
                        ' Check if variable exist
                        Dim res = VarTable.Select("VarId='" & strVarName & "'")
                        Dim newRow As DataRow = Nothing
                        If res.Length > 0 Then
                            newRow = res(0)
                        Else
                            ' The unit is looked up only for new rows. A result of 0, meaning no
                            ' unit or a failed query, sends the variable to the long-term
                            ' Measurements archive instead of a unit archive.
                            Dim UnitNo As Integer = GetUnitNoOfModule(EnumControlModules.AIn, PlcNo, iModNo)
                            newRow = NewUnitVarConfigRow(config, strVarName, UnitNo)
                            ' The row must be in the table before the next factory call, because
                            ' IdInArchive is derived from the rows already in the table.
                            VarTable.Rows.Add(newRow)
                        End If

                        ' Fill Data
                        If dbMod IsNot Nothing Then
                            newRow.Item("Name") = dbMod.Symbol & " " & dbMod.Description
                            newRow.Item("VarUnit") = dbMod.EngineeringUnit
                            ' VarUnit is set on the line before on purpose: both helpers choose
                            ' their defaults by matching the unit of measure.
                            SetDisplayColor(newRow)
                            SetMinMax(newRow)
                        Else
                            ' A number without a database module only gets its VarId as name, with
                            ' no unit, colour or limits.
                            newRow.Item("Name") = strVarName
                        End If

                        exCount += 1
                    End If
                Next
                LogInfo("Generated " & exCount & " Analog Inputs", "AIn")
            Catch ex As Exception
                HandleError(ex)
            End Try

        End Sub

        ''' <summary>
        ''' Writes one single-series chart per analog input that has a variable row, each from a
        ''' fresh template. Because the loop checks the table and not the database, rows kept from a
        ''' loaded file also get a view.
        ''' </summary>
        Private Sub GenerateAInView(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                ' Add all Analog Inputs from DB to config file
                LogInfo("Start generating module specific config files", "AIn")

                Dim exCount As Integer = 0
                For iModNo = 1 To 480
                    ' Create a view for the module
                    Dim ModuleView As New DataSet
                    ' Reloaded for every number so that no title or series carries over from the
                    ' previous module.
                    ModuleView.ReadXml(New StringReader(My.Resources.GP8_Default_TrendModuleTemplate))
                    Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.AIn, iModNo, PlcNo) & ".Val"

                    Dim res = VarTable.Select("VarId='" & strVarName & "'")
                    If res.Length > 0 Then
                        Dim ModVarGuid As String = res(0).Item("Guid")
                        ' The series rows below point to the template's ChartControl row through
                        ' this Guid.
                        Dim ViewGuid As String = ModuleView.Tables("ChartControl").Rows(0).Item("Guid")
                        Try
                            ' If the module lookup throws, the empty catch keeps the template
                            ' title and the view is still written.
                            Dim ControlModule = AIn.GetModule(BatchConfig, iModNo, PlcNo)
                            ModuleView.Tables("ChartControl").Rows(0).Item("Title") = " " & ControlModule.Symbol & " " & ControlModule.Description
                        Catch ex As Exception
                        End Try

                        Dim viewSeries = ModuleView.Tables("Series")
                        ' Clearing the template's sample series leaves only the one series added
                        ' below.
                        viewSeries.Rows.Clear()
                        Dim newRow As DataRow
                        newRow = viewSeries.NewRow
                        newRow.Item("ChartControlGuid") = ViewGuid
                        newRow.Item("VarGuid") = ModVarGuid
                        newRow.Item("TChartSeriesID") = 1
                        viewSeries.Rows.Add(newRow)
                        ' The file name comes from the VarId: colons become underscores and ".Val"
                        ' becomes ".xml". Each module gets its own file in Measure1, and a rerun
                        ' overwrites it.
                        ModuleView.WriteXml(OutputPath & "Measure1\" & strVarName.Replace(":", "_").Replace(".Val", ".xml"))
                        exCount += 1
                    End If
                Next
                LogInfo("Generated config files for " & exCount & " Analog Inputs", "AIn")
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Each PID produces two rows, setpoint ".Sp" and output ".Out". Both go through
        ''' NewPIDTermVarConfigRow into the Regulators archive, never into a unit archive.
        ''' </summary>
        Public Sub GeneratePIDConfigurations(config As DataSet, PlcNo As Integer)

            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start Generation of PID Regulators", "PID")

                Dim exCount As Integer = 0
                Dim dictExistingMods = New Dictionary(Of Integer, PID)
                For Each [mod] In plcNode.GetRegulators
                    ' A duplicate regulator number makes Add throw, which HandleError rethrows.
                    dictExistingMods.Add([mod].No, [mod])
                Next
                For iModNo = 1 To 360
                    Dim dbMod As PID = Nothing
                    ' Or evaluates TryGetValue every time so dbMod is filled for existing modules,
                    ' as in the analog input loop.
                    If dictExistingMods.TryGetValue(iModNo, dbMod) Or Not Settings.GenerateOnlyExistingModules Then

                        Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.PID, iModNo, plcNode.No) & ".Sp"
                        Dim res = VarTable.Select("VarId='" & strVarName & "'")
                        Dim newRow As DataRow = Nothing
                        If res.Length > 0 Then
                            newRow = res(0)
                        Else
                            newRow = NewPIDTermVarConfigRow(config, strVarName)
                            VarTable.Rows.Add(newRow)
                        End If
                        ' Fill Data
                        newRow.Item("DisplayColor") = SetpointColor.ToArgb.ToString
                        If dbMod IsNot Nothing Then
                            newRow.Item("Name") = dbMod.Symbol & " " & dbMod.Description & " Setpoint"
                            newRow.Item("VarUnit") = dbMod.EngineeringUnit
                        Else
                            newRow.Item("Name") = strVarName
                        End If

                        ' strVarName, res and newRow are reused for the output variable of the
                        ' same regulator.
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.PID, iModNo, plcNode.No) & ".Out"
                        res = VarTable.Select("VarId='" & strVarName & "'")

                        newRow = Nothing

                        If res.Length > 0 Then
                            newRow = res(0)
                        Else
                            newRow = NewPIDTermVarConfigRow(config, strVarName)
                            VarTable.Rows.Add(newRow)
                        End If

                        ' Fill Data
                        newRow.Item("DisplayColor") = OutputColor.ToArgb.ToString
                        If dbMod IsNot Nothing Then
                            SetDisplayColor(newRow)
                            newRow.Item("Name") = dbMod.Symbol & " " & dbMod.Description & " Output"
                            ' Outputs always carry percent and a 0 to 100 display range,
                            ' independent of the regulator's engineering unit.
                            newRow.Item("VarUnit") = "%"
                            ' Set MinMaxDisplayValues
                            If Not newRow.Table.Columns.Contains("MinDisplayValue") Then newRow.Table.Columns.Add("MinDisplayValue")
                            If Not newRow.Table.Columns.Contains("MaxDisplayValue") Then newRow.Table.Columns.Add("MaxDisplayValue")
                            newRow.Item("MaxDisplayValue") = "100"
                            newRow.Item("MinDisplayValue") = "0"
                        Else
                            SetDisplayColor(newRow)
                            ' Without a database module the output row keeps whatever unit and
                            ' range it already had.
                            newRow.Item("Name") = strVarName
                        End If

                        exCount += 1
                    End If
                Next
                LogInfo("Generated " & exCount & " PID Regulators", "PID")

            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes a two-series chart per PID number, with the setpoint as series 1 and the output
        ''' as series 2. The file is written only when both rows exist. The title lookup runs before
        ''' the rows are checked, for every number from 1 to 360.
        ''' </summary>
        Private Sub GeneratePIDView(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start generating module specific config files", "PID")

                Dim exCount As Integer = 0
                For iModNo = 1 To 360
                    ' Create a view for the module
                    Dim ModuleView As New DataSet
                    ModuleView.ReadXml(New StringReader(My.Resources.GP8_Default_TrendModuleTemplate))
                    Dim ViewGuid As String = ModuleView.Tables("ChartControl").Rows(0).Item("Guid")
                    Try
                        Dim ControlModule = PID.GetModule(BatchConfig, iModNo, PlcNo)
                        ModuleView.Tables("ChartControl").Rows(0).Item("Title") = " " & ControlModule.Symbol & " " & ControlModule.Description
                    Catch ex As Exception
                    End Try

                    Dim viewSeries As DataTable = ModuleView.Tables("Series")
                    viewSeries.Rows.Clear()

                    ' Setpoint
                    Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.PID, iModNo, PlcNo) & ".Sp"
                    ' A missing setpoint row skips the whole view, even if an output row exists.
                    Dim res() As DataRow = config.Tables(VariableConfigTableName).Select("VarId='" & strVarName & "'")
                    If res.Length > 0 Then
                        Dim ModVarGuid As String = res(0).Item("Guid")
                        Dim newRow As DataRow
                        newRow = viewSeries.NewRow
                        newRow.Item("ChartControlGuid") = ViewGuid
                        newRow.Item("VarGuid") = ModVarGuid
                        newRow.Item("TChartSeriesID") = 1
                        viewSeries.Rows.Add(newRow)

                        ' Output
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.PID, iModNo, PlcNo) & ".Out"
                        res = config.Tables(VariableConfigTableName).Select("VarId='" & strVarName & "'")
                        If res.Length > 0 Then
                            ModVarGuid = res(0).Item("Guid")
                            newRow = viewSeries.NewRow
                            newRow.Item("ChartControlGuid") = ViewGuid
                            newRow.Item("VarGuid") = ModVarGuid
                            newRow.Item("TChartSeriesID") = 2
                            viewSeries.Rows.Add(newRow)
                            ' The name is built from the Out VarId with ".Out" replaced by ".xml",
                            ' giving the same base name as the setpoint variable.
                            ModuleView.WriteXml(OutputPath & "Measure1\" & strVarName.Replace(":", "_").Replace(".Out", ".xml"))
                            exCount += 1
                        End If
                    End If
                Next
                LogInfo("Generated config files for " & exCount & " PID Regulators", "PID")

            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Counters follow the analog input path: one ".Val" row per number from 1 to 360, placed
        ''' in the unit archive when a unit is found. No colour or min/max defaults are applied.
        ''' </summary>
        Public Sub GenerateCntConfigurations(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start Generation of Counters", "Cnt")

                Dim exCount As Integer = 0
                Dim dictExistingMods = New Dictionary(Of Integer, Counter)
                For Each [mod] In plcNode.GetCounters
                    ' A duplicate counter number makes Add throw, which HandleError rethrows.
                    dictExistingMods.Add([mod].No, [mod])
                Next
                For iModNo = 1 To 360
                    Dim dbMod As Counter = Nothing
                    If dictExistingMods.TryGetValue(iModNo, dbMod) Or Not Settings.GenerateOnlyExistingModules Then

                        Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.Cnt, iModNo, PlcNo) & ".Val"
                        ' Check if variable exist
                        Dim res = VarTable.Select("VarId='" & strVarName & "'")
                        Dim newRow As DataRow = Nothing
                        If res.Length > 0 Then
                            newRow = res(0)
                        Else
                            ' Only new rows get a unit archive. Reused rows stay in the archive
                            ' they already reference.
                            Dim UnitNo As Integer = GetUnitNoOfModule(EnumControlModules.Cnt, PlcNo, iModNo)
                            newRow = NewUnitVarConfigRow(config, strVarName, UnitNo)
                            VarTable.Rows.Add(newRow)
                        End If

                        ' Fill Data
                        If dbMod IsNot Nothing Then
                            newRow.Item("Name") = dbMod.Symbol & " " & dbMod.Description
                            newRow.Item("VarUnit") = dbMod.EngineeringUnit
                        Else
                            newRow.Item("Name") = strVarName
                        End If

                        exCount += 1
                    End If
                Next
                LogInfo("Generated " & exCount & " Counters", "Cnt")
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Writes one single-series chart per counter number from 1 to 480 that has a ".Val" row.
        ''' Numbers without a row are skipped and counted in neither exCount nor the file set.
        ''' </summary>
        Private Sub GenerateCntView(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start generating module specific config files", "Cnt")

                Dim exCount As Integer = 0
                For iModNo = 1 To 480
                    ' Create a view for the module
                    Dim ModuleView As New DataSet
                    ModuleView.ReadXml(New StringReader(My.Resources.GP8_Default_TrendModuleTemplate))
                    Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.Cnt, iModNo, PlcNo) & ".Val"

                    Dim res = VarTable.Select("VarId='" & strVarName & "'")
                    If res.Length > 0 Then
                        Dim ModVarGuid As String = res(0).Item("Guid")
                        Dim ViewGuid As String = ModuleView.Tables("ChartControl").Rows(0).Item("Guid")
                        Try
                            ' A failed counter lookup leaves the template title, as for analog
                            ' inputs.
                            Dim ControlModule = Counter.GetModule(BatchConfig, iModNo, PlcNo)
                            ModuleView.Tables("ChartControl").Rows(0).Item("Title") = " " & ControlModule.Symbol & " " & ControlModule.Description
                        Catch ex As Exception
                        End Try

                        Dim viewSeries = ModuleView.Tables("Series")
                        viewSeries.Rows.Clear()
                        Dim newRow As DataRow
                        newRow = viewSeries.NewRow
                        newRow.Item("ChartControlGuid") = ViewGuid
                        newRow.Item("VarGuid") = ModVarGuid
                        newRow.Item("TChartSeriesID") = 1
                        viewSeries.Rows.Add(newRow)
                        ' Same naming as analog inputs: colons to underscores and ".Val" replaced
                        ' by ".xml".
                        ModuleView.WriteXml(OutputPath & "Measure1\" & strVarName.Replace(":", "_").Replace(".Val", ".xml"))
                        exCount += 1
                    End If
                Next
                LogInfo("Generated config files for " & exCount & " Counters", "Cnt")
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Frequency converters get a ".Sp" row and a ".Val" row in the FreqConverters archive.
        ''' Both always carry percent and a 0 to 100 range, whether or not the module exists in the
        ''' database.
        ''' </summary>
        Public Sub GenerateFConvConfigurations(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start Generation of Frequency Converters", "FConv")

                Dim exCount As Integer = 0
                Dim dictExistingMods = New Dictionary(Of Integer, FC)
                For Each [mod] In plcNode.GetFrequencyConverters
                    dictExistingMods.Add([mod].No, [mod])
                Next
                For iModNo = 1 To 360
                    Dim dbMod As FC = Nothing
                    ' Or keeps TryGetValue running in every iteration so dbMod is set for existing
                    ' converters.
                    If dictExistingMods.TryGetValue(iModNo, dbMod) Or Not Settings.GenerateOnlyExistingModules Then

                        ' Uses plcNode.No, the number of the PLC fetched with PlcNo.
                        Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.FC, iModNo, plcNode.No) & ".Sp"
                        Dim res = VarTable.Select("VarId='" & strVarName & "'")
                        Dim newRow As DataRow = Nothing
                        If res.Length > 0 Then
                            newRow = res(0)
                        Else
                            newRow = NewFConvVarConfigRow(config, strVarName)
                            VarTable.Rows.Add(newRow)
                        End If
                        ' Fill Data
                        newRow.Item("DisplayColor") = SetpointColor.ToArgb.ToString
                        If dbMod IsNot Nothing Then
                            newRow.Item("Name") = dbMod.Symbol & " " & dbMod.Description & " Setpoint"
                        Else
                            newRow.Item("Name") = strVarName
                        End If
                        ' Percent is assigned even without a database module, unlike PID
                        ' setpoints, which take the module's engineering unit.
                        newRow.Item("VarUnit") = "%"
                        ' Set MinMaxDisplayValues
                        If Not newRow.Table.Columns.Contains("MinDisplayValue") Then newRow.Table.Columns.Add("MinDisplayValue")
                        If Not newRow.Table.Columns.Contains("MaxDisplayValue") Then newRow.Table.Columns.Add("MaxDisplayValue")
                        newRow.Item("MaxDisplayValue") = "100"
                        newRow.Item("MinDisplayValue") = "0"

                        ' Output
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.FC, iModNo, plcNode.No) & ".Val"
                        res = VarTable.Select("VarId='" & strVarName & "'")

                        newRow = Nothing

                        If res.Length > 0 Then
                            newRow = res(0)
                        Else
                            newRow = NewFConvVarConfigRow(config, strVarName)
                            VarTable.Rows.Add(newRow)
                        End If

                        ' Fill Data
                        newRow.Item("DisplayColor") = OutputColor.ToArgb.ToString
                        If dbMod IsNot Nothing Then
                            newRow.Item("Name") = dbMod.Symbol & " " & dbMod.Description & " Output"
                        Else
                            newRow.Item("Name") = strVarName
                        End If
                        newRow.Item("VarUnit") = "%"

                        ' Set MinMaxDisplayValues
                        If Not newRow.Table.Columns.Contains("MinDisplayValue") Then newRow.Table.Columns.Add("MinDisplayValue")
                        If Not newRow.Table.Columns.Contains("MaxDisplayValue") Then newRow.Table.Columns.Add("MaxDisplayValue")
                        newRow.Item("MaxDisplayValue") = "100"
                        newRow.Item("MinDisplayValue") = "0"

                        ' Counted once per converter, although two rows are added or updated.
                        exCount += 1
                    End If
                Next
                LogInfo("Generated " & exCount & " Frequency Converters", "FConv")

            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Same two-series scheme as PIDs: setpoint as series 1 and ".Val" as series 2. The file is
        ''' written only when both rows exist and is named from the ".Val" VarId.
        ''' </summary>
        Private Sub GenerateFConvView(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start generating module specific config files", "FConv")

                Dim exCount As Integer = 0
                For iModNo = 1 To 360
                    ' Create a view for the module
                    Dim ModuleView As New DataSet
                    ModuleView.ReadXml(New StringReader(My.Resources.GP8_Default_TrendModuleTemplate))
                    Dim ViewGuid As String = ModuleView.Tables("ChartControl").Rows(0).Item("Guid")
                    Try
                        ' A failed converter lookup leaves the template title.
                        Dim ControlModule = FC.GetModule(BatchConfig, iModNo, PlcNo)
                        ModuleView.Tables("ChartControl").Rows(0).Item("Title") = " " & ControlModule.Symbol & " " & ControlModule.Description
                    Catch ex As Exception
                    End Try

                    Dim viewSeries As DataTable = ModuleView.Tables("Series")
                    viewSeries.Rows.Clear()

                    ' Setpoint
                    Dim strVarName As String = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.FC, iModNo, PlcNo) & ".Sp"
                    Dim res() As DataRow = config.Tables(VariableConfigTableName).Select("VarId='" & strVarName & "'")
                    If res.Length > 0 Then
                        Dim ModVarGuid As String = res(0).Item("Guid")
                        Dim newRow As DataRow
                        newRow = viewSeries.NewRow
                        newRow.Item("ChartControlGuid") = ViewGuid
                        newRow.Item("VarGuid") = ModVarGuid
                        newRow.Item("TChartSeriesID") = 1
                        viewSeries.Rows.Add(newRow)

                        ' Output
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.FC, iModNo, PlcNo) & ".Val"
                        res = config.Tables(VariableConfigTableName).Select("VarId='" & strVarName & "'")
                        If res.Length > 0 Then
                            ModVarGuid = res(0).Item("Guid")
                            newRow = viewSeries.NewRow
                            newRow.Item("ChartControlGuid") = ViewGuid
                            newRow.Item("VarGuid") = ModVarGuid
                            newRow.Item("TChartSeriesID") = 2
                            viewSeries.Rows.Add(newRow)
                            ' Replacing ".Val" with ".xml" yields a per-converter file in
                            ' Measure1.
                            ModuleView.WriteXml(OutputPath & "Measure1\" & strVarName.Replace(":", "_").Replace(".Val", ".xml"))
                            exCount += 1
                        End If
                    End If
                Next
                LogInfo("Generated config files for " & exCount & " Frequency Converters", "FConv")

            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds one chart per unit of the PLC from the ".Val" rows of its analog inputs, counters
        ''' and frequency converters; PIDs are not included. A unit whose modules have no rows still
        ''' gets a file, with an empty series table. exCount counts the series rows added over all
        ''' units.
        ''' </summary>
        Public Sub GenerateUnitViews(config As DataSet, PlcNo As Integer)
            Dim plcNode = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)

            Try
                LogInfo("Start generating module specific config files", "Unit")

                Dim exCount As Integer = 0
                For Each Unit As BatchConfiguration.Unit In plcNode.GetUnits

                    ' Create a view for the module
                    Dim UnitView As New DataSet
                    ' Each unit starts from a fresh template so no series leaks between units.
                    UnitView.ReadXml(New StringReader(My.Resources.GP8_Default_TrendModuleTemplate))
                    Dim strVarName As String
                    Dim res() As DataRow
                    Dim newRow As DataRow

                    Dim viewSeries As DataTable = UnitView.Tables("Series")
                    viewSeries.Rows.Clear()
                    ' Unlike the module views, the title is set without a local try, so an
                    ' exception here goes to HandleError and stops the run.
                    UnitView.Tables("ChartControl").Rows(0).Item("Title") = Unit.Name

                    'Analog Inputs
                    Dim ViewGuid As String = UnitView.Tables("ChartControl").Rows(0).Item("Guid")
                    For Each Modul In Unit.GetAnalogInputs
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.AIn, Modul.No, PlcNo) & ".Val"
                        res = VarTable.Select("VarId='" & strVarName & "'")
                        If res.Length > 0 Then
                            Dim ModVarGuid As String = res(0).Item("Guid")
                            newRow = viewSeries.NewRow
                            newRow.Item("ChartControlGuid") = ViewGuid
                            newRow.Item("VarGuid") = ModVarGuid
                            ' Every series in a unit view uses TChartSeriesID 1, while module
                            ' views use 1 and 2.
                            newRow.Item("TChartSeriesID") = 1
                            viewSeries.Rows.Add(newRow)
                            exCount += 1
                        End If
                    Next

                    'Counters
                    For Each Modul In Unit.GetCounters
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.Cnt, Modul.No, PlcNo) & ".Val"
                        res = VarTable.Select("VarId='" & strVarName & "'")
                        If res.Length > 0 Then
                            Dim ModVarGuid As String = res(0).Item("Guid")
                            newRow = viewSeries.NewRow
                            newRow.Item("ChartControlGuid") = ViewGuid
                            newRow.Item("VarGuid") = ModVarGuid
                            newRow.Item("TChartSeriesID") = 1
                            viewSeries.Rows.Add(newRow)
                            exCount += 1
                        End If
                    Next

                    ' Frequency Converters
                    For Each Modul In Unit.GetFrequencyConverters
                        strVarName = ControlModuleNameConverter.GetStandardModlueString(EnumControlModules.FC, Modul.No, PlcNo) & ".Val"
                        res = VarTable.Select("VarId='" & strVarName & "'")
                        If res.Length > 0 Then
                            Dim ModVarGuid As String = res(0).Item("Guid")
                            newRow = viewSeries.NewRow
                            newRow.Item("ChartControlGuid") = ViewGuid
                            newRow.Item("VarGuid") = ModVarGuid
                            newRow.Item("TChartSeriesID") = 1
                            viewSeries.Rows.Add(newRow)
                            exCount += 1
                        End If
                    Next

                    ' D2 and D4 zero-pad the numbers. For example, PLC 1 and unit 7 give
                    ' Measure1\PLC01_Unit0007.xml.
                    UnitView.WriteXml(OutputPath & String.Format("Measure1\PLC{0:D2}_Unit{1:D4}.xml", PlcNo, Unit.No))

                Next
                LogInfo("Generated config files for " & exCount & " Units", "Unit")
            Catch ex As Exception
                HandleError(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the unit that owns the module. It returns 0 when no row matches, the result is
        ''' not an Integer, or the query fails, and callers treat 0 as "no unit".
        ''' </summary>
        Private Function GetUnitNoOfModule(ModType As EnumControlModules, PlcNo As Integer, ModNo As Integer) As Integer
            ' Select Unit for the current module
            Dim strQuery As String = "Select [UNIT_NO] FROM [BC_UNIT_CM] where [MOD_TYPE] = @ModType AND [MOD_NO] = @ModNo AND [MOD_PLC_NO] = @PLCNo AND [UNIT_PLC_NO]  = @PLCNo"
            Dim cnt = BatchConfig.SQLConnection
            Dim sqlCmd As New SqlClient.SqlCommand(strQuery, cnt)
            ' MOD_TYPE is compared with the module's table name with its "BC_" prefix removed, as
            ' returned by ControlModuleTableNameConverter.
            sqlCmd.Parameters.Add("@ModType", SqlDbType.NVarChar).Value = ControlModuleTableNameConverter.GetDataBaseTableName(ModType).Replace("BC_", "")
            sqlCmd.Parameters.Add("@ModNo", SqlDbType.Int).Value = ModNo
            sqlCmd.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PlcNo
            Try
                ' The shared connection is opened only when not already open, and it is left open
                ' for the following calls.
                If cnt.State <> ConnectionState.Open Then cnt.Open()
                ' ExecuteScalar returns the first column of the first row, or Nothing when no row
                ' matches. Nothing fails the TypeOf test and yields 0.
                Dim tmp = sqlCmd.ExecuteScalar
                If TypeOf tmp Is Integer Then
                    Return CInt(tmp)
                Else
                    Return 0
                End If
            Catch ex As Exception
                ' Errors are logged and not rethrown, so a database problem moves the variable to
                ' the long-term archive instead of stopping the run.
                LogError(ex)
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Builds, but does not add, a variable row in the unit's archive. A UnitNo of zero or
        ''' below delegates to NewMeasurementVarConfigRow. The defaults match the measurement rows;
        ''' only the archive differs.
        ''' </summary>
        Private Function NewUnitVarConfigRow(config As DataSet, VarName As String, UnitNo As Integer) As DataRow
            If UnitNo <= 0 Then
                Return NewMeasurementVarConfigRow(config, VarName)
            Else
                Dim VarTable As DataTable = config.Tables(VariableConfigTableName)
                Dim newRow As DataRow = VarTable.NewRow()
                Dim id As Integer = 1
                Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)

                ' GetUnitArchive creates and adds the archive row when it is missing, so this Guid
                ' refers to a row in the archive table.
                Dim ArchiveGuid As String = GetUnitArchive(config, UnitNo).Item("Guid")
                ' IdInArchive is the highest id already used in the same archive plus one, or 1
                ' for an empty archive. For rows with ids 1, 2 and 5 in order: 1>=1 gives 2, 2>=2
                ' gives 3, 5>=3 gives 6. Rows of other archives are ignored, so ids are unique per
                ' archive only.
                For Each row As DataRow In VarTable.Rows
                    If row("ArchiveGuid") = ArchiveGuid AndAlso row("IdInArchive") >= id Then
                        id = row("IdInArchive") + 1
                    End If
                Next
                ' The first data-logger row is the logger that every variable is attached to.
                Dim MrsGuid As String = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")

                ' Only new rows get a fresh Guid. Reused rows keep theirs, so the VarGuid links in
                ' views from earlier runs still match.
                newRow.Item("Guid") = Guid.NewGuid
                newRow.Item("MrsGuid") = MrsGuid
                newRow.Item("VarId") = VarName
                newRow.Item("ArchiveGuid") = ArchiveGuid
                newRow.Item("Type") = "System.Double"
                newRow.Item("IdInArchive") = id
                newRow.Item("SampleMode") = "Synchronous" 'Standard value for General Measurands
                newRow.Item("SampleInterval") = "00:00:15" 'Standard value for Measurands
                newRow.Item("Hysteresismode") = "None" 'Standard value for Measurand, if hysteresis is required, modify as needed
                ' Because Hysteresis is already 10 here, SetMinMax later finds a non-empty value
                ' and keeps 10 for new analog input rows.
                newRow.Item("Hysteresis") = 10
                newRow.Item("Record") = True
                newRow.Item("VarUnit") = ""
                newRow.Item("Optimize") = False
                newRow.Item("VarName") = VarName
                Return newRow
            End If
        End Function

        ''' <summary>
        ''' Builds, but does not add, a row in the long-term Measurements archive. Analog inputs and
        ''' counters without a unit end up here.
        ''' </summary>
        Private Function NewMeasurementVarConfigRow(config As DataSet, VarName As String) As DataRow
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)
            Dim newRow As DataRow = VarTable.NewRow()
            ' DataRow("IdInArchive") = Max(IdInArchive)+1 of all Variables in the same archive
            Dim id As Integer = 1
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)

            ' Creates the Measurements archive on first use if the config has none.
            Dim ArchiveGuid As String = GetLongTermArchive(config).Item("Guid")
            ' Same max-plus-one numbering as for unit rows, limited to the Measurements archive.
            For Each row As DataRow In VarTable.Rows
                If row("ArchiveGuid") = ArchiveGuid AndAlso row("IdInArchive") >= id Then
                    id = row("IdInArchive") + 1
                End If
            Next
            Dim MrsGuid As String = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")

            newRow.Item("Guid") = Guid.NewGuid
            newRow.Item("MrsGuid") = MrsGuid
            newRow.Item("VarId") = VarName
            newRow.Item("ArchiveGuid") = ArchiveGuid
            newRow.Item("Type") = "System.Double"
            newRow.Item("IdInArchive") = id
            newRow.Item("SampleMode") = "Synchronous" 'Standard value for General Measurands
            newRow.Item("SampleInterval") = "00:00:15" 'Standard value for Measurands
            newRow.Item("Hysteresismode") = "None" 'Standard value for Measurand, if hysteresis is required, modify as needed
            newRow.Item("Hysteresis") = 10
            newRow.Item("Record") = True
            newRow.Item("VarUnit") = ""
            newRow.Item("Optimize") = False
            newRow.Item("VarName") = VarName
            Return newRow
        End Function

        ''' <summary>
        ''' Builds, but does not add, a row in the FreqConverters archive, sampled every five
        ''' seconds instead of fifteen.
        ''' </summary>
        Private Function NewFConvVarConfigRow(config As DataSet, VarName As String) As DataRow
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)
            Dim newRow As DataRow = VarTable.NewRow()
            ' DataRow("IdInArchive") = Max(IdInArchive)+1 of all Variables in the same archive
            Dim id As Integer = 1
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)

            ' Creates the FreqConverters archive on first use if the config has none.
            Dim ArchiveGuid As String = GetFConvArchive(config).Item("Guid")
            ' Ids continue after the highest one already in the FreqConverters archive.
            For Each row As DataRow In VarTable.Rows
                If row("ArchiveGuid") = ArchiveGuid AndAlso row("IdInArchive") >= id Then
                    id = row("IdInArchive") + 1
                End If
            Next
            Dim MrsGuid As String = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")

            newRow.Item("Guid") = Guid.NewGuid
            newRow.Item("MrsGuid") = MrsGuid
            newRow.Item("VarId") = VarName
            newRow.Item("ArchiveGuid") = ArchiveGuid
            newRow.Item("Type") = "System.Double"
            newRow.Item("IdInArchive") = id
            newRow.Item("SampleMode") = "Synchronous" 'Standard value for Frequency Converter
            newRow.Item("SampleInterval") = "00:00:05" 'Standard value for Pids
            newRow.Item("Hysteresismode") = "None" 'Standard value for Pid, if hysteresis is required, modify as needed
            newRow.Item("Hysteresis") = 10
            newRow.Item("Record") = True
            newRow.Item("VarUnit") = ""
            newRow.Item("Optimize") = False
            newRow.Item("VarName") = VarName
            Return newRow
        End Function

        ''' <summary>
        ''' Builds, but does not add, a row in the Regulators archive for PID setpoints and outputs,
        ''' sampled every five seconds.
        ''' </summary>
        Private Function NewPIDTermVarConfigRow(config As DataSet, VarName As String) As DataRow
            Dim VarTable As DataTable = config.Tables(VariableConfigTableName)
            Dim newRow As DataRow = VarTable.NewRow()
            ' DataRow("IdInArchive") = Max(IdInArchive)+1 of all Variables in the same archive
            Dim id As Integer = 1
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)

            ' Creates the Regulators archive on first use if the config has none.
            Dim ArchiveGuid As String = GetShortTermArchive(config).Item("Guid")
            ' Ids continue after the highest one already in the Regulators archive.
            For Each row As DataRow In VarTable.Rows
                If row("ArchiveGuid") = ArchiveGuid AndAlso row("IdInArchive") >= id Then
                    id = row("IdInArchive") + 1
                End If
            Next
            Dim MrsGuid As String = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")

            newRow.Item("Guid") = Guid.NewGuid
            newRow.Item("MrsGuid") = MrsGuid
            newRow.Item("VarId") = VarName
            newRow.Item("ArchiveGuid") = ArchiveGuid
            newRow.Item("Type") = "System.Double"
            newRow.Item("IdInArchive") = id
            newRow.Item("SampleMode") = "Synchronous" 'Standard value for Pids
            newRow.Item("SampleInterval") = "00:00:05" 'Standard value for Pids
            newRow.Item("Hysteresismode") = "None" 'Standard value for Pid, if hysteresis is required, modify as needed
            newRow.Item("Hysteresis") = 10
            newRow.Item("Record") = True
            newRow.Item("VarUnit") = ""
            newRow.Item("Optimize") = False
            newRow.Item("VarName") = VarName
            Return newRow
        End Function

        ''' <summary>
        ''' Fills DisplayColor from the first DefaultTrendColors entry whose UoM equals the row's
        ''' VarUnit. It acts only when SetStandardColors is on, the row has a unit and DisplayColor
        ''' is empty, so a colour already set or loaded is kept.
        ''' </summary>
        Private Sub SetDisplayColor(trendVar As DataRow)
            If Settings.SetStandardColors Then
                ' Set Color
                If Not trendVar.Table.Columns.Contains("DisplayColor") Then trendVar.Table.Columns.Add("DisplayColor")

                ' A row without a unit is left unchanged apart from the added column.
                If trendVar.Item("VarUnit") IsNot Nothing AndAlso Not (TypeOf trendVar.Item("VarUnit") Is DBNull) Then
                    Dim UoMUString As String = trendVar.Item("VarUnit")
                    Dim UoMColor As Color
                    Dim valueFound As Boolean = False
                    For Each ColorMap In Settings.DefaultTrendColors
                        If ColorMap.UoM = UoMUString Then
                            UoMColor = ColorMap.Color
                            valueFound = True
                            Exit For
                        End If
                    Next
                    If valueFound Then
                        If trendVar.Item("DisplayColor") Is Nothing OrElse TypeOf trendVar.Item("DisplayColor") Is DBNull OrElse trendVar.Item("DisplayColor") = "" Then
                            ' A mapping to White acts as "no colour": the unit is recognised but
                            ' nothing is written, so the column stays empty.
                            If UoMColor <> Color.White Then
                                trendVar.Item("DisplayColor") = UoMColor.ToArgb.ToString
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Looks up the first DefaultTrendSettings entry for the row's VarUnit and writes its min,
        ''' max and hysteresis, each only where the row's value is empty, so values from a loaded
        ''' file win. It is gated by SetStandardColors and is only called for analog inputs.
        ''' </summary>
        Private Sub SetMinMax(trendVar As DataRow)
            If Settings.SetStandardColors Then
                ' Set MinMaxDisplayValues
                If Not trendVar.Table.Columns.Contains("MinDisplayValue") Then trendVar.Table.Columns.Add("MinDisplayValue")
                If Not trendVar.Table.Columns.Contains("MaxDisplayValue") Then trendVar.Table.Columns.Add("MaxDisplayValue")
                ' Hysteresis is added too, since a loaded table may lack it while the checks below
                ' read it.
                If Not trendVar.Table.Columns.Contains("Hysteresis") Then trendVar.Table.Columns.Add("Hysteresis")

                If trendVar.Item("VarUnit") IsNot Nothing AndAlso Not (TypeOf trendVar.Item("VarUnit") Is DBNull) Then
                    Dim UoMUString As String = trendVar.Item("VarUnit")
                    Dim min, max, hyst As Double
                    Dim valueFound As Boolean = False
                    For Each ColorMap In Settings.DefaultTrendSettings
                        If ColorMap.UoM = UoMUString Then
                            min = ColorMap.Min
                            max = ColorMap.Max
                            hyst = ColorMap.Hysteresis
                            valueFound = True
                            Exit For
                        End If
                    Next
                    ' With no matching unit entry the row keeps whatever limits it had.
                    If valueFound Then
                        If trendVar.Item("MinDisplayValue") Is Nothing OrElse TypeOf trendVar.Item("MinDisplayValue") Is DBNull OrElse trendVar.Item("MinDisplayValue") = "" Then
                            trendVar.Item("MinDisplayValue") = min
                        End If
                        If trendVar.Item("MaxDisplayValue") Is Nothing OrElse TypeOf trendVar.Item("MaxDisplayValue") Is DBNull OrElse trendVar.Item("MaxDisplayValue") = "" Then
                            trendVar.Item("MaxDisplayValue") = max
                        End If
                        If trendVar.Item("Hysteresis") Is Nothing OrElse TypeOf trendVar.Item("Hysteresis") Is DBNull OrElse trendVar.Item("Hysteresis") = "" Then
                            trendVar.Item("Hysteresis") = hyst
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Cached Measurements archive row, valid for one run and reset in ExecuteTask.
        ''' </summary>
        Private _LongTermAchiveData As DataRow = Nothing
        ''' <summary>
        ''' Finds the archive by the name "Measurements" or creates and adds it. Once cached, the
        ''' row is returned without looking at the config passed in.
        ''' </summary>
        Private Function GetLongTermArchive(config As DataSet) As DataRow
            If _LongTermAchiveData IsNot Nothing Then
                Return _LongTermAchiveData
            End If
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)
            Dim res As DataRow() = archTable.Select("Name = 'Measurements'")
            If res.Length > 0 Then
                _LongTermAchiveData = res(0)
                Return _LongTermAchiveData
            Else
                _LongTermAchiveData = archTable.NewRow
                ' A new Guid is made only when the archive is created. A loaded archive keeps its
                ' Guid, so the variables that reference it stay linked.
                _LongTermAchiveData.Item("Guid") = Guid.NewGuid
                _LongTermAchiveData.Item("MrsGuid") = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")
                _LongTermAchiveData.Item("Name") = "Measurements"
                _LongTermAchiveData.Item("Description") = "General trending data with long data-retention time"
                ' The relative data file path is stored as text for the logger; nothing here
                ' creates the file.
                _LongTermAchiveData.Item("DataUri") = "..\USER_DAT\Measure1\Longterm.gdf"
                _LongTermAchiveData.Item("StorageMode") = "RingBuffer"
                _LongTermAchiveData.Item("FlushInterval") = "00:00:10" 'standard value for Longterm Archive
                _LongTermAchiveData.Item("MaxSize") = "1048575994"
                archTable.Rows.Add(_LongTermAchiveData)
                Return _LongTermAchiveData
            End If
        End Function

        ''' <summary>
        ''' Cached Regulators archive row, valid for one run and reset in ExecuteTask.
        ''' </summary>
        Private _ShortTermAchiveData As DataRow = Nothing
        ''' <summary>
        ''' Finds the archive named "Regulators" or creates and adds it. PID rows are the only
        ''' callers.
        ''' </summary>
        Private Function GetShortTermArchive(config As DataSet) As DataRow
            If _ShortTermAchiveData IsNot Nothing Then
                Return _ShortTermAchiveData
            End If
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)
            Dim res As DataRow() = archTable.Select("Name = 'Regulators'")
            If res.Length > 0 Then
                _ShortTermAchiveData = res(0)
                Return _ShortTermAchiveData
            Else
                _ShortTermAchiveData = archTable.NewRow
                ' New Guid only for a created archive; a loaded one keeps its own.
                _ShortTermAchiveData.Item("Guid") = Guid.NewGuid
                _ShortTermAchiveData.Item("MrsGuid") = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")
                _ShortTermAchiveData.Item("Name") = "Regulators"
                _ShortTermAchiveData.Item("Description") = "Regulator Trending with short retention time"
                _ShortTermAchiveData.Item("DataUri") = "..\USER_DAT\Measure1\Shortterm.gdf"
                _ShortTermAchiveData.Item("StorageMode") = "RingBuffer"
                _ShortTermAchiveData.Item("FlushInterval") = "00:00:02" 'standard value for Shortterm Archive
                _ShortTermAchiveData.Item("MaxSize") = "10485743" ' 10Megabyte
                archTable.Rows.Add(_ShortTermAchiveData)
                Return _ShortTermAchiveData
            End If
        End Function

        ''' <summary>
        ''' Cached FreqConverters archive row, valid for one run and reset in ExecuteTask.
        ''' </summary>
        Private _FConvArchiveData As DataRow = Nothing
        ''' <summary>
        ''' Finds the archive named "FreqConverters" or creates and adds it. Frequency converter
        ''' rows are the only callers.
        ''' </summary>
        Private Function GetFConvArchive(config As DataSet) As DataRow
            If _FConvArchiveData IsNot Nothing Then
                Return _FConvArchiveData
            End If
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)
            Dim res As DataRow() = archTable.Select("Name = 'FreqConverters'")
            If res.Length > 0 Then
                _FConvArchiveData = res(0)
                Return _FConvArchiveData
            Else
                _FConvArchiveData = archTable.NewRow
                ' New Guid only for a created archive; a loaded one keeps its own.
                _FConvArchiveData.Item("Guid") = Guid.NewGuid
                _FConvArchiveData.Item("MrsGuid") = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")
                _FConvArchiveData.Item("Name") = "FreqConverters"
                _FConvArchiveData.Item("Description") = "Frequency Converter Trending with short retention time"
                _FConvArchiveData.Item("DataUri") = "..\USER_DAT\Measure1\FreqConverters.gdf"
                _FConvArchiveData.Item("StorageMode") = "RingBuffer"
                _FConvArchiveData.Item("FlushInterval") = "00:00:10" 'standard value for Shortterm Archive
                _FConvArchiveData.Item("MaxSize") = "10485743" ' 10Megabyte
                archTable.Rows.Add(_FConvArchiveData)
                Return _FConvArchiveData
            End If
        End Function


        ''' <summary>
        ''' Returns the per-unit archive, creating it when absent. A row found by name is cached in
        ''' _UnitArchives. A newly created row is only added to the table; the next call for that
        ''' unit finds it by name and caches it then.
        ''' </summary>
        Private Function GetUnitArchive(config As DataSet, UnitNo As Integer) As DataRow
            If _UnitArchives.ContainsKey(UnitNo) Then
                Return _UnitArchives(UnitNo)
            End If
            ' Builds the name from the PlcNo property, not a parameter, so it must hold the PLC
            ' being generated. For example, PLC 1 and unit 7 give "PLC01_U007" with data file
            ' ..\USER_DAT\Measure1\PLC01_U007.gdf.
            Dim strUnitArchiveName As String = String.Format("PLC{0}_U{1}", PlcNo.ToString("D2"), UnitNo.ToString("D3"))
            Dim archTable As DataTable = config.Tables(ArchiveConfigTableName)
            ' The name goes into the Select filter between single quotes, so archives are matched
            ' by exact name.
            Dim res As DataRow() = archTable.Select(String.Format("Name = '{0}'", strUnitArchiveName))
            If res.Length > 0 Then
                _UnitArchives.Add(UnitNo, res(0))
                Return res(0)
            Else
                Dim UnitArchiveData As DataRow = archTable.NewRow
                UnitArchiveData.Item("Guid") = Guid.NewGuid
                UnitArchiveData.Item("MrsGuid") = config.Tables(DataLoggerConfigTableName).Rows(0).Item("Guid")
                UnitArchiveData.Item("Name") = strUnitArchiveName
                UnitArchiveData.Item("Description") = "Trending data for specific Unit"
                UnitArchiveData.Item("DataUri") = String.Format("..\USER_DAT\Measure1\{0}.gdf", strUnitArchiveName)
                UnitArchiveData.Item("StorageMode") = "RingBuffer"
                UnitArchiveData.Item("FlushInterval") = "00:00:10" 'standard value for Shortterm Archive
                UnitArchiveData.Item("MaxSize") = "209715183" ' 200Megabyte
                archTable.Rows.Add(UnitArchiveData)
                Return UnitArchiveData
            End If
        End Function

        ''' <summary>
        ''' Rethrows the exception. ExecuteTask has no handler around the generators, so an error in
        ''' any of them ends the run before MRSConfig.xml is written.
        ''' </summary>
        Private Sub HandleError(ex As Exception)
            Throw ex
        End Sub

    End Class
End Namespace
