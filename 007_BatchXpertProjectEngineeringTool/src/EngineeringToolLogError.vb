' Log list entry for a failed engineering-tool step: it wraps an exception as an Error event and
' keeps the exception itself in Tag. It adds named ToolStep and ToolType sub-items, which the
' properties read and write by key. ToString joins them with the message into one line.
Imports SeldaRio.Forms.MessageLogViewEvent

Public Class EngineeringToolLogError
    Inherits SeldaRio.Forms.MessageLogViewEvent

#Region "Constructors"

    Public Sub New([error] As System.Exception, toolStep As String, toolType As String)
        ' The exception's message becomes the entry text, so error must not be Nothing.
        MyBase.New([error].Message, EnumEventType.Error)
        Me.Tag = [error]

        'ToolStep
        Dim ts As System.Windows.Forms.ListViewItem.ListViewSubItem = New System.Windows.Forms.ListViewItem.ListViewSubItem()
        ts.Name = "ToolStep"
        ts.Text = toolStep
        ts.Tag = toolStep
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
        ' For tool type "PLC", step "Export" and message "File missing" this gives "PLC: Export:
        ' File missing".
        Return String.Format("{0}: {1}: {2}", Me.ToolType, Me.ToolStep, Me.Message)
    End Function
#End Region

End Class
