' Builds a spreadsheet of PLC tag rows for a TIA project from the batch configuration database and
' saves it as one xlsx file per PLC. ExecuteTask writes a header row first. Then, for each
' selected module kind, a Generate method queries that kind's records for PLCNo and appends one or
' two tag rows per record. Each row carries an absolute address built from the record's IO
' address. Records without a usable address are skipped, with a warning when parsing fails, and
' all rows go to one worksheet below the last used row.
Imports OfficeOpenXml
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports System.IO
Imports SeldaRio.BatchXpert.Forms
Imports System.Text.RegularExpressions

Namespace EngineeringTools.PLC.SimaticTIA1200
Public Class SimaticTIASymbolicGenerator
    Inherits EngineeringToolTaskBase

    ''' <summary>
    ''' Read once when the generator is created, so settings changed afterwards do not affect this
    ''' instance.
    ''' </summary>
    Private _Settings As SimaticTIASymbolicSettings = ApplicationSettings.Instance.SimaticTIA1200Settings.SymbolicSettings
    ''' <summary>
    ''' Deletes every character that is not a digit, a dot or a vertical bar; for example "Q 4.7"
    ''' becomes "4.7". Shared and compiled because it runs once per database row.
    ''' </summary>
    Private Shared StripChars As New Regex("[^\d|.]", RegexOptions.Compiled)
    Private ReadOnly Property Settings As SimaticTIASymbolicSettings
        Get
            Return _Settings
        End Get
    End Property

    Public Property PLCNo As Integer

    Public ReadOnly Property ModulesToGenerate As New List(Of EnumControlModules)()

    ''' <summary>
    ''' Returns Nothing for Nothing, and returns the input unchanged if the replace throws, so
    ''' callers must still handle empty or unparsable results.
    ''' </summary>
    Private Function SanitizeIOAdress(InAdress As String) As String
        Try
            If InAdress Is Nothing Then
                Return Nothing
            End If
            Return StripChars.Replace(InAdress, "")
        Catch ex As Exception
            Return InAdress
        End Try
    End Function

    ''' <summary>
    ''' Writes Data into the first empty row below the used range, one value per column starting at
    ''' column 1. An empty sheet has no Dimension, so the first call lands on row 1.
    ''' </summary>
    Private Sub ApendRow(worksheet As ExcelWorksheet, Data() As String)

        Dim Row As Integer
        If worksheet.Dimension Is Nothing Then
            Row = 1
        Else
            Row = worksheet.Dimension.End.Row + 1
        End If
        Dim Column As Integer = 1
        For Each cell In Data
            worksheet.Cells(Row, Column).Value = cell
            Column += 1
        Next
    End Sub

    Public Overrides Sub ExecuteTask()
        Dim out_file As New ExcelPackage

        ' Only Act, DI, AI and PID produce rows and progress steps; any other entries in
        ' ModulesToGenerate are ignored.
        ProgressTotal = ModulesToGenerate.Count + 1

        Dim Table As ExcelWorksheet = out_file.Workbook.Worksheets.Add("PLC Tags")

        ' The header row must be written first so that ApendRow places the tag rows from row 2 on.
        ApendRow(Table, {"Name", "Path", "Data Type", "Logical Address", "Comment", "Hmi Visible", "Hmi Accessible"})

        ' Sections are always written in the order Act, DI, AI, PID, whatever the order of
        ' ModulesToGenerate.
        If ModulesToGenerate.Contains(EnumControlModules.Act) Then
            GenerateActs(Table)
            Progress += 1
        End If

        If ModulesToGenerate.Contains(EnumControlModules.DI) Then
            GenerateDIns(Table)
            Progress += 1
        End If


        If ModulesToGenerate.Contains(EnumControlModules.AI) Then
            GenerateAIns(Table)
            Progress += 1
        End If


        If ModulesToGenerate.Contains(EnumControlModules.PID) Then
            GeneratePID(Table)
            Progress += 1
        End If

        ' OutputPath is concatenated as is, so it has to end with a path separator; PLCNo 3 gives
        ' "PLC3 Symbolic.xlsx".
        Dim FilePath As String = OutputPath & $"PLC{PLCNo} Symbolic.xlsx"
        Dim FileIN As FileInfo = New FileInfo(FilePath)
        ' Creating the folder first keeps SaveAs from failing on a new output path.
        If Not FileIN.Directory.Exists Then
            FileIN.Directory.Create()
        End If
        out_file.SaveAs(FileIN)
        LogInfo("Saved File to Disk at:  " & FilePath)

    End Sub

    Private Sub GenerateActs(table As ExcelWorksheet)
        LogInfo("Generating Actuators")
        ' The query text comes from DatabaseQuerys for this PLC and runs on the batch
        ' configuration connection.
        Dim SQLCmd As New SqlCommand(DatabaseQuerys.GetActuators(PLCNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim da As New SqlDataAdapter(SQLCmd)
        Dim DT As New DataTable
        da.Fill(DT)


        For Each dataRow As DataRow In DT.Rows
            Dim A As Integer
            Dim B As Integer
            ' A missing column, or a non-string value such as DBNull, skips the row without a
            ' warning.
            If dataRow.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf dataRow("IO_ADRESS") Is String Then
                Try
                    Dim IO = SanitizeIOAdress(dataRow("IO_ADRESS"))
                    If String.IsNullOrWhiteSpace(IO) Then
                        Continue For
                    End If
                    ' IO has the form byte.bit, so "4.7" gives A = 4 and B = 7. A value without a
                    ' dot throws on index 1, and a non-numeric part fails the Integer conversion;
                    ' both cases go to the warning below.
                    A = Split(IO, ".")(0)
                    B = Split(IO, ".")(1)
                Catch ex As Exception
                    LogWarning($"Invalid IO Address for Actuator {dataRow("NO").ToString}")
                    Continue For
                End Try
            Else
                ' A NULL address gives no tag, like an empty one.
                Continue For
            End If
            ' The output tag uses the %A prefix, the German mnemonic for an output, so "4.7"
            ' becomes %A4.7; the comment column takes TEXT_0.
            ApendRow(table, {dataRow("CODE") & " Out",
                             "IO",
                             "Bool",
                             $"%{"A"}{A}.{B}",
                             dataRow("TEXT_0"),
                             "False",
                             "False"})
            ' With feedbacks on, a second tag with the same byte and bit is added on the input
            ' side, e.g. %E4.7, so each actuator yields two rows.
            If Settings.GenerateActFeedbacks Then
                ApendRow(table, {dataRow("CODE") & " Fba",
                             "IO",
                             "Bool",
                             $"%{"E"}{A}.{B}",
                             dataRow("TEXT_0"),
                             "False",
                             "False"})
            End If
        Next
    End Sub

    Private Sub GenerateDIns(table As ExcelWorksheet)
        LogInfo("Generating Digital Inputs")
        Dim SQLCmd As New SqlCommand(DatabaseQuerys.GetDigitalInputs(PLCNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim da As New SqlDataAdapter(SQLCmd)
        Dim DT As New DataTable
        da.Fill(DT)


        For Each dataRow As DataRow In DT.Rows
            Dim A As Integer
            Dim B As Integer
            If dataRow.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf dataRow("IO_ADRESS") Is String Then
                Try
                    Dim IO = SanitizeIOAdress(dataRow("IO_ADRESS"))
                    If String.IsNullOrWhiteSpace(IO) Then
                        Continue For
                    End If
                    A = Split(IO, ".")(0)
                    B = Split(IO, ".")(1)
                Catch ex As Exception
                    LogWarning($"Invalid IO Address for Digtial Input {dataRow("NO").ToString}")
                    Continue For
                End Try
            Else
                ' A NULL address gives no tag, like an empty one.
                Continue For
            End If

            ' Digital inputs get one Bool tag at %E byte.bit, named by CODE alone.
            ApendRow(table, {dataRow("CODE"),
                             "IO",
                             "Bool",
                             $"%{"E"}{A}.{B}",
                             dataRow("TEXT_0"),
                             "False",
                             "False"})
        Next
    End Sub

    Private Sub GenerateAIns(table As ExcelWorksheet)
        LogInfo("Generating Analog Inputs")
        Dim SQLCmd As New SqlCommand(DatabaseQuerys.GetAnalogInputs(PLCNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim da As New SqlDataAdapter(SQLCmd)
        Dim DT As New DataTable
        da.Fill(DT)


        For Each dataRow As DataRow In DT.Rows
            Dim A As Integer
            If dataRow.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf dataRow("IO_ADRESS") Is String Then
                Try
                    ' Analog addresses are a single word address, so the whole sanitized string is
                    ' converted to Integer.
                    Dim IO As String = dataRow("IO_ADRESS")
                    If String.IsNullOrWhiteSpace(IO) Then
                        Continue For
                    End If
                    ' For example "PIW 256" becomes "256" and A = 256, giving %EW256. A string
                    ' with no digits leaves an empty result that fails the conversion and lands in
                    ' the Catch.
                    A = SanitizeIOAdress(IO)
                Catch ex As Exception
                    LogWarning($"Invalid IO Address for Analog Input {dataRow("NO").ToString}")
                    Continue For
                End Try
            Else
                ' A NULL address gives no tag, like an empty one.
                Continue For
            End If

            ApendRow(table, {dataRow("CODE"),
                             "IO",
                             "Word",
                             $"%{"EW"}{A}",
                             dataRow("TEXT_0"),
                             "False",
                             "False"})
        Next
    End Sub

    Private Sub GeneratePID(table As ExcelWorksheet)
        LogInfo("Generating Regulators")
        Dim SQLCmd As New SqlCommand(DatabaseQuerys.GetRegulators(PLCNo), ApplicationSettings.Instance.BasicSettings.BatchConfigConnection)
        Dim da As New SqlDataAdapter(SQLCmd)
        Dim DT As New DataTable
        da.Fill(DT)


        For Each dataRow As DataRow In DT.Rows
            Dim A As Integer
            If dataRow.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf dataRow("IO_ADRESS") Is String Then
                Try
                    Dim IO As String = dataRow("IO_ADRESS")
                    If String.IsNullOrWhiteSpace(IO) Then
                        Continue For
                    End If
                    A = SanitizeIOAdress(IO)
                Catch ex As Exception
                    LogWarning($"Invalid IO Address for Regulator {dataRow("NO").ToString}")
                    Continue For
                End Try
            Else
                ' A NULL address gives no tag, like an empty one.
                Continue For
            End If

            ' Regulators get an output word tag, %AW followed by the number; otherwise they are
            ' handled the same as analog inputs.
            ApendRow(table, {dataRow("CODE"),
                             "IO",
                             "Word",
                             $"%{"AW"}{A}",
                             dataRow("TEXT_0"),
                             "False",
                             "False"})
        Next
    End Sub

End Class


''' <summary>
''' ExpandableObjectConverter lets a property grid unfold these settings, and the empty ToString
''' keeps the collapsed cell blank instead of showing the type name.
''' </summary>
<ComponentModel.TypeConverter(GetType(System.ComponentModel.ExpandableObjectConverter))>
Public Class SimaticTIASymbolicSettings
    Public Property GenerateActFeedbacks As Boolean = False
    Public Overrides Function ToString() As String
        Return ""
    End Function
End Class

End Namespace
