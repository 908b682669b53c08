' Builds Simatic V5 symbol tables for one PLC from the BatchXpert configuration database and
' writes them as two comma-separated .sdf files. ExecuteTask creates two four-column tables
' (symbol, operand, data type, description). It then calls one Generate method for each module
' type found in ModulesToGenerate. Each of these queries the rows for PLCNo over the Settings
' connection and appends fixed-width formatted rows. Unit blocks go into a separate table from the
' I/O symbols. PLCNo and ModulesToGenerate must be set before ExecuteTask runs. Rows with blank or
' unparseable addresses are skipped, and the unparseable ones are logged as warnings.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.Command
Imports SeldaRio.Strings

Namespace EngineeringTools.PLC.SimaticV5

    Public Class SimaticV5xSymbolicGenerator
        Inherits EngineeringToolTaskBase

#Region " Class Fields "

        ''' <summary>
        ''' The list reference is read-only, but its contents are filled by callers. ExecuteTask
        ''' only tests membership, so the order of the list and any duplicates make no difference.
        ''' Generation always follows the fixed order in ExecuteTask.
        ''' </summary>
        Private _ModulesToGenerate As New List(Of SeldaRio.BatchXpert.DataBase.EnumControlModules)
        Private _PLCNo As Integer
        ''' <summary>
        ''' The BasicSettings reference is taken from the singleton when the object is constructed.
        ''' The connection used by every query comes from this reference.
        ''' </summary>
        Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

#End Region

#Region " Class Properties "

        Public ReadOnly Property ModulesToGenerate() As List(Of SeldaRio.BatchXpert.DataBase.EnumControlModules)
            Get
                Return _ModulesToGenerate
            End Get
        End Property

        ''' <summary>
        ''' PLCNo filters every database query and also names the output files. For example, PLC 3
        ''' produces "PLC3 Symbolic.sdf" and "PLC3 Symbolic Unit.sdf".
        ''' </summary>
        Public Property PLCNo() As Integer
            Get
                Return _PLCNo
            End Get
            Set(ByVal value As Integer)
                _PLCNo = value
            End Set
        End Property

        Private ReadOnly Property Settings() As BasicSettings
            Get
                Return _Settings
            End Get
        End Property

#End Region

#Region " Class Functions "

        ''' <summary>
        ''' The character class removes everything except digits, periods and the literal pipe
        ''' character. For example, "E 12.3" becomes "12.3" and "PEW 256" becomes "256".
        ''' </summary>
        Private Shared StripChars As New Regex("[^\d|.]", RegexOptions.Compiled)
        Private Function SanitizeIOAdress(InAdress As String) As String
            Try
                ' Nothing passes through unchanged. If Replace throws, the raw input is returned
                ' instead of a stripped one.
                If InAdress Is Nothing Then Return Nothing
                'Alle nicht numerischen Stellen wegschmeissen
                Return StripChars.Replace(InAdress, "")
            Catch ex As Exception
                Return InAdress
            End Try
        End Function

        ''' <summary>
        ''' Both files are written on every run, even when no module type is selected and the tables
        ''' stay empty. A database or parse exception that escapes a Generate method stops the task
        ''' before anything is written.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            'Adress Table
            Dim SymbolicTable As New DataTable
            SymbolicTable.Columns.Add("Symbol")
            SymbolicTable.Columns.Add("Operand")
            SymbolicTable.Columns.Add("Datatype")
            SymbolicTable.Columns.Add("Description")

            'Unit Data Symbols
            Dim UnitTable As New DataTable
            UnitTable.Columns.Add("Symbol")
            UnitTable.Columns.Add("Operand")
            UnitTable.Columns.Add("Datatype")
            UnitTable.Columns.Add("Description")

            'Actuators
            If Me.ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Act) Then
                Me.GenerateActs(SymbolicTable)
            End If

            'Digital Inputs
            If Me.ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.DIn) Then
                Me.GenerateDIns(SymbolicTable)
            End If

            'Analoge Inputs
            If Me.ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.AIn) Then
                Me.GenerateAIns(SymbolicTable)
            End If

            'Pid
            If Me.ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.PID) Then
                Me.GeneratePID(SymbolicTable)
            End If

            'Unit
            If Me.ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Unit) Then
                Me.GenerateUnit(UnitTable)
            End If


            'Frequency Converter
            If Me.ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.FCon) Then
                Me.GenerateFConvs(SymbolicTable)
            End If

            ' No header row is written, so each file contains only symbol rows. Quoting every
            ' field keeps the fixed-width padding spaces intact inside each value.
            Dim OutputWriter As New CSVStringWriter With {.Delimiter = ","c, .QuoteAllFields = True, .WriteHeader = False}
            ' OutputPath is joined by plain concatenation, so it needs a trailing separator for
            ' the file to land inside that folder rather than beside it.
            Dim OutputFilePath As String = Me.OutputPath & String.Format("PLC{0} Symbolic.sdf", Me.PLCNo)
            Dim OutputFile As New IO.FileInfo(OutputFilePath)
            ' The unit file is built from the same OutputPath, so this single directory check
            ' covers both files.
            If Not OutputFile.Directory.Exists Then OutputFile.Directory.Create()

            ' The False argument overwrites any existing file. Encoding.Default writes the text in
            ' the system's ANSI code page.
            FileIO.FileSystem.WriteAllText(OutputFilePath, OutputWriter.ToString(SymbolicTable), False, System.Text.Encoding.Default)

            OutputFilePath = Me.OutputPath & String.Format("PLC{0} Symbolic Unit.sdf", Me.PLCNo)
            FileIO.FileSystem.WriteAllText(OutputFilePath, OutputWriter.ToString(UnitTable), False, System.Text.Encoding.Default)
            ' Only the path of the unit file, the last one written, appears in the log.
            Me.LogInfo("Saved File to Disk at: " & OutputFilePath)

        End Sub

        ''' <summary>
        ''' Adds up to three BOOL symbols per actuator: the output as an A bit, and feedback 1 and 2
        ''' as E bits. For example, CODE "M101" with IO_ADRESS "A 12.3" gives the symbol "M101 Out"
        ''' padded to 24 characters and the operand "A      12.3 ".
        ''' </summary>
        Private Sub GenerateActs(table As DataTable)
            Dim Command As New SqlCommand(DatabaseQuerys.GetActuators(Me.PLCNo), Me.Settings.BatchConfigConnection)
            Dim Adapter As New SqlDataAdapter(Command)
            Dim ActTable As New DataTable
            Adapter.Fill(ActTable)

            For Each Actrow As DataRow In ActTable.Rows

                Dim Components As String()
                Dim Card As Integer
                Dim Pos As Integer
                'Output
                If Actrow.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf Actrow("IO_ADRESS") Is String Then
                    Try
                        Dim IOAdress As String = Me.SanitizeIOAdress(CStr(Actrow("IO_ADRESS")))
                        If Not String.IsNullOrWhiteSpace(IOAdress) Then
                            ' An address without a period leaves Components(1) out of range, and
                            ' an empty part before the period fails in CInt. Both cases throw into
                            ' the catch below.
                            Components = Split(IOAdress, ".")
                            Card = CInt(Components(0))
                            Pos = CInt(Components(1))
                            table.Rows.Add(New Object() {String.Format("{0,-24}", Actrow("CODE") & " Out"),
                                                         String.Format("{0,-3}{1,6}.{2,-2}", "A", Card, Pos),
                                                         String.Format("{0,-10}", "BOOL"),
                                                         String.Format("{0,-80}", Actrow("TEXT_0"))})
                        End If
                    Catch ex As Exception
                        LogWarning("Invalid Output Address for Actuator " & Actrow("NO").ToString)
                        Continue For
                    End Try
                End If

                ' The feedback columns are tested for DBNull instead of String, so a non-string
                ' value is converted by CStr rather than skipped.
                If Actrow("FBA1_IO_ADRESS") IsNot DBNull.Value AndAlso Actrow("FBA1_IO_ADRESS") IsNot Nothing Then
                    Try
                        Dim IOAdress As String = Me.SanitizeIOAdress(CStr(Actrow("FBA1_IO_ADRESS")))
                        If Not String.IsNullOrWhiteSpace(IOAdress) Then
                            Components = Split(IOAdress, ".")
                            Card = CInt(Components(0))
                            Pos = CInt(Components(1))
                            table.Rows.Add(New Object() {String.Format("{0,-24}", Actrow("CODE") & " Fba1"),
                                                         String.Format("{0,-3}{1,6}.{2,-2}", "E", Card, Pos),
                                                         String.Format("{0,-10}", "BOOL"),
                                                         String.Format("{0,-80}", Actrow("TEXT_0") & " Feedback 1")})
                        End If

                    Catch ex As Exception
                        ' Shows the full exception in a modal message box before the warning is
                        ' logged. The task waits until the box is closed.
                        MsgBox(ex.ToString)
                        LogWarning("Invalid Fba1 Address for Actuator " & Actrow("NO").ToString)
                    End Try
                End If
                If Actrow("FBA2_IO_ADRESS") IsNot DBNull.Value AndAlso Actrow("FBA2_IO_ADRESS") IsNot Nothing Then
                    Try
                        Dim IOAdress As String = Me.SanitizeIOAdress(CStr(Actrow("FBA2_IO_ADRESS")))
                        If Not String.IsNullOrWhiteSpace(IOAdress) Then
                            Components = Split(IOAdress, ".")
                            Card = CInt(Components(0))
                            Pos = CInt(Components(1))
                            table.Rows.Add(New Object() {String.Format("{0,-24}", Actrow("CODE") & " Fba2"),
                                                         String.Format("{0,-3}{1,6}.{2,-2}", "E", Card, Pos),
                                                         String.Format("{0,-10}", "BOOL"),
                                                         String.Format("{0,-80}", Actrow("TEXT_0") & " Feedback 2")})
                        End If

                    Catch ex As Exception
                        LogWarning("Invalid Fba2 Address for Actuator " & Actrow("NO").ToString)
                    End Try
                End If

            Next

        End Sub

        ''' <summary>
        ''' Adds one E-bit BOOL symbol per digital input, using CODE alone as the symbol name. The
        ''' address is parsed as card.position, as for actuators.
        ''' </summary>
        Private Sub GenerateDIns(table As DataTable)
            'Get All Digital Inputs
            Dim Command As New SqlCommand(DatabaseQuerys.GetDigitalInputs(Me.PLCNo), Me.Settings.BatchConfigConnection)
            Dim Adapter As New SqlDataAdapter(Command)
            Dim DInTable As New DataTable
            Dim row As DataRow
            Dim Card As Integer
            Dim Pos As Integer

            Adapter.Fill(DInTable)
            For Each row In DInTable.Rows
                If row.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf row("IO_ADRESS") Is String Then
                    Try
                        Dim IOAdress As String = Me.SanitizeIOAdress(CStr(row("IO_ADRESS")))
                        If String.IsNullOrWhiteSpace(IOAdress) Then
                            Continue For
                        End If
                        Dim Components() As String = Split(IOAdress, ".")
                        Card = CInt(Components(0))
                        Pos = CInt(Components(1))
                    Catch ex As Exception
                        LogWarning("Invalid IO Address for Digital Input " & row("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If

                ' This line is reached only after this row's address parsed successfully, because
                ' every failure path continues the loop. Card and Pos therefore never carry values
                ' over from a previous row.
                table.Rows.Add(New Object() {String.Format("{0,-24}", row("CODE")),
                                             String.Format("{0,-3}{1,6}.{2,-2}", "E", Card, Pos),
                                             String.Format("{0,-10}", "BOOL"),
                                             String.Format("{0,-80}", row("TEXT_0"))})
            Next
        End Sub

        ''' <summary>
        ''' Adds one PEW WORD symbol per analog input. The whole stripped address is converted to a
        ''' single number, so "PEW 256" becomes the operand "PEW   256   ".
        ''' </summary>
        Private Sub GenerateAIns(table As DataTable)
            'Get All Analog Inputs
            Dim Command As New SqlCommand(DatabaseQuerys.GetAnalogInputs(Me.PLCNo), Me.Settings.BatchConfigConnection)
            Dim Adapter As New SqlDataAdapter(Command)
            Dim AInTable As New DataTable
            Dim row As DataRow
            Dim Card As Integer

            Adapter.Fill(AInTable)
            For Each row In AInTable.Rows
                If row.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf row("IO_ADRESS") Is String Then
                    Try
                        Dim IOAdress As String = CStr(row("IO_ADRESS"))
                        If String.IsNullOrWhiteSpace(IOAdress) Then
                            Continue For
                        End If
                        ' The blank test runs on the raw text, before stripping. Text with no
                        ' digits therefore becomes an empty string here, fails in CInt, and is
                        ' logged as invalid rather than skipped silently.
                        Card = CInt(Me.SanitizeIOAdress(IOAdress))
                    Catch ex As Exception
                        LogWarning("Invalid IO Address for Analog Input " & row("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If

                table.Rows.Add(New Object() {String.Format("{0,-24}", row("CODE")),
                                             String.Format("{0,-3}{1,6} {2,-2}", "PEW", Card, ""),
                                             String.Format("{0,-10}", "WORD"),
                                             String.Format("{0,-80}", row("TEXT_0"))})
            Next

        End Sub

        ''' <summary>
        ''' Works like GenerateAIns, but writes each regulator as a PAW output word instead of an
        ''' input word.
        ''' </summary>
        Private Sub GeneratePID(table As DataTable)
            'Get All Regulators
            Dim Command As New SqlCommand(DatabaseQuerys.GetRegulators(Me.PLCNo), Me.Settings.BatchConfigConnection)
            Dim Adapter As New SqlDataAdapter(Command)
            Dim PIDTable As New DataTable
            Dim row As DataRow
            Dim Card As Integer

            Adapter.Fill(PIDTable)
            For Each row In PIDTable.Rows
                If row.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf row("IO_ADRESS") Is String Then
                    Try
                        Dim IOAdress As String = CStr(row("IO_ADRESS"))
                        If String.IsNullOrWhiteSpace(IOAdress) Then
                            Continue For
                        End If
                        Card = CInt(Me.SanitizeIOAdress(IOAdress))
                    Catch ex As Exception
                        LogWarning("Invalid IO Address for Regulator " & row("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If

                table.Rows.Add(New Object() {String.Format("{0,-24}", row("CODE")),
                                             String.Format("{0,-3}{1,6} {2,-2}", "PAW", Card, ""),
                                             String.Format("{0,-10}", "WORD"),
                                             String.Format("{0,-80}", row("TEXT_0"))})
            Next

        End Sub

        ''' <summary>
        ''' Adds three rows per unit, for the DB, FB and FC numbered NO + 100. For example, NO 5
        ''' with CODE "Mixer" gives "U005 Mixer data" on "DB    105   ", plus matching config and
        ''' phases rows. The data type column repeats the block name without the two trailing
        ''' spaces.
        ''' </summary>
        Private Sub GenerateUnit(table As DataTable)
            'Get All Units
            Dim Command As New SqlCommand(DatabaseQuerys.GetUnits(Me.PLCNo), Me.Settings.BatchConfigConnection)
            Dim Adapter As New SqlDataAdapter(Command)
            Dim UnitTable As New DataTable
            Dim Nr As Integer

            Adapter.Fill(UnitTable)
            For Each row As DataRow In UnitTable.Rows
                ' NO must be numeric for this late-bound addition. There is no Try in this loop,
                ' so a failure aborts the whole task.
                Nr = row("NO") + 100
                ' PadLeft pads short numbers only: 5 becomes "005", while 1234 keeps all four
                ' digits.
                Dim Symbol As String = "U" & CType(row("NO").ToString.PadLeft(3, "0"c), String) & " " & row("CODE")
                Dim OperandPrefix As String = String.Format("{0,-3}{1,6} ", "DB", Nr)
                table.Rows.Add(New Object() {String.Format("{0,-24}", Symbol & " data"),
                                             OperandPrefix & "  ",
                                             OperandPrefix,
                                             String.Format("{0,-80}", row("TEXT_0"))})
                OperandPrefix = String.Format("{0,-3}{1,6} ", "FB", Nr)
                table.Rows.Add(New Object() {String.Format("{0,-24}", Symbol & " config"),
                                             OperandPrefix & "  ",
                                             OperandPrefix,
                                             String.Format("{0,-80}", row("TEXT_0"))})
                OperandPrefix = String.Format("{0,-3}{1,6} ", "FC", Nr)
                table.Rows.Add(New Object() {String.Format("{0,-24}", Symbol & " phases"),
                                             OperandPrefix & "  ",
                                             OperandPrefix,
                                             String.Format("{0,-80}", row("TEXT_0"))})
            Next
        End Sub

        ''' <summary>
        ''' Adds two WORD symbols per frequency converter on the same number: CODE_S as a PEW input
        ''' word and CODE_R as a PAW output word.
        ''' </summary>
        Private Sub GenerateFConvs(table As DataTable)
            'Get All Frequency converters
            Dim Command As New SqlCommand(DatabaseQuerys.GetFrequencyConverters(Me.PLCNo), Me.Settings.BatchConfigConnection)
            Dim Adapter As New SqlDataAdapter(Command)
            Dim FConvTable As New DataTable
            Dim row As DataRow
            Dim Card As Integer

            Adapter.Fill(FConvTable)
            For Each row In FConvTable.Rows
                If row.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf row("IO_ADRESS") Is String Then
                    Try
                        Dim IOAdress As String = Me.SanitizeIOAdress(CStr(row("IO_ADRESS")))
                        If String.IsNullOrWhiteSpace(IOAdress) Then
                            Continue For
                        End If
                        ' The address has already been stripped once. Stripping it again changes
                        ' nothing, and the number is then converted as in GenerateAIns.
                        Card = CInt(Me.SanitizeIOAdress(IOAdress))
                    Catch ex As Exception
                        LogWarning("Invalid Output Address for Frequency Converter " & row("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If

                table.Rows.Add(New Object() {String.Format("{0,-24}", row("CODE") & "_S"),
                                             String.Format("{0,-3}{1,6} {2,-2}", "PEW", Card, ""),
                                             String.Format("{0,-10}", "WORD"),
                                             String.Format("{0,-80}", row("TEXT_0"))})

                table.Rows.Add(New Object() {String.Format("{0,-24}", row("CODE") & "_R"),
                                             String.Format("{0,-3}{1,6} {2,-2}", "PAW", Card, ""),
                                             String.Format("{0,-10}", "WORD"),
                                             String.Format("{0,-80}", row("TEXT_0"))})
            Next
        End Sub

#End Region

    End Class

End Namespace
