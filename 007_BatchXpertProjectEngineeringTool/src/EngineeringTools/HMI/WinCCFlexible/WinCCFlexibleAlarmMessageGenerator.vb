' Builds a tab-delimited alarm-message list for one PLC from the configuration database and writes
' it to disk. ExecuteTask creates an 18-column table and, for each module kind selected in
' ModulesToExport, calls one generator that queries that kind's modules for PlcNo and appends one
' alarm row per module. Each row takes its message number from the kind's offset in the shared
' settings plus the module number, its trigger bit from ModuleNumberToAbsoluteBitNumber, and its
' three language columns from LanguageText. PlcNo and ModulesToExport must be set before
' ExecuteTask, because every query and the file name depend on them.
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports SeldaRio.Strings
Imports SeldaRio.BatchXpert.Localization

Namespace EngineeringTools.HMI.WinCCFlexible
Public Class WinCCFlexibleAlarmMessageGenerator
    Inherits EngineeringToolTaskBase

    ''' <summary>
    ''' Defaults to 1 and is used both as the query filter and in the output file name, so PlcNo 3
    ''' yields "PLC3_AlarmLists.csv".
    ''' </summary>
    Private _PlcNo As Integer = 1
    Private _ModulesToExport As New List(Of EnumControlModules)
    ''' <summary>
    ''' Holds the settings object that the application instance has when this generator is
    ''' constructed, so every message-number offset below is read from that one object.
    ''' </summary>
    Private _Settings As WinCCFlexibleAlarmMessageSettings = ApplicationSettings.Instance.WinCCFlexibleSettings

#Region "Public Properties"

    Public Property PlcNo() As Integer
        Get
            Return _PlcNo
        End Get
        Set(ByVal value As Integer)
            _PlcNo = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so callers fill this list in place. Its order and any duplicates do not matter,
    ''' because ExecuteTask only checks Contains in its own fixed order.
    ''' </summary>
    Public ReadOnly Property ModulesToExport() As List(Of EnumControlModules)
        Get
            Return Me._ModulesToExport
        End Get
    End Property

#End Region

#Region "Private Properties"

    Private ReadOnly Property Settings() As WinCCFlexibleAlarmMessageSettings
        Get
            Return Me._Settings
        End Get
    End Property

#End Region

#Region "Exexute Task"

    ''' <summary>
    ''' The whole table is built in memory first, so an exception from any database query leaves the
    ''' output file untouched.
    ''' </summary>
    Public Overrides Sub ExecuteTask()

        Dim alarmMessageDataTable As New DataTable

        With alarmMessageDataTable
            ' The generators add rows by position with exactly 18 values, so adding, removing or
            ' reordering a column here means changing every Rows.Add call to match.
            .Columns.Add("MessageType")
            .Columns.Add("MessageNumber")
            .Columns.Add("MessageClass")
            .Columns.Add("Trigger Variable")
            .Columns.Add("BitNumber Tribber Variable")
            .Columns.Add("Ack Varible read")
            .Columns.Add("BitNumber Ack Varible Reatd")
            .Columns.Add("Ack Varible write")
            .Columns.Add("BitNumber Ack Varible write")
            .Columns.Add("MessageGroup")
            .Columns.Add("Protocoling")
            .Columns.Add("Language 1")
            .Columns.Add("Language 2")
            .Columns.Add("Language 3")
            .Columns.Add("Fieldinfo")
            .Columns.Add("Help text 1")
            .Columns.Add("Help text 2")
            .Columns.Add("Help text 3")
        End With

        ' Progress is incremented before each of the six checks, whether or not that kind is
        ' selected, so it always ends at 6.
        ProgressTotal = 6

        Progress += 1
        ' This fixed sequence sets the row order in the file: actuators, digital inputs, analog
        ' inputs, regulators, counters, units.
        If ModulesToExport.Contains(EnumControlModules.ActuatorModule) Then
            GenerateALActs(alarmMessageDataTable)
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.DigitalInputModule) Then
            GenerateALDIns(alarmMessageDataTable)
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.AnalogInputModule) Then
            GenerateALAIns(alarmMessageDataTable)
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.RegulatorModule) Then
            GenerateALPID(alarmMessageDataTable)
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.CounterModule) Then
            GenerateALCnt(alarmMessageDataTable)
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.UnitModule) Then
            GenerateALUnit(alarmMessageDataTable)
        End If

        Dim csv As New CSVStringWriter
        With csv

            ' The fields are tab-separated even though the file is named .csv, and no header row
            ' is written.
            .Delimiter = vbTab
            .QuoteAllFields = True
            .IgnoreEmptyFields = True
            .WriteHeader = False

            ' For example, OutputPath "C:\Out" and PlcNo 2 give "C:\Out\PLC2_AlarmLists.csv".
            Dim FilePath As String = String.Format("{0}\PLC{1}_AlarmLists.csv", OutputPath, PlcNo)
            Dim fi As New IO.FileInfo(FilePath)
            ' Creates the target folder if it is missing, so that the write below can succeed on a
            ' fresh output path.
            If Not fi.Directory.Exists Then fi.Directory.Create()

            ' Passing False for append overwrites any earlier list for the same PLC instead of
            ' adding to it.
            FileIO.FileSystem.WriteAllText(FilePath, .ToString(alarmMessageDataTable), False)

            LogInfo("Saved File to Disk at: " & FilePath)

        End With

    End Sub

