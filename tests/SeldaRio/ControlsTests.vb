Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Reflection
Imports SeldaRio.Forms
Imports SeldaRio.Printing
Imports SeldaRio.Strings
Imports SeldaRio.Strings.Rtf
Imports SeldaRio.Threading

Namespace Library
    Public Class ControlsTests
        Inherits ExampleWindow

        Private Function Hosted(Of T As Control)() As T
            Return Application.OpenForms.Cast(Of Form)().Last().Controls.OfType(Of T)().Single()
        End Function

        Private Shared Sub Raise(ByVal target As Control, ByVal handler As String, ByVal args As EventArgs)
            target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
        End Sub

        <Fact>
        Public Sub TreeGridKeepsRowsCancelsCollapseAndFreesRemovedKeys()
            Window.MenuTreeGrid.PerformClick()
            Dim grid = Hosted(Of TreeGridView)()
            Assert.Equal(6, grid.SubItemGrid.Rows.Count)
            Dim tank1 = grid.Nodes(0), tank2 = grid.Nodes(1)
            tank1.Collapse()
            tank2.Collapse()
            Assert.True(tank1.IsExpanded)
            Assert.False(tank2.IsExpanded)

            Assert.True(grid.Nodes.Remove(tank1))
            Assert.Equal(3, grid.SubItemGrid.Rows.Count)
            Assert.Equal(2, tank1.Nodes.Count)
            Dim again = grid.Nodes.Add("T-1", "Tank T-1 again")
            Assert.Equal(4, grid.SubItemGrid.Rows.Count)
            grid.Nodes.Insert(0, New TreeGridNode("Tank T-0"))
            Assert.Equal("Tank T-0", grid.Nodes(0).Text)
            Assert.Equal(5, grid.SubItemGrid.Rows.Count)

            Dim replaced = grid.Nodes(0), replacement As New TreeGridNode("Tank T-00")
            grid.Nodes(0) = replacement
            Assert.Same(grid.SubItemGrid, replacement.SubItems.DataGridView)
            Assert.Null(replaced.SubItems.DataGridView)
            Assert.Equal(5, grid.SubItemGrid.Rows.Count)
        End Sub

        <Fact>
        Public Sub AdvancedTreeForwardsOneEnterAndOneLeavePerNode()
            Window.MenuAdvancedTree.PerformClick()
            Dim tree = Hosted(Of AdvancedTreeView)()
            Dim first As Rectangle = tree.Nodes(0).Bounds
            Dim overFirst As New MouseEventArgs(MouseButtons.None, 0, first.X + 2, first.Y + 2, 0)
            Raise(tree, "OnMouseMove", overFirst)
            Raise(tree, "OnMouseMove", overFirst)
            Raise(tree, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, first.X + 2, tree.Nodes(1).Bounds.Y + 2, 0))
            Raise(tree, "OnMouseLeave", EventArgs.Empty)
            Assert.Equal({"Mouse on Valve V-1", "Mouse off Valve V-1", "Mouse on Valve V-2", "Mouse off Valve V-2"}, LogEntries().Select(Function(m) m.Message))

            ' A click goes to the node under the pointer, whichever node is selected.
            Dim second As Rectangle = tree.Nodes(1).Bounds
            Cursor.Position = tree.PointToScreen(New Point(second.X + 2, second.Y + 2))
            Raise(tree, "OnClick", EventArgs.Empty)
            Assert.Equal("Valve V-2 clicked", LogEntries().Last().Message)
        End Sub

        <Fact>
        Public Sub ExpanderRestoresItsParentAndHighlightersMarkChanges()
            Window.MenuExpander.PerformClick()
            Dim panel = Hosted(Of Panel)()
            Dim expander = panel.Controls.OfType(Of ButtonExpander)().Single()
            Dim height As Integer = panel.Height
            expander.ToggleExpandedState()
            expander.ToggleExpandedState()
            Assert.True(expander.isExpanded)
            Assert.Equal(height, panel.Height)

            Dim level = panel.Controls.OfType(Of TextBox)().Single()
            Dim status = panel.Controls.OfType(Of ToolStrip)().Single().Items(0)
            level.Text = "43"
            status.Text = "Tank T-1 is full"
            Assert.Equal(Color.Yellow, level.ForeColor)
            Assert.Equal(Color.Yellow, status.ForeColor)
            Assert.True(Programs.WaitFor(Function() level.ForeColor <> Color.Yellow AndAlso status.ForeColor <> Color.Yellow))
        End Sub

        <Fact>
        Public Sub BackgroundWorkReportsProgressCancelAndOnlyItsOwnError()
            Dim progress As Integer = 0
            Programs.CloseWhenShown(Of NotifyingBackgroudWorkerDialog)(Sub(d)
                                                                          Programs.WaitFor(Function() d.ProgressBar.Value > 10)
                                                                          progress = d.ProgressBar.Value
                                                                          d.ButtonCancel.PerformClick()
                                                                          Programs.WaitFor(Function() Not d.Visible)
                                                                      End Sub)
            Window.MenuBackgroundWork.PerformClick()
            Assert.True(Programs.WaitFor(Function() LogEntries().Count = 1, 10))
            Assert.InRange(progress, 11, 99)
            Assert.Equal("Filling cancelled.", LogEntries().Last().Message)

            Window.MenuBackgroundFailure.PerformClick()
            Assert.True(Programs.WaitFor(Function() LogEntries().Count = 2, 10))
            Assert.Equal(MessageLogViewEvent.EnumEventType.Error, LogEntries().Last().EventType)
            Assert.Contains("The made-up pump P-7 ran dry.", LogEntries().Last().Message)

            Window.Worker.ShowDialog = False
            Window.MenuBackgroundWork.PerformClick()
            Assert.True(Programs.WaitFor(Function() LogEntries().Count = 3, 10))
            Assert.Equal("Tank T-1 filled.", LogEntries().Last().Message)
        End Sub

        ''' <summary>
        ''' A task that fails however it is asked to stop.
        ''' </summary>
        Private Class FailingTask
            Inherits NotifyingBackgroundWorkerTask
            Public Overrides Sub OnDoWork(ByVal e As DoWorkEventArgs)
                System.Threading.Thread.Sleep(300)
                Throw New InvalidOperationException("failed")
            End Sub
        End Class

        <Fact>
        Public Sub EndCancelReturnsWhenTheTaskFails()
            Dim failing As New FailingTask()
            Dim run = System.Threading.Tasks.Task.Run(Sub() failing.DoWork(New DoWorkEventArgs(Nothing)))
            System.Threading.Thread.Sleep(50)
            failing.BeginCancel()
            Dim ended = System.Threading.Tasks.Task.Run(Sub() failing.EndCancel())
            Assert.True(ended.Wait(5000))
            Assert.ThrowsAny(Of Exception)(Sub() run.Wait())

            ' A task that has ended, or has not started, is cancelled at once.
            Assert.True(System.Threading.Tasks.Task.Run(Sub() failing.Cancel()).Wait(5000))
            Assert.True(System.Threading.Tasks.Task.Run(Sub() Call New FailingTask().Cancel()).Wait(5000))
        End Sub

        <Fact>
        Public Sub PrintPreviewPagesZoomsAndCancels()
            Dim checkedPages As Integer = 0, lastPage As Integer = 0
            Dim zoomModes As New List(Of AdvancedPrintPreview.EnumZoomMode)
            Programs.CloseWhenShown(Of AdvancedPrintPreviewDialog)(
                Sub(d)
                    Dim control = d.AdvancedPrintPreviewControl
                    Dim toolbar = control.Controls.OfType(Of ToolStrip)().Single().Items
                    checkedPages = control.preview.PageCount
                    toolbar("btnLast").PerformClick()
                    lastPage = control.preview.StartPage
                    CType(toolbar("btnZoom"), ToolStripSplitButton).PerformButtonClick()
                    zoomModes.Add(control.preview.ZoomMode)
                    CType(toolbar("btnZoom"), ToolStripSplitButton).PerformButtonClick()
                    zoomModes.Add(control.preview.ZoomMode)
                End Sub)
            Window.MenuPrintPreview.PerformClick()
            Assert.Equal(3, checkedPages)
            Assert.Equal(2, lastPage)
            Assert.Equal({"ActualSize", "FullPage"}, zoomModes.Select(Function(z) z.ToString()))

            ' Cancel while rendering: the report stops after the page being drawn.
            Dim preview As New AdvancedPrintPreview
            Dim report As PrintDocument = Example.MainWindow.BatchReport()
            AddHandler report.PrintPage, Sub(s, e) preview.Cancel()
            preview.Document = report
            Assert.Equal(1, preview.PageCount)
        End Sub

        <Fact>
        Public Sub RtfIsBuiltSavedAndStrippedBackToItsText()
            Window.MenuRtf.PerformClick()
            Dim rtf As String = Example.MainWindow.BatchProtocol().ToString()
            Assert.DoesNotContain(rtf, Function(c) AscW(c) > 127)
            Assert.Contains("\cf", rtf)
            Dim text As String = RtfHelper.RTFtoText(rtf)
            Assert.Contains("Fehler beim Rühren {Rührwerk M-3}", text)
            Assert.Contains("Path C:\Daten\Batches", text)
            Assert.Contains("Fehler beim Rühren {Rührwerk M-3}", LogEntries().Last().Message)
            Assert.Contains("Fehler beim Rühren", Hosted(Of RichTextBox)().Text)

            Dim notAFolder As String = Path.GetTempFileName()
            Assert.ThrowsAny(Of IOException)(Sub() Example.MainWindow.BatchProtocol().SaveFile(Path.Combine(notAFolder, "batch.rtf")))
            IO.File.Delete(notAFolder)
        End Sub

        <Fact>
        Public Sub StringAndColorToolsMeasureAndContrast()
            Dim font As New Font(FontFamily.GenericSansSerif, 10)
            Assert.True(StringTools.MeasureStringWidth("Tank T-1 is full", font) > StringTools.MeasureStringWidth("Tank", font))
            Assert.Equal(Color.Black, SeldaRio.Tools.ColorTools.GetBlackWhiteContrast(Color.Yellow))
            Assert.Equal(Color.White, SeldaRio.Tools.ColorTools.GetBlackWhiteContrast(Color.Red))
        End Sub

    End Class
End Namespace
