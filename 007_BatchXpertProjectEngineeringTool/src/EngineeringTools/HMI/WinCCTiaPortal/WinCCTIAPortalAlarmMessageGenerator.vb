' Builds one Excel workbook per language for a PLC's alarms and another for its warnings. Each
' workbook has a single discrete-alarm sheet with a fixed header row. ExecuteTask drives the
' per-culture builders. Each builder calls one generator per selected control-module type, and
' each generator queries the batch configuration database and appends one row per module through
' ApendRow. A row's ID comes from a settings offset plus the module number. Its trigger bit comes
' from ModuleNumberToAbsoluteBitNumber. Its text comes from LanguageText, which picks the TEXT_n
' column matching the language.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC.TwinCAT3
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.WinCCTiaPortal
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Localization
Imports OfficeOpenXml

Namespace EngineeringTools.HMI.WinCCTiaPortal
''' <summary>
''' Export task that turns database module definitions into alarm and warning spreadsheets. The base
''' class supplies OutputPath, the progress counters and logging.
''' </summary>
Public Class WinCCTIAPortalAlarmMessageGenerator
    Inherits EngineeringToolTaskBase

#Region "Properties"
    ''' <summary>
    ''' Selects which PLC's modules are queried and appears in every output file name, for example
    ''' PLC1_Alarms_de-DE.xlsx when PlcNo is 1.
    ''' </summary>
    Public Property PlcNo As Integer = 1
    ''' <summary>
    ''' The reference is read-only but the list is not, so callers add module types before running
    ''' the task. If the list is empty, each workbook gets only its header row.
    ''' </summary>
    Public ReadOnly Property ModulesToExport As New List(Of EnumControlModules)
    ''' <summary>
    ''' Both settings objects are read from the application singleton when the instance is created,
    ''' so later replacement of the singleton's objects is not seen by an existing task.
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
    Private ReadOnly Property AlarmSettings As AlarmMessageSettings = ApplicationSettings.Instance.AlarmMessageSettings
#End Region

    ''' <summary>
    ''' Writes six files: alarms then warnings, each in German, English and French order. Progress
    ''' is raised before each step, so it reads 6 of 6 while the last warning file is still being
    ''' built.
    ''' </summary>
    Public Overrides Sub ExecuteTask()
        ' Six matches the six Generate calls below. Adding or removing a language means changing
        ' this total too.
        ProgressTotal = 6
        Progress = 0
        'Alarms
        Progress += 1
        ' Settings.BX_Text_0/1/2 supply the cultures used in headers and file names. The enum
        ' value decides which TEXT_n column LanguageText reads.
        GenerateAlarmListsForCulture(Settings.BX_Text_0, EnumLanguageID.German)
        Progress += 1
        GenerateAlarmListsForCulture(Settings.BX_Text_1, EnumLanguageID.English)
        Progress += 1
        GenerateAlarmListsForCulture(Settings.BX_Text_2, EnumLanguageID.French)

        'Warnings
        Progress += 1
        GenerateWarningListsForCulture(Settings.BX_Text_0, EnumLanguageID.German)
        Progress += 1
        GenerateWarningListsForCulture(Settings.BX_Text_1, EnumLanguageID.English)
        Progress += 1
        GenerateWarningListsForCulture(Settings.BX_Text_2, EnumLanguageID.French)
    End Sub
