Imports BatchXpert_Project_Engineering_Tool
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Database
Imports OfficeOpenXml

Namespace EngineeringTool
    Public Class DatabaseToolsTests
        Inherits EngineeringToolTestBase

        <Fact>
        Public Sub LimitsAreEditedWithinTheirRangeAndSaved()
            Dim tool = Show(New DatabaseLimits)
            Assert.Equal(3, tool.DataGridView.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow))
            Dim grid As DataGridView = tool.DataGridView
            Dim steps As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells(0).Value) = 6)
            grid.CurrentCell = steps.Cells(tool.LIMITDataGridViewTextBoxColumn.Index)
            grid.BeginEdit(True)
            grid.EditingControl.Text = "17"
            Assert.False(grid.EndEdit())
            Assert.Equal("Value out of limit", steps.ErrorText)
            grid.EditingControl.Text = "16"
            grid.EndEdit()
            Dim parameters As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) CInt(r.Cells(0).Value) = 7)
            grid.CurrentCell = parameters.Cells(tool.LIMITDataGridViewTextBoxColumn.Index)
            grid.BeginEdit(True)
            grid.EditingControl.Text = "25"
            grid.EndEdit()
            grid.CurrentCell = grid.Rows(0).Cells(0)
            tool.SaveToolStripButton.PerformClick()
            Assert.Equal({"1|10", "6|16", "7|25"}, Databases.Rows("BatchConfig", "SELECT NO, LIMIT FROM BC_LIMITS ORDER BY NO"))
        End Sub

        <Fact>
        Public Sub StatisticsCountTheModulesOfEachPlcAndTheProcessModules()
            Dim tool = Show(New DatabaseStatistics)
            Dim count As Func(Of ListView, String, String, String) = Function(list, group, key) list.Items.Cast(Of ListViewItem).Single(Function(i) i.Group.Header = group AndAlso i.Text = key).SubItems(1).Text
            Assert.Equal("3", count(tool.ListViewControlModules, "Brewhouse", "Actuators"))
            Assert.Equal("7", count(tool.ListViewControlModules, "Brewhouse", "Total IO (Act, DIn, AIn, PID)"))
            Assert.Equal("1", count(tool.ListViewControlModules, "Cellar", "Counters"))
            Assert.Equal("4", count(tool.ListViewControlModules, "All", "Actuators"))
            Assert.Equal("3", count(tool.ListViewProcessModuels, "Sudhaus", "Parameters"))
            Assert.Equal("4", count(tool.ListViewProcessModuels, "Total", "Phases"))
            Assert.Equal("2", count(tool.ListViewProcessModuels, "Total", "Areas"))
        End Sub

        <Fact>
        Public Sub DeletesRemoveExactlyTheirRowsAfterABackup()
            Dim tool = Show(New DatabaseOperations)
            Dim backups As String = Path.Combine(Databases.Folder, "Backup")
            tool.ButtonDeleteCM.PerformClick()
            Assert.Contains("no PLC Selected", Messages)
            tool.PlcComboBoxCM.SelectedIndex = 1
            tool.ButtonDeleteCM.PerformClick()
            Assert.Equal({"1|2"}, Databases.Rows("BatchConfig", "SELECT NO, BC_PLC_NO FROM BC_ACT"))
            Assert.Equal({"1|2", "2|2"}, Databases.Rows("BatchConfig", "SELECT NO, BC_PLC_NO FROM BC_AIN ORDER BY NO"))
            Assert.Single(Directory.GetFiles(backups, "BatchConfig *.bak"))
            tool.ButtonDeleteAllProcessModules.PerformClick()
            Assert.Empty(Databases.Rows("BatchConfig", "SELECT NO FROM BC_PHASES"))
            Assert.Equal({"1|Brewhouse", "2|Cellar"}, Databases.Rows("BatchConfig", "SELECT NO, NAME FROM BC_PLC ORDER BY NO"))
            Databases.Server.Execute("BDE", "INSERT INTO BDE_CHARGE (PRID, CHARGE) VALUES (7, 1)")
            tool.ButtonDeleteAllBatches.PerformClick()
            Assert.Empty(Databases.Rows("BDE", "SELECT PRID FROM BDE_CHARGE"))
            Assert.Single(Directory.GetFiles(backups, "BDE *.bak"))
            Assert.Equal({"All modules deleted", "All modules deleted", "All Batches deleted"}, Logged.Where(Function(m) m.Contains("deleted")))
        End Sub

        <Fact>
        Public Sub TraceTestDataOfASecondRunDoesNotCollide()
            Dim tool = Show(New DatabaseOperations)
            Programs.CloseWhenShown(Of BatchTraceTestDataGenerator)(Sub(d)
                                                                          d.NumericUpDownInbound.Value = 3
                                                                          d.NumericUpDownOutBound.Value = 2
                                                                          d.ButtonCreateTestData.PerformClick()
                                                                          d.ButtonCreateTestData.PerformClick()
                                                                      End Sub)
            tool.ButtonTraceData.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({"10|10|1|10"}, Databases.Rows("BDE", "SELECT COUNT(*), COUNT(DISTINCT PRID), MIN(PRID), MAX(PRID) FROM BDE_CHARGE"))
            Assert.Equal({"0"}, Databases.Rows("BDE", "SELECT COUNT(*) FROM BDE_BATCH_TRANSFER WHERE TIME_ID_START IS NULL OR TIME_ID_END <= TIME_ID_START"))
            Assert.Equal({"1|6", "3|4"}, Databases.Rows("BDE", "SELECT TRANSFER_TYPE, COUNT(*) FROM BDE_BATCH_TRANSFER WHERE TRANSFER_TYPE <> 2 GROUP BY TRANSFER_TYPE ORDER BY TRANSFER_TYPE"))
        End Sub

        <Fact>
        Public Sub TraceTestDataOfOneBatchHasNoBatchToBatchTransfers()
            Dim builder As New BatchTraceTestDataBuilder(New SeldaRio.BatchXpert.DataBase.BDE(ApplicationSettings.Instance.BasicSettings.BDEConnectionString))
            Assert.True(Threading.Tasks.Task.Run(Sub() builder.CreateRandomDataTraceGraph(1, 5, 1, 1)).Wait(10000))
            Assert.Equal({"1|2"}, Databases.Rows("BDE", "SELECT COUNT(DISTINCT PRID), (SELECT COUNT(*) FROM BDE_BATCH_TRANSFER) FROM BDE_CHARGE"))
        End Sub

        <Fact>
        Public Sub BdeTestDataOfASecondDialogGoesOnWithItsNumbers()
            Dim tool = Show(New DatabaseOperations)
            For Each attempt In {1, 2}
                Programs.CloseWhenShown(Of BdeTestDataGenerator)(Sub(d)
                                                                     d.RecipeTreeView1.SelectedNode = d.RecipeTreeView1.Nodes(0).Nodes(0)
                                                                     d.ButtonGenerateData.PerformClick()
                                                                 End Sub)
                tool.ButtonCreateBDE.PerformClick()
            Next
            Assert.Equal({"Data created. You can now view them in the Report Viewer", "Data created. You can now view them in the Report Viewer"}, Messages)
            Assert.Equal({"1000000|99999|1", "1000001|99999|1"}, Databases.Rows("BDE", "SELECT PRID, CHARGE, PROG_NO FROM BDE_CHARGE ORDER BY PRID"))
            Assert.Equal({"6"}, Databases.Rows("BDE", "SELECT COUNT(DISTINCT TELEGR_NO) FROM BDE_VAL"))
            Assert.Equal({"1|0|300", "2|0|64", "2|1|2"}, Databases.Rows("BDE", "SELECT TELEGR_NO, PARAM_INDEX, SETPOINT FROM BDE_VAL_PARAM WHERE TELEGR_NO < 4 ORDER BY TELEGR_NO, PARAM_INDEX"))
        End Sub

        Private Function ShowLocalization(ByVal file As String, ByVal ParamArray categories As String()) As DatabaseLocalization
            Dim tool = Show(New DatabaseLocalization)
            tool.FileNameSelection.FileName = New FileInfo(file)
            For Each item As ListViewItem In tool.ListViewCategories.Items
                item.Checked = categories.Contains(item.Text)
            Next
            Return tool
        End Function

        <Fact>
        Public Sub LocalizationExportWritesTheTextsOfTheTickedCategories()
            Dim file As String = Path.Combine(Databases.Folder, "Localization.xlsx")
            ShowLocalization(file, "Areas", "Phases").ButtonExportSelected.PerformClick()
            Using book As New ExcelPackage(New FileInfo(file))
                Dim areas = book.Workbook.Worksheets("Areas")
                Assert.Equal({"ID", "Area", "Class", "Phase", "Text_0", "Text_1", "Text_2"}, Enumerable.Range(1, 7).Select(Function(c) CStr(areas.Cells(1, c).Value)))
                Assert.Equal({"1", "Sudhaus", "Brewhouse", "Brasserie"}, {1, 5, 6, 7}.Select(Function(c) Convert.ToString(areas.Cells(2, c).Value)))
                Dim phases = book.Workbook.Worksheets("Phases")
                Assert.Equal(5, phases.Dimension.End.Row)
                Assert.Equal({"2", "Sudhaus", "Maische", "Heizen"}, {1, 2, 3, 5}.Select(Function(c) Convert.ToString(phases.Cells(3, c).Value)))
                Assert.Equal(1, book.Workbook.Worksheets("Classes").Dimension.End.Row)
            End Using

            Databases.Server.Execute("BatchConfig", "DELETE FROM BC_AREAS WHERE NO = 2")
            ShowLocalization(file, "Areas").ButtonExportSelected.PerformClick()
            Using book As New ExcelPackage(New FileInfo(file))
                Assert.Equal(2, book.Workbook.Worksheets("Areas").Dimension.End.Row)
            End Using
        End Sub

        <Fact>
        Public Sub LocalizationImportChangesExactlyTheEditedTextsAfterABackup()
            Dim file As String = Path.Combine(Databases.Folder, "Localization.xlsx")
            ShowLocalization(file, "Areas", "Phases").ButtonExportSelected.PerformClick()
            Using book As New ExcelPackage(New FileInfo(file))
                book.Workbook.Worksheets("Areas").Cells(3, 6).Value = "Cold cellar"
                book.Workbook.Worksheets("Phases").Cells(2, 5).Value = "Befuellen"
                Dim enums = book.Workbook.Worksheets("Enumerations")
                enums.Cells(2, 1).Value = 2
                enums.Cells(2, 5).Value = "Eilig"
                book.Save()
            End Using
            Dim before = Databases.Rows("BatchConfig", "SELECT NO, TEXT_0, TEXT_1, TEXT_2 FROM BC_AREAS UNION ALL SELECT ID, TEXT_0, TEXT_1, TEXT_2 FROM BC_PHASES")
            ShowLocalization(file, "Areas", "Phases", "Enumerations").ButtonImportSelected.PerformClick()
            Dim after = Databases.Rows("BatchConfig", "SELECT NO, TEXT_0, TEXT_1, TEXT_2 FROM BC_AREAS UNION ALL SELECT ID, TEXT_0, TEXT_1, TEXT_2 FROM BC_PHASES")
            Assert.Equal({"2|Keller|Cellar|Cave", "1|Fuellen||"}, before.Except(after))
            Assert.Equal({"2|Keller|Cold cellar|Cave", "1|Befuellen||"}, after.Except(before))
            Assert.Equal({"1|Langsam", "2|Eilig"}, Databases.Rows("BatchConfig", "SELECT VALUE, TEXT_0 FROM BC_ENUMS ORDER BY VALUE"))
            Assert.Single(Directory.GetFiles(Path.Combine(Databases.Folder, "Backup"), "BatchConfig *.bak"))
            Assert.Contains("1 Texts of type Enumerations where exported to the server", Logged)
        End Sub

        <Fact>
        Public Sub LocalizationImportKeepsTheTextsOfALanguageThatTheListLacks()
            Dim file As String = Path.Combine(Databases.Folder, "Localization.xlsx")
            ShowLocalization(file, "Areas").ButtonExportSelected.PerformClick()
            Using book As New ExcelPackage(New FileInfo(file))
                book.Workbook.Worksheets("Areas").DeleteColumn(7)
                book.Workbook.Worksheets("Areas").Cells(3, 6).Value = "Cold cellar"
                book.Save()
            End Using
            ShowLocalization(file, "Areas").ButtonImportSelected.PerformClick()
            Assert.Equal({"1|Sudhaus|Brewhouse|Brasserie", "2|Keller|Cold cellar|Cave"}, Databases.Rows("BatchConfig", "SELECT NO, TEXT_0, TEXT_1, TEXT_2 FROM BC_AREAS ORDER BY NO"))
        End Sub

        <Fact>
        Public Sub LocalizationImportReportsAMissingSheet()
            Dim file As String = Path.Combine(Databases.Folder, "Localization.xlsx")
            ShowLocalization(file, "Areas").ButtonExportSelected.PerformClick()
            Using book As New ExcelPackage(New FileInfo(file))
                book.Workbook.Worksheets.Delete("Phases")
                book.Save()
            End Using
            ShowLocalization(file, "Areas", "Phases").ButtonImportSelected.PerformClick()
            Assert.Contains(Logged, Function(m) m.Contains("does not contain an Worksheet for module type 'Phases'"))
            Assert.Equal({"Sudhaus", "Keller"}, Databases.Rows("BatchConfig", "SELECT TEXT_0 FROM BC_AREAS ORDER BY NO"))
        End Sub
    End Class
End Namespace
