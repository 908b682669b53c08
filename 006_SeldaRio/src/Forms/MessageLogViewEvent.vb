' A log entry that is itself a list-view row. Column 0 shows the time stamp, followed by subitems
' named "EventType" and "Message". In each of these, Tag holds the typed value and Text holds the
' shown string. Every constructor ends in Init, which builds those subitems. The properties find
' the subitems by name, so they only work after Init.
Imports SeldaRio.Commons

Namespace Forms
Public Class MessageLogViewEvent
    Inherits ListViewItem

    ''' <summary>
    ''' Defaults to the moment the entry is built.
    ''' </summary>
    Private _TimeStamp As DateTime = Now

    Public Property TimeStanp() As DateTime
        Get
            Return _TimeStamp
        End Get

        Set(ByVal value As DateTime)
            _TimeStamp = value
        End Set
    End Property

    ''' <summary>
    ''' Information, Info and SimpleUserInfo are equal values (2), so they cannot be told apart once
    ''' stored.
    ''' </summary>
    Public Enum EnumEventType
        [Error] = 0
        Success = 1
        Information = 2
        Info = 2
        SimpleUserInfo = 2
        Debug = 3
        Warning = 4
    End Enum

    Public Overloads Property EventType() As EnumEventType
        Get
            ' Tag holds the boxed enum set by Init or the setter; it is read back through CInt.
            Return CInt(Me.SubItems("EventType").Tag)
        End Get
        Set(ByVal value As EnumEventType)
            Me.SubItems("EventType").Tag = value
            Me.SubItems("EventType").Text = value.ToString
        End Set
    End Property

    Public Overloads Property Message() As String
        Get
            Return CStr(Me.SubItems("Message").Tag)
        End Get
        Set(ByVal value As String)
            Me.SubItems("Message").Tag = value
            Me.SubItems("Message").Text = value.ToString()
        End Set
    End Property

    ''' <summary>
    ''' Overloads hides ListViewItem.Text for this type. Text here reads and writes the message,
    ''' while the base Text (column 0) holds the time.
    ''' </summary>
    Public Overloads Property Text() As String
        Get
            Return Message
        End Get
        Set(ByVal value As String)
            Message = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Init(EnumEventType.Info, "")
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
        Init(EnumEventType.Info, message)
    End Sub

    Public Sub New(ByVal eventType As EnumEventType)
        MyBase.New()
        Init(eventType, "")
    End Sub

    Public Sub New(ByVal message As String, ByVal eventType As EnumEventType)
        MyBase.New(message)
        Init(eventType, message)
    End Sub

    Public Sub New(ByVal message As String, ByVal eventType As EnumEventType, ByVal TimeStamp As DateTime)
        MyBase.New(message)
        ' This is set before Init because Init writes TimeStanp into column 0.
        _TimeStamp = TimeStamp
        Init(eventType, message)
    End Sub

    Protected Overridable Sub Init(ByVal eventType As EnumEventType, ByVal message As String)
        ' This replaces the message that MyBase.New(message) put in column 0. Later changes to
        ' TimeStanp do not update this text.
        MyBase.Text = TimeStanp.ToString()
        Me.SubItems(0).Name = "Time"
        Dim SI As ListViewItem.ListViewSubItem
        SI = New ListViewItem.ListViewSubItem
        SI.Name = "EventType"
        SI.Text = eventType.ToString()
        SI.Tag = eventType
        Me.SubItems.Add(SI)

        SI = New ListViewItem.ListViewSubItem
        SI.Name = "Message"
        SI.Text = message
        SI.Tag = message
        Me.SubItems.Add(SI)
    End Sub

    ''' <summary>
    ''' The line a log file gets for this entry, such as "Warning: disk low".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format("{0}: {1}", EventType, Message)
    End Function

    ''' <summary>
    ''' Returns False here. A derived entry can override it to run an action.
    ''' </summary>
    Protected Friend Overridable Function DoExecuteAction() As Boolean
        Return False
    End Function

End Class
End Namespace
