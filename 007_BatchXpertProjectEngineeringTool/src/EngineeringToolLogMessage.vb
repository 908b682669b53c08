' Log list entry for an ordinary engineering-tool message whose event type the caller chooses.
' Like the error entry, it stores step and type as named sub-items, with Tag mirroring Text.
' ToString formats them together with the message.
Imports SeldaRio.Forms.MessageLogViewEvent

Public Class EngineeringToolLogMessage
    Inherits SeldaRio.Forms.MessageLogViewEvent

#Region "Constructors"
    Public Sub New(eventType As EnumEventType, message As String, toolStep As String, toolType As String)
        MyBase.New(message, eventType)

        'ToolStep
        Dim ts As System.Windows.Forms.ListViewItem.ListViewSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem()
        ts.Name = "ToolStep"
        ts.Text = toolStep
        ts.Tag = toolStep
        ' Sub-items are added under the names the properties look up; renaming either name here
        ' without changing the properties would leave the lookups with no sub-item.
        Me.SubItems.Add(ts)

        'ToolType
        Dim tt As System.Windows.Forms.ListViewItem.ListViewSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem()
        tt.Name = "ToolType"
        tt.Text = toolType
        tt.Tag = toolType
        Me.SubItems.Add(tt)
    End Sub

#End Region

#Region "Properties"
    Public Property ToolStep As String
        Set(value As String)
            ' Text and Tag are set together so both keep the same value.
            MyBase.SubItems.Item("ToolStep").Text = value
            MyBase.SubItems.Item("ToolStep").Tag = value
        End Set
        Get
            Return MyBase.SubItems.Item("ToolStep").Text
        End Get
    End Property

    Public Property ToolType As String
        Set(value As String)
            MyBase.SubItems.Item("ToolType").Text = value
            MyBase.SubItems.Item("ToolType").Tag = value
        End Set
        Get
            Return MyBase.SubItems.Item("ToolType").Text
        End Get
    End Property
#End Region

#Region "Public Methods"
    Public Overrides Function ToString() As String
        Return String.Format("{0}: {1}: {2}", Me.ToolType, Me.ToolStep, Me.Message)
    End Function
#End Region

End Class
