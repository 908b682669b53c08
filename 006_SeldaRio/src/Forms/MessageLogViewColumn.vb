' A list-view column header that also carries a settable ColumnName string; each constructor
' passes its argument straight to the base ColumnHeader.
Imports SeldaRio.Commons

Namespace Forms
Public Class MessageLogViewColumn
    Inherits ColumnHeader

    ''' <summary>
    ''' The field is public, so callers can also change the name directly without going through
    ''' ColumnName.
    ''' </summary>
    Public _ColumnName As String

    Public Property ColumnName() As String
        Get
            Return _ColumnName
        End Get

        Set(ByVal value As String)
            _ColumnName = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal imageKey As String)
        MyBase.New(imageKey)
    End Sub

    Public Sub New(ByVal imageIndex As Integer)
        MyBase.New(imageIndex)
    End Sub

End Class
End Namespace
