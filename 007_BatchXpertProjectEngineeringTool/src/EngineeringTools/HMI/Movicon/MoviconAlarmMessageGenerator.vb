' Builds two semicolon-separated CSV files that import one PLC's module alarms into Movicon. The
' text list holds three language texts per alarm ID, and the variable list holds one bit tag per
' alarm ID, bound through the S7 TCP driver to a bit in DB2. ExecuteTask creates both empty
' DataTables, lets one generator per selected module kind append rows in a fixed order, then
' writes both tables under OutputPath. Each generator reads the modules of the PLC chosen by PlcNo
' from BatchConfig, builds IDs in the three- or four-digit form set in the Movicon settings, and
' adds text rows and variable rows that carry the same ID. Each module kind owns its own block of
' bytes in DB2, with one bit per module number, eight modules to a byte.
Imports SeldaRio
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Strings

Namespace EngineeringTools.HMI.Movicon
    ''' <summary>
    ''' Export task driven by ExecuteTask. Set PlcNo and fill ModulesToExport before calling it.
    ''' OutputPath, BatchConfig, progress reporting and logging come from EngineeringToolTaskBase.
    ''' </summary>
    Public Class MoviconAlarmMessageGenerator
        Inherits EngineeringToolTaskBase
#Region "Properties"
        ''' <summary>
        ''' PLC number to export, starting at 1. It selects the PLC in BatchConfig and is written
        ''' into every ID (PLCx1_...), into the driver station name of every address, and into both
        ''' file names.
        ''' </summary>
        Private _PlcNo As Integer = 1
        ''' <summary>
        ''' Module kinds chosen for export. ExecuteTask only tests membership, so order and
        ''' duplicates make no difference, and an empty list leaves both tables without rows.
        ''' </summary>
        Private _ModulesToExport As New List(Of BatchXpert.DataBase.EnumControlModules)
        ''' <summary>
        ''' Movicon settings taken once from ApplicationSettings.Instance when the generator is
        ''' constructed. Only ModuleNamingScheme is read, to choose three- or four-digit module
        ''' numbers in the IDs.
        ''' </summary>
        Private _Settings As MoviconSettings = ApplicationSettings.Instance.MoviconSettings
#End Region


#Region "public Properties"
        ''' <summary>
        ''' Not range-checked here. Whatever integer is set goes unchanged into the PLC lookup, the
        ''' IDs, the station names and the file names, so it must be set before ExecuteTask runs.
        ''' </summary>
        Public Property PlcNo As Integer
            Get
                Return _PlcNo
            End Get
            Set(value As Integer)
                _PlcNo = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only only as to the reference. Callers add EnumControlModules values to the
        ''' returned list itself, and ExecuteTask reads that list when it runs.
        ''' </summary>
        Public ReadOnly Property ModulesToExport As List(Of EnumControlModules)
            Get
                Return _ModulesToExport
            End Get
        End Property

        Private ReadOnly Property Settings As MoviconSettings
            Get
                Return _Settings
            End Get
        End Property
#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Fills the text table and the variable table from each selected module kind, then writes
        ''' them as PLC{n}_AlarmTextLists.csv and PLC{n}_AlarmVariableLists.csv in OutputPath.
        ''' Generators run in the order Act, DIn, AIn, PId, Cnt, Msg, Unit, and since they only
        ''' append, that order is the row order in both files. Nothing is written until every
        ''' generator has finished, so an exception in one leaves both files untouched.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            'Initialize Progress
            ProgressTotal = 8
            ' Eight steps: one for creating the tables and one for each of the seven module kinds.
            ' Progress advances after each kind whether or not it was selected, so it reaches 8
            ' before the files are written.
            Progress = 0

            ' Both tables are shared by all generators. Their column layout must match the value
            ' order used by AddAlarmTextToStringTable, by the inline unit rows, and by the five
            ' Add*Variable methods.
            Dim AlarmTextTable As DataTable = CreateAlarmTextTableHeaders()
            Dim AlarmVariableTable As DataTable = CreateAlarmVariableTableHeaders()
            Progress += 1

            ' The checks are independent. A kind absent from ModulesToExport adds no rows and does
            ' not query BatchConfig, so any combination is valid, including none.
            If ModulesToExport.Contains(EnumControlModules.Act) Then GenerateActAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.DIn) Then GenerateDInAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.AIn) Then GenerateAInAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.PId) Then GeneratePIDAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Cnt) Then GenerateCntAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Msg) Then GenerateMsgAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Unit) Then GenerateUnitAlarms(AlarmTextTable, AlarmVariableTable)
            Progress += 1

            ' Writes a DataTable as text with ';' between fields and "//" as header token. That
            ' token is why AddAlarmTextToStringTable removes '/' from module texts, as its warning
            ' explains.
            Dim StringWriter As New SeldaRio.Strings.CSVStringWriter With {
                .HeaderToken = "//",
                .Delimiter = ";"c
            }
            ' Example: OutputPath C:\Out and PlcNo 2 give C:\Out\PLC2_AlarmTextLists.csv.
            Dim NewFilePath = $"{OutputPath}\PLC{PlcNo}_AlarmTextLists.csv"
            Dim NewFile As New IO.FileInfo(NewFilePath)
            ' FileInfo.Directory is the folder part of the path. Creating it first, together with
            ' any missing parents, lets WriteAllText succeed when OutputPath does not yet exist.
            If NewFile.Directory.Exists = False Then NewFile.Directory.Create()
            ' Append is False, so a file left by an earlier run is replaced rather than extended.
            ' UTF8 keeps non-ASCII characters in the three language columns intact.
            FileIO.FileSystem.WriteAllText(NewFilePath, StringWriter.ToString(AlarmTextTable), False, System.Text.Encoding.UTF8)

            LogInfo("Saved Alarm Texts to Disk at: " & NewFilePath)

            ' A fresh writer with the same delimiter and header token, so the variable file uses
            ' the same format as the text file.
            StringWriter = New CSVStringWriter With {
               .HeaderToken = "//",
               .Delimiter = ";"c
            }
            ' Same folder as the text file. For example, PlcNo 2 gives
            ' PLC2_AlarmVariableLists.csv. The folder check is repeated because NewFile now stands
            ' for the second path.
            NewFilePath = $"{OutputPath}\PLC{PlcNo}_AlarmVariableLists.csv"
            NewFile = New IO.FileInfo(NewFilePath)
            If NewFile.Directory.Exists = False Then NewFile.Directory.Create()
            ' The variable file is written as UTF8, like the text file above.
            FileIO.FileSystem.WriteAllText(NewFilePath, StringWriter.ToString(AlarmVariableTable), False, System.Text.Encoding.UTF8)

            LogInfo("Saved Alarm Variables to Disk at: " & NewFilePath)
        End Sub

