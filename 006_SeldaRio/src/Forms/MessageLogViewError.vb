' An Error-type log entry that keeps its exception in Tag, where the detail dialog can list it and
' open it.
Namespace Forms
Public Class MessageLogViewError
    Inherits MessageLogViewEvent

    Public Sub New(ByVal [error] As Exception)
        MyBase.New([error].Message, EnumEventType.Error)
        Me.Tag = [error]
    End Sub

    Public Sub New(ByVal message As String, ByVal [error] As Exception)
        MyBase.New(message, EnumEventType.Error)
        Me.Tag = [error]
    End Sub

End Class
End Namespace
