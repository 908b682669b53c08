Imports System.Collections.Specialized
Imports SeldaRio.Logging

''' <summary>
''' Lists the items of a LogFile, coloured by level, and follows the items the file's monitoring
''' adds. Grouping puts the items of each application run (process) together; a double click
''' opens an item's message.
''' </summary>
Public Class LogFileView
    Inherits UserControl

    Friend WithEvents ListViewItems As New ListView
    Private _LogFile As LogFile
    Private _MonitorFile As Boolean
    Private _GroupByApplicationRun As Boolean

    Public Property StayOnBottom As Boolean

    Public Sub New()
        ListViewItems.Dock = DockStyle.Fill
        ListViewItems.View = View.Details
        ListViewItems.FullRowSelect = True
        For Each column In {"Date", "Level", "Logger", "Process", "Thread", "Function", "Message"}
            ListViewItems.Columns.Add(column, If(column = "Message", 400, 100))
        Next
        Controls.Add(ListViewItems)
    End Sub

    Public Property LogFile As LogFile
        Get
            Return _LogFile
        End Get
        Set(value As LogFile)
            If _LogFile IsNot Nothing Then
                _LogFile.StopMonitoring()
                RemoveHandler _LogFile.LogItems.CollectionChanged, AddressOf LogItems_CollectionChanged
            End If
            _LogFile = value
            ListViewItems.Items.Clear()
            ListViewItems.Groups.Clear()
            If _LogFile Is Nothing Then Exit Property
            AddItems(_LogFile.LogItems)
            AddHandler _LogFile.LogItems.CollectionChanged, AddressOf LogItems_CollectionChanged
            If _MonitorFile Then _LogFile.StartMonitoring()
        End Set
    End Property

    Public Property MonitorFile As Boolean
        Get
            Return _MonitorFile
        End Get
        Set(value As Boolean)
            _MonitorFile = value
            If _LogFile Is Nothing Then Exit Property
            If value Then _LogFile.StartMonitoring() Else _LogFile.StopMonitoring()
        End Set
    End Property

    Public Property GroupByApplicationRun As Boolean
        Get
            Return _GroupByApplicationRun
        End Get
        Set(value As Boolean)
            _GroupByApplicationRun = value
            ' The items are listed anew, so each one lands in its run's group or in none.
            LogFile = _LogFile
        End Set
    End Property

    Private Sub LogItems_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then AddItems(e.NewItems.Cast(Of LogItem)())
    End Sub

    Private Sub AddItems(items As IEnumerable(Of LogItem))
        ListViewItems.BeginUpdate()
        For Each item In items
            Dim row As New ListViewItem({item.LogDate, item.LogLevel.ToString(), item.LoggerName, item.ProcessID.ToString(),
                                         item.ThreadID & ":" & item.ThreadName, item.FunctionName, item.Message})
            row.Tag = item
            row.ForeColor = LevelColor(item.LogLevel)
            If _GroupByApplicationRun Then row.Group = RunGroup(item)
            ListViewItems.Items.Add(row)
        Next
        ListViewItems.EndUpdate()
        If StayOnBottom AndAlso ListViewItems.Items.Count > 0 Then ListViewItems.EnsureVisible(ListViewItems.Items.Count - 1)
    End Sub

    ''' <summary>
    ''' The group of the run (process) that wrote the item, made when the run first appears.
    ''' </summary>
    Private Function RunGroup(item As LogItem) As ListViewGroup
        Dim key As String = item.ProcessID.ToString()
        Dim group As ListViewGroup = ListViewItems.Groups(key)
        If group Is Nothing Then group = ListViewItems.Groups.Add(key, "Process " & key & ", started " & item.LogDate)
        Return group
    End Function

    Private Shared Function LevelColor(level As LogManager.LoggingLevel) As Color
        Select Case level
            Case LogManager.LoggingLevel.Fatal, LogManager.LoggingLevel.Error
                Return Color.Red
            Case LogManager.LoggingLevel.Warning
                Return Color.DarkOrange
            Case LogManager.LoggingLevel.Debug
                Return Color.Gray
            Case Else
                Return SystemColors.WindowText
        End Select
    End Function

    Private Sub ListViewItems_DoubleClick(sender As Object, e As EventArgs) Handles ListViewItems.DoubleClick
        If ListViewItems.SelectedItems.Count = 0 Then Exit Sub
        Dim view As New LogItemView(CType(ListViewItems.SelectedItems(0).Tag, LogItem))
        view.Show(Me)
    End Sub

End Class
