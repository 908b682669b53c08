' Builds a tab-separated text list file for one PLC, with a section for each selected control
' module type and, optionally, sections for recipes, unit phases and unit parameters. ExecuteTask
' creates a seven-column table and passes it in turn to each generator method, and each generator
' appends its own rows. Every section has the same layout: a header row with "R" in the Selection
' column, then a "*" row with fixed text, then one row per entry. Control module sections read
' their rows from SQL through DatabaseQuerys, while process sections walk the batch areas reached
' from the PLC's units. The LanguageText overloads fill the three language columns as "name=text"
' pairs, taking the names from Settings.
Imports SeldaRio.Strings
Imports System.Data.SqlClient
Imports BatchXpert_Project_Engineering_Tool.Configurations
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Localization

Namespace EngineeringTools.HMI.WinCCFlexible
    Public Class WinCCFlexibleTextListGenerator
        Inherits EngineeringToolTaskBase


#Region "Properties"

        ''' <summary>
        ''' Selects which PLC the queries and the batch configuration lookups use, and becomes part
        ''' of the output file name.
        ''' </summary>
        Public Property PlcNo As Integer = 1

        ''' <summary>
        ''' Only module types added to this list get a section, so an empty list writes no control
        ''' module sections at all.
        ''' </summary>
        Public ReadOnly Property ModulesToExport As New List(Of SeldaRio.BatchXpert.DataBase.EnumControlModules)

        ''' <summary>
        ''' Controls all three process sections (recipes, phases, parameters) as a group.
        ''' </summary>
        Public Property ExportProcessModules As Boolean = True

#End Region

#Region "Variables"
        ''' <summary>
        ''' Supplies the SQL connection for the module queries and the language names written in
        ''' front of each text.
        ''' </summary>
        Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
#End Region


#Region "Functions"

        Public Overrides Sub ExecuteTask()
            Dim tb = New DataTable
            tb.Columns.Add("Name")
            tb.Columns.Add("Selection")
            tb.Columns.Add("Comment")
            tb.Columns.Add("Value")
            tb.Columns.Add("Language1")
            tb.Columns.Add("Language2")
            tb.Columns.Add("Language3")

            ' Nine steps are the six module checks plus the three process sections. Progress moves
            ' on for each module check even when that module is skipped, but only moves past 6
            ' when ExportProcessModules is set.
            ProgressTotal = 9
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Actuator) Then GenerateTLActs(tb)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.DigitalInput) Then GenerateTLDIns(tb)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.AnalogInput) Then GenerateTLAIns(tb)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Regulator) Then GenerateTLPID(tb)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Counter) Then GenerateTLCnt(tb)
            Progress += 1
            If ModulesToExport.Contains(EnumControlModules.Unit) Then GenerateTLUnit(tb)


            If ExportProcessModules Then
                Progress += 1
                GenerateTLRecipes(tb)
                Progress += 1
                GenerateTLPhases(tb)
                Progress += 1
                GenerateTLParameters(tb)
            End If

            ' With WriteHeader False the column names are not written, so the file starts with the
            ' first section header row.
            Dim csv = New CSVStringWriter() With {.Delimiter = vbTab, .QuoteAllFields = True, .IgnoreEmptyFields = True, .WriteHeader = False}
            Dim filePath = $"{OutputPath}\PLC{PlcNo}_TextLists.csv"
            Dim fileInfo = New IO.FileInfo(filePath)
            ' Creates the output folder first, so the write below does not fail when the folder is
            ' missing.
            If Not fileInfo.Directory.Exists Then fileInfo.Directory.Create()

            ' The False argument overwrites any earlier file for the same PLC instead of appending
            ' to it.
            FileIO.FileSystem.WriteAllText(filePath, csv.ToString(tb), False)
            LogInfo("Saved File to Disk at: " & filePath)
        End Sub


        ''' <summary>
        ''' Writes the actuator section. The other control module generators follow the same query,
        ''' header, "*" row and per-record steps, and differ only in the query and the section name.
        ''' </summary>
        Private Sub GenerateTLActs(table As DataTable)
            Dim cmd = New SqlClient.SqlCommand(DatabaseQuerys.GetActuators(PlcNo), Settings.BatchConfigConnection)
            Dim da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt = New DataTable
            ' Fill opens the shared connection if it is closed and returns it to that state
            ' afterwards, so no explicit Open is needed here.
            da.Fill(dt)

            ' The header row passes six values, so Language3 stays empty in that row.
            table.Rows.Add("Actuator", "R", "Control Modules: Actuators", "", "", "")
            table.Rows.Add("Actuator", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each row As DataRow In dt.Rows
                ' Each result row must have a NO column and TEXT_0 to TEXT_2 columns, because the
                ' row overload of LanguageText reads those columns.
                table.Rows.Add("Actuator", "", "", row.Item("NO"), LanguageText(row, 0), LanguageText(row, 1), LanguageText(row, 2))
            Next row
        End Sub

        ''' <summary>
        ''' Same layout as the actuator section, built from the digital input query.
        ''' </summary>
        Private Sub GenerateTLDIns(table As DataTable)
            Dim cmd = New SqlClient.SqlCommand(DatabaseQuerys.GetDigitalInputs(PlcNo), Settings.BatchConfigConnection)
            Dim da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt = New DataTable
            da.Fill(dt)

            table.Rows.Add("DigitalInput", "R", "Control Modules: Digital Inputs", "", "", "")
            table.Rows.Add("DigitalInput", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each row As DataRow In dt.Rows
                table.Rows.Add("DigitalInput", "", "", row.Item("NO"), LanguageText(row, 0), LanguageText(row, 1), LanguageText(row, 2))
            Next row
        End Sub

        ''' <summary>
        ''' Same layout as the actuator section, built from the analog input query.
        ''' </summary>
        Private Sub GenerateTLAIns(table As DataTable)
            Dim cmd = New SqlClient.SqlCommand(DatabaseQuerys.GetAnalogInputs(PlcNo), Settings.BatchConfigConnection)
            Dim da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt = New DataTable
            da.Fill(dt)

            table.Rows.Add("AnalogInput", "R", "Control Modules: Analog Inputs", "", "", "")
            table.Rows.Add("AnalogInput", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each row As DataRow In dt.Rows
                table.Rows.Add("AnalogInput", "", "", row.Item("NO"), LanguageText(row, 0), LanguageText(row, 1), LanguageText(row, 2))
            Next row
        End Sub

        ''' <summary>
        ''' Same layout as the actuator section, built from the regulator query, under the section
        ''' name "PID".
        ''' </summary>
        Private Sub GenerateTLPID(table As DataTable)
            Dim cmd = New SqlClient.SqlCommand(DatabaseQuerys.GetRegulators(PlcNo), Settings.BatchConfigConnection)
            Dim da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt = New DataTable
            da.Fill(dt)

            table.Rows.Add("PID", "R", "Control Modules: Regulators", "", "", "")
            table.Rows.Add("PID", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each row As DataRow In dt.Rows
                table.Rows.Add("PID", "", "", row.Item("NO"), LanguageText(row, 0), LanguageText(row, 1), LanguageText(row, 2))
            Next row
        End Sub

        ''' <summary>
        ''' Same layout as the actuator section, built from the counter query, under the section
        ''' name "CNT".
        ''' </summary>
        Private Sub GenerateTLCnt(table As DataTable)
            Dim cmd = New SqlClient.SqlCommand(DatabaseQuerys.GetCounters(PlcNo), Settings.BatchConfigConnection)
            Dim da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt = New DataTable
            da.Fill(dt)

            table.Rows.Add("CNT", "R", "Control Modules: Counters", "", "", "")
            table.Rows.Add("CNT", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each row As DataRow In dt.Rows
                table.Rows.Add("CNT", "", "", row.Item("NO"), LanguageText(row, 0), LanguageText(row, 1), LanguageText(row, 2))
            Next row
        End Sub

        ''' <summary>
        ''' Same layout as the actuator section, built from the unit query.
        ''' </summary>
        Private Sub GenerateTLUnit(table As DataTable)
            Dim cmd = New SqlClient.SqlCommand(DatabaseQuerys.GetUnits(PlcNo), Settings.BatchConfigConnection)
            Dim da = New SqlClient.SqlDataAdapter(cmd)
            Dim dt = New DataTable
            da.Fill(dt)

            table.Rows.Add("Unit", "R", "Control Modules: Units", "", "", "")
            table.Rows.Add("Unit", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each row As DataRow In dt.Rows
                table.Rows.Add("Unit", "", "", row.Item("NO"), LanguageText(row, 0), LanguageText(row, 1), LanguageText(row, 2))
            Next row
        End Sub

        ''' <summary>
        ''' Recipes come from the batch configuration object model, not from SQL. Because the batch
        ''' areas are de-duplicated, each area's recipes are listed once, however many of the PLC's
        ''' units belong to that area.
        ''' </summary>
        Private Sub GenerateTLRecipes(table As DataTable)
            table.Rows.Add("Recipe", "R", "Recipes", "", "", "")
            table.Rows.Add("Recipe", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))


            For Each ba In GetBatchAreaForPLC(BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo))
                For Each currentRecipe In ba.GetRecipes()
                    table.Rows.Add("Recipe", "", "", currentRecipe.No, LanguageText(currentRecipe.Data, 0), LanguageText(currentRecipe.Data, 1), LanguageText(currentRecipe.Data, 2))
                Next currentRecipe
            Next ba
        End Sub

        Private Sub GenerateTLPhases(table As DataTable)
            table.Rows.Add("UnitPhases", "R", "Unit Phases", "", "", "")
            table.Rows.Add("UnitPhases", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each ba In GetBatchAreaForPLC(BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo))
                For Each cl In ba.GetClasses()
                    For Each ph In cl.GetPhases()
                        For Each un In cl.GetUnits()
                            ' Builds an entry number that combines unit and phase. For example,
                            ' unit 3 and phase 12 give 3012. The number stays unique only while
                            ' phase numbers are below 1000. The same phase text is repeated for
                            ' every unit that cl.GetUnits returns for the class.
                            Dim entryNo = un.No * 1000 + ph.No
                            table.Rows.Add("UnitPhases", "", "", entryNo, LanguageText(ph.Data, 0), LanguageText(ph.Data, 1), LanguageText(ph.Data, 2))
                        Next un
                    Next ph
                Next cl
            Next ba
        End Sub

        Private Sub GenerateTLParameters(table As DataTable)
            table.Rows.Add("UnitParameters", "R", "Unit Parameters", "", "", "")
            table.Rows.Add("UnitParameters", "", "", "*", LanguageText("????", 0), LanguageText("????", 1), LanguageText("????", 2))

            For Each ba In GetBatchAreaForPLC(BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo))
                For Each cl In ba.GetClasses()
                    For Each ph In cl.GetPhases()
                        For Each un In cl.GetUnits()
                            For Each par In ph.GetParameters()
                                ' Packs unit, phase and parameter into one number. For example,
                                ' unit 3, phase 12 and parameter 5 give 30000 + 1200 + 5 = 31205.
                                ' The number stays unique only while phase and parameter numbers
                                ' are below 100.
                                Dim entryNo = un.No * 10000 + ph.No * 100 + par.No
                                table.Rows.Add("UnitParameters", "", "", entryNo, LanguageText(par.Data, 0), LanguageText(par.Data, 1), LanguageText(par.Data, 2))
                            Next par
                        Next un
                    Next ph
                Next cl
            Next ba
        End Sub

        ''' <summary>
        ''' Finds the batch areas by walking from each of the PLC's units up two parents. It keeps
        ''' each area once, in the order it was first reached, so a PLC with no units returns an
        ''' empty list and the process sections then hold only their header and "*" rows.
        ''' </summary>
        Private Function GetBatchAreaForPLC(targetPlc As SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC) As List(Of BatchArea)
            Dim bcCon As New BatchConfig(Settings.BatchConfigConnection)
            Dim unitList As List(Of Unit) = targetPlc.GetUnits()

            'get BatchAreaList - no doubles
            Dim batchAreaIDList As New List(Of Integer)
            Dim batchAreaList As New List(Of BatchArea)
            For Each uni In unitList
                Dim currentBatchArea As BatchArea = uni.Parent.Parent 'Unit > Class > BatchArea
                ' Areas are matched by their No, so two area objects with the same number count as
                ' one.
                If batchAreaIDList.Contains(currentBatchArea.No) Then Continue For
                batchAreaIDList.Add(currentBatchArea.No)
                batchAreaList.Add(currentBatchArea)
            Next
            Return batchAreaList
        End Function


        ''' <summary>
        ''' Maps language slot 1 to TEXT_1 and slot 2 to TEXT_2. Every other value, including 0,
        ''' falls back to TEXT_0, and the result is the setting name, "=", and the column value.
        ''' </summary>
        Private Function LanguageText(row As DataRow, langID As SeldaRio.BatchXpert.Localization.EnumLanguageID)
            Select Case langID
                Case 1
                    Return Settings.BX_Text_1.Name & "=" & row.Item("TEXT_1")
                Case 2
                    Return Settings.BX_Text_2.Name & "=" & row.Item("TEXT_2")
                Case Else
                    Return Settings.BX_Text_0.Name & "=" & row.Item("TEXT_0")
            End Select
        End Function

        ''' <summary>
        ''' Gives the same slot-to-name mapping as the row overload, but for a literal text; the "*"
        ''' rows use it for their language columns.
        ''' </summary>
        Private Function LanguageText(text As String, langID As SeldaRio.BatchXpert.Localization.EnumLanguageID)
            Select Case langID
                Case 1
                    Return Settings.BX_Text_1.Name & "=" & text
                Case 2
                    Return Settings.BX_Text_2.Name & "=" & text
                Case Else
                    Return Settings.BX_Text_0.Name & "=" & text
            End Select
        End Function

#End Region

    End Class

End Namespace
