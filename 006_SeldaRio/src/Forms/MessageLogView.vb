' Collects log messages in a Windows Forms user control and shows them two ways: as a virtual
' detail list and as a one-line toolbar summary of the latest message. The LogMessage overloads
' move each call onto the UI thread, set the row's background color from its event type, and
' append it to _Messages. If the current filter lets its type through, it also goes into
' _VisibleMessages, which the list view reads row by row through RetrieveVirtualItem. Both lists
' are shared and guarded by SyncLock, and wherever both are held at once, _Messages is locked
' first. Filter changes first update the menu check marks and then rebuild _VisibleMessages,
' because IsItemVisible reads those check marks. ShowDetails and HideDetails resize the control or
' an enclosing container and switch which toolbar buttons are shown.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Windows.Forms.ListView

Namespace Forms
Public Class MessageLogView

    ''' <summary>
    ''' Raised by ClearMessages with Cancel initially False; any handler that sets Cancel to True
    ''' stops the clear.
    ''' </summary>
    Public Event BeforeMessageLogCleared As EventHandler(Of CancelEventArgs)
    ''' <summary>
    ''' Raised only after a clear that was not cancelled; ClearMessagesNoEvent raises neither event.
    ''' </summary>
    Public Event AfterMessageLogCleared As EventHandler

    ''' <summary>
    ''' Declared WithEvents so _MessageFilterOptions_PropertyChanged runs whenever the filter
    ''' reports a change.
    ''' </summary>
    Private WithEvents _MessageFilterOptions As New MessageLogViewFilter()

#Region "Color-definitions"

    ''' <summary>
    ''' Row background colors are copied onto each message when it is logged, so changing them later
    ''' does not recolor messages already in the log.
    ''' </summary>
    Private _ErrorColor As Color = Color.Salmon
    Private _SuccessColor As Color = Color.LightGreen
    Private _InfoColor As Color = Color.White
    Private _WarningColor As Color = Color.Gold
    Private _DebugColor As Color = Color.LightBlue

    ''' <summary>
    ''' Toolbar text colors are read each time ShowToolbarMessage renders, so a change takes effect
    ''' with the next rendered message.
    ''' </summary>
    Private _ToolbarErrorColor As Color = Color.Red
    Private _ToolbarSuccessColor As Color = Color.Green
    Private _ToolbarInfoColor As Color = Color.Black
    Private _ToolbarWarningColor As Color = Color.Yellow
    Private _ToolbarDebugColor As Color = Color.Blue

    ''' <summary>
    ''' The Category attribute only groups these properties in the designer's property grid.
    ''' </summary>
    <Category("Message Colors")>
    Public Property ErrorColor() As Color
        Get
            Return _ErrorColor
        End Get
        Set(value As Color)
            _ErrorColor = value
        End Set
    End Property
    <Category("Message Colors")>
    Public Property SuccessColor() As Color
        Get
            Return _SuccessColor
        End Get
        Set(value As Color)
            _SuccessColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property InfoColor() As Color
        Get
            Return _InfoColor
        End Get
        Set(value As Color)
            _InfoColor = value
        End Set
    End Property
    <Category("Message Colors")>
    Public Property WarningColor() As Color
        Get
            Return _WarningColor
        End Get
        Set(value As Color)
            _WarningColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property DebugColor() As Color
        Get
            Return _DebugColor
        End Get
        Set(value As Color)
            _DebugColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property ToolbarErrorColor() As Color
        Get
            Return _ToolbarErrorColor
        End Get
        Set(value As Color)
            _ToolbarErrorColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property ToolbarSuccessColor() As Color
        Get
            Return _ToolbarSuccessColor
        End Get
        Set(value As Color)
            _ToolbarSuccessColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property ToolbarInfoColor() As Color
        Get
            Return _ToolbarInfoColor
        End Get
        Set(value As Color)
            _ToolbarInfoColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property ToolbarWarningColor() As Color
        Get
            Return _ToolbarWarningColor
        End Get
        Set(value As Color)
            _ToolbarWarningColor = value
        End Set
    End Property

    <Category("Message Colors")>
    Public Property ToolbarDebugColor() As Color
        Get
            Return _ToolbarDebugColor
        End Get
        Set(value As Color)
            _ToolbarDebugColor = value
        End Set
    End Property

#End Region

