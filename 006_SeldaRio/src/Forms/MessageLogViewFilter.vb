' Holds one on/off flag for each group of event types, and every flag starts at True. Each setter
' stores the value first and then raises PropertyChanged with its own property name. This lets a
' bound view re-filter on any change. ExpandableObjectConverter lets a property grid show the
' flags as expandable sub-properties.
Imports System.ComponentModel

Namespace Forms
<TypeConverter(GetType(ExpandableObjectConverter))> Public Class MessageLogViewFilter
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Listeners receive the name of the flag that changed. Handlers run after the field is
    ''' assigned, so they read the new value.
    ''' </summary>
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' True by default, so nothing is hidden until a flag is cleared.
    ''' </summary>
    Private _InfoVisible As Boolean = True

    Public Property InfoVisible() As Boolean
        Get
            Return _InfoVisible
        End Get
        Set(ByVal Value As Boolean)
            _InfoVisible = Value
            ' Raised on every set, even when the value is unchanged.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("InfoVisible"))
        End Set
    End Property

    Private _WarningVisible As Boolean = True
    Public Property WarningVisible() As Boolean
        Get
            Return _WarningVisible
        End Get
        Set(ByVal Value As Boolean)
            _WarningVisible = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("WarningVisible"))
        End Set
    End Property

    Private _ErrorVisible As Boolean = True
    Public Property ErrorVisible() As Boolean
        Get
            Return _ErrorVisible
        End Get
        Set(ByVal Value As Boolean)
            _ErrorVisible = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ErrorVisible"))
        End Set
    End Property

    Private _DebugVisible As Boolean = True
    Public Property DebugVisible() As Boolean
        Get
            Return _DebugVisible
        End Get
        Set(ByVal Value As Boolean)
            _DebugVisible = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("DebugVisible"))
        End Set
    End Property

    Private _SuccessVisible As Boolean = True
    Public Property SuccessVisible() As Boolean
        Get
            Return _SuccessVisible
        End Get
        Set(ByVal Value As Boolean)
            _SuccessVisible = Value
            ' SuccessVisible follows the same pattern as the other flags.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("SuccessVisible"))
        End Set
    End Property


End Class
End Namespace
