Imports BatchXpert_Project_Engineering_Tool
Imports SeldaRio.BatchXpert.Configuration

Namespace EngineeringTool
    ''' <summary>
    ''' BatchConfig and BDE on the SQL Server stand-in, made from the shipped schema, holding a small
    ''' made-up plant: two PLCs with control modules, two areas with classes, phases, parameters and
    ''' recipes. The installation's settings and the engineering tool's connections point at them.
    ''' </summary>
    Public Class BatchXpertDatabases
        Implements IDisposable

        Public ReadOnly Server As New SqlServerStandIn()
        Public ReadOnly Folder As String = Programs.NewTempFolder()

        Public Sub New()
            Dim schema As String = Path.Combine(Programs.Root, "006_SeldaRio", "src", "BatchXpert", "DataBase")
            Server.Execute("BatchConfig", IO.File.ReadAllText(Path.Combine(schema, "BatchConfig.sql")),
                "INSERT INTO BC_PLC (NO, NAME) VALUES (1, 'Brewhouse'), (2, 'Cellar')",
                "INSERT INTO BC_LIMITS (NO, DESCRIPTION, LIMIT) VALUES (1, 'Areas', 10), (6, 'Steps', 16), (7, 'Parameters', 20)",
                "INSERT INTO BC_ACT (NO, BC_PLC_NO, CODE) VALUES (1, 1, 'V101'), (2, 1, 'V102'), (3, 1, 'P101'), (1, 2, 'V201')",
                "INSERT INTO BC_DIN (NO, BC_PLC_NO, CODE) VALUES (1, 1, 'LS101'), (2, 1, 'LS102')",
                "INSERT INTO BC_AIN (NO, BC_PLC_NO, CODE) VALUES (1, 1, 'TT101'), (1, 2, 'TT201'), (2, 2, 'PT201')",
                "INSERT INTO BC_PID (NO, BC_PLC_NO, CODE) VALUES (1, 1, 'TC101')",
                "INSERT INTO BC_COUNTER (NO, BC_PLC_NO, CODE) VALUES (1, 2, 'FQ201')",
                "INSERT INTO BC_MSG (NO, BC_PLC_NO, CODE) VALUES (1, 1, 'M1'), (2, 2, 'M2')",
                "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Sudhaus', 'Brewhouse', 'Brasserie'), (2, 'Keller', 'Cellar', 'Cave')",
                "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0) VALUES (1, 1, 'Maische'), (2, 1, 'Laeutern'), (3, 2, 'Tank')",
                "INSERT INTO BC_UNITS (NO, BC_PLC_NO, BC_CLASS_NO, CODE) VALUES (1, 1, 1, 'MashTun'), (2, 1, 2, 'Lauter1'), (3, 2, 3, 'Tank1')",
                "INSERT INTO BC_PHASES (BC_CLASS_NO, NO, TEXT_0) VALUES (1, 1, 'Fuellen'), (1, 2, 'Heizen'), (2, 1, 'Laeutern'), (3, 1, 'Gaeren')",
                "INSERT INTO BC_PARAMS (BC_CLASS_NO, BC_PHASE_NO, NO, TEXT_0, ENUM_NO, MIN_VALUE, MAX_VALUE) VALUES (1, 1, 1, 'Menge', 0, 0, 500), (1, 2, 1, 'Temperatur', 0, 20, 78), (1, 2, 2, 'Modus', 1, 0, 0)",
                "INSERT INTO BC_PROPERTIES (BC_CLASS_NO, NO, TEXT_0) VALUES (1, 1, 'Kapazitaet')",
                "INSERT INTO BC_ENUMS (ENUM_NO, VALUE, TEXT_0) VALUES (1, 1, 'Langsam'), (1, 2, 'Schnell')",
                "INSERT INTO BC_RECIPE_TEXT (NO, BC_AREA_NO, TEXT_0) VALUES (1, 1, 'Pils')",
                "INSERT INTO BC_RECIPES (RECIPE_NO, BC_AREA_NO, BC_CLASS_NO) VALUES (1, 1, 1), (1, 1, 2)",
                "INSERT INTO BC_STEP_PHASES (RECIPE_NO, BC_AREA_NO, BC_CLASS_NO, STEP_NO, BC_PHASE_NO) VALUES (1, 1, 1, 1, 1), (1, 1, 1, 2, 2), (1, 1, 2, 1, 1)",
                "INSERT INTO BC_STEP_SETPOINTS (RECIPE_NO, BC_AREA_NO, BC_CLASS_NO, STEP_NO, BC_PARAM_NO, VALUE) VALUES (1, 1, 1, 1, 1, 300), (1, 1, 1, 2, 1, 64), (1, 1, 1, 2, 2, 2)")
            Server.Execute("BDE", IO.File.ReadAllText(Path.Combine(schema, "BDE.sql")))
            With GeneralBatchXpertSettings.Instance
                .BatchConfigConnection = Server.ConnectionString("BatchConfig")
                .BdeConnection = Server.ConnectionString("BDE")
                .DataBaseBackupPath = Path.Combine(Folder, "Backup") & "/"
                .EngineeringPath = Path.Combine(Folder, "Engineering") & "/"
                .SystemLanguage0 = "de-DE"
                .SystemLanguage1 = "en-US"
                .SystemLanguage2 = "fr-FR"
                .StartupLanguage = "de-DE"
                .ProjectFileName = ""
                .SDKPath = Programs.OutputFolder("stubs/Sdk") & "/"
                .Filename = Path.Combine(Folder, "General.xml")
            End With
            ApplicationSettings.Instance.Filename = Path.Combine(Folder, "ApplicationSettings.xml")
            ApplicationSettings.Instance.BasicSettings = New BasicSettings()
        End Sub

        Public Function Rows(ByVal database As String, ByVal query As String) As List(Of String)
            Return Server.Rows(database, query)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Server.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Base of the tests of the engineering tools: the databases, a window that shows the tool under
    ''' test, the texts of the message boxes (answered by Answer, Yes unless a test says otherwise) and
    ''' the messages the tool logged.
    ''' </summary>
    Public MustInherit Class EngineeringToolTestBase
        Implements IDisposable

        Protected ReadOnly Databases As New BatchXpertDatabases()
        Protected ReadOnly Messages As New List(Of String)
        Protected ReadOnly Logged As New List(Of String)
        Protected Answer As Func(Of String, DialogResult) = Function(text) DialogResult.Yes
        ''' <summary>The folder the generators under test write into.</summary>
        Protected ReadOnly Output As String = Path.Combine(Databases.Folder, "Output")
        Private ReadOnly Host As New Form With {.Width = 1000, .Height = 700}
        Private ReadOnly Boxes As Timer

        Protected Sub New()
            Boxes = Programs.CloseMessageBoxes(Messages, Function(text) Answer(text))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Boxes.Stop()
            Host.Dispose()
            Databases.Dispose()
        End Sub

        Protected Function Read(ByVal name As String) As String
            Return IO.File.ReadAllText(Path.Combine(Output, name))
        End Function

        Protected Function Show(Of T As EngineeringControlBase)(ByVal tool As T) As T
            tool.Dock = DockStyle.Fill
            Host.Controls.Clear()
            Host.Controls.Add(tool)
            Host.Show()
            Application.DoEvents()
            AddHandler tool.LogEvent, Sub(s, e) Logged.Add(e.LogMessage.Message)
            Return tool
        End Function
    End Class
End Namespace
