' Builds Movicon text-list CSV files for the units of one PLC: phase lists, recipe lists, unit
' property names with their units, and phase parameter names. ExecuteTask walks the PLC's units,
' calls one generator per list kind for each unit, and appends the returned rows into four
' accumulating tables. All of these tables come from CreateNewTable, so they share one schema: an
' ID column plus three language columns. In per-unit style each generator also writes its own CSV
' at once. In the all-units-in-one-file style, ExecuteTask writes the four merged tables after the
' loop. List style and unit-number padding come from the Movicon settings held by the instance,
' and PlcNo appears in every file name and row ID.
Imports BatchXpert_Project_Engineering_Tool.ProjectEngineering
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.HMI.Movicon
Imports BatchXpert_Project_Engineering_Tool.My
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.HMI.Movicon
    Public Class MoviconProcessTextlistGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Selects which PLC's units are read. It appears as "PLCx{n}" in row IDs and as "PLC{n}"
        ''' in file names; with the default 1 that gives "PLCx1_..." and "PLC1_...".
        ''' </summary>
        Public Property PlcNo As Integer = 1
        ''' <summary>
        ''' When False, GeneratePhases is never called, so no phase rows or per-unit phase files are
        ''' made; in one-file style the phase file is still written, from the empty table.
        ''' </summary>
        Public Property ExportPhaseNames As Boolean
        ''' <summary>
        ''' Same switch for recipes: when False, the one-file recipe list is written from an empty
        ''' table.
        ''' </summary>
        Public Property ExportRecipeNames As Boolean
        Public Property ExportParameterNames As Boolean
        ''' <summary>
        ''' Read once, when the generator is constructed, from the application-wide settings
        ''' instance.
        ''' </summary>
        Private ReadOnly Property Settings As MoviconSettings = ApplicationSettings.Instance.MoviconSettings

        Public Overrides Sub ExecuteTask()
            ' BatchConfig is taken from the base task; units are processed in the order GetUnits
            ' returns them.
            Dim l As List(Of BatchConfiguration.Unit) = BatchConfiguration.PLC.GetPLC(BatchConfig, Me.PlcNo).GetUnits
            Me.ProgressTotal = l.Count
            Me.Progress = 0
            Dim TableUnitPhases As DataTable = CreateNewTable()
            Dim TableUnitRecipes As DataTable = CreateNewTable()
            Dim TableUnitProperties As DataTable = CreateNewTable()
            Dim TableUnitParameters As DataTable = CreateNewTable()
            ' The tables have no primary key, so Merge simply appends each unit's rows after the
            ' rows of earlier units.
            For Each u In l
                If Me.ExportPhaseNames Then TableUnitPhases.Merge(GeneratePhases(u))
                If Me.ExportRecipeNames Then TableUnitRecipes.Merge(GenerateRecipes(u))
                ' Properties and parameters are generated for every unit, independent of the two
                ' export switches.
                TableUnitProperties.Merge(GenerateProperties(u))
                TableUnitParameters.Merge(GenerateParameters(u))
                ' Progress counts finished units, reaching ProgressTotal after the last one.
                Me.Progress += 1
            Next
            ' In per-unit style the generators have already written their files, and the merged
            ' tables are not used further.
            If Me.Settings.UnitTextlistGenerationStyle = MoviconSettings.UnitTextListStyle.AllUnitsInOneFile Then
                ' One writer serves all four combined files, with ';' between fields and "//" as
                ' header token; the per-unit writers set only the header token.
                Dim w As New SeldaRio.Strings.CSVStringWriter() With {.HeaderToken = "//", .Delimiter = ";"c}
                Dim PathPhases As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit_Phases.csv"
                Dim fiPhases As New IO.FileInfo(PathPhases)
                ' The output folder is created when missing so the write that follows has a target
                ' directory.
                If Not fiPhases.Directory.Exists Then fiPhases.Directory.Create()
                ' The texts are written as UTF-8, like the other Movicon lists. The False argument
                ' overwrites an existing file rather than appending to it.
                FileIO.FileSystem.WriteAllText(PathPhases, w.ToString(TableUnitPhases), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & PathPhases)
                Dim PathRecipes As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit_Recipes.csv"
                Dim fiRecipes As New IO.FileInfo(PathRecipes)
                If Not fiRecipes.Directory.Exists Then fiRecipes.Directory.Create()
                FileIO.FileSystem.WriteAllText(PathRecipes, w.ToString(TableUnitRecipes), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & PathRecipes)
                Dim PathProperties As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit_Properties.csv"
                Dim fiProperties As New IO.FileInfo(PathProperties)
                If Not fiProperties.Directory.Exists Then fiProperties.Directory.Create()
                FileIO.FileSystem.WriteAllText(PathProperties, w.ToString(TableUnitProperties), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & PathProperties)
                Dim PathParameters As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit_Parameters.csv"
                Dim fiParameters As New IO.FileInfo(PathParameters)
                If Not fiParameters.Directory.Exists Then fiParameters.Directory.Create()
                FileIO.FileSystem.WriteAllText(PathParameters, w.ToString(TableUnitParameters), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & PathParameters)
            End If
        End Sub

        ''' <summary>
        ''' Every generator fills rows positionally (ID, then text 0, 1, 2), so this column order
        ''' must stay fixed. The three language names must differ, because DataTable raises
        ''' DuplicateNameException on a repeated column name.
        ''' </summary>
        Private Function CreateNewTable() As DataTable
            Dim Table As New DataTable()
            Table.Columns.Add("ID_STRING")
            Table.Columns.Add(ApplicationSettings.Instance.BasicSettings.BX_Text_0.EnglishName)
            Table.Columns.Add(ApplicationSettings.Instance.BasicSettings.BX_Text_1.EnglishName)
            Table.Columns.Add(ApplicationSettings.Instance.BasicSettings.BX_Text_2.EnglishName)
            Return Table
        End Function

        Private Function GeneratePhases(ByVal Unit As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit) As DataTable
            LogInfo("Generating Phases for Unit No: " & Unit.No)
            Dim Table = CreateNewTable()
            ' The phases must come sorted by ascending No, each number once: the last element's No
            ' bounds the loop, and CurrentPhase advances only on a match.
            Dim Phases = Unit.Parent.GetPhases()
            Dim CurrentPhase = 0
            Dim i = 0
            Dim PhasesT0 As New Text.StringBuilder
            Dim PhasesT1 As New Text.StringBuilder
            Dim PhasesT2 As New Text.StringBuilder
            ' The list is positional: each slot ends with "|", and slot i holds the text of phase
            ' number i, counting from 0. A number with no phase leaves its slot empty.
            ' A class without phases gives an empty list.
            For j = 0 To If(Phases.Count > 0, Phases(Phases.Count - 1).No, -1)
                ' i runs in step with j. For example, phases 0, 2 and 3 with texts A, B and C give
                ' "A||B|C|", because slot 1 stays empty.
                If Phases(CurrentPhase).No = i Then
                    Dim p = Phases(CurrentPhase)
                    PhasesT0.Append(p.Data.Item("TEXT_0"))
                    PhasesT1.Append(p.Data.Item("TEXT_1"))
                    PhasesT2.Append(p.Data.Item("TEXT_2"))
                    CurrentPhase += 1
                End If
                PhasesT0.Append("|")
                PhasesT1.Append("|")
                PhasesT2.Append("|")
                i += 1
            Next
            ' For PLC 1 and unit 7, FourDigit gives "PLCx1_Unit0007_Phases" and the other scheme
            ' gives "PLCx1_Unit007_Phases"; phase numbers such as "_Phase2" are not padded.
            If Me.Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("0000")}_Phases", PhasesT0.ToString, PhasesT1.ToString, PhasesT2.ToString)
                For Each p In Phases
                    Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("0000")}_Phase{p.No}", p.Data.Item("TEXT_0"), p.Data.Item("TEXT_1"), p.Data.Item("TEXT_2"))
                Next
                ' The unit's own three texts are stored under the "_Name" ID next to its phase
                ' rows.
                Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("0000")}_Name", Unit.Data.Item("TEXT_0"), Unit.Data.Item("TEXT_1"), Unit.Data.Item("TEXT_2"))
            Else
                Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("000")}_Phases", PhasesT0.ToString, PhasesT1.ToString, PhasesT2.ToString)
                For Each p In Phases
                    Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("000")}_Phase{p.No}", p.Data.Item("TEXT_0"), p.Data.Item("TEXT_1"), p.Data.Item("TEXT_2"))
                Next
                Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("000")}_Name", Unit.Data.Item("TEXT_0"), Unit.Data.Item("TEXT_1"), Unit.Data.Item("TEXT_2"))
            End If
            ' The table is returned in both styles; the per-unit branch first writes it to disk.
            If Me.Settings.UnitTextlistGenerationStyle = MoviconSettings.UnitTextListStyle.AllUnitsInOneFile Then
                Return Table
            Else
                Dim w As New SeldaRio.Strings.CSVStringWriter() With {.HeaderToken = "//"}
                ' The file name uses the unpadded unit number, e.g. "PLC1_Unit7_Phases.csv",
                ' whatever the naming scheme.
                Dim Path As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit{Unit.No}_Phases.csv"
                Dim fi As New IO.FileInfo(Path)
                If Not fi.Directory.Exists Then fi.Directory.Create()
                FileIO.FileSystem.WriteAllText(Path, w.ToString(Table), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & Path)
                Return Table
            End If
        End Function

        Private Function GenerateProperties(ByVal Unit As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit) As DataTable
            LogInfo("Generating Properties for Unit No: " & Unit.No)
            Dim Table = CreateNewTable()
            ' Properties come from the unit's parent, so units sharing a parent get the same
            ' property rows under their own unit IDs.
            Dim Properties = Unit.Parent.GetProperties
            If Me.Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                For Each p In Properties
                    ' Property numbers are padded to two digits, e.g. unit 7, property 3 gives
                    ' "PLCx1_Unit0007_Property03_Name".
                    Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("0000")}_Property{p.No.ToString("00")}_Name", p.Data.Item("TEXT_0"), p.Data.Item("TEXT_1"), p.Data.Item("TEXT_2"))
                    ' A unit of measurement has no translations, so the same value fills all three
                    ' language columns.
                    Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("0000")}_Property{p.No.ToString("00")}_UoM", p.UnitOfMeasurement, p.UnitOfMeasurement, p.UnitOfMeasurement)
                Next
            Else
                For Each p In Properties
                    Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("000")}_Property{p.No.ToString("00")}_Name", p.Data.Item("TEXT_0"), p.Data.Item("TEXT_1"), p.Data.Item("TEXT_2"))
                    Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("000")}_Property{p.No.ToString("00")}_UoM", p.UnitOfMeasurement, p.UnitOfMeasurement, p.UnitOfMeasurement)
                Next
            End If
            If Me.Settings.UnitTextlistGenerationStyle = MoviconSettings.UnitTextListStyle.AllUnitsInOneFile Then
                Return Table
            Else
                Dim w As New SeldaRio.Strings.CSVStringWriter() With {.HeaderToken = "//"}
                Dim Path As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit{Unit.No}_Properties.csv"
                Dim fi As New IO.FileInfo(Path)
                If Not fi.Directory.Exists Then fi.Directory.Create()
                FileIO.FileSystem.WriteAllText(Path, w.ToString(Table), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & Path)
                Return Table
            End If
        End Function

        Private Function GenerateRecipes(ByVal Unit As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit) As DataTable
            LogInfo("Generating Recipes for Unit No: " & Unit.No)
            Dim Table = CreateNewTable()
            ' Recipes come from the unit's grandparent, so every unit under that area gets an
            ' identical recipe list.
            Dim Recipes = Unit.Parent.Parent.GetRecipes
            Dim CurrentRecipe = 0
            Dim i = 1
            Dim RecipesT0 As New Text.StringBuilder
            Dim RecipesT1 As New Text.StringBuilder
            Dim RecipesT2 As New Text.StringBuilder
            ' Recipe numbering starts at 1, so slot 0 holds the "---" placeholder.
            RecipesT0.Append("---|")
            RecipesT1.Append("---|")
            RecipesT2.Append("---|")
            ' An area without recipes gives only the placeholder.
            For i = 1 To If(Recipes.Count > 0, Recipes(Recipes.Count - 1).No, 0)
                ' The count check stops indexing past the last recipe. With recipes 1 and 3 named
                ' R1 and R3, the result is "---|R1||R3|". Recipes must be in ascending No for
                ' their texts to reach their slots.
                If Recipes.Count > CurrentRecipe AndAlso Recipes(CurrentRecipe).No = i Then
                    Dim p = Recipes(CurrentRecipe)
                    RecipesT0.Append(p.Data.Item("TEXT_0"))
                    RecipesT1.Append(p.Data.Item("TEXT_1"))
                    RecipesT2.Append(p.Data.Item("TEXT_2"))
                    CurrentRecipe += 1
                End If
                RecipesT0.Append("|")
                RecipesT1.Append("|")
                RecipesT2.Append("|")
            Next
            If Me.Settings.ModuleNamingScheme = MoviconSettings.ModuleNamingSchemeOptions.FourDigit Then
                Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("0000")}_Recipes", RecipesT0.ToString, RecipesT1.ToString, RecipesT2.ToString)
            Else
                Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No.ToString("000")}_Recipes", RecipesT0.ToString, RecipesT1.ToString, RecipesT2.ToString)
            End If
            If Me.Settings.UnitTextlistGenerationStyle = MoviconSettings.UnitTextListStyle.AllUnitsInOneFile Then
                Return Table
            Else
                Dim w As New SeldaRio.Strings.CSVStringWriter() With {.HeaderToken = "//"}
                Dim Path As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit{Unit.No}_Recipes.csv"
                Dim fi As New IO.FileInfo(Path)
                If Not fi.Directory.Exists Then fi.Directory.Create()
                FileIO.FileSystem.WriteAllText(Path, w.ToString(Table), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & Path)
                Return Table
            End If
        End Function

        Private Function GenerateParameters(ByVal Unit As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit) As DataTable
            LogInfo("Generating Parameters for Unit No: " & Unit.No)
            Dim Table As DataTable = CreateNewTable()
            ' Lookup by phase number lets missing numbers be detected; Dictionary.Add throws
            ' ArgumentException if two phases share a No.
            Dim PhasesDict As New Dictionary(Of Integer, BatchConfiguration.Phase)
            Dim MaxPhaseId = 0
            For Each ph In Unit.Parent.GetPhases()
                PhasesDict.Add(ph.No, ph)
                If ph.No > MaxPhaseId Then MaxPhaseId = ph.No
            Next

            Dim ColumnsT0 As New Text.StringBuilder
            Dim ColumnsT1 As New Text.StringBuilder
            Dim ColumnsT2 As New Text.StringBuilder
            Dim UoMs As New Text.StringBuilder
            ' Blocks start at phase 2, and phases 0 and 1 get none. Each phase gets a block of 16
            ' slots, so parameter k (from 1) of phase n sits in slot (n-2)*16+k-1; for instance,
            ' phase 3's first parameter is slot 16. If MaxPhaseId is below 2, all strings stay
            ' empty.
            For i = 2 To MaxPhaseId
                Dim counter = 0
                If PhasesDict.ContainsKey(i) Then
                    For Each p In PhasesDict(i).Parameters
                        counter += 1
                        ColumnsT0.Append(p.Data.Item("TEXT_0"))
                        ColumnsT1.Append(p.Data.Item("TEXT_1"))
                        ColumnsT2.Append(p.Data.Item("TEXT_2"))
                        UoMs.Append(p.UnitOfMeasurement)
                        ColumnsT0.Append("|")
                        ColumnsT1.Append("|")
                        ColumnsT2.Append("|")
                        UoMs.Append("|")
                    Next
                End If
                ' This adds 16-counter separators, so each block ends with exactly 16 "|" and a
                ' missing phase gives 16 empty slots. With more than 16 parameters the loop runs
                ' zero times, the block grows longer, and later phases shift to other slots.
                For k = 0 To 15 - counter
                    ColumnsT0.Append("|")
                    ColumnsT1.Append("|")
                    ColumnsT2.Append("|")
                    UoMs.Append("|")
                Next
            Next
            ' Unlike the other lists, these IDs use the unpadded unit number, e.g.
            ' "PLCx1_Unit7_Parameters", under either naming scheme.
            Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No}_Parameters", ColumnsT0.ToString, ColumnsT1.ToString, ColumnsT2.ToString)
            ' The unit string is built in the same slot layout as the names and is repeated in all
            ' three language columns.
            Table.Rows.Add($"PLCx{Me.PlcNo}_Unit{Unit.No}_ParameterUOM", UoMs.ToString, UoMs.ToString, UoMs.ToString)
            If Me.Settings.UnitTextlistGenerationStyle = MoviconSettings.UnitTextListStyle.AllUnitsInOneFile Then
                Return Table
            Else
                Dim w As New SeldaRio.Strings.CSVStringWriter() With {.HeaderToken = "//"}
                Dim Path As String = $"{Me.OutputPath}\PLC{PlcNo}_Unit{Unit.No}_Parameters.csv"
                Dim fi As New IO.FileInfo(Path)
                If Not fi.Directory.Exists Then fi.Directory.Create()
                FileIO.FileSystem.WriteAllText(Path, w.ToString(Table), False, System.Text.Encoding.UTF8)
                LogInfo("Saved File to Disk at: " & Path)
                Return Table
            End If
        End Function

        ''' <summary>
        ''' Rethrows the exception to the caller; with "Throw ex" the stack trace then starts in
        ''' this method, not where the exception first arose.
        ''' </summary>
        Private Sub HandleError(ex As Exception)
            Throw ex
        End Sub
    End Class

End Namespace