#Region "Toolbar-Control-Definition"

    ''' <summary>
    ''' _Messages keeps every retained message in arrival order, capped by MaxMessageCount.
    ''' _VisibleMessages is the filtered subset in the same order, and list view row indices are
    ''' indices into it.
    ''' </summary>
    Private _Messages As New List(Of MessageLogViewEvent)
    Private _VisibleMessages As New List(Of MessageLogViewEvent)
    ''' <summary>
    ''' Holds the message last shown in the toolbar; the label double-click and culture changes
    ''' reuse it, and a clear resets it to Nothing.
    ''' </summary>
    Private _ToolbarMessage As MessageLogViewEvent
    Private _ShowHideControlVisible As Boolean = False
    Private _ToolbarMessageVisible As Boolean = False
    Private _ShowTimeStampInToolbar As Boolean = False
    Private _FilterOptionsControlVisible As Boolean = True
    Private _ClearMessagesControlVisible As Boolean = True

    <Category("Toolbar")>
    Public Property ToolbarMessageVisible As Boolean
        Get
            Return _ToolbarMessageVisible
        End Get
        Set(value As Boolean)
            ' Turning this on does not rewrite the label text; the next ShowToolbarMessage call
            ' writes it.
            _ToolbarMessageVisible = value
            RefreshToolbarControls()
        End Set
    End Property
    <Category("Toolbar")>
    Public Property MessageCountVisible As Boolean
        Get
            Return ToolStripLabelMsgCount.Visible
        End Get
        Set(value As Boolean)
            ' The count label and its separator are switched together so that no orphan separator
            ' remains.
            ToolStripLabelMsgCount.Visible = value
            ToolStripSeparatorMessageCount.Visible = value
        End Set
    End Property

    <Category("Toolbar")>
    Public Property ShowTimeStampInToolbar As Boolean
        Get
            Return _ShowTimeStampInToolbar
        End Get
        Set(value As Boolean)
            ' Does not re-render the current toolbar text; only later ShowToolbarMessage calls use
            ' the new setting.
            _ShowTimeStampInToolbar = value
        End Set
    End Property

    <Category("Toolbar")>
    Public Property ShowHideControlVisible As Boolean
        Get
            Return _ShowHideControlVisible
        End Get
        Set(value As Boolean)
            _ShowHideControlVisible = value
            RefreshToolbarControls()
        End Set
    End Property

    <Category("Toolbar")>
    Public Property ToolbarVisible As Boolean
        Get
            Return ToolStripMain.Visible
        End Get
        Set(value As Boolean)
            ToolStripMain.Visible = value
        End Set
    End Property

    <Category("Toolbar")>
    Public Property ClearMessagesControlVisible As Boolean
        Get
            Return _ClearMessagesControlVisible
        End Get
        Set(value As Boolean)
            _ClearMessagesControlVisible = value
            RefreshToolbarControls()
        End Set
    End Property

    <Category("Toolbar")>
    Public Property FilterOptionsControlVisible As Boolean
        Get
            Return _FilterOptionsControlVisible
        End Get
        Set(value As Boolean)
            _FilterOptionsControlVisible = value
            RefreshToolbarControls()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' These Private Shadows redeclarations hide the inherited layout and background members when
    ''' they are accessed through this type, while still forwarding to the base implementation.
    ''' </summary>
    Private Shadows Property AutoScroll As Boolean
        Set(value As Boolean)
            MyBase.AutoScroll = value
        End Set
        Get
            Return MyBase.AutoScroll
        End Get
    End Property

    Private Shadows Property AutoScrollOffset As Point
        Set(value As Point)
            MyBase.AutoScrollOffset = value
        End Set
        Get
            Return MyBase.AutoScrollOffset
        End Get
    End Property

    Private Shadows Property AutoSize As Boolean
        Set(value As Boolean)
            MyBase.AutoSize = value
        End Set
        Get
            Return MyBase.AutoSize
        End Get
    End Property

    Private Shadows Property BackgroundImage As Image
        Set(value As Image)
            MyBase.BackgroundImage = value
        End Set
        Get
            Return MyBase.BackgroundImage
        End Get
    End Property

    Private Shadows Property BackgroundImageLayout As ImageLayout
        Set(value As ImageLayout)
            MyBase.BackgroundImageLayout = value
        End Set
        Get
            Return MyBase.BackgroundImageLayout
        End Get
    End Property

    ''' <summary>
    ''' Wraps the live _Messages list, including filtered-out messages, and is hidden from designer
    ''' serialization because it is runtime data.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False), Category("Detail View")>
    Public ReadOnly Property Items As ReadOnlyCollection(Of MessageLogViewEvent)
        Get
            Return New ReadOnlyCollection(Of MessageLogViewEvent)(_Messages)
        End Get
    End Property

    ''' <summary>
    ''' Content serialization lets the designer persist the column headers; AddLogMessage pads each
    ''' message's subitems to this column count.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Detail View")>
    Public ReadOnly Property Columns As ListView.ColumnHeaderCollection
        Get
            Return Me.ListViewDetailMessages.Columns
        End Get
    End Property

    <Category("Detail View")>
    Public ReadOnly Property MessageFilterOptions As MessageLogViewFilter
        Get
            Return _MessageFilterOptions
        End Get
    End Property

    <Category("Detail View")>
    Public Property DetailsVisible As Boolean
        Get
            ' Returns the cached field rather than the list view's Visible, so the value does not
            ' depend on whether parent controls are currently shown.
            Return _DetailsVisible
        End Get
        Set(value As Boolean)
            If value Then
                ShowDetails()
            Else
                HideDetails()
            End If
        End Set
    End Property

    ''' <summary>
    ''' While details are shown, this is the live list height. While they are hidden, it is the
    ''' saved height that ShowDetails restores, with any value under 30 replaced by 150.
    ''' </summary>
    <Category("Detail View")>
    Public Property DetailViewHeigth As Integer
        Get
            If DetailsVisible Then
                Return ListViewDetailMessages.Height
            Else
                Return _ListViewHeightSave
            End If
        End Get
        Set(value As Integer)
            If DetailsVisible Then
                ListViewDetailMessages.Height = value
            Else
                _ListViewHeightSave = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter reports the list view's color, and the setter keeps the control and the list in
    ''' step.
    ''' </summary>
    Public Overrides Property BackColor As Color
        Get
            Return ListViewDetailMessages.BackColor
        End Get
        Set(value As Color)
            MyBase.BackColor = value
            ListViewDetailMessages.BackColor = value
        End Set
    End Property

    Public Overrides Property ForeColor As Color
        Get
            Return ListViewDetailMessages.ForeColor
        End Get
        Set(value As Color)
            MyBase.ForeColor = value
            ListViewDetailMessages.ForeColor = value
        End Set
    End Property

    Private _MaxMessageCount As Integer = 10000
    <Category("Detail View")>
    Public Property MaxMessageCount As Integer
        Get
            Return _MaxMessageCount
        End Get
        Set(value As Integer)
            ' Trimming runs at once, so lowering the limit drops the oldest messages immediately;
            ' a value of 0 removes every stored message.
            _MaxMessageCount = value
            CheckAndLimitMessageCount()
        End Set
    End Property

    Public Sub New()
        ' InitializeComponent must run first, because the following steps read and write
        ' designer-created controls.
        Me.InitializeComponent()
        ' Captures the designer's initial visibility of the list into the cache that
        ' DetailsVisible and RefreshToolbarControls rely on.
        _DetailsVisible = ListViewDetailMessages.Visible
        AddHandler SeldaRio.Localization.UICultureChanger.UICultureChanged, AddressOf UICultureChanged
        ' Resets the virtual list size, the count label and the toolbar label to an empty state
        ' without raising the clear events.
        ClearMessagesNoEvent()
        RefreshToolbarControls()
    End Sub

#Region "Messages-Collection"

    ''' <summary>
    ''' Delegate types used with BeginInvoke to re-post calls onto the UI thread.
    ''' </summary>
    Private Delegate Sub LogMessageDelegate(ByVal message As MessageLogViewEvent)
    Private Delegate Sub LogMessagesDelegate(ByVal messages As IList(Of MessageLogViewEvent))

    ''' <summary>
    ''' Appends one message and refreshes the list, the toolbar and the cap. Called off the UI
    ''' thread, it queues itself with BeginInvoke and returns before the message is added.
    ''' </summary>
    Private Sub AddLogMessage(ByVal message As MessageLogViewEvent)

        If InvokeRequired Then
            BeginInvoke(New LogMessageDelegate(AddressOf AddLogMessage), message)
            Exit Sub
        End If

        ' Pads subitems so that each column has one to draw: with 1 subitem and 3 columns, i runs
        ' 1 to 3 and adds three, giving 4; when SubItems.Count already exceeds Columns.Count,
        ' nothing is added.
        For i As Integer = message.SubItems.Count To Columns.Count
            message.SubItems.Add("")
        Next

        SyncLock _Messages
            _Messages.Add(message)
            Me.ListViewDetailMessages.SelectedIndices.Clear()
        End SyncLock
        SyncLock _VisibleMessages
            ' The filter is applied at add time, so a message of a hidden type stays only in
            ' _Messages until a filter change rebuilds the visible list.
            If IsItemVisible(message) Then
                _VisibleMessages.Add(message)
            End If
        End SyncLock

        ' Order: resize and scroll the list, update the toolbar, then trim. The count can briefly
        ' exceed the cap by one, and trimming refreshes the list again if it removes anything.
        ActualizeListView()
        ShowToolbarMessage(message)
        CheckAndLimitMessageCount()

    End Sub

    ''' <summary>
    ''' Used by LogMessageRange for all but the last message, so the list, toolbar and cap are
    ''' refreshed once per batch rather than once per item; it does no thread marshaling or UI
    ''' refresh of its own.
    ''' </summary>
    Private Sub AddLogMessageWithoutShowing(ByVal message As MessageLogViewEvent)

        For i As Integer = message.SubItems.Count To Columns.Count
            message.SubItems.Add("")
        Next

        SyncLock _Messages
            _Messages.Add(message)
        End SyncLock
        If IsItemVisible(message) Then
            SyncLock _VisibleMessages
                _VisibleMessages.Add(message)
            End SyncLock
        End If

    End Sub

    ''' <summary>
    ''' A Nothing message clears the label, as UICultureChanged relies on. A message filtered out by
    ''' type leaves the previous toolbar message in place.
    ''' </summary>
    Private Sub ShowToolbarMessage(ByVal message As MessageLogViewEvent)

        If InvokeRequired Then
            BeginInvoke(New LogMessageDelegate(AddressOf ShowToolbarMessage), message)
            Exit Sub
        End If

        If message Is Nothing Then
            ToolStripLabelTollbarMessage.Text = ""
            Exit Sub
        End If

        If Not IsItemVisible(message) Then Exit Sub

        ' Stored even when the label is switched off, so that the double-click dialog and later
        ' re-renders have the latest visible message.
        _ToolbarMessage = message

        If _ToolbarMessageVisible Then
            Dim Color As Color
            Select Case message.EventType
                Case MessageLogViewEvent.EnumEventType.Error
                    Color = ToolbarErrorColor
                Case MessageLogViewEvent.EnumEventType.Success
                    Color = ToolbarSuccessColor
                Case MessageLogViewEvent.EnumEventType.Info
                    Color = ToolbarInfoColor
                Case MessageLogViewEvent.EnumEventType.Debug
                    Color = ToolbarDebugColor
                Case MessageLogViewEvent.EnumEventType.Warning
                    Color = ToolbarWarningColor
                ' Types outside the five handled ones are drawn in black.
                Case Else
                    Color = System.Drawing.Color.Black
            End Select
            Dim timestampstring As String
            If ShowTimeStampInToolbar Then
                timestampstring = _ToolbarMessage.TimeStanp.ToString() & " "
            Else
                timestampstring = ""
            End If
            ToolStripLabelTollbarMessage.Text = timestampstring & _ToolbarMessage.Text
            ToolStripLabelTollbarMessage.ForeColor = Color

        End If

    End Sub

    ''' <summary>
    ''' Sets VirtualListSize to the visible count and scrolls to the last row; for example, with 12
    ''' visible messages it ensures index 11 is shown.
    ''' </summary>
    Private Sub ActualizeListView()

        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf ActualizeListView))
            Exit Sub
        End If

        SyncLock _VisibleMessages
            Me.ListViewDetailMessages.VirtualListSize = _VisibleMessages.Count
            If _VisibleMessages.Count > 0 Then
                Me.ListViewDetailMessages.EnsureVisible(_VisibleMessages.Count - 1)
            End If
            Me.ToolStripLabelMsgCount.Text = _VisibleMessages.Count & " " & MessagesText.ToString()
        End SyncLock

    End Sub

    ''' <summary>
    ''' Holds both locks in the standard order while clearing both lists and the toolbar state, so
    ''' no add can slip in between the two clears.
    ''' </summary>
    Public Sub ClearMessagesNoEvent()
        SyncLock _Messages
            SyncLock _VisibleMessages
                _Messages.Clear()
                _VisibleMessages.Clear()
                Me.ListViewDetailMessages.VirtualListSize = _VisibleMessages.Count
                Me.ToolStripLabelMsgCount.Text = _VisibleMessages.Count & " " & MessagesText.ToString()
                Me.ToolStripLabelTollbarMessage.Text = ""
                _ToolbarMessage = Nothing
            End SyncLock
        End SyncLock
    End Sub


    Public Sub ClearMessages()
        Dim EventArgs As New CancelEventArgs(False)
        RaiseEvent BeforeMessageLogCleared(Me, EventArgs)
        If EventArgs.Cancel Then Exit Sub
        ClearMessagesNoEvent()
        RaiseEvent AfterMessageLogCleared(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Drops the oldest messages first. With a cap of 10000 and 10002 stored, RemoveRange(0, 2)
    ''' removes the first two.
    ''' </summary>
    Private Sub CheckAndLimitMessageCount()

        SyncLock _Messages

            If _Messages.Count > Me.MaxMessageCount Then
                _Messages.RemoveRange(0, _Messages.Count - Me.MaxMessageCount)
                ' The removed messages may or may not have been visible, so the filtered list is
                ' rebuilt from the trimmed _Messages rather than adjusted by position.
                SyncLock _VisibleMessages
                    _VisibleMessages.Clear()
                    For Each message As MessageLogViewEvent In _Messages
                        If IsItemVisible(message) Then
                            _VisibleMessages.Add(message)
                        End If
                    Next
                End SyncLock
                ActualizeListView()
            End If

        End SyncLock

    End Sub

    ''' <summary>
    ''' Show and Hide buttons are mutually exclusive and appear only when ShowHideControlVisible is
    ''' set. The filter and clear buttons need the details shown, while the toolbar message label
    ''' appears only with details hidden.
    ''' </summary>
    Private Sub RefreshToolbarControls()

        If Not _ShowHideControlVisible Then
            ToolStripButtonHideDetails.Visible = False
            ToolStripButtonShowDetails.Visible = False
        Else
            ToolStripButtonHideDetails.Visible = DetailsVisible
            ToolStripButtonShowDetails.Visible = Not DetailsVisible
        End If

        ToolStripDropDownButtonFilter.Visible = FilterOptionsControlVisible And DetailsVisible
        ToolStripButtonClearMessages.Visible = ClearMessagesControlVisible And DetailsVisible
        ToolStripLabelTollbarMessage.Visible = ToolbarMessageVisible And Not DetailsVisible
        ToolStripSeparatorLastMessage.Visible = ToolStripLabelTollbarMessage.Visible

    End Sub

