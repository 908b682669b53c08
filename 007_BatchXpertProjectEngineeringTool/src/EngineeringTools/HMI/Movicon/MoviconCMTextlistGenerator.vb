' Builds per-PLC text lists for a Movicon HMI from the batch configuration and saves them as one
' semicolon-delimited UTF-8 CSV file. ExecuteTask creates a DataTable with an ID column and three
' language columns, then runs one generator per control-module type that is selected in
' ModulesToExport; units are always included. Each generator reads that type's modules for PlcNo
' and adds per-module rows (name, tag and sometimes unit of measure). It also adds one
' pipe-separated list row in which the position of each entry equals the module number. Texts
' containing '/' are rewritten before they are read, and the finished table is then serialised to
' disk.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
Imports SeldaRio.Strings
Imports System.Text
Imports System.IO

Namespace EngineeringTools.HMI.Movicon

    ''' <summary>
    ''' The base class supplies Progress, ProgressTotal, LogInfo, LogWarning, BatchConfig and
    ''' OutputPath, and ExecuteTask is its entry point.
    ''' </summary>
    Public Class MoviconCMTextlistGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Chooses the PLC whose modules are read through GetPLC, and is also part of every row ID
        ''' and of the output file name. It defaults to the first PLC.
        ''' </summary>
        Private _PlcNo As Integer = 1
        ''' <summary>
        ''' Starts empty, so unless a caller adds types, ExecuteTask writes only the unit rows.
        ''' </summary>
        Private _ModulesToExport As List(Of EnumControlModules) = New List(Of EnumControlModules)
        ''' <summary>
        ''' Read once from the application settings singleton when the task is created. Only
        ''' ModuleNamingScheme is consulted, and it is checked again for each module row.
        ''' </summary>
        Private _Settings As MoviconSettings = ApplicationSettings.Instance.MoviconSettings

#Region "Properties"
        Public Property PlcNo As Integer
            Get
                Return _PlcNo
            End Get
            Set(value As Integer)
                _PlcNo = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live list rather than a copy, so callers select module types by adding to it
        ''' before ExecuteTask runs.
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

#Region "Public"
        ''' <summary>
        ''' Runs the whole export in a fixed order: actuators, digital inputs, analog inputs,
        ''' regulators, counters, messages, switches, units, then the file write. Rows appear in the
        ''' CSV in that order.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            ' Nine matches the nine increments below: seven module types, units, and the file
            ' write. Progress advances for a type even when that type is skipped, so the bar
            ' always reaches 9.
            Me.ProgressTotal = 9
            Me.Progress = 0

            ' All generators append to this single table, so its column order fixes the argument
            ' order of every Rows.Add call: ID first, then TEXT_0, TEXT_1 and TEXT_2.
            Dim CMTable As DataTable = CreateNewTable()

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.Act) Then GenerateActTextList(CMTable)

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.DIn) Then GenerateDInTextList(CMTable)

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.AIn) Then GenerateAInTextList(CMTable)

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.PID) Then GeneratePIDTextList(CMTable)

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.Cnt) Then GenerateCntTextList(CMTable)

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.Msg) Then GenerateMsgTextList(CMTable)

            Me.Progress += 1
            If Me.ModulesToExport.Contains(EnumControlModules.Switch) Then GenerateSwitchTextList(CMTable)

            Me.Progress += 1
            ' Units are not gated by ModulesToExport and are exported on every run.
            GenerateUnitTextList(CMTable)

            Me.Progress += 1
            ' '/' is excluded from module texts by SanitizeModuleTexts because this writer is
            ' given "//" as its header token. The ';' delimiter separates the ID and language
            ' columns in each line.
            Dim Writer As CSVStringWriter = New CSVStringWriter() With {.HeaderToken = "//", .Delimiter = ";"c}
            ' For example, an OutputPath of C:\Out with PlcNo 2 gives C:\Out\PLC2_TextLists.csv,
            ' so each PLC gets its own file.
            Dim Path As String = $"{OutputPath}\PLC{PlcNo}_TextLists.csv"
            Dim FI As New FileInfo(Path)
            ' Creates the output folder first, so a fresh OutputPath does not stop the write.
            If Not FI.Directory.Exists Then FI.Directory.Create()

            ' The False argument replaces any earlier file for this PLC instead of appending to
            ' it.
            FileIO.FileSystem.WriteAllText(Path, Writer.ToString(CMTable), False, System.Text.Encoding.UTF8)
            Me.LogInfo("Saved File to Disk at: " & Path)
        End Sub
