Imports BatchXpert_Project_Engineering_Tool
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Database

Namespace EngineeringTool
    Public Class DatabaseToolsTests
        Implements IDisposable

        Private ReadOnly Databases As New BatchXpertDatabases()
        Private ReadOnly Host As New Form With {.Width = 1000, .Height = 700}
        Private ReadOnly Messages As New List(Of String)
        Private ReadOnly Boxes As Timer

        Public Sub New()
            Boxes = Programs.CloseMessageBoxes(Messages, DialogResult.Yes)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Boxes.Stop()
            Host.Dispose()
            Databases.Dispose()
        End Sub

        Private Function Show(Of T As EngineeringControlBase)(ByVal tool As T) As T
            tool.Dock = DockStyle.Fill
            Host.Controls.Add(tool)
            Host.Show()
            Application.DoEvents()
            Return tool
        End Function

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
            Assert.Equal("3", count(tool.ListViewProcessModuels, "Brewhouse", "Parameters"))
            Assert.Equal("4", count(tool.ListViewProcessModuels, "Total", "Phases"))
            Assert.Equal("2", count(tool.ListViewProcessModuels, "Total", "Areas"))
        End Sub

        <Fact>
        Public Sub DeletesRemoveExactlyTheirRowsAfterABackup()
            Dim tool = Show(New DatabaseOperations)
            Dim backups As String = Path.Combine(Databases.Folder, "Backup")
            Dim logged As New List(Of String)
            AddHandler tool.LogEvent, Sub(s, e) logged.Add(e.LogMessage.Message)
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
            Assert.Equal({"All modules deleted", "All modules deleted", "All Batches deleted"}, logged.Where(Function(m) m.Contains("deleted")))
        End Sub

        <Fact>
        Public Sub TraceTestDataOfASecondRunDoesNotCollide()
            Dim tool = Show(New DatabaseOperations)
            Programs.CloseWhenShown(Of BatchTraceTestDataGenerator)(Sub(d)
                                                                          d.ButtonCreateTestData.PerformClick()
                                                                          d.ButtonCreateTestData.PerformClick()
                                                                      End Sub)
            tool.ButtonTraceData.PerformClick()
            Assert.Empty(Messages)
            Assert.Equal({"10|10|1|10"}, Databases.Rows("BDE", "SELECT COUNT(*), COUNT(DISTINCT PRID), MIN(PRID), MAX(PRID) FROM BDE_CHARGE"))
            Assert.Equal({"0"}, Databases.Rows("BDE", "SELECT COUNT(*) FROM BDE_BATCH_TRANSFER WHERE TIME_ID_START IS NULL OR TIME_ID_END <= TIME_ID_START"))
            Assert.True(CInt(Databases.Rows("BDE", "SELECT COUNT(*) FROM BDE_BATCH_TRANSFER")(0)) >= 2 * 22)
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
    End Class
End Namespace
