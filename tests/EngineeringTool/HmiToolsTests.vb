Imports BatchXpert_Project_Engineering_Tool
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.HMI
Imports OfficeOpenXml

Namespace EngineeringTool
    Public Class HmiToolsTests
        Inherits EngineeringToolTestBase

        Public Sub New()
            Databases.Server.Execute("BatchConfig",
                "UPDATE BC_ACT SET TEXT_0 = 'Ventil ' || CODE, TEXT_1 = 'Valve ' || CODE, TEXT_2 = 'Vanne ' || CODE",
                "UPDATE BC_DIN SET TEXT_0 = 'Sonde ' || CODE, TEXT_1 = 'Probe ' || CODE, TEXT_2 = 'Sonde ' || CODE",
                "UPDATE BC_AIN SET TEXT_0 = CODE, TEXT_1 = CODE, TEXT_2 = CODE, BC_ENG_UNIT_TEXT = '°C'",
                "UPDATE BC_PID SET TEXT_0 = CODE, TEXT_1 = CODE, TEXT_2 = CODE, BC_ENG_UNIT_TEXT = 'C'",
                "UPDATE BC_COUNTER SET TEXT_0 = CODE, TEXT_1 = CODE, TEXT_2 = CODE, BC_ENG_UNIT_TEXT = 'l'",
                "UPDATE BC_MSG SET TEXT_0 = CODE, TEXT_1 = CODE, TEXT_2 = CODE",
                "UPDATE BC_UNITS SET TEXT_0 = 'Einheit ' || CODE, TEXT_1 = 'Unit ' || CODE, TEXT_2 = 'Unite ' || CODE",
                "UPDATE BC_CLASSES SET TEXT_1 = TEXT_0, TEXT_2 = TEXT_0",
                "UPDATE BC_AREAS SET TEXT_1 = TEXT_0, TEXT_2 = TEXT_0",
                "UPDATE BC_PHASES SET TEXT_1 = TEXT_0, TEXT_2 = TEXT_0",
                "UPDATE BC_PARAMS SET TEXT_1 = TEXT_0, TEXT_2 = TEXT_0, BC_ENG_UNIT_TEXT = 'l'",
                "UPDATE BC_RECIPE_TEXT SET TEXT_1 = TEXT_0, TEXT_2 = TEXT_0",
                "INSERT INTO BC_ENUMERATIONS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Modus', 'Mode', 'Mode')",
                "UPDATE BC_ENUMS SET TEXT_1 = TEXT_0, TEXT_2 = TEXT_0",
                "INSERT INTO BC_PROPERTIES (BC_CLASS_NO, NO, TEXT_0) VALUES (3, 1, 'Volumen'), (3, 12, 'Druck')", "INSERT INTO BC_RECIPE_TEXT (NO, BC_AREA_NO, TEXT_0) VALUES (1, 2, 'Lager')",
                "INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (1, 1, 1, 1, 'AIN'), (1, 1, 1, 1, 'ACT')")
        End Sub

        Private Function Cells(ByVal file As String, ByVal sheet As String) As String()
            Using book As New ExcelPackage(New FileInfo(Path.Combine(Output, file)))
                Dim ws = book.Workbook.Worksheets(sheet)
                Return Enumerable.Range(1, ws.Dimension.End.Row).Select(Function(r) String.Join("|", Enumerable.Range(1, ws.Dimension.End.Column).Select(Function(c) ws.Cells(r, c).Text))).ToArray
            End Using
        End Function

        <Fact>
        Public Sub WinCCFlexibleWritesAlarmAndTextLists()
            Dim tool = Show(New WinCCFlexible.WinCCFlexible)
            tool.PlcComboBox.SelectedIndex = 1
            tool.ControlModuleList.CheckAllItems()
            tool.ProcessModuleList.RecipesChecked = True
            tool.TextBoxFileName.Text = Output
            tool.ButtonGenerateAlarmList.PerformClick()
            tool.ButtonGenerateTextList.PerformClick()
            Dim alarms = Read("PLC1_AlarmLists.csv")
            Assert.Contains("""D""" & vbTab & """2""" & vbTab & """Alarm""" & vbTab & """Message/MsgBlockAct""", alarms)
            Assert.Contains("""de-DE=Ventil V102""" & vbTab & """en-US=Valve V102""" & vbTab & """fr-FR=Vanne V102""", alarms)
            Assert.Contains("""de-DE=Sonde LS101""", alarms)
            Dim texts = Read("PLC1_TextLists.csv")
            Assert.Contains("""Actuator""" & vbTab & vbTab & vbTab & """3""" & vbTab & """de-DE=Ventil P101""", texts)
            Assert.Contains("""de-DE=Pils""", texts)
        End Sub

        <Fact>
        Public Sub WinCCTiaPortalWritesAWorkbookPerCulture()
            Dim tool = Show(New WinCCTiaPortal.WinCCTIAPortal)
            tool.PlcComboBox.SelectedIndex = 1
            tool.ControlModuleList.CheckAllItems()
            tool.TextBoxFileName.Text = Output
            tool.ButtonGenerateAlarmLists.PerformClick()
            tool.ButtonGenerateTextList.PerformClick()
            For Each culture In {"de-DE", "en-US", "fr-FR"}
                Assert.True(IO.File.Exists(Path.Combine(Output, "PLC1_Alarms_" & culture & ".xlsx")))
                Assert.True(IO.File.Exists(Path.Combine(Output, "PLC1_Warnings_" & culture & ".xlsx")))
                Assert.True(IO.File.Exists(Path.Combine(Output, "PLC1_TextLists_" & culture & ".xlsx")), culture)
            Next
            Using book As New ExcelPackage(New FileInfo(Path.Combine(Output, "PLC1_Alarms_en-US.xlsx")))
                Dim texts = book.Workbook.Worksheets.SelectMany(Function(ws) If(ws.Dimension Is Nothing, New String() {}, ws.Cells(1, 1, ws.Dimension.End.Row, ws.Dimension.End.Column).Select(Function(c) c.Text))).ToList
                Assert.Contains(texts, Function(t) t.Contains("Valve V102"))
            End Using
        End Sub

        <Fact>
        Public Sub MoviconWritesTheListsOfTheChosenPlc()
            Databases.Server.Execute("BatchConfig", "UPDATE BC_AIN SET TEXT_0 = 'Drück ' || CODE WHERE CODE = 'PT201'",
                "UPDATE BC_PHASES SET TEXT_0 = 'Gären', TEXT_1 = 'Gären', TEXT_2 = 'Gären' WHERE TEXT_0 = 'Gaeren'", "DELETE FROM BC_RECIPE_TEXT WHERE BC_AREA_NO = 2")
            Dim tool = Show(New Movicon.Movicon)
            tool.PlcComboBox.SelectedIndex = 2
            tool.ControlModuleList.CheckAllItems()
            tool.ProcessModuleList.PhasesChecked = True
            tool.ProcessModuleList.RecipesChecked = True
            tool.ProcessModuleList.ParametersChecked = True
            tool.TextBoxFileName.Text = Output
            tool.ButtonGenerateAlarmLists.PerformClick()
            tool.ButtonGenerateCMTextList.PerformClick()
            tool.ButtonGeneratePMTextList.PerformClick()
            Assert.Contains("PLCx2_Act001_GAl;V201: Ventil V201;V201: Valve V201;V201: Vanne V201", Read("PLC2_AlarmTextLists.csv"))
            Assert.Contains("PT201: Drück PT201", Read("PLC2_AlarmTextLists.csv"))
            Assert.Contains("V;PLCx2_Act001_GAl;;Bit;Flag;0.0;;Alarms;", Read("PLC2_AlarmVariableLists.csv"))
            Assert.Contains("[DRV]S7 TCP.Sta=PLCx2|Addr=DB2.DBX34.0", Read("PLC2_AlarmVariableLists.csv"))
            Assert.Contains("V201", Read("PLC2_TextLists.csv"))
            Assert.Contains("PLCx2_Unit003_Phases;|Gären|;|Gären|;|Gären|", Read("PLC2_Unit3_Phases.csv"))
            Assert.Contains("PLCx2_Unit003_Recipes;---|;---|;---|", Read("PLC2_Unit3_Recipes.csv"))
            Dim properties = Read("PLC2_Unit3_Properties.csv")
            Assert.Contains("PLCx2_Unit003_Property01_Name;Volumen", properties)
            Assert.Contains("PLCx2_Unit003_Property12_Name;Druck", properties)
        End Sub

        <Fact>
        Public Sub GraphPic8WritesTheTrendConfigurationIntoTheChosenFolder()
            Dim visu As String = Path.Combine(Databases.Folder, "Project", "Visu")
            For Each folder In {"Measure1", "Measure1.old"}
                Directory.CreateDirectory(Path.Combine(visu, folder))
                IO.File.WriteAllText(Path.Combine(visu, folder, "mrsConfig.xml"), "<MRSConfig />")
            Next
            IO.File.WriteAllText(Path.Combine(visu, "Plant.gpp"), "")
            Dim project As New SeldaRio.BatchXpert.Configuration.BatchXpertProjectFile
            project.Save(Path.Combine(Databases.Folder, "Project", "Plant.bxproj"))
            SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.ProjectFileName = project.FileName
            Dim tool = Show(New GraphPic8.GraphPic8)
            Assert.True(IO.File.Exists(tool.TrendTextBoxExistingConfigFile.Text), tool.TrendTextBoxExistingConfigFile.Text)
            tool.TrendPlcComboBox.SelectedIndex = 1
            tool.TrendControlModuleList.CheckAllItems()
            For Each typed In {"/", Output & "/"}
                tool.TextBoxOutputDir.Text = typed
                tool.TrendTextBoxExistingConfigFile.Text = typed
            Next
            tool.TrendTextBoxExistingConfigFile.Text = ""
            tool.TrendButtonGenerate.PerformClick()
            Dim config As New DataSet
            config.ReadXml(Path.Combine(Output, "MRSConfig.xml"))
            Assert.Equal({"PLC01_AIn0001.Val|TT101 TT101|°C", "PLC01_PID0001.Out|TC101 TC101 Output|%", "PLC01_PID0001.Sp|TC101 TC101 Setpoint|C"},
                         config.Tables("MRSVariableConfig").Rows.Cast(Of DataRow).Select(Function(r) r("VarId") & "|" & r("Name") & "|" & r("VarUnit")).OrderBy(Function(v) v))
            Dim analog = config.Tables("MRSVariableConfig").Select("VarId = 'PLC01_AIn0001.Val'").Single
            Assert.Equal({"0", "105"}, {analog("MinDisplayValue").ToString, analog("MaxDisplayValue").ToString})
            Assert.True(IO.File.Exists(Path.Combine(Output, "Measure1", "PLC01_AIn0001.xml")))
            Assert.True(IO.File.Exists(Path.Combine(Output, "Measure1", "PLC01_Unit0001.xml")))
        End Sub
    End Class
End Namespace