#Region "Alarm List"
    ''' <summary>
    ''' Builds and saves one alarm workbook for a single language. The whole package lives inside
    ''' the Using block, so it is disposed after SaveAs or if any query or save throws.
    ''' </summary>
    Private Sub GenerateAlarmListsForCulture(culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        LogInfo("Starting Generation for culture '" & culture.Name & "'", "Alarms")
        Using Excelport As New OfficeOpenXml.ExcelPackage
        ' Alarms and warnings both use a sheet named "DiscreteAlarms". Only the class and trigger
        ' tag columns tell them apart.
        Dim table As ExcelWorksheet = Excelport.Workbook.Worksheets.Add("DiscreteAlarms")
        ' The header must be written first. The generators read table.Dimension.End.Row to name
        ' each alarm, and Dimension is Nothing on an empty sheet. The fourteen headings line up
        ' with the fourteen values every generator passes per row.
        ApendRow(table, {
            "ID",
            "Name",
            "Alarm text [" & culture.Name & "], Alarm text",
            "FieldInfo [Alarm text]",
            "Class",
            "Trigger tag",
            "Trigger bit",
            "Acknowledgement tag",
            "Acknowledgement bit",
            "PLC acknowledgement tag",
            "PLC acknowledgement bit",
            "Group",
            "Report",
            "Info text [" & culture.Name & "], Info text"
        })

        ' Module types are appended in this fixed order, so row order and the running
        ' Discrete_alarm_ numbers depend on it. Acts and DIns appear only in the alarm list.
        If ModulesToExport.Contains(EnumControlModules.Acts) Then
            GenerateALActs(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.DIns) Then
            GenerateALDIns(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.AIns) Then
            GenerateALAIns(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.PID) Then
            GenerateALPID(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.Cnt) Then
            GenerateALCnt(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.Msg) Then
            GenerateALMsg(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.Unit) Then
            GenerateALUnit(table, culture, bXlang)
        End If


        ' With PlcNo 2 and a culture named en-US, the file is OutputPath\PLC2_Alarms_en-US.xlsx.
        Dim path As String = $"{OutputPath}\PLC{PlcNo}_Alarms_{culture.Name}.xlsx"
        Dim aFile As New IO.FileInfo(path)

        If Not aFile.Directory.Exists Then
            aFile.Directory.Create()
        End If

        ' An existing alarm file of the same name is deleted before saving.
        If aFile.Exists Then
            aFile.Delete()
        End If

        ' Writes the package to disk. An error here, such as the file being open elsewhere,
        ' propagates out of ExecuteTask and the remaining languages are not generated.
        Excelport.SaveAs(aFile)

        LogInfo("Saved File to Disk for culture '" & culture.Name & " at: " & path)
        End Using

    End Sub
    ''' <summary>
    ''' Appends one alarm row per actuator of the PLC. The ID is OffsetActAlarms plus the actuator's
    ''' NO, so an offset of 1000 and NO 5 give ID 1005.
    ''' </summary>
    Private Sub GenerateALActs(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetActuators(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        ' Fill opens and closes the command's connection itself when it is not already open. Each
        ' generator runs its query again for every language.
        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ' The name uses the last filled row before this row is added. The first data row goes
            ' to row 2 but is named Discrete_alarm_1, and numbering continues across module types
            ' within the same workbook.
            ApendRow(table, {
                AlarmSettings.OffsetActAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockAct",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
                    })
        Next

    End Sub
    ''' <summary>
    ''' Same row layout as the actuator generator, but for digital inputs, using OffsetDInAlarms and
    ''' trigger tag Message\MsgBlockDIn.
    ''' </summary>
    Private Sub GenerateALDIns(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetDigitalInputs(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetDInAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockDIn",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
                    })
        Next

    End Sub
    ''' <summary>
    ''' Analog-input alarms use OffsetAInAlarms and Message\MsgBlockAInAlarm. The matching warnings
    ''' come from GenerateWarAIns, which uses a separate offset and tag.
    ''' </summary>
    Private Sub GenerateALAIns(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetAnalogInputs(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetAInAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockAInAlarm",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
                    })
        Next


    End Sub
    ''' <summary>
    ''' Regulator rows from GetRegulators, offset by OffsetPidAlarms and triggered from
    ''' Message\MsgBlockPIDAlarm.
    ''' </summary>
    Private Sub GenerateALPID(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetRegulators(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetPidAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockPIDAlarm",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next

    End Sub
    ''' <summary>
    ''' Counter rows from GetCounters, offset by OffsetCntAlarms and triggered from
    ''' Message\MsgBlockCntAlarm.
    ''' </summary>
    Private Sub GenerateALCnt(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetCounters(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetCntAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockCntAlarm",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next
    End Sub
    ''' <summary>
    ''' Message rows from GetMessages, offset by OffsetMsgAlarms. These use class "Alarm", while the
    ''' warning version uses "OperatorMessage".
    ''' </summary>
    Private Sub GenerateALMsg(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetMessages(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetMsgAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockMsgAlarm",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next

    End Sub
    ''' <summary>
    ''' Unit rows from GetUnits, offset by OffsetUnitAlarms and triggered from
    ''' Message\MsgBlockUnitAlarm.
    ''' </summary>
    Private Sub GenerateALUnit(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetUnits(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetUnitAlarms + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Alarm",
                "Message\MsgBlockUnitAlarm",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next

    End Sub
#End Region

#Region "Warning List"
    ''' <summary>
    ''' Runs the three warning exports in the same language order as ExecuteTask, but without
    ''' touching Progress.
    ''' </summary>
    Private Sub GenerateWarningLists()
        GenerateWarningListsForCulture(Settings.BX_Text_0, EnumLanguageID.German)
        GenerateWarningListsForCulture(Settings.BX_Text_1, EnumLanguageID.English)
        GenerateWarningListsForCulture(Settings.BX_Text_2, EnumLanguageID.French)
    End Sub

    ''' <summary>
    ''' Mirrors the alarm builder, but only for analog inputs, regulators, counters, messages and
    ''' units. Each type uses its own warning offset and trigger tag.
    ''' </summary>
    Private Sub GenerateWarningListsForCulture(culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        LogInfo("Starting Generation for culture '" & culture.Name & "'", "Warnings")
        Using Excelport As New OfficeOpenXml.ExcelPackage
        Dim table As ExcelWorksheet = Excelport.Workbook.Worksheets.Add("DiscreteAlarms")
        ApendRow(table, {
            "ID",
            "Name",
            "Alarm text [" & culture.Name & "], Alarm text",
            "FieldInfo [Alarm text]",
            "Class",
            "Trigger tag",
            "Trigger bit",
            "Acknowledgement tag",
            "Acknowledgement bit",
            "PLC acknowledgement tag",
            "PLC acknowledgement bit",
            "Group",
            "Report",
            "Info text [" & culture.Name & "], Info text"
        })

        If ModulesToExport.Contains(EnumControlModules.AIns) Then
            GenerateWarAIns(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.PID) Then
            GenerateWarPID(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.Cnt) Then
            GenerateWarCnt(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.Msg) Then
            GenerateWarMsg(table, culture, bXlang)
        End If

        If ModulesToExport.Contains(EnumControlModules.Unit) Then
            GenerateWarUnit(table, culture, bXlang)
        End If


        ' With PlcNo 1 and culture fr-FR, the file is OutputPath\PLC1_Warnings_fr-FR.xlsx.
        Dim path As String = $"{OutputPath}\PLC{PlcNo}_Warnings_{culture.Name}.xlsx"
        Dim aFile As New IO.FileInfo(path)

        If Not aFile.Directory.Exists Then
            aFile.Directory.Create()
        End If

        ' Unlike the alarm builder, no existing file is deleted beforehand. SaveAs is called
        ' directly on the target.
        Excelport.SaveAs(aFile)

        LogInfo("Saved File to Disk for culture '" & culture.Name & " at: " & path)
        End Using

    End Sub
    ''' <summary>
    ''' Analog-input warnings share the module numbers of the alarm rows. Only OffsetAInWarning, the
    ''' "Warning" class and the MsgBlockAInWarning tag differ, so IDs stay distinct only if the
    ''' offsets keep the ranges apart.
    ''' </summary>
    Private Sub GenerateWarAIns(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetAnalogInputs(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetAInWarning + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Warning",
                "Message\MsgBlockAInWarning",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
                    })
        Next


    End Sub
    ''' <summary>
    ''' Regulator warnings, offset by OffsetPidWarning and triggered from
    ''' Message\MsgBlockPIDWarning.
    ''' </summary>
    Private Sub GenerateWarPID(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetRegulators(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetPidWarning + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Warning",
                "Message\MsgBlockPIDWarning",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next

    End Sub
    ''' <summary>
    ''' Counter warnings, offset by OffsetCntWarning and triggered from Message\MsgBlockCntWarning.
    ''' </summary>
    Private Sub GenerateWarCnt(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetCounters(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetCntWarning + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Warning",
                "Message\MsgBlockCntWarning",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next
    End Sub
    ''' <summary>
    ''' Messages in the warning list are classed "OperatorMessage" and triggered from
    ''' Message\MsgBlockMsgOpReq instead of a warning block.
    ''' </summary>
    Private Sub GenerateWarMsg(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetMessages(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetMsgWarning + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "OperatorMessage",
                "Message\MsgBlockMsgOpReq",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next

    End Sub
    ''' <summary>
    ''' Unit warnings, offset by OffsetUnitWarning and triggered from Message\MsgBlockUnitWarning.
    ''' </summary>
    Private Sub GenerateWarUnit(table As OfficeOpenXml.ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
        Dim cmd As New SqlClient.SqlCommand(DatabaseQuerys.GetUnits(PlcNo), Settings.BatchConfigConnection)
        Dim adapter As New SqlClient.SqlDataAdapter(cmd)
        Dim dtData As New DataTable

        adapter.Fill(dtData)
        For Each rDataRow As DataRow In dtData.Rows
            ApendRow(table, {
                AlarmSettings.OffsetUnitWarning + rDataRow("NO"),
                "Discrete_alarm_" & table.Dimension.End.Row,
                LanguageText(rDataRow, bXlang),
                "",
                "Warning",
                "Message\MsgBlockUnitWarning",
                ModuleNumberToAbsoluteBitNumber(rDataRow("NO")),
                "<No value>",
                0,
                "<No value>",
                0,
                "<No value>",
                "False",
                "<No value>"
            })
        Next

    End Sub
#End Region

    ''' <summary>
    ''' Maps a 1-based module number to a bit index with the two bytes of each 16-bit word swapped.
    ''' NO 1 gives 8, NO 9 gives 0, and NO 17 gives 24. Module number 0 yields -9.
    ''' </summary>
    Private Function ModuleNumberToAbsoluteBitNumber(ModuleNumber As Integer) As Integer
        ' Shifts to a 0-based index so module 1 lands on bit 0 of the first word before the swap.
        ModuleNumber -= 1

        ' Selects the 16-bit word; tmp * 16 below restores that word's base bit.
        Dim tmp = CInt(Math.Floor(ModuleNumber / 16))
        Dim d2 As Integer = ModuleNumber Mod 16
        ' Bits 0-7 move to 8-15 and bits 8-15 move to 0-7 within the same word.
        If d2 >= 8 Then
            d2 -= 8
        Else
            d2 += 8
        End If

        Return (tmp * 16) + d2
    End Function

    ''' <summary>
    ''' English reads TEXT_1 and French reads TEXT_2. German and any other value fall back to
    ''' TEXT_0. The function has no declared return type, so it returns whatever object the column
    ''' holds.
    ''' </summary>
    Private Function LanguageText(datarow As DataRow, langID As EnumLanguageID)
        Select Case langID
            Case EnumLanguageID.English
                Return datarow("TEXT_1")
            Case EnumLanguageID.French
                Return datarow("TEXT_2")
            Case Else
                Return datarow("TEXT_0")
        End Select
    End Function
    ''' <summary>
    ''' Writes the values into the first empty row below the sheet's used range, one value per
    ''' column starting at column 1. Every cell receives a string, so numeric IDs and bits are
    ''' stored as text.
    ''' </summary>
    Private Sub ApendRow(worksheet As OfficeOpenXml.ExcelWorksheet, Data() As String)
        Dim rowOffset As Integer
        ' A fresh sheet has no Dimension, so the first call writes row 1. Later calls go directly
        ' below the last used row.
        If worksheet.Dimension Is Nothing Then
            rowOffset = 1
        Else
            rowOffset = worksheet.Dimension.End.Row + 1
        End If
        Dim colOffset As Integer = 1

        For Each p_DataPoint As String In Data
            worksheet.Cells(rowOffset, colOffset).Value = p_DataPoint
            colOffset += 1
        Next

    End Sub

End Class
End Namespace