#End Region

#Region "Size"

    ''' <summary>
    ''' Climbs parents while the current control is Fill-docked. For this control (Fill) inside a
    ''' Panel (Fill) inside a Form with Dock None, it returns the Form; a non-Fill control returns
    ''' itself.
    ''' </summary>
    Private Function GetTopLevelControlWithoutFill(ByVal control As Control) As Control
        Dim toplevel As Control = control
        Do Until toplevel.Parent Is Nothing OrElse Not toplevel.Dock = DockStyle.Fill
            toplevel = toplevel.Parent
        Loop
        Return toplevel
    End Function

    ''' <summary>
    ''' Default height restored for the detail list; HideDetails overwrites it with the list's last
    ''' real height.
    ''' </summary>
    Private _ListViewHeightSave As Integer = 150
    Private _DetailsVisible As Boolean
    ''' <summary>
    ''' Returns early if already shown. It sets _DetailsVisible before RefreshToolbarControls, which
    ''' reads it to choose buttons.
    ''' </summary>
    Public Sub ShowDetails()
        If DetailsVisible Then Exit Sub
        Me.ListViewDetailMessages.Visible = True
        _DetailsVisible = True

        If _ListViewHeightSave < 30 Then
            _ListViewHeightSave = 150
        End If

        ' Three layouts: a fixed-size control just sets its own height; a Fill-docked control
        ' inside a horizontal SplitContainer moves the splitter; any other Fill-docked control
        ' grows the nearest non-Fill ancestor.
        If Me.Dock = DockStyle.Fill Then
            Dim TopLevelControl = GetTopLevelControlWithoutFill(Me)
            If TypeOf TopLevelControl Is SplitterPanel Then
                Dim SplitPanel As SplitContainer = TryCast(TopLevelControl.Parent, SplitContainer)
                If Not SplitPanel Is Nothing AndAlso SplitPanel.Orientation = Orientation.Horizontal Then
                    Dim Splitterdistance As Integer = SplitPanel.SplitterDistance
                    Me.Height = Me.ToolStripMain.Height
                    ' With a container height of 600, a toolbar of 25 and a saved height of 150,
                    ' the splitter moves to 600 - 25 - 150 - 4 = 421.
                    SplitPanel.SplitterDistance = SplitPanel.Height - Me.ToolStripMain.Height - _ListViewHeightSave - 4 ' lower border is included in dockcontrol but not in splitcontainer
                End If
            Else
                TopLevelControl.Height = TopLevelControl.Height + (_ListViewHeightSave)
            End If
        Else
            ' For example, a toolbar of 25 plus a saved height of 150 gives the control a height
            ' of 175.
            Me.Height = Me.ToolStripMain.Height + (_ListViewHeightSave)
        End If

        RefreshToolbarControls()
    End Sub

    ''' <summary>
    ''' Mirrors ShowDetails: it saves the list height before shrinking, so the next ShowDetails
    ''' restores the same size.
    ''' </summary>
    Public Sub HideDetails()

        If Not Me.DetailsVisible Then Exit Sub

        Me.ListViewDetailMessages.Visible = False
        _DetailsVisible = False
        _ListViewHeightSave = Me.ListViewDetailMessages.Height

        If Me.Dock = DockStyle.Fill Then
            Dim TopLevelControl = GetTopLevelControlWithoutFill(Me)
            If TypeOf TopLevelControl Is SplitterPanel Then
                Dim SplitPanel As SplitContainer = TryCast(TopLevelControl.Parent, SplitContainer)
                If Not SplitPanel Is Nothing AndAlso SplitPanel.Orientation = Orientation.Horizontal Then
                    Dim Splitterdistance As Integer = SplitPanel.SplitterDistance
                    Me.Height = Me.ToolStripMain.Height
                    ' With a container height of 600, a toolbar of 25 and a splitter width of 4,
                    ' the splitter moves to 600 - 25 - 4 - 1 = 570, leaving the lower panel just
                    ' tall enough for the toolbar.
                    SplitPanel.SplitterDistance = SplitPanel.Height - Me.ToolStripMain.Height - SplitPanel.SplitterWidth - 1 ' lower border is included in dockcontrol but not in splitcontainer
                End If
            Else
                ' Shrinks the ancestor by exactly the amount ShowDetails would add back.
                TopLevelControl.Height = TopLevelControl.Height - (_ListViewHeightSave)
            End If
        Else
            Me.Height = Me.ToolStripMain.Height
        End If

        RefreshToolbarControls()
    End Sub


#End Region


#Region "Log Methods"

    ''' <summary>
    ''' Main entry point for logging: it marshals to the UI thread, then applies the background
    ''' color for the event type. Types outside the five keep whatever BackColor the message already
    ''' had.
    ''' </summary>
    Public Sub LogMessage(ByVal message As MessageLogViewEvent)

        If InvokeRequired Then
            BeginInvoke(New LogMessageDelegate(AddressOf LogMessage), message)
            Exit Sub
        End If

        Select Case message.EventType

            Case MessageLogViewEvent.EnumEventType.Error
                message.BackColor = ErrorColor
            Case MessageLogViewEvent.EnumEventType.Success
                message.BackColor = SuccessColor
            Case MessageLogViewEvent.EnumEventType.Info
                message.BackColor = InfoColor
            Case MessageLogViewEvent.EnumEventType.Debug
                message.BackColor = DebugColor
            Case MessageLogViewEvent.EnumEventType.Warning
                message.BackColor = WarningColor
        End Select

        AddLogMessage(message)


    End Sub

    ''' <summary>
    ''' An empty list returns at once. For three messages, indices 0 and 1 are added silently and
    ''' index 2 goes through LogMessage, which performs the single refresh; with one message the
    ''' loop body never runs.
    ''' </summary>
    Public Sub LogMessageRange(ByVal messages As IList(Of MessageLogViewEvent))

        If messages.Count <= 0 Then Exit Sub

        Dim message As MessageLogViewEvent
        For i As Integer = 0 To messages.Count - 2

            message = messages(i)
            Select Case message.EventType

                Case MessageLogViewEvent.EnumEventType.Error
                    message.BackColor = ErrorColor
                Case MessageLogViewEvent.EnumEventType.Success
                    message.BackColor = SuccessColor
                Case MessageLogViewEvent.EnumEventType.Info
                    message.BackColor = InfoColor
                Case MessageLogViewEvent.EnumEventType.Debug
                    message.BackColor = DebugColor
                Case MessageLogViewEvent.EnumEventType.Warning
                    message.BackColor = WarningColor
            End Select

            AddLogMessageWithoutShowing(message)
        Next

        LogMessage(messages(messages.Count - 1))

    End Sub


    ''' <summary>
    ''' A plain string is logged as an Info message.
    ''' </summary>
    Public Sub LogMessage(ByVal message As String)
        LogMessage(New MessageLogViewEvent(message, MessageLogViewEvent.EnumEventType.Info))
    End Sub

    Public Sub LogMessage(ByVal message As String, ByVal eventType As MessageLogViewEvent.EnumEventType)
        LogMessage(New MessageLogViewEvent(message, eventType))
    End Sub

    ''' <summary>
    ''' Exceptions are wrapped in MessageLogViewError, with or without an accompanying text.
    ''' </summary>
    Public Sub LogMessage(ByVal [error] As Exception)
        LogMessage(New MessageLogViewError([error]))
    End Sub

    Public Sub LogMessage(ByVal message As String, ByVal [error] As Exception)
        LogMessage(New MessageLogViewError(message, [error]))
    End Sub

#End Region

    ''' <summary>
    ''' Rewrites the count label with the newly localized MessagesText and re-renders the toolbar
    ''' message in the new culture.
    ''' </summary>
    Private Sub UICultureChanged(ByVal sender As Object, ByVal e As Localization.UICultureChangedEventArgs)
        ToolStripLabelMsgCount.Text = ListViewDetailMessages.Items.Count & " " & Me.MessagesText.ToString()
        RefreshToolbarControls()
        RefreshToolbarControls()
        ShowToolbarMessage(_ToolbarMessage)
    End Sub

    Private Sub ToolStripButtonClearMessages_Click(sender As Object, e As EventArgs) Handles ToolStripButtonClearMessages.Click
        ClearMessages()
    End Sub

    Private Sub ToolStripButtonHideDetails_Click(sender As Object, e As EventArgs) Handles ToolStripButtonHideDetails.Click
        HideDetails()
    End Sub

    Private Sub ToolStripButtonShowDetails_Click(sender As Object, e As EventArgs) Handles ToolStripButtonShowDetails.Click
        ShowDetails()
    End Sub

    ''' <summary>
    ''' Opens the detail dialog for the message currently shown in the toolbar, if any.
    ''' </summary>
    Private Sub ToolStripLabelLastMessage_DoubleClick(sender As Object, e As EventArgs) Handles ToolStripLabelTollbarMessage.DoubleClick
        If _ToolbarMessage IsNot Nothing Then
            Dim dialog As New MessageLogViewDetailDialog
            dialog.ShowDialog(_ToolbarMessage)
        End If
    End Sub

    Private Sub ListViewConsole_DoubleClick(sender As Object, e As EventArgs) Handles ListViewDetailMessages.DoubleClick
        If ListViewDetailMessages.SelectedIndices.Count > 0 Then
            ' The selected row index points into _VisibleMessages, because the virtual list is
            ' backed by it. If the message's own action reports True, the detail dialog is
            ' skipped.
            Dim message = _VisibleMessages(ListViewDetailMessages.SelectedIndices(0))
            If message.DoExecuteAction() Then Exit Sub
            Dim dialog As New MessageLogViewDetailDialog
            dialog.ShowDialog(message)
        End If
    End Sub