#End Region

#Region "Private Functions to generate the Module Data"

    Private Sub GenerateALActs(ByVal table As DataTable)

        ' Fill opens and closes its own connection from the connection string, and a query
        ' returning no rows simply adds nothing to the output.
        Dim da As New SqlDataAdapter(DatabaseQuerys.GetActuators(PlcNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim dtData As New DataTable

        da.Fill(dtData)

        For Each dataRow As DataRow In dtData.Rows
            ' With the default actuator offset of 0, module NO 5 gets message number 5 and trigger
            ' bit 12. Language 1 to 3 are filled with CN, UK and DE text in that order, and the
            ' acknowledge columns are left empty.
            table.Rows.Add(
                "D",
                Settings.BeginningMessagesActs + dataRow("NO"),
                "Alarm",
                "Message/MsgBlockAct",
                ModuleNumberToAbsoluteBitNumber(CInt(dataRow("NO"))),
                "",
                "",
                "",
                "",
                "",
                "0",
                LanguageText(dataRow, EnumLanguageID.CN),
                LanguageText(dataRow, EnumLanguageID.UK),
                LanguageText(dataRow, EnumLanguageID.DE),
                "",
                "",
                "",
                ""
            )
        Next

    End Sub

    ''' <summary>
    ''' Uses the same row layout as the actuators. With the default offset of 2000, module 1 gets
    ''' message 2001 and trigger bit 8, so more than 2000 actuators would collide with these
    ''' numbers.
    ''' </summary>
    Private Sub GenerateALDIns(ByVal table As DataTable)

        Dim da As New SqlDataAdapter(DatabaseQuerys.GetDigitalInputs(PlcNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim dtData As New DataTable

        da.Fill(dtData)

        For Each dataRow As DataRow In dtData.Rows
            table.Rows.Add(
                "D",
                Settings.BeginningMessagesDIn + dataRow("NO"),
                "Alarm",
                "Message/MsgBlockDIn",
                ModuleNumberToAbsoluteBitNumber(CInt(dataRow("NO"))),
                "",
                "",
                "",
                "",
                "",
                "0",
                LanguageText(dataRow, EnumLanguageID.CN),
                LanguageText(dataRow, EnumLanguageID.UK),
                LanguageText(dataRow, EnumLanguageID.DE),
                "",
                "",
                "",
                ""
            )
        Next

    End Sub

    ''' <summary>
    ''' Uses the default offset of 4000, which leaves room for 1000 analog inputs before message
    ''' numbers reach the counter range at 5000.
    ''' </summary>
    Private Sub GenerateALAIns(ByVal table As DataTable)

        Dim da As New SqlDataAdapter(DatabaseQuerys.GetAnalogInputs(PlcNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim dtData As New DataTable

        da.Fill(dtData)

        For Each dataRow As DataRow In dtData.Rows
            table.Rows.Add(
                "D",
                Settings.BeginningMessagesAIn + dataRow("NO"),
                "Alarm",
                "Message/MsgBlockAIn",
                ModuleNumberToAbsoluteBitNumber(CInt(dataRow("NO"))),
                "",
                "",
                "",
                "",
                "",
                "0",
                LanguageText(dataRow, EnumLanguageID.CN),
                LanguageText(dataRow, EnumLanguageID.UK),
                LanguageText(dataRow, EnumLanguageID.DE),
                "",
                "",
                "",
                ""
            )
        Next

    End Sub

    ''' <summary>
    ''' Uses the default offset of 6000 and the "Message/MsgBlockPID" trigger variable. This kind is
    ''' numbered after counters even though it is generated before them.
    ''' </summary>
    Private Sub GenerateALPID(ByVal table As DataTable)

        Dim da As New SqlDataAdapter(DatabaseQuerys.GetRegulators(PlcNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim dtData As New DataTable

        da.Fill(dtData)

        For Each dataRow As DataRow In dtData.Rows
            table.Rows.Add(
                "D",
                Settings.BeginningMessagesPID + dataRow("NO"),
                "Alarm",
                "Message/MsgBlockPID",
                ModuleNumberToAbsoluteBitNumber(CInt(dataRow("NO"))),
                "",
                "",
                "",
                "",
                "",
                "0",
                LanguageText(dataRow, EnumLanguageID.CN),
                LanguageText(dataRow, EnumLanguageID.UK),
                LanguageText(dataRow, EnumLanguageID.DE),
                "",
                "",
                "",
                ""
            )
        Next

    End Sub

    ''' <summary>
    ''' Uses the default offset of 5000. More than 1000 counters would overlap the regulator numbers
    ''' starting at 6000.
    ''' </summary>
    Private Sub GenerateALCnt(ByVal table As DataTable)

        Dim da As New SqlDataAdapter(DatabaseQuerys.GetCounters(PlcNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim dtData As New DataTable

        da.Fill(dtData)

        For Each dataRow As DataRow In dtData.Rows
            table.Rows.Add(
                "D",
                Settings.BeginningMessagesCnt + dataRow("NO"),
                "Alarm",
                "Message/MsgBlockCnt",
                ModuleNumberToAbsoluteBitNumber(CInt(dataRow("NO"))),
                "",
                "",
                "",
                "",
                "",
                "0",
                LanguageText(dataRow, EnumLanguageID.CN),
                LanguageText(dataRow, EnumLanguageID.UK),
                LanguageText(dataRow, EnumLanguageID.DE),
                "",
                "",
                "",
                ""
            )
        Next

    End Sub

    ''' <summary>
    ''' Uses the default offset of 7000 and the "Message/MsgBlockUnit" trigger variable.
    ''' </summary>
    Private Sub GenerateALUnit(ByVal table As DataTable)

        Dim da As New SqlDataAdapter(DatabaseQuerys.GetUnits(PlcNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim dtData As New DataTable

        da.Fill(dtData)

        For Each dataRow As DataRow In dtData.Rows
            table.Rows.Add(
                "D",
                Settings.BeginningMessagesUnit + dataRow("NO"),
                "Alarm",
                "Message/MsgBlockUnit",
                ModuleNumberToAbsoluteBitNumber(CInt(dataRow("NO"))),
                "",
                "",
                "",
                "",
                "",
                "0",
                LanguageText(dataRow, EnumLanguageID.CN),
                LanguageText(dataRow, EnumLanguageID.UK),
                LanguageText(dataRow, EnumLanguageID.DE),
                "",
                "",
                "",
                ""
            )
        Next
    End Sub

#End Region

#Region "Private Circumstance-depending methods"

    ''' <summary>
    ''' Maps a 1-based module number to a bit position with the two bytes of each 16-bit word
    ''' swapped. Module 1 gives 0 and then 8, module 9 gives 8 and then 0, and module 17 gives word
    ''' 1, bit 0, then 24. A module number of 0 gives -9.
    ''' </summary>
    Private Function ModuleNumberToAbsoluteBitNumber(ModuleNumber As Integer) As Integer

        ModuleNumber -= 1
        Dim WordIndex As Integer = Math.Floor(ModuleNumber / 16)
        Dim BitIndex As Integer = ModuleNumber Mod 16

        ' Bits 0 to 7 of the word move up by 8 and bits 8 to 15 move down by 8, so the word index
        ' itself is unchanged.
        If BitIndex >= 8 Then
            BitIndex -= 8
        Else
            BitIndex += 8
        End If

        Return (WordIndex * 16) + BitIndex

    End Function

    ''' <summary>
    ''' Returns "name=text", where the name comes from the configured text field. UK uses TEXT_1, DE
    ''' uses TEXT_2, and every other ID, including CN, uses TEXT_0. The function declares no return
    ''' type, so it returns Object.
    ''' </summary>
    Private Function LanguageText(ByVal datarow As DataRow, ByVal langID As EnumLanguageID)

        ' You can add more languages here via adding the text field as a column in the DB and reference it here.

        Select Case langID
            Case EnumLanguageID.UK
                Return ApplicationSettings.Instance.BasicSettings.BX_Text_1.Name & "=" & datarow("TEXT_1")
            Case EnumLanguageID.DE
                Return ApplicationSettings.Instance.BasicSettings.BX_Text_2.Name & "=" & datarow("TEXT_2")
            Case Else
                Return ApplicationSettings.Instance.BasicSettings.BX_Text_0.Name & "=" & datarow("TEXT_0")
        End Select

    End Function

    ''' <summary>
    ''' Applies the same language-to-field-name mapping as the DataRow overload, but to a text that
    ''' is passed in directly instead of a database column.
    ''' </summary>
    Private Function LanguageText(ByVal text As String, ByVal langID As EnumLanguageID)

        ' You can add more languages here via adding the text field as a column in the DB and reference it here.

        Select Case langID
            Case EnumLanguageID.UK
                Return ApplicationSettings.Instance.BasicSettings.BX_Text_1.Name & "=" & text
            Case EnumLanguageID.DE
                Return ApplicationSettings.Instance.BasicSettings.BX_Text_2.Name & "=" & text
            Case Else
                Return ApplicationSettings.Instance.BasicSettings.BX_Text_0.Name & "=" & text
        End Select

    End Function

#End Region

#Region "Error handling"

    Private Sub HandleError(ByVal ex As Exception)

        Throw ex

    End Sub

#End Region

End Class
End Namespace
