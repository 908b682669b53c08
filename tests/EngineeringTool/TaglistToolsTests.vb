Imports BatchXpert_Project_Engineering_Tool
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.Compare
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.Export
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Taglist.Import
Imports OfficeOpenXml

Namespace EngineeringTool
    Public Class TaglistToolsTests
        Inherits EngineeringToolTestBase

        Private ReadOnly File As String = Path.Combine(Databases.Folder, "Engineering", "ExportTaglist", "Brewhouse.xlsx")

        Public Sub New()
            Databases.Server.Execute("BatchConfig",
                "UPDATE BC_ACT SET TEXT_0 = 'Ventil ' || CODE, TEXT_1 = 'Valve', TEXT_2 = 'Vanne', IO_ADRESS = 'A ' || NO || '.0', MAINT_SW = 1000 WHERE BC_PLC_NO = 1",
                "UPDATE BC_DIN SET TEXT_0 = CODE, TEXT_1 = CODE, TEXT_2 = CODE",
                "UPDATE BC_AIN SET TEXT_0 = CODE, TEXT_1 = CODE, TEXT_2 = CODE, BC_ENG_UNIT_TEXT = 'C', IO_TYPE = 3, IO_ADRESS = 'PEW ' || (254 + 2 * NO)",
                "INSERT INTO BC_ENG_UNITS (TEXT_0) VALUES ('C'), ('bar')",
                "INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (1, 1, 1, 1, 'ACT'), (2, 3, 1, 1, 'ACT')")
            With ApplicationSettings.Instance
                .TagListExportSettings = New ExportTaglistSettings()
                .TagListImportSettings = New ImportTaglistSettings()
            End With
        End Sub

        Private Sub Export(ByVal ParamArray sheets() As String)
            Dim tool = Show(New ExportTaglist)
            tool.PlcComboBox.SelectedIndex = 1
            For Each item In tool.ControlModuleSelection.Modules
                item.Checked = sheets.Contains(EngineeringTools.Taglist.Taglist.SheetName(item.ModuleType))
            Next
            tool.ButtonImportSelected.PerformClick()
        End Sub

        Private Sub Edit(ByVal change As Action(Of ExcelWorkbook))
            Using book As New ExcelPackage(New FileInfo(File))
                change(book.Workbook)
                book.Save()
            End Using
        End Sub

        Private Function ShowImport() As ImportTaglist
            Dim tool = Show(New ImportTaglist)
            tool.PlcComboBox.SelectedIndex = 1
            tool.FileNameSelection.FileName = New FileInfo(File)
            Return tool
        End Function

        Private Function ShowCompare() As CompareTaglist
            Dim compare = Show(New CompareTaglist)
            compare.PlcComboBox.SelectedIndex = 1
            compare.FileNameSelection.FileName = New FileInfo(File)
            compare.ControlModuleImportSelection.UncheckAllItems()
            Return compare
        End Function

        Private Function Cell(ByVal sheet As String, ByVal row As Integer, ByVal title As String) As String
            Using book As New ExcelPackage(New FileInfo(File))
                Dim ws = book.Workbook.Worksheets(sheet)
                Return ws.Cells(row, ColumnOf(ws, title)).Text
            End Using
        End Function

        Private Shared Function ColumnOf(ByVal sheet As ExcelWorksheet, ByVal title As String) As Integer
            Return Enumerable.Range(1, sheet.Dimension.End.Column).First(Function(c) sheet.Cells(1, c).Text = title)
        End Function

        <Fact>
        Public Sub ExportedChangesAreComparedImportedAndExportedAgain()
            Export("Act", "DIn", "AIn")
            Assert.Equal({"2", "V102", "Ventil V102", "A 2.0", "1000"}, {"No", "Code", "Text_0", "IO", "Switch"}.Select(Function(t) Cell("Act", 3, t)))
            Assert.Equal("1;2003", Cell("Act", 2, "Unit Assignment"))
            Assert.Equal({"C", "S7PT100", "PEW 256"}, {"EngUnit", "IO Type", "IO"}.Select(Function(t) Cell("AIn", 2, t)))
            Edit(Sub(book)
                     book.Worksheets("Act").Cells(3, 3).Value = "Ventil neu"
                     book.Worksheets("Act").DeleteRow(4)
                     book.Worksheets("DIn").Cells(4, 1).Value = 3
                     book.Worksheets("DIn").Cells(4, 2).Value = "LS103"
                     book.Worksheets("DIn").Cells(4, 3).Value = "Sonde"
                     book.Worksheets("AIn").Cells(2, 6).Value = "bar"
                 End Sub)

            Dim compare = ShowCompare()
            compare.ControlModuleImportSelection.ActChecked = True
            compare.ControlModuleImportSelection.DInChecked = True
            compare.ControlModuleImportSelection.AInChecked = True
            compare.ButtonCompareSelected.PerformClick()
            Assert.True(Programs.WaitFor(Function() Application.OpenForms.OfType(Of CompareDiffView).Any))
            Using view = Application.OpenForms.OfType(Of CompareDiffView).Single
                Assert.Equal({"Act:TEXT_0:Ventil neu:2", "Act:Does not exist in taglist::3", "DIn:Does not exist in database::3", "AIn:BC_ENG_UNIT_TEXT:bar:1"},
                             view.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Group.Header & ":" & i.Text & ":" & i.SubItems(1).Text & ":" & i.SubItems(3).Text))
            End Using

            ShowImport().ButtonImportSelected.PerformClick()
            Assert.Equal({"1|Ventil V101|A 1.0", "2|Ventil neu|A 2.0", "3|Ventil P101|A 3.0"}, Databases.Rows("BatchConfig", "SELECT NO, TEXT_0, IO_ADRESS FROM BC_ACT WHERE BC_PLC_NO = 1 ORDER BY NO"))
            Assert.Equal({"3|LS103|Sonde|Sonde"}, Databases.Rows("BatchConfig", "SELECT NO, CODE, TEXT_0, TEXT_2 FROM BC_DIN WHERE NO = 3"))
            Assert.Equal({"bar|3"}, Databases.Rows("BatchConfig", "SELECT BC_ENG_UNIT_TEXT, IO_TYPE FROM BC_AIN WHERE BC_PLC_NO = 1"))
            Assert.Contains("2 Modules of type Act where exported to the server", Logged)

            Export("Act", "DIn", "AIn")
            Assert.Equal({"Ventil neu", "Ventil P101", "LS103", "bar"}, {Cell("Act", 3, "Text_0"), Cell("Act", 4, "Text_0"), Cell("DIn", 4, "Code"), Cell("AIn", 2, "EngUnit")})
        End Sub

        <Fact>
        Public Sub CompareShowsModulesWhoseTextIsEmptyInTheDatabase()
            Export("Act")
            Databases.Server.Execute("BatchConfig", "UPDATE BC_ACT SET TEXT_2 = NULL WHERE BC_PLC_NO = 1")
            Edit(Sub(book)
                     book.Worksheets("Act").Cells(3, 3).Value = "Ventil neu"
                     book.Worksheets("Act").DeleteRow(4)
                 End Sub)
            Dim compare = ShowCompare()
            compare.ControlModuleImportSelection.ActChecked = True
            compare.ButtonCompareSelected.PerformClick()
            Assert.True(Programs.WaitFor(Function() Application.OpenForms.OfType(Of CompareDiffView).Any))
            Using view = Application.OpenForms.OfType(Of CompareDiffView).Single
                Assert.Equal({"TEXT_0:Ventil neu:Ventil V102:2", "Does not exist in taglist:::3"},
                             view.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text & ":" & i.SubItems(1).Text & ":" & i.SubItems(2).Text & ":" & i.SubItems(3).Text))
            End Using
        End Sub

        <Fact>
        Public Sub AListWithoutAColumnForALanguageIsImportedWithTheOtherTexts()
            Export("Act")
            Edit(Sub(book) book.Worksheets("Act").DeleteColumn(ColumnOf(book.Worksheets("Act"), "Text_2")))
            ShowImport().ButtonImportSelected.PerformClick()
            Assert.Equal({"1|Ventil V101|Valve|Ventil V101", "2|Ventil V102|Valve|Ventil V102", "3|Ventil P101|Valve|Ventil P101"}, Databases.Rows("BatchConfig", "SELECT NO, TEXT_0, TEXT_1, TEXT_2 FROM BC_ACT WHERE BC_PLC_NO = 1 ORDER BY NO"))
        End Sub

        <Fact>
        Public Sub PreviewImportsTheSelectedModulesTruncatedAndChecksTheirAddresses()
            ApplicationSettings.Instance.TagListImportSettings.AutomaticTruncateLongSymbols = True
            ApplicationSettings.Instance.TagListImportSettings.AutomaticTruncateLongDescriptions = False
            Export("Act")
            Edit(Sub(book)
                     book.Worksheets("Act").Cells(2, 2).Value = "V101_WITH_A_TOO_LONG_SYMBOL"
                     book.Worksheets("Act").Cells(3, 3).Value = "Not selected"
                     book.Worksheets("Act").Cells(2, 6).Value = "A 2.0"
                 End Sub)
            Dim findings As String() = Nothing
            Programs.CloseWhenShown(Of SeldaRio.BatchXpert.Forms.BatchConfigConsistencyDialog)(Sub(d) findings = d.List.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text & ":" & i.SubItems(4).Text).ToArray)
            Programs.CloseWhenShown(Of ImportPreview)(Sub(preview)
                                                          preview.UnselectAllToolStripMenuItem.PerformClick()
                                                          Dim grid = preview.TabControl.TabPages.Cast(Of TabPage).Single(Function(p) p.Text = "Act").Controls.OfType(Of DataGridView).Single
                                                          grid.Rows(0).Cells(0).Value = True
                                                          preview.ToolStripButtonImportSelected.PerformClick()
                                                      End Sub)
            ShowImport().ButtonPreviewModules.PerformClick()
            Assert.Equal({"1|V101_WITH_A_TOO_LONG", "2|V102|Ventil V102"}, Databases.Rows("BatchConfig", "SELECT NO, CODE, TEXT_0 FROM BC_ACT WHERE BC_PLC_NO = 1 AND NO < 3 ORDER BY NO").Select(Function(r) If(r.StartsWith("1"), r.Substring(0, r.LastIndexOf("|")), r)))
            Assert.Equal({"V101_WITH_A_TOO_LONG:IO_ADRESS 'A 2.0' is used by 2 modules", "V102:IO_ADRESS 'A 2.0' is used by 2 modules"}, findings)
        End Sub

        <Fact>
        Public Sub AnUnknownUnitOfMeasurementIsAskedForAndNoStopsIt()
            ApplicationSettings.Instance.TagListImportSettings.UnitOfMeasurementBehaviour = ImportTaglistSettings.EnumUnitOfMeasurementBehaviour.UserConfirmation
            Export("AIn")
            Edit(Sub(book) book.Worksheets("AIn").Cells(2, 6).Value = "m3/h")
            Answer = Function(text) If(text.Contains("Unit of Measurement"), DialogResult.No, DialogResult.Yes)
            ShowImport().ButtonImportSelected.PerformClick()
            Assert.Contains("The Unit of Measurement 'm3/h' is not configured yet. Configure now?", Messages)
            Assert.Contains("Import of Unit of Measurement of 'm3/h' aborted by the user", Logged)
            Assert.Equal({"C"}, Databases.Rows("BatchConfig", "SELECT BC_ENG_UNIT_TEXT FROM BC_AIN WHERE BC_PLC_NO = 1"))
        End Sub

        <Fact>
        Public Sub ExportWithAMissingSheetSavesTheOthers()
            Export("Act")
            Edit(Sub(book)
                     book.Worksheets.Delete("DIn")
                     book.Worksheets("Act").Cells(2, 3).Value = "changed"
                 End Sub)
            Export("Act", "DIn")
            Assert.Equal("Ventil V101", Cell("Act", 2, "Text_0"))
            Assert.Contains(Logged, Function(m) m.StartsWith("The Worksheet for Digital Inputs is missing"))
        End Sub
    End Class
End Namespace