#Region "MessageFilter"

    ''' <summary>
    ''' Mirrors the filter flags onto the menu check marks, which IsItemVisible then reads.
    ''' </summary>
    Private Sub RefreshFilterView()
        InfoToolStripMenuItem.Checked = MessageFilterOptions.InfoVisible
        DebugToolStripMenuItem.Checked = MessageFilterOptions.DebugVisible
        ErrorToolStripMenuItem.Checked = MessageFilterOptions.ErrorVisible
        WarningToolStripMenuItem.Checked = MessageFilterOptions.WarningVisible
        SuccessToolStripMenuItem.Checked = MessageFilterOptions.SuccessVisible
    End Sub

    ''' <summary>
    ''' Each click toggles only the filter flag; the check mark follows through the PropertyChanged
    ''' handler when the filter raises it.
    ''' </summary>
    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem.Click
        MessageFilterOptions.InfoVisible = Not MessageFilterOptions.InfoVisible
    End Sub

    Private Sub DebugToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DebugToolStripMenuItem.Click
        MessageFilterOptions.DebugVisible = Not MessageFilterOptions.DebugVisible
    End Sub

    Private Sub ErrorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ErrorToolStripMenuItem.Click
        MessageFilterOptions.ErrorVisible = Not MessageFilterOptions.ErrorVisible
    End Sub

    Private Sub WarningToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WarningToolStripMenuItem.Click
        MessageFilterOptions.WarningVisible = Not MessageFilterOptions.WarningVisible
    End Sub

    Private Sub SuccessToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuccessToolStripMenuItem.Click
        MessageFilterOptions.SuccessVisible = Not MessageFilterOptions.SuccessVisible
    End Sub

    Private Sub _MessageFilterOptions_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _MessageFilterOptions.PropertyChanged
        ' Must run after RefreshFilterView, because the rebuild uses the check marks it has just
        ' updated.
        RefreshFilterView()
        ReorganizeVisibleItems()
    End Sub

#End Region


#Region "Listview-Logic"

    ''' <summary>
    ''' The list view asks for rows by index on demand, and the message object itself is handed back
    ''' as the row. The lock keeps the index consistent with concurrent changes to the list.
    ''' </summary>
    Private Sub ListViewConsole_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs) Handles ListViewDetailMessages.RetrieveVirtualItem
        SyncLock _VisibleMessages
            Dim message As MessageLogViewEvent = _VisibleMessages(e.ItemIndex)
            e.Item = message
        End SyncLock
    End Sub

    ''' <summary>
    ''' Rebuilds the filtered list in _Messages order by copying everything and then removing the
    ''' hidden messages. It updates the row count and the label but does not scroll.
    ''' </summary>
    Private Sub ReorganizeVisibleItems()
        SyncLock _Messages
            SyncLock _VisibleMessages
                Dim itemsToRemove As New List(Of MessageLogViewEvent)
                For Each message As MessageLogViewEvent In _Messages
                    If Not IsItemVisible(message) Then
                        itemsToRemove.Add(message)
                    End If
                Next
                _VisibleMessages.Clear()
                _VisibleMessages.AddRange(_Messages)
                For Each item As MessageLogViewEvent In itemsToRemove
                    _VisibleMessages.Remove(item)
                Next
                Me.ListViewDetailMessages.VirtualListSize = _VisibleMessages.Count
                Me.ToolStripLabelMsgCount.Text = _VisibleMessages.Count & " " & MessagesText.ToString()
            End SyncLock
        End SyncLock
    End Sub


    ''' <summary>
    ''' Visibility follows the menu check marks rather than the filter object directly; event types
    ''' outside the five listed are always visible.
    ''' </summary>
    Private Function IsItemVisible(ByVal item As MessageLogViewEvent) As Boolean
        Select Case item.EventType
            Case MessageLogViewEvent.EnumEventType.Debug
                Return DebugToolStripMenuItem.Checked
            Case MessageLogViewEvent.EnumEventType.Error
                Return ErrorToolStripMenuItem.Checked
            Case MessageLogViewEvent.EnumEventType.Info
                Return InfoToolStripMenuItem.Checked
            Case MessageLogViewEvent.EnumEventType.Success
                Return SuccessToolStripMenuItem.Checked
            Case MessageLogViewEvent.EnumEventType.Warning
                Return WarningToolStripMenuItem.Checked
        End Select
        Return True
    End Function


#End Region

End Class
End Namespace