#End Region

#Region "Functions"

        ''' <summary>
        ''' One ID column followed by one column per language. The language column names are the
        ''' EnglishName values of the three BasicSettings texts, in the same TEXT_0, TEXT_1, TEXT_2
        ''' order that AddAlarmTextToStringTable and GenerateUnitAlarms fill.
        ''' </summary>
        Private Function CreateAlarmTextTableHeaders() As DataTable
            Dim Table As New DataTable
            With Table.Columns
                .Add("ID_STRING")
                ' If two language names are equal, or one equals ID_STRING, Columns.Add throws a
                ' DuplicateNameException, and ExecuteTask stops before any file is written.
                .Add(ApplicationSettings.Instance.BasicSettings.BX_Text_0.EnglishName)
                .Add(ApplicationSettings.Instance.BasicSettings.BX_Text_1.EnglishName)
                .Add(ApplicationSettings.Instance.BasicSettings.BX_Text_2.EnglishName)
            End With
            Return Table
        End Function

        ''' <summary>
        ''' Header of the variable file, one column per tag property. The five Add*Variable methods
        ''' supply values in exactly this order. Adding, removing or moving a column here needs the
        ''' same change in all five, because Rows.Add fills columns by position.
        ''' </summary>
        Private Function CreateAlarmVariableTableHeaders() As DataTable
            Dim Table As New DataTable
            With Table.Columns
                .Add("ID")
                .Add("General\Name")
                .Add("StructType")
                .Add("General\Type")
                .Add("General\Area")
                .Add("General\Address")
                .Add("General\Description")
                .Add("Group")
                .Add("Shared")
                .Add("General\Retentive not Shared")
                .Add("General\InitialQuality")
                .Add("AccessLevels\Read Access Level")
                .Add("AccessLevels\Write Access Level")
                .Add("General\Enable Statistic Data")
                .Add("Engineering Data\Enable")
                .Add("Engineering Data\Inverse")
                .Add("Engineering Data\Dead Band")
                .Add("Engineering Data\Raw Min")
                .Add("Engineering Data\Raw Max")
                .Add("Engineering Data\Scale Min")
                .Add("Engineering Data\Scale Max")
                .Add("Engineering Data\Enable Factor")
                .Add("Engineering Data\Inverse Factor")
                .Add("Engineering Data\Gain")
                .Add("Engineering Data\Offset")
                .Add("Engineering Data\Engineering Units")
                .Add("Engineering Data\Close Bit Str")
                .Add("Engineering Data\Open Bit Str")
                .Add("Options\Initial Blink Status")
                .Add("Options\BmpFile")
                .Add("Options\SoundFile")
                .Add("Options\HtmlFile")
                .Add("Options\AviFile")
                .Add("General\Dynamic")
                .Add("General\OPC Group Name")
                .Add("Trace Options\EnableTrace")
                .Add("Trace Options\Enable Day Timeframe")
                .Add("Trace Options\Timeframe From")
                .Add("Trace Options\Timeframe To")
                .Add("Trace Options\TableName")
                .Add("Trace Options\Add Msg to SysLog")
                .Add("Trace Options\Trace Comment")
                .Add("Options\EnableOPCServer")
                .Add("Network Client\Enable Client")
                .Add("Network Client\Network Server")
                .Add("Network Client\Backup Network Server")
                .Add("Network Client\Var Name on the Server")
                .Add("Network Client\Connection Mode")
                .Add("Network Client\Client Priority")
                .Add("Options\Enable Network Server")
                .Add("ODBC RealTime IO Link\Enable ODBC Sharing")
                .Add("ODBC RealTime IO Link\IO Mode")
                .Add("Access Level\Always Visible")
                .Add("General\Intellisense")
                .Add("Options\Initial BGC")
                .Add("Options\Initial FGC")
                .Add("Engineering Data\Default Format")
                .Add("Engineering Data\Initial Value")
                .Add("Trace Options\Data Max Age (days)")
                .Add("Trace Options\Data Max Age (hours)")
                .Add("Trace Options\Data Max Age (minutes)")
                .Add("Network Client\Update Quality Status")
                .Add("ODBC RealTime IO Link\Update Quality")
                .Add("ODBC RealTime IO Link\Polling Refresh Time")
                .Add("General\Element Type")
                .Add("Trace Options\Add Tag Description Column")
                .Add("Trace Options\Add Tag Group Column")
                .Add("General\Inherit Quality")
                .Add("Options\Access Rights")
                ' This column has an empty name here and receives "_A_" in every variable row.
                .Add("")
                ' Last column, holding the kind string that sets the five Add*Variable methods
                ' apart: Alarm, Warning, Message, OperatorRequest or WatchDogAlarm.
                .Add("Alarm")
            End With
            Return Table
        End Function

        ''' <summary>
        ''' Adds one text row: the ID, then "Symbol: text" for each language. For example, symbol
        ''' M101 with TEXT_0 "Pump fault" gives "M101: Pump fault". Every module kind except units
        ''' uses this method. Units build the same row shape inline.
        ''' </summary>
        Private Sub AddAlarmTextToStringTable(ByVal AlarmID As String, ByVal CM As SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase, ByVal Table As DataTable)

            ' Or evaluates all three tests, so a '/' in any one language triggers a single warning
            ' for the module and a replacement in all three texts.
            If CM.Data("TEXT_0").ToString.Contains("/") Or CM.Data("TEXT_1").ToString.Contains("/") Or CM.Data("TEXT_2").ToString.Contains("/") Then
                LogWarning($"Invalid Character '/' found in module '{CM.Symbol}'. This character can not be imported by Movicon as it is an Comment prefix for the resulting CSV file. Character will be replaced by '_'")
                ' The replaced text is written back through CM.Data before the row below is built,
                ' so the row reads the changed text. For example, "In/Out" becomes "In_Out".
                CM.Data("TEXT_0") = CM.Data("TEXT_0").ToString.Replace("/", "_")
                CM.Data("TEXT_1") = CM.Data("TEXT_1").ToString.Replace("/", "_")
                CM.Data("TEXT_2") = CM.Data("TEXT_2").ToString.Replace("/", "_")
            End If

            ' Four values for the four columns of CreateAlarmTextTableHeaders, in that order. The
            ' Symbol prefix lets the operator tell apart modules with identical texts.
            Table.Rows.Add(
                        AlarmID,
                        CM.Symbol & ": " & CM.Data("TEXT_0"),
                        CM.Symbol & ": " & CM.Data("TEXT_1"),
                        CM.Symbol & ": " & CM.Data("TEXT_2")
             )
        End Sub

        ''' <summary>
        ''' Adds one Movicon bit tag named by the alarm ID. VariableAdress carries the driver link,
        ''' for example [DRV]S7 TCP.Sta=PLCx1|Addr=DB2.DBX35.0, and goes into the General\Dynamic
        ''' column, while the static Address stays "0.0". All other values are fixed, so these tags
        ''' differ only in name and link. This method serves the _GAl bit of actuators, digital
        ''' inputs, analog inputs, regulators, counters and messages.
        ''' </summary>
        Private Sub AddAlarmVariableToVaribaleTable(ByVal VariableName As String, ByVal VariableAdress As String, ByVal Table As DataTable)
            ' Values must keep the exact order of CreateAlarmVariableTableHeaders. Rows.Add
            ' assigns them by position, throws an ArgumentException when there are more values
            ' than columns, and leaves trailing columns at their default when there are fewer.
            Table.Rows.Add(
                           "V",                           'ID
                           VariableName,                  'Name
                           "",                            'StructType
                           "Bit",                         'Type
                           "Flag",                        'Area
                           "0.0",                         'Address
                           "",                            'Description
                           "Alarms",                      'Group
                           "0",                           'Shared
                           "0",                           'RetentiveNotShared
                           "192",                         'InitQuality
                           "-65536",                      'ReadAccessLevel
                           "0",                           'WriteAccessLevel
                           "0",                           'EnableStatisticData
                           "0",                           'EngineeringEnable
                           "0",                           'EngineeringInverse
                           "-1.000000",                   'EngineeringDeadBand
                           "0.000000",                    'EngineeringRawMin
                           "1000.000000",                 'EngineeringRawMax
                           "0.000000",                    'EngineeringScaleMin
                           "100.000000",                  'EngineeringScaleMax
                           "0",                           'EngineeringEnableFactor
                           "0",                           'EngineeringInverseFactor
                           "10.000000",                   'EngineeringGain
                           "0.000000",                    'EngineeringOffset
                           "",                            'EngUnits
                           "",                            'CloseBitStr
                           "",                            'OpenBitStr
                           "0",                           'InitialBlinkStatus
                           "",                            'BmpFile
                           "",                            'SoundFile
                           "",                            'HtmlFile
                           "",                            'AviFile
                           VariableAdress,                'Dynamic
                           "",                            'OPCGroupName
                           "",                            'EnableTrace
                           "0",                           'EnableDayTimeFrame
                           "",                            'TimeFrameFrom
                           "",                            'TimeFrameTo
                           "",                            'TableName
                           "0",                           'AddMsgToSysLog
                           "0",                           'TraceComment
                           "0",                           'EnableOpcServer
                           "0",                           'NetworkClientEnableClient
                           "",                            'NetworkServer
                           "",                            'BackupNetworkServer
                           "",                            'VarNameOnTheServer
                           "2",                           'ConnectionMode
                           "-1",                          'ClientPriority
                           "1",                           'EnableNetworkServer
                           "0",                           'EnableOdbcSharing
                           "0",                           'IoMode
                           "0",                           'AlwaysVisible
                           "0",                           'Intellisense
                           "",                            'InitialBGC
                           "",                            'InitialFGC
                           "",                            'DefaultFormat
                           "",                            'InitialValue
                           "7",                           'DataMaxAgeDays
                           "0",                           'DataMaxAgeHours
                           "0",                           'DataMaxAgeMinutes
                           "1",                           'UpdateQualityStatus
                           "1",                           'UpdateQuality
                           "5000",                        'PollingRefreshTime
                           "2",                           'ElementType
                           "0",                           'AddTagDescriptionColumn
                           "0",                           'AddTagGroupColumn
                           "0",                           'InheritQuality
                           "3",                           'AccessRights
                           "_A_",
                           "Alarm"                        'Alarm
                        )
        End Sub

        ''' <summary>
        ''' Builds the same row as AddAlarmVariableToVaribaleTable, except that the last column
        ''' reads "Warning". It is used for the _Warn bits of analog inputs and regulators.
        ''' </summary>
        Private Sub AddWarningVariableToVaribaleTable(ByVal VariableName As String, ByVal VariableAdress As String, ByVal Table As DataTable)
            Table.Rows.Add(
                           "V",                           'ID
                           VariableName,                  'Name
                           "",                            'StructType
                           "Bit",                         'Type
                           "Flag",                        'Area
                           "0.0",                         'Address
                           "",                            'Description
                           "Alarms",                      'Group
                           "0",                           'Shared
                           "0",                           'RetentiveNotShared
                           "192",                         'InitQuality
                           "-65536",                      'ReadAccessLevel
                           "0",                           'WriteAccessLevel
                           "0",                           'EnableStatisticData
                           "0",                           'EngineeringEnable
                           "0",                           'EngineeringInverse
                           "-1.000000",                   'EngineeringDeadBand
                           "0.000000",                    'EngineeringRawMin
                           "1000.000000",                 'EngineeringRawMax
                           "0.000000",                    'EngineeringScaleMin
                           "100.000000",                  'EngineeringScaleMax
                           "0",                           'EngineeringEnableFactor
                           "0",                           'EngineeringInverseFactor
                           "10.000000",                   'EngineeringGain
                           "0.000000",                    'EngineeringOffset
                           "",                            'EngUnits
                           "",                            'CloseBitStr
                           "",                            'OpenBitStr
                           "0",                           'InitialBlinkStatus
                           "",                            'BmpFile
                           "",                            'SoundFile
                           "",                            'HtmlFile
                           "",                            'AviFile
                           VariableAdress,                'Dynamic
                           "",                            'OPCGroupName
                           "",                            'EnableTrace
                           "0",                           'EnableDayTimeFrame
                           "",                            'TimeFrameFrom
                           "",                            'TimeFrameTo
                           "",                            'TableName
                           "0",                           'AddMsgToSysLog
                           "0",                           'TraceComment
                           "0",                           'EnableOpcServer
                           "0",                           'NetworkClientEnableClient
                           "",                            'NetworkServer
                           "",                            'BackupNetworkServer
                           "",                            'VarNameOnTheServer
                           "2",                           'ConnectionMode
                           "-1",                          'ClientPriority
                           "1",                           'EnableNetworkServer
                           "0",                           'EnableOdbcSharing
                           "0",                           'IoMode
                           "0",                           'AlwaysVisible
                           "0",                           'Intellisense
                           "",                            'InitialBGC
                           "",                            'InitialFGC
                           "",                            'DefaultFormat
                           "",                            'InitialValue
                           "7",                           'DataMaxAgeDays
                           "0",                           'DataMaxAgeHours
                           "0",                           'DataMaxAgeMinutes
                           "1",                           'UpdateQualityStatus
                           "1",                           'UpdateQuality
                           "5000",                        'PollingRefreshTime
                           "2",                           'ElementType
                           "0",                           'AddTagDescriptionColumn
                           "0",                           'AddTagGroupColumn
                           "0",                           'InheritQuality
                           "3",                           'AccessRights
                           "_A_",
                           "Warning"                      'Warnings
                        )
        End Sub

        ''' <summary>
        ''' Builds the same row as AddAlarmVariableToVaribaleTable, except that the last column
        ''' reads "Message". It is used for the _OPMsg bit of each message module.
        ''' </summary>
        Private Sub AddMessageVariableToVaribaleTable(ByVal VariableName As String, ByVal VariableAdress As String, ByVal Table As DataTable)
            Table.Rows.Add(
                           "V",                           'ID
                           VariableName,                  'Name
                           "",                            'StructType
                           "Bit",                         'Type
                           "Flag",                        'Area
                           "0.0",                         'Address
                           "",                            'Description
                           "Alarms",                      'Group
                           "0",                           'Shared
                           "0",                           'RetentiveNotShared
                           "192",                         'InitQuality
                           "-65536",                      'ReadAccessLevel
                           "0",                           'WriteAccessLevel
                           "0",                           'EnableStatisticData
                           "0",                           'EngineeringEnable
                           "0",                           'EngineeringInverse
                           "-1.000000",                   'EngineeringDeadBand
                           "0.000000",                    'EngineeringRawMin
                           "1000.000000",                 'EngineeringRawMax
                           "0.000000",                    'EngineeringScaleMin
                           "100.000000",                  'EngineeringScaleMax
                           "0",                           'EngineeringEnableFactor
                           "0",                           'EngineeringInverseFactor
                           "10.000000",                   'EngineeringGain
                           "0.000000",                    'EngineeringOffset
                           "",                            'EngUnits
                           "",                            'CloseBitStr
                           "",                            'OpenBitStr
                           "0",                           'InitialBlinkStatus
                           "",                            'BmpFile
                           "",                            'SoundFile
                           "",                            'HtmlFile
                           "",                            'AviFile
                           VariableAdress,                'Dynamic
                           "",                            'OPCGroupName
                           "",                            'EnableTrace
                           "0",                           'EnableDayTimeFrame
                           "",                            'TimeFrameFrom
                           "",                            'TimeFrameTo
                           "",                            'TableName
                           "0",                           'AddMsgToSysLog
                           "0",                           'TraceComment
                           "0",                           'EnableOpcServer
                           "0",                           'NetworkClientEnableClient
                           "",                            'NetworkServer
                           "",                            'BackupNetworkServer
                           "",                            'VarNameOnTheServer
                           "2",                           'ConnectionMode
                           "-1",                          'ClientPriority
                           "1",                           'EnableNetworkServer
                           "0",                           'EnableOdbcSharing
                           "0",                           'IoMode
                           "0",                           'AlwaysVisible
                           "0",                           'Intellisense
                           "",                            'InitialBGC
                           "",                            'InitialFGC
                           "",                            'DefaultFormat
                           "",                            'InitialValue
                           "7",                           'DataMaxAgeDays
                           "0",                           'DataMaxAgeHours
                           "0",                           'DataMaxAgeMinutes
                           "1",                           'UpdateQualityStatus
                           "1",                           'UpdateQuality
                           "5000",                        'PollingRefreshTime
                           "2",                           'ElementType
                           "0",                           'AddTagDescriptionColumn
                           "0",                           'AddTagGroupColumn
                           "0",                           'InheritQuality
                           "3",                           'AccessRights
                           "_A_",
                           "Message"                      'Messages
                        )
        End Sub

        ''' <summary>
        ''' Builds the same row as AddAlarmVariableToVaribaleTable, except that the last column
        ''' reads "OperatorRequest". It is used for the _OPMsg bit of each unit.
        ''' </summary>
        Private Sub AddOperatorRequestVariableToVaribaleTable(ByVal VariableName As String, ByVal VariableAdress As String, ByVal Table As DataTable)
            Table.Rows.Add(
                           "V",                           'ID
                           VariableName,                  'Name
                           "",                            'StructType
                           "Bit",                         'Type
                           "Flag",                        'Area
                           "0.0",                         'Address
                           "",                            'Description
                           "Alarms",                      'Group
                           "0",                           'Shared
                           "0",                           'RetentiveNotShared
                           "192",                         'InitQuality
                           "-65536",                      'ReadAccessLevel
                           "0",                           'WriteAccessLevel
                           "0",                           'EnableStatisticData
                           "0",                           'EngineeringEnable
                           "0",                           'EngineeringInverse
                           "-1.000000",                   'EngineeringDeadBand
                           "0.000000",                    'EngineeringRawMin
                           "1000.000000",                 'EngineeringRawMax
                           "0.000000",                    'EngineeringScaleMin
                           "100.000000",                  'EngineeringScaleMax
                           "0",                           'EngineeringEnableFactor
                           "0",                           'EngineeringInverseFactor
                           "10.000000",                   'EngineeringGain
                           "0.000000",                    'EngineeringOffset
                           "",                            'EngUnits
                           "",                            'CloseBitStr
                           "",                            'OpenBitStr
                           "0",                           'InitialBlinkStatus
                           "",                            'BmpFile
                           "",                            'SoundFile
                           "",                            'HtmlFile
                           "",                            'AviFile
                           VariableAdress,                'Dynamic
                           "",                            'OPCGroupName
                           "",                            'EnableTrace
                           "0",                           'EnableDayTimeFrame
                           "",                            'TimeFrameFrom
                           "",                            'TimeFrameTo
                           "",                            'TableName
                           "0",                           'AddMsgToSysLog
                           "0",                           'TraceComment
                           "0",                           'EnableOpcServer
                           "0",                           'NetworkClientEnableClient
                           "",                            'NetworkServer
                           "",                            'BackupNetworkServer
                           "",                            'VarNameOnTheServer
                           "2",                           'ConnectionMode
                           "-1",                          'ClientPriority
                           "1",                           'EnableNetworkServer
                           "0",                           'EnableOdbcSharing
                           "0",                           'IoMode
                           "0",                           'AlwaysVisible
                           "0",                           'Intellisense
                           "",                            'InitialBGC
                           "",                            'InitialFGC
                           "",                            'DefaultFormat
                           "",                            'InitialValue
                           "7",                           'DataMaxAgeDays
                           "0",                           'DataMaxAgeHours
                           "0",                           'DataMaxAgeMinutes
                           "1",                           'UpdateQualityStatus
                           "1",                           'UpdateQuality
                           "5000",                        'PollingRefreshTime
                           "2",                           'ElementType
                           "0",                           'AddTagDescriptionColumn
                           "0",                           'AddTagGroupColumn
                           "0",                           'InheritQuality
                           "3",                           'AccessRights
                           "_A_",
                           "OperatorRequest"              'Operator requests
                        )
        End Sub

        ''' <summary>
        ''' Builds the same row as AddAlarmVariableToVaribaleTable, except that the last column
        ''' reads "WatchDogAlarm". It is used for the _GAl bit of each unit.
        ''' </summary>
        Private Sub AddWatchDogAlarmVariableToVaribaleTable(ByVal VariableName As String, ByVal VariableAdress As String, ByVal Table As DataTable)
            Table.Rows.Add(
                           "V",                           'ID
                           VariableName,                  'Name
                           "",                            'StructType
                           "Bit",                         'Type
                           "Flag",                        'Area
                           "0.0",                         'Address
                           "",                            'Description
                           "Alarms",                      'Group
                           "0",                           'Shared
                           "0",                           'RetentiveNotShared
                           "192",                         'InitQuality
                           "-65536",                      'ReadAccessLevel
                           "0",                           'WriteAccessLevel
                           "0",                           'EnableStatisticData
                           "0",                           'EngineeringEnable
                           "0",                           'EngineeringInverse
                           "-1.000000",                   'EngineeringDeadBand
                           "0.000000",                    'EngineeringRawMin
                           "1000.000000",                 'EngineeringRawMax
                           "0.000000",                    'EngineeringScaleMin
                           "100.000000",                  'EngineeringScaleMax
                           "0",                           'EngineeringEnableFactor
                           "0",                           'EngineeringInverseFactor
                           "10.000000",                   'EngineeringGain
                           "0.000000",                    'EngineeringOffset
                           "",                            'EngUnits
                           "",                            'CloseBitStr
                           "",                            'OpenBitStr
                           "0",                           'InitialBlinkStatus
                           "",                            'BmpFile
                           "",                            'SoundFile
                           "",                            'HtmlFile
                           "",                            'AviFile
                           VariableAdress,                'Dynamic
                           "",                            'OPCGroupName
                           "",                            'EnableTrace
                           "0",                           'EnableDayTimeFrame
                           "",                            'TimeFrameFrom
                           "",                            'TimeFrameTo
                           "",                            'TableName
                           "0",                           'AddMsgToSysLog
                           "0",                           'TraceComment
                           "0",                           'EnableOpcServer
                           "0",                           'NetworkClientEnableClient
                           "",                            'NetworkServer
                           "",                            'BackupNetworkServer
                           "",                            'VarNameOnTheServer
                           "2",                           'ConnectionMode
                           "-1",                          'ClientPriority
                           "1",                           'EnableNetworkServer
                           "0",                           'EnableOdbcSharing
                           "0",                           'IoMode
                           "0",                           'AlwaysVisible
                           "0",                           'Intellisense
                           "",                            'InitialBGC
                           "",                            'InitialFGC
                           "",                            'DefaultFormat
                           "",                            'InitialValue
                           "7",                           'DataMaxAgeDays
                           "0",                           'DataMaxAgeHours
                           "0",                           'DataMaxAgeMinutes
                           "1",                           'UpdateQualityStatus
                           "1",                           'UpdateQuality
                           "5000",                        'PollingRefreshTime
                           "2",                           'ElementType
                           "0",                           'AddTagDescriptionColumn
                           "0",                           'AddTagGroupColumn
                           "0",                           'InheritQuality
                           "3",                           'AccessRights
                           "_A_",
                           "WatchDogAlarm"                'Watchdog alarms
                        )
        End Sub

        ''' <summary>
        ''' Actuators: one text row and one alarm tag per module, with the tag bits in DB2 starting
        ''' at byte 34.
        ''' </summary>
        Private Sub GenerateActAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Actuators")

            ' GetPLC picks the PLC numbered PlcNo from BatchConfig. The order of the returned list
            ' sets the order of the actuator rows.
            Dim Actuators As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.Act) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetActuators()

            For Each ACT In Actuators
                ' This ID is the key of the text row and the name of the variable row, so the two
                ' files are linked only through it. Both rows must always get the same string.
                ' Module 7 of PLC 1 gives PLCx1_Act007_GAl, or PLCx1_Act0007_GAl with the four-digit
                ' scheme. PadLeft never shortens, so module 1234 gets four digits under either
                ' scheme.
                Dim AlarmID As String = "PLCx" & PlcNo & "_Act" & ACT.No.ToString.PadLeft(3, "0"c) & "_GAl"
                ' With any other naming scheme, the three-digit ID built above is kept.
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_ActxxxX_GAl
                    AlarmID = "PLCx" & PlcNo & "_Act" & ACT.No.ToString.PadLeft(4, "0"c) & "_GAl"
                End If
                ' The text row takes the module's three language texts. The variable row below
                ' needs only the ID and the computed bit.
                AddAlarmTextToStringTable(AlarmID, ACT, StringTable)
                ' Eight modules share one byte: module n uses byte 34 + Floor((n - 1) / 8). Module
                ' 1 gives byte 34, module 8 still byte 34, and module 9 byte 35. The actuator
                ' block ends where digital inputs begin at byte 234, which leaves 200 bytes,
                ' enough for modules 1 to 1600.
                Dim DBX As Integer = CInt(Math.Floor((ACT.No - 1) / 8) + 34)
                ' The bit is (n - 1) Mod 8, from 0 to 7, so module 8 lands on DBX34.7 and module 9
                ' on DBX35.0. Numbers are expected to start at 1: for No = 0 the formulas give
                ' byte 33 and bit -1, since Floor(-0.125) is -1 and VB's Mod keeps the sign of the
                ' dividend.
                Dim DBB As Integer = (ACT.No - 1) Mod 8
                ' The link names the S7 TCP driver, the station PLCx{PlcNo} and the bit in DB2.
                ' For example, PLC 1 and actuator 9 give [DRV]S7 TCP.Sta=PLCx1|Addr=DB2.DBX35.0.
                AddAlarmVariableToVaribaleTable(AlarmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next
        End Sub

        ''' <summary>
        ''' Digital inputs: one text row and one alarm tag per module, with the same ID rule as
        ''' actuators but "_DIn" in place of "_Act".
        ''' </summary>
        Private Sub GenerateDInAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Digital Inputs")

            ' Inputs of the PLC numbered PlcNo, in the order returned by GetDigitalInputs.
            Dim DigitalInputs As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.DIn) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetDigitalInputs()

            For Each DIN In DigitalInputs
                ' For example, PLC 1 and input 17 give PLCx1_DIn017_GAl, or PLCx1_DIn0017_GAl
                ' under the four-digit scheme.
                Dim AlarmID As String = "PLCx" & PlcNo & "_DIn" & DIN.No.ToString.PadLeft(3, "0"c) & "_GAl"
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_DInxxxX_GAl
                    AlarmID = "PLCx" & PlcNo & "_DIn" & DIN.No.ToString.PadLeft(4, "0"c) & "_GAl"
                End If
                ' The text row and the variable row below share AlarmID, which keeps the two files
                ' matched.
                AddAlarmTextToStringTable(AlarmID, DIN, StringTable)
                ' Same eight-per-byte layout as actuators, starting at byte 234. Input 17 gives
                ' Floor(16 / 8) = 2, so byte 236 and bit 0. The block runs up to byte 433, just
                ' below the analog-input alarms at 434, so inputs 1 to 1600 fit.
                Dim DBX As Integer = CInt(Math.Floor((DIN.No - 1) / 8) + 234)
                Dim DBB As Integer = (DIN.No - 1) Mod 8
                ' The tag is marked "Alarm" in the last column, like the actuator tags.
                AddAlarmVariableToVaribaleTable(AlarmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next
        End Sub

        ''' <summary>
        ''' Analog inputs: each module gets two IDs, _GAl and _Warn. Both text rows carry the same
        ''' module texts. The alarm bits start at byte 434 and the warning bits at byte 494.
        ''' </summary>
        Private Sub GenerateAInAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Analog Inputs")
            ' Inputs of the PLC numbered PlcNo. Their list order sets the order of both the alarm
            ' rows and the warning rows.
            Dim AIns As List(Of BatchXpert.DataBase.BatchConfiguration.ControlModules.AIn) = BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetAnalogInputs

            For Each AIn As BatchXpert.DataBase.BatchConfiguration.ControlModules.AIn In AIns
                Dim AlarmID As String = "PLCx" & PlcNo & "_AIn" & AIn.No.ToString.PadLeft(3, "0"c) & "_GAl"
                ' The warning ID differs from the alarm ID only in its suffix, so Movicon shows
                ' the same text for both and tells them apart by name.
                Dim WarnID As String = "PLCx" & PlcNo & "_AIn" & AIn.No.ToString.PadLeft(3, "0"c) & "_Warn"
                ' The four-digit scheme must replace both IDs together, or the text and variable
                ' rows for one of them would no longer match the other module kinds' form.
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_AInxxxX_GAl
                    AlarmID = "PLCx" & PlcNo & "_AIn" & AIn.No.ToString.PadLeft(4, "0"c) & "_GAl"
                    WarnID = "PLCx" & PlcNo & "_AIn" & AIn.No.ToString.PadLeft(4, "0"c) & "_Warn"
                End If
                ' AddAlarmTextToStringTable runs twice for the same module, once for each ID, so
                ' any '/' check applies to both rows.
                AddAlarmTextToStringTable(AlarmID, AIn, StringTable)
                AddAlarmTextToStringTable(WarnID, AIn, StringTable)
                ' Input 10 gives Floor(9 / 8) = 1 and bit 1, so the alarm bit is DBX435.1. The
                ' alarm block covers bytes 434 to 493, which is 60 bytes or 480 inputs, before the
                ' warning block begins.
                Dim DBX As Integer = CInt(Math.Floor((AIn.No - 1) / 8) + 434)
                Dim DBB As Integer = (AIn.No - 1) Mod 8
                AddAlarmVariableToVaribaleTable(AlarmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
                ' The warning bit uses the same offset and bit in its own block from byte 494 up
                ' to 553, just below the counter alarms at 554. Input 10 gives DBX495.1.
                DBX = CInt(Math.Floor((AIn.No - 1) / 8) + 494)
                DBB = (AIn.No - 1) Mod 8
                ' The warning tag is marked "Warning" in the last column, unlike the alarm tag
                ' above.
                AddWarningVariableToVaribaleTable(WarnID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next
        End Sub

        ''' <summary>
        ''' Regulators follow the analog-input pattern. Each gets a _GAl and a _Warn ID with the
        ''' same texts, alarm bits from byte 634 and warning bits from byte 674, each block 40
        ''' bytes, or 320 regulators, wide.
        ''' </summary>
        Private Sub GeneratePIDAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Regulators")

            ' Regulators of the PLC numbered PlcNo, in the order returned by GetRegulators.
            Dim Regulators As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.PID) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetRegulators()

            For Each PID In Regulators
                ' For example, PLC 1 and regulator 3 give PLCx1_PID003_GAl and PLCx1_PID003_Warn.
                Dim AlarmID As String = "PLCx" & PlcNo & "_PID" & PID.No.ToString.PadLeft(3, "0"c) & "_GAl"
                Dim WarnID As String = "PLCx" & PlcNo & "_PID" & PID.No.ToString.PadLeft(3, "0"c) & "_Warn"
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_PIDxxxX_GAl
                    AlarmID = "PLCx" & PlcNo & "_PID" & PID.No.ToString.PadLeft(4, "0"c) & "_GAl"
                    WarnID = "PLCx" & PlcNo & "_PID" & PID.No.ToString.PadLeft(4, "0"c) & "_Warn"
                End If
                AddAlarmTextToStringTable(AlarmID, PID, StringTable)
                AddAlarmTextToStringTable(WarnID, PID, StringTable)
                ' Regulator 3 gives Floor(2 / 8) = 0 and bit 2, so the alarm bit is DBX634.2. The
                ' alarm block runs from byte 634 to 673.
                Dim DBX As Integer = CInt(Math.Floor((PID.No - 1) / 8) + 634)
                Dim DBB As Integer = (PID.No - 1) Mod 8
                AddAlarmVariableToVaribaleTable(AlarmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
                ' The warning block runs from byte 674 to 713, just below the message alarms at
                ' 714. Regulator 3 gives DBX674.2.
                DBX = CInt(Math.Floor((PID.No - 1) / 8) + 674)
                DBB = (PID.No - 1) Mod 8
                AddWarningVariableToVaribaleTable(WarnID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next
        End Sub

        ''' <summary>
        ''' Counters: each module gets a _GAl and a _Warn ID with the same texts. The first bits
        ''' start at byte 554 and the second at byte 594, each block 40 bytes, or 320 counters,
        ''' wide, between the analog-input warnings and the regulator alarms.
        ''' </summary>
        Private Sub GenerateCntAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Counters")

            ' Counters of the PLC numbered PlcNo, in the order returned by GetCounters.
            Dim Counters As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.Counter) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetCounters()

            For Each CNT In Counters
                ' For example, PLC 2 and counter 5 give PLCx2_Cnt005_GAl and PLCx2_Cnt005_Warn.
                Dim AlarmID As String = "PLCx" & PlcNo & "_Cnt" & CNT.No.ToString.PadLeft(3, "0"c) & "_GAl"
                Dim WarnID As String = "PLCx" & PlcNo & "_Cnt" & CNT.No.ToString.PadLeft(3, "0"c) & "_Warn"
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_CntxxxX_GAl
                    AlarmID = "PLCx" & PlcNo & "_Cnt" & CNT.No.ToString.PadLeft(4, "0"c) & "_GAl"
                    WarnID = "PLCx" & PlcNo & "_Cnt" & CNT.No.ToString.PadLeft(4, "0"c) & "_Warn"
                End If
                AddAlarmTextToStringTable(AlarmID, CNT, StringTable)
                AddAlarmTextToStringTable(WarnID, CNT, StringTable)
                ' Counter 41 gives Floor(40 / 8) = 5 and bit 0, so its alarm bit is DBX559.0 and
                ' its second bit DBX599.0.
                Dim DBX As Integer = CInt(Math.Floor((CNT.No - 1) / 8) + 554)
                Dim DBB As Integer = (CNT.No - 1) Mod 8
                AddAlarmVariableToVaribaleTable(AlarmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
                DBX = CInt(Math.Floor((CNT.No - 1) / 8) + 594)
                DBB = (CNT.No - 1) Mod 8
                AddAlarmVariableToVaribaleTable(WarnID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next
        End Sub

        ''' <summary>
        ''' Messages: each module gets an alarm ID _GAl and an operator-message ID _OPMsg with the
        ''' same texts. Alarm bits start at byte 714 and operator-message bits at byte 746, each
        ''' block 32 bytes, or 256 messages, wide.
        ''' </summary>
        Private Sub GenerateMsgAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Messages")

            ' Message modules of the PLC numbered PlcNo, in the order returned by GetMessages.
            Dim Messages As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.Msg) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetMessages()


            For Each MSG In Messages
                Dim AlarmID As String = "PLCx" & PlcNo & "_Msg" & MSG.No.ToString.PadLeft(3, "0"c) & "_GAl"
                ' The operator-message ID uses the same number and texts as the alarm ID and
                ' differs only in the _OPMsg suffix.
                Dim MessageID As String = "PLCx" & PlcNo & "_Msg" & MSG.No.ToString.PadLeft(3, "0"c) & "_OPMsg"
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_MsgxxxX_GAl
                    AlarmID = "PLCx" & PlcNo & "_Msg" & MSG.No.ToString.PadLeft(4, "0"c) & "_GAl"
                    MessageID = "PLCx" & PlcNo & "_Msg" & MSG.No.ToString.PadLeft(4, "0"c) & "_OPMsg"
                End If
                ' Two text rows per message, both filled from the same TEXT_0 to TEXT_2 values.
                AddAlarmTextToStringTable(AlarmID, MSG, StringTable)
                AddAlarmTextToStringTable(MessageID, MSG, StringTable)
                ' Message 256 gives Floor(255 / 8) = 31 and bit 7, so DBX745.7, the last bit
                ' before the operator-message block. Message 257 would reach DBX746.0.
                Dim DBX As Integer = CInt(Math.Floor((MSG.No - 1) / 8) + 714)
                Dim DBB As Integer = (MSG.No - 1) Mod 8
                AddAlarmVariableToVaribaleTable(AlarmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
                DBX = CInt(Math.Floor((MSG.No - 1) / 8) + 746)
                DBB = (MSG.No - 1) Mod 8
                ' The operator-message tag is marked "Message" in the last column, while the alarm
                ' tag above is marked "Alarm".
                AddMessageVariableToVaribaleTable(MessageID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next

        End Sub

        ''' <summary>
        ''' Units: each unit gets a _GAl ID for a watchdog alarm tag and an _OPMsg ID for an
        ''' operator request tag. Text rows are added directly from the unit's Data. Tag bits start
        ''' at byte 778 and at byte 798.
        ''' </summary>
        Private Sub GenerateUnitAlarms(ByVal StringTable As DataTable, ByVal VarTable As DataTable)
            LogInfo("Generating Messages")

            ' GetUnits returns BatchConfiguration.Unit objects rather than control modules, so
            ' AddAlarmTextToStringTable, which expects a control module, is not called for them.
            Dim Units As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo).GetUnits()


            For Each U In Units
                'Tag Sample: PLCx1_Unit001_GAl 
                'Per Unit there is a MessageI/OAlarm (MesAlm) and an Operator Message (OpMsg)
                Dim MesAlmID As String = "PLCx" & PlcNo & "_Unit" & U.No.ToString.PadLeft(3, "0"c) & "_GAl"
                ' Operator-message ID of the unit, with the same number and texts as the _GAl ID.
                Dim OpMsgID As String = "PLCx" & PlcNo & "_Unit" & U.No.ToString.PadLeft(3, "0"c) & "_OPMsg"

                ' The four-digit scheme applies to unit IDs in the same way as to control modules,
                ' for both IDs together.
                If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                    'Alarm Tag: PLCx1_UnitxxxX_GAl
                    MesAlmID = "PLCx" & PlcNo & "_Unit" & U.No.ToString.PadLeft(4, "0"c) & "_GAl"
                    OpMsgID = "PLCx" & PlcNo & "_Unit" & U.No.ToString.PadLeft(4, "0"c) & "_OPMsg"
                End If

                'General Text Format:
                'Symbol: text
                StringTable.Rows.Add(
                        MesAlmID,
                        U.Symbol & ": " & U.Data("TEXT_0"),
                        U.Symbol & ": " & U.Data("TEXT_1"),
                        U.Symbol & ": " & U.Data("TEXT_2")
                     )

                ' The second text row for the unit repeats the "Symbol: text" values of the _GAl
                ' row just above, under the _OPMsg ID.
                StringTable.Rows.Add(
                        OpMsgID,
                        U.Symbol & ": " & U.Data("TEXT_0"),
                        U.Symbol & ": " & U.Data("TEXT_1"),
                        U.Symbol & ": " & U.Data("TEXT_2")
                     )
                ' Unit 12 gives Floor(11 / 8) = 1 and bit 3, so the watchdog tag reads DBX779.3.
                ' The block covers bytes 778 to 797, which is 20 bytes, so units 1 to 160 fit
                ' before byte 798.
                Dim DBX As Integer = CInt(Math.Floor((U.No - 1) / 8) + 778)
                Dim DBB As Integer = (U.No - 1) Mod 8
                ' The unit's _GAl tag is marked "WatchDogAlarm" in the last column rather than
                ' "Alarm".
                AddWatchDogAlarmVariableToVaribaleTable(MesAlmID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
                ' The operator-request bits start at byte 798, the highest block this generator
                ' uses in DB2. Unit 12 gives DBX799.3.
                DBX = CInt(Math.Floor((U.No - 1) / 8) + 798)
                DBB = (U.No - 1) Mod 8
                ' The tag is marked "OperatorRequest" in the last column.
                AddOperatorRequestVariableToVaribaleTable(OpMsgID, $"[DRV]S7 TCP.Sta=PLCx{PlcNo}|Addr=DB2.DBX{DBX}.{DBB}", VarTable)
            Next

        End Sub

        ''' <summary>
        ''' Raises the given exception again for the caller, without logging or wrapping it.
        ''' </summary>
        Private Sub HandleError(ex As Exception)
            Throw ex
        End Sub

#End Region

    End Class
End Namespace
