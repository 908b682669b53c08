' Reads the control modules of one PLC from the batch configuration database and writes them as a
' Simatic symbol table, with one quoted, comma-separated line per symbol and fixed-width padded
' fields. The caller fills ModulesToGenerate, sets PLCNo and then calls ExecuteTask. ExecuteTask
' creates a four-column table and lets each selected Generate method query its module kind and
' append rows to it. Each Generate method parses the module's IO address into integers and skips
' rows whose address is empty, NULL or unparsable, logging a warning for unparsable ones, so one
' bad row does not stop the file. The finished table is saved without a header as PLC<n>
' Symbolic.sdf under OutputPath.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Strings

Namespace EngineeringTools.PLC.SimaticTia1500
    Public Class SimaticTIA1500SymbolicGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Matches every character that is not a digit, a dot or a vertical bar, so replacing the
        ''' matches with nothing turns " 12. 3" into "12.3".
        ''' </summary>
        Private Shared StripChars As New Text.RegularExpressions.Regex("[^\d|.]", Text.RegularExpressions.RegexOptions.Compiled)

        Sub New()
        End Sub

        ''' <summary>
        ''' The caller selects module kinds here before ExecuteTask. Only membership is tested, so
        ''' order and duplicates have no effect, and an empty list yields no symbol rows.
        ''' </summary>
        Private _ModulesToGenerate As New List(Of EnumControlModules)
        Public ReadOnly Property ModulesToGenerate As List(Of EnumControlModules)
            Get
                Return _ModulesToGenerate
            End Get
        End Property

        Private _PLCNo As Integer


        ''' <summary>
        ''' Number of the PLC whose modules are queried; it is passed to every query and becomes
        ''' part of the output file name.
        ''' </summary>
        Public Property PLCNo() As Integer
            Get
                Return _PLCNo
            End Get
            Set(value As Integer)
                _PLCNo = value
            End Set
        End Property

        ''' <summary>
        ''' Captured once when the generator is created; its BatchConfigConnection is the connection
        ''' every query runs on.
        ''' </summary>
        Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
        Private ReadOnly Property Settings As BasicSettings
            Get
                Return _Settings
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing for Nothing, the stripped string otherwise, and the input unchanged if
        ''' stripping throws. Callers still convert the result to Integer, and that is where
        ''' malformed addresses fail.
        ''' </summary>
        Private Function SanitizeIOAdress(InAdress As String) As String
            Try
                If InAdress Is Nothing Then
                    Return Nothing
                Else
                    'the adress string may contain spaces after the "/" symbol, as such remove not only spaces but also any other invalid chars
                    Return StripChars.Replace(InAdress, "")
                End If
            Catch ex As Exception
                Return InAdress
            End Try
        End Function

        Public Overrides Sub ExecuteTask()

            ' Column order matches the symbol table fields: name, operand address, data type and
            ' comment.
            Dim OutputTable = New DataTable
            OutputTable.Columns.Add("Symbol")
            OutputTable.Columns.Add("Operand")
            OutputTable.Columns.Add("Datatype")
            OutputTable.Columns.Add("Description")

            ' The generators run in this fixed order, so actuator symbols come first in the file
            ' and frequency converter symbols last.
            If ModulesToGenerate.Contains(EnumControlModules.Actuator) Then
                GenerateActs(OutputTable)
            End If

            If ModulesToGenerate.Contains(EnumControlModules.DigitalInputs) Then
                GenerateDIns(OutputTable)
            End If

            If ModulesToGenerate.Contains(EnumControlModules.AnalogInputs) Then
                GenerateAIns(OutputTable)
            End If

            If ModulesToGenerate.Contains(EnumControlModules.PID) Then
                GeneratePID(OutputTable)
            End If

            If ModulesToGenerate.Contains(EnumControlModules.MFCConvertor) Then
                GenerateFConvs(OutputTable)
            End If

            ' Every field is quoted and no header line is written, so the file holds symbol lines
            ' only.
            Dim csvSerializer As New CSVStringWriter With {.Delimiter = ","c, .QuoteAllFields = True, .WriteHeader = False}

            ' The file name is appended by plain concatenation, so OutputPath must end with a
            ' directory separator; for example, PLCNo 3 gives "PLC3 Symbolic.sdf".
            Dim Outpath = Me.OutputPath & $"PLC{PLCNo} Symbolic.sdf"

            Dim OutFileInfo = New IO.FileInfo(Outpath)

            If Not OutFileInfo.Directory.Exists Then
                OutFileInfo.Directory.Create()
            End If
            ' Overwrites any existing file, because append is False.
            FileIO.FileSystem.WriteAllText(Outpath, csvSerializer.ToString(OutputTable), False, System.Text.Encoding.Default)
            LogInfo("Saved File to Disk at: " & Outpath)
        End Sub

        ''' <summary>
        ''' Adds up to three BOOL symbols per actuator: the output from IO_ADRESS and the feedback
        ''' inputs from FBA1_IO_ADRESS and FBA2_IO_ADRESS. The feedback columns are assumed present
        ''' in the query result.
        ''' </summary>
        Private Sub GenerateActs(table As DataTable)
            Dim command1 As New SqlClient.SqlCommand(DatabaseQuerys.GetActuators(PLCNo), Settings.BatchConfigConnection)
            Dim adapter As New SqlClient.SqlDataAdapter(command1)
            Dim Acts = New DataTable
            adapter.Fill(Acts)

            For Each Actuator As DataRow In Acts.Rows
                Dim StationIndex, CompIndex As Integer
                ' The output address is used only if the column exists and holds a string; a
                ' DBNull value falls through to the feedback checks without a warning.
                If Actuator.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf Actuator.Item("IO_ADRESS") Is String Then
                    Try
                        Dim outputAdress = SanitizeIOAdress(Actuator.Item("IO_ADRESS"))
                        If Not String.IsNullOrWhiteSpace(outputAdress) Then
                            ' The parts before and after the first dot are converted implicitly to
                            ' Integer. A missing dot makes index 1 throw and a non-numeric part
                            ' fails the conversion, and both land in the Catch.
                            StationIndex = Split(outputAdress, ".")(0)
                            CompIndex = Split(outputAdress, ".")(1)
                            ' Alignment pads the fields: the name left to 24, the operand prefix
                            ' left to 3, the station right to 6 and the component left to 2. For
                            ' example, station 12 and component 3 give the operand "A      12.3 ".
                            table.Rows.Add($"{Actuator("CODE") & " Out",-24}", $"{"A",-3}{StationIndex,6}.{CompIndex,-2}", $"{"BOOL",-10}", $"{Actuator.Item("TEXT_0"),-80}")
                        End If
                    Catch ex As Exception
                        LogWarning("Invalid Output Address for Actuator " & Actuator.Item("NO").ToString)
                        ' A bad output address skips this actuator's feedback symbols as well.
                        Continue For
                    End Try

                End If
                ' Feedback failures only log, so the output symbol already added stays and the
                ' next feedback address is still tried.
                If Actuator.Item("FBA1_IO_ADRESS") IsNot Nothing AndAlso TypeOf Actuator.Item("FBA1_IO_ADRESS") IsNot DBNull Then
                    Try
                        Dim FBadress = SanitizeIOAdress(Actuator.Item("FBA1_IO_ADRESS"))
                        If Not String.IsNullOrWhiteSpace(FBadress) Then
                            StationIndex = Split(FBadress, ".")(0)
                            CompIndex = Split(FBadress, ".")(1)
                            ' Operand prefix E marks a digital input bit, in contrast to the A
                            ' output operand above.
                            table.Rows.Add($"{Actuator("CODE") & " Fba1",-24}", $"{"E",-3}{StationIndex,6}.{CompIndex,-2}", $"{"BOOL",-10}", $"{Actuator.Item("TEXT_0") & " Feedback 1",-80}")
                        End If
                    Catch ex As Exception
                        ' Unlike Fba2, an Fba1 failure also shows the exception text in a message
                        ' box, which blocks until it is dismissed.
                        MsgBox(ex.ToString)
                        LogWarning("Invalid Fba1 Address for Actuator " & Actuator.Item("NO").ToString)
                    End Try
                End If
                If Actuator.Item("FBA2_IO_ADRESS") IsNot Nothing AndAlso TypeOf Actuator.Item("FBA2_IO_ADRESS") IsNot DBNull Then
                    Try
                        Dim FBadress = SanitizeIOAdress(Actuator.Item("FBA2_IO_ADRESS"))
                        If Not String.IsNullOrWhiteSpace(FBadress) Then
                            StationIndex = Split(FBadress, ".")(0)
                            CompIndex = Split(FBadress, ".")(1)
                            table.Rows.Add($"{Actuator("CODE") & " Fba2",-24}", $"{"E",-3}{StationIndex,6}.{CompIndex,-2}", $"{"BOOL",-10}", $"{Actuator.Item("TEXT_0") & " Feedback 2",-80}")
                        End If
                    Catch ex As Exception
                        LogWarning("Invalid Fba2 Address for Actuator " & Actuator.Item("NO").ToString)
                    End Try
                End If
            Next

        End Sub

        ''' <summary>
        ''' Adds one BOOL input symbol for each digital input whose IO_ADRESS splits into station
        ''' and component, the same way as actuator outputs.
        ''' </summary>
        Private Sub GenerateDIns(table As DataTable)
            Dim command1 As New SqlClient.SqlCommand(DatabaseQuerys.GetDigitalInputs(PLCNo), Settings.BatchConfigConnection)
            Dim adapter As New SqlClient.SqlDataAdapter(command1)
            Dim Table1 = New DataTable
            adapter.Fill(Table1)

            ' Declared outside the loop and overwritten for each row. Every path that leaves them
            ' unset ends in Continue For, so a row never reuses the previous row's values.
            Dim StationIndex, CompIndex As Integer

            For Each Act As DataRow In Table1.Rows
                If Act.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf Act.Item("IO_ADRESS") Is String Then
                    Try
                        Dim FBadress = SanitizeIOAdress(Act.Item("IO_ADRESS"))
                        If String.IsNullOrWhiteSpace(FBadress) Then Continue For
                        StationIndex = Split(FBadress, ".")(0)
                        CompIndex = Split(FBadress, ".")(1)

                    Catch ex As Exception
                        LogWarning("Invalid IO Address for Digital Input " & Act.Item("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If
                table.Rows.Add($"{Act.Item("CODE"),-24}", $"{"E",-3}{StationIndex,6}.{CompIndex,-2}", $"{"BOOL",-10}", $"{Act.Item("TEXT_0"),-80}")
            Next

        End Sub

        ''' <summary>
        ''' Analog inputs carry a single number, not station.component. The whole stripped address
        ''' is converted to Integer and written as an EW word operand.
        ''' </summary>
        Private Sub GenerateAIns(table As DataTable)
            Dim command1 As New SqlClient.SqlCommand(DatabaseQuerys.GetAnalogInputs(PLCNo), Settings.BatchConfigConnection)
            Dim adapter As New SqlClient.SqlDataAdapter(command1)
            Dim Table5 = New DataTable
            adapter.Fill(Table5)

            Dim StationIndex As Integer

            For Each Act As DataRow In Table5.Rows
                If Act.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf Act.Item("IO_ADRESS") Is String Then
                    Try
                        Dim ioadress As String = Act.Item("IO_ADRESS")
                        ' The blank check runs before stripping, so an address with no digits
                        ' strips to an empty string whose Integer conversion throws and is logged
                        ' as invalid.
                        If String.IsNullOrWhiteSpace(ioadress) Then Continue For
                        StationIndex = SanitizeIOAdress(ioadress)

                    Catch ex As Exception
                        LogWarning("Invalid IO Address for Analog Input " & Act.Item("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If
                ' Blanks take the place of the component so the operand keeps the width of the bit
                ' operands; for example, 256 gives "EW    256   ".
                table.Rows.Add($"{Act.Item("CODE"),-24}", $"{"EW",-3}{StationIndex,6} {"",-2}", $"{"WORD",-10}", $"{Act.Item("TEXT_0"),-80}")
            Next

        End Sub

        ''' <summary>
        ''' Each regulator gets one WORD symbol at an AW output word operand, parsed the same way as
        ''' analog inputs.
        ''' </summary>
        Private Sub GeneratePID(table As DataTable)
            '/// Reads in Regulators
            Dim command1 As New SqlClient.SqlCommand(DatabaseQuerys.GetRegulators(PLCNo), Settings.BatchConfigConnection)
            Dim adapter As New SqlClient.SqlDataAdapter(command1)
            Dim Table5 = New DataTable
            adapter.Fill(Table5)

            Dim StationIndex As Integer

            For Each Act As DataRow In Table5.Rows
                If Act.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf Act.Item("IO_ADRESS") Is String Then
                    Try
                        Dim ioadress As String = Act.Item("IO_ADRESS")
                        If String.IsNullOrWhiteSpace(ioadress) Then Continue For
                        StationIndex = SanitizeIOAdress(ioadress)

                    Catch ex As Exception
                        LogWarning("Invalid IO Address for Regulator " & Act.Item("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If
                table.Rows.Add($"{Act.Item("CODE"),-24}", $"{"AW",-3}{StationIndex,6} {"",-2}", $"{"WORD",-10}", $"{Act.Item("TEXT_0"),-80}")
            Next

        End Sub

        ''' <summary>
        ''' Each frequency converter yields two WORD symbols at the same number: CODE_S on the PEW
        ''' peripheral input word and CODE_R on the PAW peripheral output word.
        ''' </summary>
        Private Sub GenerateFConvs(table As DataTable)
            '/// Reads in Frequency Converters
            Dim command1 As New SqlClient.SqlCommand(DatabaseQuerys.GetFrequencyConverters(PLCNo), Settings.BatchConfigConnection)
            Dim adapter As New SqlClient.SqlDataAdapter(command1)
            Dim Table5 = New DataTable
            adapter.Fill(Table5)

            Dim StationIndex As Integer

            For Each Act As DataRow In Table5.Rows
                If Act.Table.Columns.Contains("IO_ADRESS") AndAlso TypeOf Act.Item("IO_ADRESS") Is String Then
                    Try
                        ' Stripping before the blank check means an address with no digits left is
                        ' skipped without a warning; the stripped value is stripped again below
                        ' and converted.
                        Dim ioadress = SanitizeIOAdress(Act.Item("IO_ADRESS"))
                        If String.IsNullOrWhiteSpace(ioadress) Then Continue For
                        StationIndex = SanitizeIOAdress(ioadress)

                    Catch ex As Exception
                        LogWarning("Invalid Output Address for Frequency Converter " & Act.Item("NO").ToString)
                        Continue For
                    End Try
                Else
                    ' A NULL address gives no symbol, like an empty one.
                    Continue For
                End If

                table.Rows.Add($"{Act("CODE") & "_S",-24}", $"{"PEW",-3}{StationIndex,6} {"",-2}", $"{"WORD",-10}", $"{Act.Item("TEXT_0"),-80}")
                table.Rows.Add($"{Act("CODE") & "_R",-24}", $"{"PAW",-3}{StationIndex,6} {"",-2}", $"{"WORD",-10}", $"{Act.Item("TEXT_0"),-80}")

            Next

        End Sub
    End Class
End Namespace