#End Region

#Region "Private"
        ''' <summary>
        ''' Column headers come from the English names of the three configured BatchXpert text
        ''' languages. DataTable rejects duplicate column names, so two languages with the same
        ''' EnglishName make Columns.Add throw before any export work starts.
        ''' </summary>
        Private Function CreateNewTable() As DataTable
            Dim T As DataTable = New DataTable()
            T.Columns.Add("ID_STRING")
            T.Columns.Add(ApplicationSettings.Instance.BasicSettings.BX_Text_0.EnglishName)
            T.Columns.Add(ApplicationSettings.Instance.BasicSettings.BX_Text_1.EnglishName)
            T.Columns.Add(ApplicationSettings.Instance.BasicSettings.BX_Text_2.EnglishName)
            Return T
        End Function

        ''' <summary>
        ''' Adds a _Name row and a _Tag row for each actuator of the PLC, plus one "ActList" row per
        ''' language that can be indexed by actuator number. The other module generators in this
        ''' file follow the same pattern.
        ''' </summary>
        Private Sub GenerateActTextList(table As DataTable)
            Me.LogInfo("Generating Actuators")

            Dim Ccls As List(Of Act) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetActuators()

            ' Count is the position in Ccls of the next module to emit. Index is the module number
            ' the current loop pass represents.
            Dim Count As Integer = 0
            Dim Index As Integer = 1

            ' A PLC without actuators adds no rows at all, not even an empty ActList row.
            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()

            ' Position 0 of each list holds a "---" placeholder, so the entry for module number n
            ' sits at pipe-separated position n.
            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")

            ' The loop runs once per number from 1 to the highest module number, so gaps in
            ' numbering leave empty slots. For example, numbers 1, 2 and 4 give "---|S1: t|S2:
            ' t||S4: t|".
            For i As Integer = 1 To Ccls.Last.No
                ' A module is only taken when its No equals the running Index. This relies on Ccls
                ' being ascending by No without repeats; a module whose number does not match at
                ' its turn is passed over.
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As Act = Ccls(Count)
                    ' Must come before the texts are read, because sanitising writes the '/'-free
                    ' texts back into the module's Data, which both the list and the rows below
                    ' use.
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))

                    ' With FourDigit, module 7 on PLC 1 gets the ID PLCx1_Act0007_Name; otherwise
                    ' it gets PLCx1_Act007_Name. These padding widths are minimums, so numbers
                    ' above 9999 or 999 print in full.
                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        ' The _Name row carries one text per language, while the _Tag row repeats
                        ' the symbol in all three language columns.
                        table.Rows.Add($"PLCx{PlcNo}_Act{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Act{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_Act{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Act{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                ' Separators are appended on every pass, matched or not, which keeps each slot
                ' aligned with its module number and leaves a trailing '|'.
                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                Index += 1
            Next

            ' The three builders were filled in step, so the language lists have identical slot
            ' positions.
            table.Rows.Add("ActList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
        End Sub

        ''' <summary>
        ''' Same numbering, list and row rules as the actuator generator, applied to the PLC's
        ''' digital inputs and producing DIn IDs and a "DInList" row.
        ''' </summary>
        Private Sub GenerateDInTextList(table As DataTable)
            Me.LogInfo("Generating Digital Inputs")

            Dim Ccls As List(Of DIn) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetDigitalInputs()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")

            For i As Integer = 1 To Ccls.Last.No
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As DIn = Ccls(Count)
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_DIn{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_DIn{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_DIn{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_DIn{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                Index += 1
            Next

            table.Rows.Add("DInList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
        End Sub

        ''' <summary>
        ''' Works like the actuator generator but also builds a unit-of-measure list and adds a _UoM
        ''' row for each analog input.
        ''' </summary>
        Private Sub GenerateAInTextList(table As DataTable)
            Me.LogInfo("Generating Analog Inputs")

            Dim Ccls As List(Of AIn) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetAnalogInputs()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()
            ' Holds the unit text for each slot, in step with the name lists.
            Dim UoM As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")
            ' The placeholder slot 0 holds "%" rather than "---", and empty slots for missing
            ' numbers stay blank.
            UoM.Append("%|")

            For i As Integer = 1 To Ccls.Last.No
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As AIn = Ccls(Count)
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))
                    ' The list takes its unit from Data("BC_ENG_UNIT_TEXT"), while the _UoM rows
                    ' below use the EngineeringUnit property, so the two outputs come from
                    ' different fields.
                    UoM.Append(Cl.Data("BC_ENG_UNIT_TEXT"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_AIn{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_AIn{Cl.No:D4}_UoM", Cl.EngineeringUnit, Cl.EngineeringUnit, Cl.EngineeringUnit)
                        table.Rows.Add($"PLCx{PlcNo}_AIn{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_AIn{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_AIn{Cl.No:D3}_UoM", Cl.EngineeringUnit, Cl.EngineeringUnit, Cl.EngineeringUnit)
                        table.Rows.Add($"PLCx{PlcNo}_AIn{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                UoM.Append("|")

                Index += 1
            Next

            table.Rows.Add("AInList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
            ' The unit list has no language variants, so the same string fills all three language
            ' columns.
            table.Rows.Add("AInUoMList", UoM.ToString, UoM.ToString, UoM.ToString)
        End Sub

        ''' <summary>
        ''' Same shape as the analog-input generator, including the "%" slot-0 unit list, applied to
        ''' the PLC's regulators.
        ''' </summary>
        Private Sub GeneratePIDTextList(table As DataTable)
            Me.LogInfo("Generating Regulators")

            Dim Ccls As List(Of PID) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetRegulators()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()
            Dim UoM As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")
            UoM.Append("%|")

            For i As Integer = 1 To Ccls.Last.No
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As PID = Ccls(Count)
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))
                    UoM.Append(Cl.Data("BC_ENG_UNIT_TEXT"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_PID{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_PID{Cl.No:D4}_UoM", Cl.EngineeringUnit, Cl.EngineeringUnit, Cl.EngineeringUnit)
                        table.Rows.Add($"PLCx{PlcNo}_PID{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_PID{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_PID{Cl.No:D3}_UoM", Cl.EngineeringUnit, Cl.EngineeringUnit, Cl.EngineeringUnit)
                        table.Rows.Add($"PLCx{PlcNo}_PID{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                UoM.Append("|")

                Index += 1
            Next

            table.Rows.Add("PIDList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
            table.Rows.Add("PIDUoMList", UoM.ToString, UoM.ToString, UoM.ToString)
        End Sub

        ''' <summary>
        ''' Same shape as the analog-input generator, applied to the PLC's counters with Cnt IDs and
        ''' a "CntUoMList" row.
        ''' </summary>
        Private Sub GenerateCntTextList(table As DataTable)
            Me.LogInfo("Generating Counters")

            Dim Ccls As List(Of Counter) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetCounters()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()
            Dim UoM As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")
            UoM.Append("%|")

            For i As Integer = 1 To Ccls.Last.No
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As Counter = Ccls(Count)
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))
                    UoM.Append(Cl.Data("BC_ENG_UNIT_TEXT"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_Cnt{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Cnt{Cl.No:D4}_UoM", Cl.EngineeringUnit, Cl.EngineeringUnit, Cl.EngineeringUnit)
                        table.Rows.Add($"PLCx{PlcNo}_Cnt{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_Cnt{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Cnt{Cl.No:D3}_UoM", Cl.EngineeringUnit, Cl.EngineeringUnit, Cl.EngineeringUnit)
                        table.Rows.Add($"PLCx{PlcNo}_Cnt{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                UoM.Append("|")

                Index += 1
            Next

            table.Rows.Add("CntList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
            table.Rows.Add("CntUoMList", UoM.ToString, UoM.ToString, UoM.ToString)
        End Sub

        ''' <summary>
        ''' Same shape as the actuator generator, producing Msg name and tag rows and a "MsgList"
        ''' row.
        ''' </summary>
        Private Sub GenerateMsgTextList(table As DataTable)
            Me.LogInfo("Generating Messages")

            Dim Ccls As List(Of Msg) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetMessages()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")

            For i As Integer = 1 To Ccls.Last.No
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As Msg = Ccls(Count)
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_Msg{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Msg{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_Msg{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Msg{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                Index += 1
            Next

            table.Rows.Add("MsgList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
        End Sub

        ''' <summary>
        ''' Same shape as the actuator generator, applied to the PLC's switches; Switch is bracketed
        ''' because it is a Visual Basic keyword.
        ''' </summary>
        Private Sub GenerateSwitchTextList(table As DataTable)
            Me.LogInfo("Generating Switches")

            Dim Ccls As List(Of [Switch]) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetSwitches()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Ccls.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")

            For i As Integer = 1 To Ccls.Last.No
                If Ccls.Count > Count AndAlso Ccls(Count).No = Index Then
                    Dim Cl As [Switch] = Ccls(Count)
                    SanitizeModuleTexts(Cl)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_Switch{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Switch{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_Switch{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Switch{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                Index += 1
            Next

            table.Rows.Add("SwitchList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
        End Sub

        ''' <summary>
        ''' Runs on every export and uses the same numbering and list rules as the module
        ''' generators, producing Unit rows and a "UnitsList" row.
        ''' </summary>
        Private Sub GenerateUnitTextList(table As DataTable)
            Me.LogInfo("Generating Units")

            Dim Units As List(Of Unit) = BatchConfiguration.PLC.GetPLC(Me.BatchConfig, PlcNo).GetUnits()

            Dim Count As Integer = 0
            Dim Index As Integer = 1

            If Units.Count <= 0 Then Exit Sub

            Dim Name_0 As New StringBuilder()
            Dim Name_1 As New StringBuilder()
            Dim Name_2 As New StringBuilder()

            Name_0.Append("---|")
            Name_1.Append("---|")
            Name_2.Append("---|")

            For i As Integer = 1 To Units.Last.No
                If Units.Count > Count AndAlso Units(Count).No = Index Then
                    ' Unit texts are not passed through SanitizeModuleTexts, so a '/' in a unit
                    ' text reaches the CSV unchanged.
                    Dim Cl As Unit = Units(Count)

                    Name_0.Append(Cl.Symbol & ": " & Cl.Data("TEXT_0"))
                    Name_1.Append(Cl.Symbol & ": " & Cl.Data("TEXT_1"))
                    Name_2.Append(Cl.Symbol & ": " & Cl.Data("TEXT_2"))

                    If Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                        table.Rows.Add($"PLCx{PlcNo}_Unit{Cl.No:D4}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Unit{Cl.No:D4}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    Else
                        table.Rows.Add($"PLCx{PlcNo}_Unit{Cl.No:D3}_Name", Cl.Data("TEXT_0"), Cl.Data("TEXT_1"), Cl.Data("TEXT_2"))
                        table.Rows.Add($"PLCx{PlcNo}_Unit{Cl.No:D3}_Tag", Cl.Symbol, Cl.Symbol, Cl.Symbol)
                    End If

                    Count += 1
                End If

                Name_0.Append("|")
                Name_1.Append("|")
                Name_2.Append("|")
                Index += 1
            Next

            table.Rows.Add("UnitsList", Name_0.ToString, Name_1.ToString, Name_2.ToString)
        End Sub

        ''' <summary>
        ''' Replaces every '/' in the three language texts of one module with '_' and logs a single
        ''' warning naming the module. The change is made to the module's own Data, not to a copy,
        ''' so later reads of that module in this run see the replaced text.
        ''' </summary>
        Private Sub SanitizeModuleTexts(cm As DatabaseControlModuleBase)
            ' All three texts are checked at once, so one '/' in any language rewrites all three.
            ' Replacing in texts that contain no '/' leaves them unchanged.
            If cm.Data("TEXT_0").ToString.Contains("/") Or cm.Data("TEXT_1").ToString.Contains("/") Or cm.Data("TEXT_2").ToString.Contains("/") Then
                Me.LogWarning($"Invalid Character '/' found in module '{cm.Symbol}'. This character can not be imported by Movicon as it is an Comment prefix for the resulting CSV file. Character will be replaced by '_'")
                cm.Data("TEXT_0") = cm.Data("TEXT_0").ToString.Replace("/", "_")
                cm.Data("TEXT_1") = cm.Data("TEXT_1").ToString.Replace("/", "_")
                cm.Data("TEXT_2") = cm.Data("TEXT_2").ToString.Replace("/", "_")
            End If
        End Sub

        ''' <summary>
        ''' Turns a BatchXpert number format and unit into Movicon form: every '#' becomes 'x',
        ''' followed by a space and the unit, with "%" doubled. For example, "#.##" with "%" gives
        ''' "x.xx %%".
        ''' </summary>
        Private Function CreateMoviconFormat(BxFormat As String, BxUoM As String) As String
            Dim Res As String = BxUoM
            If BxUoM = "%" Then Res = "%%"
            Return BxFormat.Replace("#", "x") & " " & Res
        End Function

        ''' <summary>
        ''' Handles nothing itself: it throws the given exception again so that it reaches the
        ''' caller.
        ''' </summary>
        Private Sub HandleError(ex As Exception)
            Throw ex
        End Sub
#End Region

    End Class
End Namespace
