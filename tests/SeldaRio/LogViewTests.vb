Imports SeldaRio.Forms

Namespace Library
    Public Class MessageLogViewTests
        Inherits ExampleWindow

        <Fact>
        Public Sub EachTypeIsListedColouredAndFiltered()
            Window.MenuLogMessages.PerformClick()
            Dim entries = LogEntries()
            Assert.Equal(5, entries.Count)
            Dim errorEntry = entries.Single(Function(m) m.EventType = MessageLogViewEvent.EnumEventType.Error)
            Assert.Equal(Window.LogView.ErrorColor, errorEntry.BackColor)
            Assert.Equal(Window.LogView.WarningColor, entries.Single(Function(m) m.EventType = MessageLogViewEvent.EnumEventType.Warning).BackColor)
            Assert.Equal("Error: A made-up error message", errorEntry.ToString())

            Window.LogView.DebugToolStripMenuItem.PerformClick()
            Assert.Equal(4, LogEntries().Count)
            Assert.DoesNotContain(LogEntries(), Function(m) m.EventType = MessageLogViewEvent.EnumEventType.Debug)
        End Sub

        <Fact>
        Public Sub MaxCountKeepsTheNewest()
            Window.MenuLogMaxCount.PerformClick()
            Window.MenuLogMessages.PerformClick()
            Assert.Equal(3, LogEntries().Count)
            Assert.Equal(MessageLogViewEvent.EnumEventType.Warning, LogEntries().Last().EventType)
        End Sub

        <Fact>
        Public Sub TraceOutputReachesTheViewInItsColumns()
            Window.MenuLogTrace.PerformClick()
            Assert.True(Programs.WaitFor(Function() LogEntries().Count = 2))
            Dim entries = LogEntries()
            Assert.Equal({"Tank T-1 is full", "Tank T-2 is empty"}, entries.Select(Function(m) m.Message))
            Assert.Equal({"Warning", "Info"}, entries.Select(Function(m) m.EventType.ToString()))
        End Sub

        <Fact>
        Public Sub DoubleClickShowsTheDetails()
            Window.MenuLogMessages.PerformClick()
            Dim list = Window.LogView.ListViewDetailMessages
            list.SelectedIndices.Add(2)
            Dim shown As String = Nothing
            Programs.CloseWhenShown(Of MessageLogViewDetailDialog)(Sub(d) shown = d.TextBoxMessage.Text)
            GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
            Assert.Equal(LogEntries()(2).Message, shown)
        End Sub

    End Class
End Namespace
