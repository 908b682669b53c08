Imports Log_file_viewer
Imports SeldaRio.Logging

Namespace Logfileviewer
    Public Class LogViewTests
        Implements IDisposable

        Private ReadOnly Folder As String = Programs.NewTempFolder()
        Private ReadOnly View As New LogView()

        Private Const OwnLine As String = "Purger" & vbTab & "2026-12-15 10:00:00.000" & vbTab & "Warning" & vbTab & "42" & vbTab & "1:Main" & vbTab & "Main.Run" & vbTab & "disk low"

        ''' <summary>
        ''' A line of the GP format: fixed columns, two-digit year, numeric level.
        ''' </summary>
        Private Shared Function GPLine(ByVal level As Integer, ByVal message As String) As String
            Return "26.12.15 10:11:12.13 " & "GraphPic".PadRight(21) & " " & level.ToString().PadLeft(2) & " " & "Runtime".PadRight(31) & "   " & message
        End Function

        Private Sub ShowFolder(ByVal path As String)
            View.FileNameSelectionTextBox.FileNameString = path
            View.Show()
            Application.DoEvents()
        End Sub

        Private Function OpenLog(ByVal fileName As String) As ListView.ListViewItemCollection
            View.TreeViewLogFiles.SelectedNode = View.TreeViewLogFiles.Nodes.Find(fileName.ToLower(), True).Single()
            Return View.LogFileView.ListViewItems.Items
        End Function

        <Fact>
        Public Sub ListsLogFilesGroupedByThePartBeforeTheSemicolon()
            IO.File.WriteAllText(Path.Combine(Folder, "Purger;2026-12-14.log"), OwnLine)
            IO.File.WriteAllText(Path.Combine(Folder, "Purger;2026-12-15.log"), OwnLine)
            IO.File.WriteAllText(Path.Combine(Folder, "single.log"), OwnLine)
            IO.File.WriteAllText(Path.Combine(Folder, "notes.txt"), "")
            ShowFolder(Folder)
            Dim roots = View.TreeViewLogFiles.Nodes.Cast(Of TreeNode)().ToList()
            Assert.Equal({"Purger", "single.log"}, roots.Select(Function(n) n.Text).OrderBy(Function(t) t))
            Assert.Equal(2, roots.Single(Function(n) n.Text = "Purger").Nodes.Count)
        End Sub

        <Fact>
        Public Sub OpensOwnAndGPLogsWithTheirLevelsAndTexts()
            IO.File.WriteAllText(Path.Combine(Folder, "Purger;a.log"), OwnLine & vbCrLf)
            IO.File.WriteAllText(Path.Combine(Folder, "GraphPic;b.log"), GPLine(1, "start failed") & vbCrLf & GPLine(20, "tick") & vbCrLf)
            ShowFolder(Folder)

            Dim own = OpenLog("Purger;a.log")
            Assert.Equal({"Warning", "Purger", "42", "1:Main", "Main.Run", "disk low"}, own(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Skip(1).Select(Function(s) s.Text.TrimEnd()))

            Dim gp = OpenLog("GraphPic;b.log")
            Assert.Equal(2, gp.Count)
            Dim first As LogItem = gp(0).Tag
            Assert.Equal(LogManager.LoggingLevel.Fatal, first.LogLevel)
            Assert.Equal(LogManager.LoggingLevel.Debug, CType(gp(1).Tag, LogItem).LogLevel)
            Assert.Equal("start failed", first.Message.TrimEnd())
            Assert.Equal(2026, CDate(first.LogDate).Year)
        End Sub

        <Fact>
        Public Sub MonitorPicksUpAppendedLinesOfBothFormats()
            Dim file As String = Path.Combine(Folder, "GraphPic;c.log")
            IO.File.WriteAllText(file, GPLine(5, "one") & vbCrLf)
            ShowFolder(Folder)
            Dim items = OpenLog("GraphPic;c.log")
            Assert.True(View.LogFileView.MonitorFile)
            IO.File.AppendAllText(file, GPLine(14, "two") & vbCrLf & OwnLine & vbCrLf)
            Assert.True(Programs.WaitFor(Function() items.Count = 3))
            Assert.Equal(LogManager.LoggingLevel.Fatal, CType(items(1).Tag, LogItem).LogLevel)
            Assert.Equal(LogManager.LoggingLevel.Warning, CType(items(2).Tag, LogItem).LogLevel)
        End Sub

        <Fact>
        Public Sub GroupsItemsByApplicationRun()
            Dim secondRun As String = OwnLine.Replace(vbTab & "42" & vbTab, vbTab & "43" & vbTab)
            IO.File.WriteAllText(Path.Combine(Folder, "Purger;d.log"), OwnLine & vbCrLf & OwnLine & vbCrLf & secondRun & vbCrLf)
            ShowFolder(Folder)
            OpenLog("Purger;d.log")
            Dim groups = View.LogFileView.ListViewItems.Groups
            Assert.Equal({2, 1}, groups.Cast(Of ListViewGroup)().Select(Function(g) g.Items.Count))

            View.ToolStripButtonGroup.PerformClick()
            Assert.False(View.LogFileView.GroupByApplicationRun)
            Assert.Empty(View.LogFileView.ListViewItems.Groups)
            Assert.Equal(3, View.LogFileView.ListViewItems.Items.Count)
        End Sub

        <Fact>
        Public Sub MissingFolderShowsInvalidAndListsNothing()
            ShowFolder(Path.Combine(Folder, "missing"))
            Assert.Empty(View.TreeViewLogFiles.Nodes)
            Assert.Equal(View.FileNameSelectionTextBox.InvalidFileNameColor, View.FileNameSelectionTextBox.TextBoxFileName.BackColor)
        End Sub

        <Fact>
        Public Sub AboutButtonShowsTheAboutBox()
            ShowFolder(Folder)
            Dim shown As Boolean = False
            Programs.CloseWhenShown(Of SeldaRio.Forms.AboutDialog)(Sub(d) shown = True)
            View.ToolStripButtonAbout.PerformClick()
            Assert.True(shown)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            View.Dispose()
        End Sub

    End Class
End Namespace
