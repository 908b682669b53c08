' Builds, for one PLC, an Excel workbook of WinCC TIA Portal text lists for each of the three
' configured languages. ExecuteTask calls GenerateTextListsForCulture once per language. That
' method writes a "TextList" sheet describing every list, then a "TextListEntry" sheet that the
' generators fill in call order. Control-module lists come from SQL queries filtered by PlcNo.
' Recipe, phase, parameter and enumeration lists come from the batch configuration objects. Each
' row goes through ApendRow, which appends below the sheet's used range, so PlcNo, ModulesToExport
' and ExportProcessModules must be set before ExecuteTask runs.
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.Localization
Imports OfficeOpenXml

Namespace EngineeringTools.HMI.WinCCTiaPortal

    Public Class WinCCTIAPortalTextListGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Defaults to PLC 1. The value feeds every SQL query, every configuration lookup and the
        ''' output file name.
        ''' </summary>
        Private _PlcNo As Integer = 1

        ''' <summary>
        ''' Starts empty, so no control-module entries are written unless a caller adds module
        ''' kinds. The property is read-only, so callers fill this same list rather than replacing
        ''' it.
        ''' </summary>
        Private _ModulesToExport As New List(Of EnumControlModules)
        Public ReadOnly Property ModulesToExport As List(Of EnumControlModules)
            Get
                Return _ModulesToExport
            End Get
        End Property

        ''' <summary>
        ''' When True, the recipe, phase, parameter and enumeration-value lists are appended after
        ''' the control-module lists.
        ''' </summary>
        Private _ExportProcessModules As Boolean = True

        ''' <summary>
        ''' Read once from the settings singleton when the task is created. It supplies the three
        ''' cultures and the configuration database connection.
        ''' </summary>
        Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

        Public Property PlcNo As Integer
            Get
                Return _PlcNo
            End Get
            Set(value As Integer)
                _PlcNo = value
            End Set
        End Property

        Public Property ExportProcessModules As Boolean
            Get
                Return _ExportProcessModules
            End Get
            Set(value As Boolean)
                _ExportProcessModules = value
            End Set
        End Property

        Private ReadOnly Property Settings As BasicSettings
            Get
                Return _Settings
            End Get
        End Property

        ''' <summary>
        ''' Progress is set before each language is processed. At value 3 the third file is still
        ''' being built, not finished.
        ''' </summary>
        Public Overrides Sub ExecuteTask()

            ProgressTotal = 3
            Progress = 1

            GenerateTextListsForCulture(Settings.BX_Text_0, EnumLanguageID.LANGUAGE_0)
            Progress = 2
            GenerateTextListsForCulture(Settings.BX_Text_1, EnumLanguageID.LANGUAGE_1)
            Progress = 3
            GenerateTextListsForCulture(Settings.BX_Text_2, EnumLanguageID.LANGUAGE_2)

        End Sub

        ''' <summary>
        ''' The culture only labels the text column and names the file. bXlang chooses which TEXT_n
        ''' column LanguageText reads. The order of the generator calls below fixes the row order in
        ''' TextListEntry.
        ''' </summary>
        Private Sub GenerateTextListsForCulture(culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            LogInfo("Starting Generation for culture '" & culture.Name & "'")
            ' If any generator throws, the Using block disposes the package without saving. The
            ' exception propagates, so this culture and any later cultures get no file.
            Using package As New ExcelPackage()

            Dim table = package.Workbook.Worksheets.Add("TextList")
            GenerateTLDescriptionWorksheet(table, culture, bXlang)


            ' The variable is reused for the entry sheet. Every generator below appends to this
            ' sheet.
            table = package.Workbook.Worksheets.Add("TextListEntry")

            ' Header row for the six columns that every later ApendRow call fills in this order:
            ' entry name, parent list, default flag, value, localized text, and an always-empty
            ' FieldInfos.
            ApendRow(table, {"Name", "Parent", "DefaultEntry", "Value", $"Text[{culture.Name}]", "FieldInfos"})


            ' Each module kind is checked independently. The TextList sheet still describes all
            ' lists, even those that get no entries here.
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_ACTUATOR) Then
                GenerateTLActs(table, culture, bXlang)
            End If
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_BINARY_INPUT) Then
                GenerateTLDIns(table, culture, bXlang)
            End If
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_ANALOG_INPUT) Then
                GenerateTLAIns(table, culture, bXlang)
            End If
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_REGULATOR) Then
                GenerateTLPID(table, culture, bXlang)
            End If
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_COUNTER) Then
                GenerateTLCnt(table, culture, bXlang)
            End If
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_MESSAGE) Then
                GenerateTLMsg(table, culture, bXlang)
            End If
            If ModulesToExport.Contains(EnumControlModules.CONTROLMODULE_PHASEBASED_UNIT) Then
                GenerateTLUnit(table, culture, bXlang)
            End If

            If ExportProcessModules Then
                GenerateTLRecipes(table, culture, bXlang)
                GenerateTLPhases(table, culture, bXlang)
                GenerateTLParameters(table, culture, bXlang)
                GenerateTLEnumerationValues(table, culture, bXlang)
            End If

            ' Each culture gets its own file per PLC, for example PLC1_TextLists_de-DE.xlsx.
            Dim fn As String = $"{OutputPath}\PLC{PlcNo}_TextLists_{culture.Name}.xlsx"
            Dim fi As New IO.FileInfo(fn)

            ' The output directory is created on demand. An existing file of the same name is
            ' removed before saving.
            If Not fi.Directory.Exists Then fi.Directory.Create()
            If fi.Exists Then fi.Delete()
            package.SaveAs(fi)

            LogInfo("Saved File to Disk for culture '" & culture.Name & " at: " & fn)
            End Using

        End Sub

        ''' <summary>
        ''' Writes one row per list name that later entries use as their Parent. Every list uses a
        ''' Decimal range, and the comments record how composite values are built.
        ''' </summary>
        Private Sub GenerateTLDescriptionWorksheet(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
            ApendRow(table, {"Name", "ListRange", $"Comment[{culture.Name}]"})
            Dim comment As String = "The Actuators form the PLC"
            ApendRow(table, {"Actuator", "Decimal", comment})
            comment = "The Digital inputs from the PLC"
            ApendRow(table, {"DigitalInput", "Decimal", comment})
            comment = "The Analog Inputs from the PLC"
            ApendRow(table, {"AnalogInput", "Decimal", comment})
            comment = "The Regulators from the PLC"
            ApendRow(table, {"PID", "Decimal", comment})
            comment = "The Counters from the PLC"
            ApendRow(table, {"Counter", "Decimal", comment})
            comment = "The Messages from the PLC"
            ApendRow(table, {"Message", "Decimal", comment})
            comment = "The Units from the PLC"
            ApendRow(table, {"Unit", "Decimal", comment})
            ' For example, unit 2, phase 3, parameter position 5 gives 2 × 100000 + 3 × 100 + 5 =
            ' 200305.
            comment = "The Configured Parameters of the Units: UnitNo X 100000 + (Phase Number X 100) + ParameterModuleNo"
            ApendRow(table, {"UnitParameters", "Decimal", comment})
            ' For example, unit 2, phase 3 gives 2003.
            comment = "The Configured Phases of an Unit: UnitNo X 1000 + Phase Number"
            ApendRow(table, {"UnitPhases", "Decimal", comment})
            comment = "The Configured Parameters UoM of the Units: UnitNo X 100000 + (Phase Number X 100) + ParameterModuleNo"
            ApendRow(table, {"UnitParameters_UoM", "Decimal", comment})
            comment = "The Configured Parameters Types of the Units: UnitNo X 100000 + (Phase Number X 100) + ParameterModuleNo"
            ApendRow(table, {"UnitParameters_Types", "Decimal", comment})
            comment = "The Configured Parameters Visu-types of the Units: UnitNo X 100000 + (Phase Number X 100) + ParameterModuleNo"
            ApendRow(table, {"UnitParameters_VisuTypes", "Decimal", comment})
            comment = "The Configured Parameters Enumeration IDs of the Units: UnitNo X 100000 + (Phase Number X 100) + ParameterModuleNo"
            ApendRow(table, {"UnitParameters_EnumIDs", "Decimal", comment})
            comment = "The Configured Enumeration Values"
            ApendRow(table, {"EnumerationsValues", "Decimal", comment})
            comment = "The configured Recipes"
            ApendRow(table, {"Recipes", "Decimal", comment})
            comment = "The configured Recipes as compact list"
            ApendRow(table, {"UnitRecipeList", "Decimal", comment})
        End Sub

        ''' <summary>
        ''' The pattern shared by the six control-module generators: fill a DataTable from the
        ''' PLC-filtered query, write a default entry with value 0 and placeholder text, then write
        ''' one entry per row. Each row supplies its name suffix and value from NO and its text from
        ''' LanguageText. The query result therefore needs NO and TEXT_0 to TEXT_2 columns.
        ''' SqlDataAdapter.Fill opens a closed connection itself and closes it again.
        ''' </summary>
        Private Sub GenerateTLActs(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetActuators(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ApendRow(table, {"Actuator_0", "Actuator", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ' The Object values from the DataRow go into a String array through implicit
                ' conversion. A row whose NO is 0 would add a second entry named Actuator_0.
                ApendRow(table, {"Actuator_" & dr("NO"), "Actuator", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next

        End Sub

        ''' <summary>
        ''' Same pattern as GenerateTLActs, using the digital-input query and the DigitalInput list.
        ''' </summary>
        Private Sub GenerateTLDIns(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetDigitalInputs(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ApendRow(table, {"DigitalInput_0", "DigitalInput", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ApendRow(table, {"DigitalInput_" & dr("NO"), "DigitalInput", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next

        End Sub

        ''' <summary>
        ''' Same pattern as GenerateTLActs, using the analog-input query and the AnalogInput list.
        ''' </summary>
        Private Sub GenerateTLAIns(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetAnalogInputs(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ApendRow(table, {"AnalogInput_0", "AnalogInput", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ApendRow(table, {"AnalogInput_" & dr("NO"), "AnalogInput", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next

        End Sub

        ''' <summary>
        ''' Same pattern as GenerateTLActs, using the regulator query.
        ''' </summary>
        Private Sub GenerateTLPID(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetRegulators(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ' Entry names use the Regulator_ prefix, while the parent list is named PID to match
            ' the TextList sheet.
            ApendRow(table, {"Regulator_0", "PID", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ApendRow(table, {"Regulator_" & dr("NO"), "PID", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next

        End Sub

        ''' <summary>
        ''' Same pattern as GenerateTLActs, using the counter query and the Counter list.
        ''' </summary>
        Private Sub GenerateTLCnt(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetCounters(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ApendRow(table, {"Counter_0", "Counter", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ApendRow(table, {"Counter_" & dr("NO"), "Counter", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next

        End Sub

        ''' <summary>
        ''' Same pattern as GenerateTLActs, using the message query and the Message list.
        ''' </summary>
        Private Sub GenerateTLMsg(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetMessages(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ApendRow(table, {"Message_0", "Message", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ApendRow(table, {"Message_" & dr("NO"), "Message", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next
        End Sub

        ''' <summary>
        ''' Same pattern as GenerateTLActs, using the unit query and the Unit list.
        ''' </summary>
        Private Sub GenerateTLUnit(ByVal table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)

            Dim cmd As New SqlCommand(DatabaseQuerys.GetUnits(PlcNo), Settings.BatchConfigConnection)
            Dim da As New SqlDataAdapter(cmd)
            Dim data As New DataTable()
            da.Fill(data)

            ApendRow(table, {"Unit_0", "Unit", "True", "0", "????", ""})

            For Each dr As DataRow In data.Rows
                ApendRow(table, {"Unit_" & dr("NO"), "Unit", "", dr("NO"), LanguageText(dr, bXlang), ""})
            Next

        End Sub

        ''' <summary>
        ''' Walks every class in the batch areas that hold this PLC's units. Each phase of a class
        ''' is paired with each unit of that class. Phase numbers of 1000 or more would overlap the
        ''' next unit's range.
        ''' </summary>
        Private Sub GenerateTLPhases(table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
            ApendRow(table, {"UnitPhase_0", "UnitPhases", "True", "0", "????", ""})
            For Each ba In GetBatchAreaForPLC(PlcNo)
                For Each [class] In ba.GetClasses()
                    For Each phase In [class].GetPhases()
                        For Each unit In [class].GetUnits()
                            ' For example, unit 4 and phase 12 give 4 × 1000 + 12 = 4012.
                            Dim no = unit.No * 1000 + phase.No
                            ' phase.Data is passed to LanguageText, so it must be a DataRow with
                            ' TEXT_0 to TEXT_2 columns.
                            ApendRow(table, {"UnitPhase_" & no, "UnitPhases", "", no, LanguageText(phase.Data, bXlang), ""})
                        Next
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Writes five lists that share one key per parameter. Default entries have empty text for
        ''' names and UoM, and "0" for the three numeric lists. The key uses the parameter's 1-based
        ''' position in GetParameters, not a stored number, so reordering parameters changes the
        ''' keys.
        ''' </summary>
        Private Sub GenerateTLParameters(table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
            ApendRow(table, {"UnitParameter_0", "UnitParameters", "True", "0", "", ""})
            ApendRow(table, {"UnitParameters_UoM_0", "UnitParameters_UoM", "True", "0", "", ""})
            ApendRow(table, {"UnitParameters_Types_0", "UnitParameters_Types", "True", "0", "0", ""})
            ApendRow(table, {"UnitParameters_VisuTypes_0", "UnitParameters_VisuTypes", "True", "0", "0", ""})
            ApendRow(table, {"UnitParameters_EnumIDs_0", "UnitParameters_EnumIDs", "True", "0", "0", ""})
            For Each ba In GetBatchAreaForPLC(PlcNo)
                For Each [class] In ba.GetClasses()
                    For Each phase In [class].GetPhases()
                        For Each unit In [class].GetUnits()

                            ' The parameter list is fetched again for each unit, but it depends
                            ' only on the phase.
                            Dim parameters = phase.GetParameters
                            For i = 1 To parameters.Count

                                Dim parameter = parameters(i - 1)
                                ' For example, unit 3, phase 7, third parameter gives 300000 + 700
                                ' + 3 = 300703. More than 99 parameters in a phase would spill
                                ' into the next phase's keys.
                                Dim no = unit.No * 100000 + phase.No * 100 + i
                                ApendRow(table, {"UnitParameter_" & no, "UnitParameters", "", no, LanguageText(parameter.Data, bXlang), ""})

                            Next

                            For i = 1 To parameters.Count

                                Dim parameter = parameters(i - 1)
                                Dim no = unit.No * 100000 + phase.No * 100 + i
                                ' A UoM entry is written for every parameter, even when its unit
                                ' text is empty.
                                ApendRow(table, {"UnitParameters_UoM_" & no, "UnitParameters_UoM", "", no, parameter.UnitOfMeasurement, ""})

                            Next

                            For i = 1 To parameters.Count

                                Dim parameter = parameters(i - 1)

                                ' Parameters of type NONE get no entry, so the HMI shows the
                                ' list's default entry "0" for them. Other types convert
                                ' implicitly to their numeric text.
                                If parameter.Type = EnumParameterType.NONE Then
                                    Continue For
                                End If

                                Dim no = unit.No * 100000 + phase.No * 100 + i
                                ApendRow(table, {"UnitParameters_Types_" & no, "UnitParameters_Types", "", no, parameter.Type, ""})

                            Next

                            For i = 1 To parameters.Count

                                Dim parameter = parameters(i - 1)

                                ' Parameters whose VisuType is NONE are skipped and fall back to
                                ' the default entry "0".
                                If parameter.VisuType = EnumParameterVisuType.NONE Then
                                    Continue For
                                End If

                                Dim no = unit.No * 100000 + phase.No * 100 + i
                                ApendRow(table, {"UnitParameters_VisuTypes_" & no, "UnitParameters_VisuTypes", "", no, parameter.VisuType, ""})

                            Next

                            For i = 1 To parameters.Count

                                Dim parameter = parameters(i - 1)

                                ' Only ENUM parameters with a non-zero enumeration number get an
                                ' entry. Or evaluates both operands, which has no side effects
                                ' here.
                                If parameter.EnumNo = 0 Or parameter.Type <> EnumParameterType.ENUM Then
                                    Continue For
                                End If

                                Dim no = unit.No * 100000 + phase.No * 100 + i
                                ApendRow(table, {"UnitParameters_EnumIDs_" & no, "UnitParameters_EnumIDs", "", no, parameter.EnumNo, ""})

                            Next

                        Next
                    Next
                Next
            Next
        End Sub

        ''' <summary>
        ''' Exports every enumeration in the configuration, with no filtering by PLC. The key is
        ''' enumeration.No × 10000 + value; for example, enumeration 5, value 12 gives 50012.
        ''' </summary>
        Private Sub GenerateTLEnumerationValues(table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
            Dim reader As New BatchConfigReader(BatchConfig)

            ApendRow(table, {"EnumerationsValue_0", "EnumerationsValues", "True", "0", "", ""})
            For Each enumeration In reader.GetEnumerations()
                For Each ev In enumeration.GetEnumerationValues()
                    ' Only values 0 to 999 are written, so key offsets from 1000 to 9999 stay
                    ' unused. A value of 0 in enumeration 0 would produce a second
                    ' EnumerationsValue_0 entry.
                    If ev.Value < 1000 And ev.Value >= 0 Then
                        ApendRow(table, {"EnumerationsValue_" & enumeration.No * 10000 + ev.Value, "EnumerationsValues", "", enumeration.No * 10000 + ev.Value, LanguageText(ev.Data, bXlang), ""})
                    End If
                Next
            Next

        End Sub

        ''' <summary>
        ''' For each unit on this PLC, writes two lists from the recipes of the unit's class.
        ''' Recipes is keyed by unit × 10000 + recipe number. UnitRecipeList is keyed by unit ×
        ''' 10000 + running position, with the recipe number as its text. For example, unit 2 with
        ''' recipes 7 and 15 gives Recipe_20007, Recipe_20015, UnitRecipeList_20001 = 7 and
        ''' UnitRecipeList_20002 = 15.
        ''' </summary>
        Private Sub GenerateTLRecipes(table As ExcelWorksheet, culture As Globalization.CultureInfo, bXlang As EnumLanguageID)
            ApendRow(table, {"Recipe_0", "Recipes", "True", "0", "", ""})
            ApendRow(table, {"UnitRecipeList_0", "UnitRecipeList", "True", "0", "", ""})
            Dim reader As New RecipeReader(BatchConfig)

            Dim targetPlc = BatchConfiguration.PLC.GetPLC(BatchConfig, PlcNo)
            Dim count = 0
            For Each unit In targetPlc.GetUnits()
                ' The position counter restarts for each unit, so every unit's compact list starts
                ' at 1.
                count = 0
                ' Recipes are looked up by the unit's class, so units of the same class list the
                ' same recipes.
                For Each recipe In reader.GetRecipesOfClass(unit.Parent)
                    Dim no = unit.No * 10000 + recipe.No
                    ApendRow(table, {"Recipe_" & no, "Recipes", "", no, LanguageText(recipe.Data, bXlang), ""})
                    count += 1
                    ' The key variable is reused for the compact list, which uses the running
                    ' position instead of the recipe number.
                    no = unit.No * 10000 + count
                    ApendRow(table, {"UnitRecipeList_" & no, "UnitRecipeList", "", no, recipe.No, ""})
                Next
            Next

        End Sub

        ''' <summary>
        ''' Climbs from each unit of the PLC through Parent.Parent to its batch area. Areas are
        ''' de-duplicated by number and kept in first-seen order. A PLC with no units returns an
        ''' empty list, and then the phase and parameter lists hold only their defaults.
        ''' </summary>
        Private Function GetBatchAreaForPLC(plcNo As Integer) As List(Of BatchArea)
            Dim units = BatchConfiguration.PLC.GetPLC(BatchConfig, plcNo).GetUnits()

            Dim nos As New List(Of Integer)
            Dim tableList = New List(Of BatchArea)

            For Each u In units

                Dim ba = u.Parent.Parent
                If Not nos.Contains(ba.No) Then
                    nos.Add(ba.No)
                    tableList.Add(ba)
                End If

            Next

            Return tableList

        End Function

        ''' <summary>
        ''' Having no declared return type, the function returns Object. An unrecognized language
        ''' falls back to TEXT_0. A missing column makes the DataRow indexer throw.
        ''' </summary>
        Private Function LanguageText(datarow As DataRow, langID As EnumLanguageID)

            Select Case langID
                Case EnumLanguageID.LANGUAGE_0
                    Return datarow("TEXT_0")
                Case EnumLanguageID.LANGUAGE_1
                    Return datarow("TEXT_1")
                Case EnumLanguageID.LANGUAGE_2
                    Return datarow("TEXT_2")
                Case Else
                    Return datarow("TEXT_0")
            End Select

        End Function

        ''' <summary>
        ''' A new sheet has no Dimension, so writing starts at row 1. Otherwise the row after the
        ''' last used row is chosen, recomputed on every call. Values fill consecutive columns
        ''' starting at column 1.
        ''' </summary>
        Private Sub ApendRow(worksheet As ExcelWorksheet, Data As String())
            Dim row As Integer
            If worksheet.Dimension Is Nothing Then
                row = 1
            Else
                row = worksheet.Dimension.End.Row + 1
            End If
            Dim column As Integer = 1
            For Each Str As String In Data
                worksheet.Cells(row, column).Value = Str
                column += 1
            Next

        End Sub

        ''' <summary>
        ''' Rethrows the given exception to the caller unchanged.
        ''' </summary>
        Private Sub HandleError(ex As Exception)
            Throw ex
        End Sub

    End Class
End Namespace
