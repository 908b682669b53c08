' Reads selected categories from a localization list file, backs up the configuration database to
' a dated file, then writes each row's translated texts into the matching configuration table.
' ExecuteTask runs these steps in order and advances the progress counter. UploadTextsToServer
' walks the categories and their rows and picks an update helper per category: one keys on the NO
' column, the other on the ID column. It tallies each row's success or failure per category in
' CategoryUploadStatistic, and ExecuteTask logs that tally as a summary. The Text0, Text1 and
' Text2 flags, together with null checks, decide which text columns each row overwrites.
Imports System.ComponentModel
Imports System.IO
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.SystemClasses
Imports SeldaRio.BatchXpert.Utils.UtilFunctions

Namespace EngineeringTools.Database
''' <summary>
''' A background task that imports texts, sharing the BatchConfig connection from the application
''' settings for every update it runs.
''' </summary>
Public Class LocalizationListImporter

    Inherits EngineeringToolTaskBase


    ''' <summary>
    ''' TEXT_0 should be imported
    ''' </summary>
    Public Property Text0 As Boolean = True

    ''' <summary>
    ''' TEXT_1 should be imported
    ''' </summary>
    Public Property Text1 As Boolean = True

    ''' <summary>
    ''' TEXT_2 should be imported
    ''' </summary>
    Public Property Text2 As Boolean = True

    ''' <summary>
    ''' The Path where The taglist is stored
    ''' </summary>
    Public Property TaglistFileName As String

    ''' <summary>
    ''' what taglist categories should be imported
    ''' </summary>
    Public ReadOnly Property CategoriesToImport As New List(Of LocalizationList.LocalizationCategories)


    ''' <summary>
    ''' Settings to use
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
    ''' <summary>
    ''' Cancellation is only observed through ShouldAbort, which UploadTextsToServer checks once per
    ''' category.
    ''' </summary>
    Public Sub New()
        WorkerSupportsCancellation = True ' Support cancellation
    End Sub

    Public Overrides Sub ExecuteTask()
        Progress = 0
        ' TaglistFileName must be set before the task runs, because the list file is opened from
        ' it here.
        Dim LocalizationList As New LocalizationList(TaglistFileName)

        LogInfo("Reading Localization List")
        Dim data = LocalizationList.ReadCategories(CategoriesToImport)
        ' With three categories read, ProgressTotal becomes 4 here and 5 after the export step is
        ' added. Progress reaches 1 after reading, 2 after the backup, and 5 once every category
        ' is processed.
        ProgressTotal = data.Keys.Count() + 1 'all categories + creating Backup

        Progress += 1

        ProgressTotal += 1 'Exporting texts to server
        '1. backup current database
        Dim backupFileName = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath & "BatchConfig " & Now.ToString("dd_MM_yyyy") & ".bak"

        ' The backup would fail if the folder were missing, so it is created first. The name
        ' carries only the day, so two runs on the same day target the same file.
        If Not FileIO.FileSystem.DirectoryExists(FileIO.FileSystem.GetParentPath(backupFileName)) Then FileIO.FileSystem.CreateDirectory(FileIO.FileSystem.GetParentPath(backupFileName))
        ' The backup runs before any update, and this step has no Try around it. If it throws, the
        ' task ends before any text is written.
        SeldaRio.SQL.SQLTools.BackupDatabaseToFile(Settings.BatchConfigConnectionString, backupFileName)

        LogInfo("Created Backup at: " & backupFileName)
        Progress += 1


        '2. Exporting texts to server:
        LogInfo("Exporting Texts to Server")
        ' A category appears in the statistics only if at least one of its rows was attempted.
        ' Categories without rows, or skipped by an abort, get no summary line.
        Dim stats = UploadTextsToServer(data)

        For Each Cat In stats.Keys
            Dim Message As String = String.Format("{0} Texts of type {1} where exported to the server", stats(Cat).UploadedModules, Cat.ToString)

            LogInfo(Message, "Summary")
            ' An error entry is written only for categories where at least one row failed;
            ' successes are always logged as info.
            If stats(Cat).FailedModules > 0 Then
                Message = String.Format("{0} Texts of type {1} failed to exported to the server", stats(Cat).FailedModules, Cat.ToString)
                LogError(Message, "Summary")
            End If
        Next


    End Sub


    ''' <summary>
    ''' Returns per-category counts of rows written and rows that threw. The shared connection is
    ''' opened if it is closed and is left open afterwards.
    ''' </summary>
    Private Function UploadTextsToServer(Categories As Dictionary(Of LocalizationList.LocalizationCategories, DataTable)) As Dictionary(Of LocalizationList.LocalizationCategories, CategoryUploadStatistic)
        Dim stats As New Dictionary(Of LocalizationList.LocalizationCategories, CategoryUploadStatistic)

        If Settings.BatchConfigConnection.State = ConnectionState.Closed Then Settings.BatchConfigConnection.Open()

        For Each Catgory In Categories.Keys
            ' Progress is advanced before the abort check, so a category skipped by cancellation
            ' still moves the counter.
            Progress += 1

            ' The abort is checked only between categories, so a category already started runs
            ' through all its rows. Counts gathered so far are still returned.
            If ShouldAbort("Uploading") Then Exit For

            Dim data = Categories(Catgory)

            For Each Row As DataRow In data.Rows
                Try
                    SanitizeTexts(Row, Catgory)
                    ' Areas and Classes tables are matched on their NO column; Enumerations,
                    ' Parameters, Phases and Properties are matched on ID.
                    If Catgory = LocalizationList.LocalizationCategories.Areas Then
                        UploadTextsWithPKasNO(Row, Catgory, Settings.BatchConfigConnection)
                    ElseIf Catgory = LocalizationList.LocalizationCategories.Classes Then
                        UploadTextsWithPKasNO(Row, Catgory, Settings.BatchConfigConnection)
                    ElseIf Catgory = LocalizationList.LocalizationCategories.Enumerations Then
                        UploadTextsWithPKasID(Row, Catgory, Settings.BatchConfigConnection)
                    ElseIf Catgory = LocalizationList.LocalizationCategories.Parameters Then
                        UploadTextsWithPKasID(Row, Catgory, Settings.BatchConfigConnection)
                    ElseIf Catgory = LocalizationList.LocalizationCategories.Phases Then
                        UploadTextsWithPKasID(Row, Catgory, Settings.BatchConfigConnection)
                    ElseIf Catgory = LocalizationList.LocalizationCategories.Properties Then
                        UploadTextsWithPKasID(Row, Catgory, Settings.BatchConfigConnection)
                    Else
                        ' This throw sits inside the Try, so an unsupported category marks each of
                        ' its rows as failed instead of stopping the import.
                        Throw New ArgumentException("this Module type is not supported")
                    End If

                    ' Statistic entries are created on first use, so only categories that
                    ' processed rows get an entry.
                    If Not stats.ContainsKey(Catgory) Then stats.Add(Catgory, New CategoryUploadStatistic)
                    stats(Catgory).UploadedModules += 1
                Catch ex As Exception

                    LogError(ex, "Import of " & Catgory.ToString & " " & Row("TEXT_0"))
                    If Not stats.ContainsKey(Catgory) Then stats.Add(Catgory, New CategoryUploadStatistic)
                    stats(Catgory).FailedModules += 1
                End Try
            Next

        Next

        Return stats

    End Function

    ''' <summary>
    ''' Runs up to three separate UPDATE statements, one for each enabled text column whose value is
    ''' not DBNull, with NO matched to the row's id. The statements run one after another without a
    ''' transaction. If a later one throws, earlier columns stay written while the caller counts the
    ''' row as failed. A row matching no record raises no error and counts as uploaded.
    ''' </summary>
    Private Sub UploadTextsWithPKasNO(ByVal DataRow As DataRow, ByVal ModuleType As EnumControlModules, Sql As SqlClient.SqlConnection)
        Dim Query As String
        ' A DBNull cell leaves the existing database text untouched rather than clearing it.
        If Text0 AndAlso Not IsDBNull(DataRow("TEXT_0")) Then
            Query = "UPDATE {0} SET TEXT_0=@TEXT_0 WHERE NO=@NO"
            Dim cmd As New SqlClient.SqlCommand(String.Format(Query, GetDataBaseTableName(ModuleType)), Sql)

            cmd.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("id")
            cmd.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")

            cmd.ExecuteNonQuery()
        End If
        If Text1 AndAlso Not IsDBNull(DataRow("TEXT_1")) Then
            Query = "UPDATE {0} SET TEXT_1=@TEXT_1 WHERE NO=@NO"
            Dim cmd As New SqlClient.SqlCommand(String.Format(Query, GetDataBaseTableName(ModuleType)), Sql)

            cmd.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("id")
            cmd.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")

            cmd.ExecuteNonQuery()
        End If

        If Text2 AndAlso Not IsDBNull(DataRow("TEXT_2")) Then
            Query = "UPDATE {0} SET TEXT_2=@TEXT_2 WHERE NO=@NO"
            Dim cmd As New SqlClient.SqlCommand(String.Format(Query, GetDataBaseTableName(ModuleType)), Sql)

            cmd.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("id")
            cmd.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")

            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as UploadTextsWithPKasNO, but matches the row's id against the table's ID
    ''' column.
    ''' </summary>
    Private Sub UploadTextsWithPKasID(ByVal DataRow As DataRow, ByVal ModuleType As EnumControlModules, Sql As SqlClient.SqlConnection)
        Dim Query As String
        If Text0 AndAlso Not IsDBNull(DataRow("TEXT_0")) Then
            Query = "UPDATE {0} SET TEXT_0=@TEXT_0 WHERE ID=@NO"
            Dim cmd As New SqlClient.SqlCommand(String.Format(Query, GetDataBaseTableName(ModuleType)), Sql)

            cmd.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("id")
            cmd.Parameters.Add("@TEXT_0", SqlDbType.NVarChar).Value = DataRow("TEXT_0")

            cmd.ExecuteNonQuery()

        End If
        If Text1 AndAlso Not IsDBNull(DataRow("TEXT_1")) Then
            Query = "UPDATE {0} SET TEXT_1=@TEXT_1 WHERE ID=@NO"
            Dim cmd As New SqlClient.SqlCommand(String.Format(Query, GetDataBaseTableName(ModuleType)), Sql)

            cmd.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("id")
            cmd.Parameters.Add("@TEXT_1", SqlDbType.NVarChar).Value = DataRow("TEXT_1")

            cmd.ExecuteNonQuery()


        End If
        If Text2 AndAlso Not IsDBNull(DataRow("TEXT_2")) Then
            Query = "UPDATE {0} SET TEXT_2=@TEXT_2 WHERE ID=@NO"
            Dim cmd As New SqlClient.SqlCommand(String.Format(Query, GetDataBaseTableName(ModuleType)), Sql)

            cmd.Parameters.Add("@No", SqlDbType.Int).Value = DataRow("id")
            cmd.Parameters.Add("@TEXT_2", SqlDbType.NVarChar).Value = DataRow("TEXT_2")

            cmd.ExecuteNonQuery()


        End If
    End Sub

    ''' <summary>
    ''' Maps each category to its configuration table name; the name is inserted into the UPDATE
    ''' text by String.Format.
    ''' </summary>
    Private Function GetDataBaseTableName(ByVal Category As LocalizationList.LocalizationCategories) As String
        Select Case Category
            Case LocalizationList.LocalizationCategories.Areas
                Return "BC_AREAS"
            Case LocalizationList.LocalizationCategories.Classes
                Return "BC_CLASSES"
            Case LocalizationList.LocalizationCategories.Parameters
                Return "BC_PARAMS"
            Case LocalizationList.LocalizationCategories.Phases
                Return "BC_PHASES"
            Case LocalizationList.LocalizationCategories.Properties
                Return "BC_PROPERTIES"
            Case LocalizationList.LocalizationCategories.Enumerations
                Return "BC_ENUMS"
            Case Else
                Return ""
        End Select
    End Function

    Private Sub SanitizeTexts(ByVal DataRow As DataRow, ByVal Category As LocalizationList.LocalizationCategories)
    End Sub

    Private Function IsDBNullOrEmpty(ByVal obj As Object) As Boolean
        If obj Is Nothing Then Return True
        If TypeOf (obj) Is DBNull Then Return True
        If obj.ToString = "" Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Per-category counters. UploadedModules counts rows whose updates finished without an
    ''' exception, and FailedModules counts rows that threw.
    ''' </summary>
    Private Class CategoryUploadStatistic
        Public Property UploadedModules As Integer = 0
        Public Property FailedModules As Integer = 0
    End Class
End Class
End Namespace
