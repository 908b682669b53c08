' Holds a localizable string as a designer component so resources can translate it, raises change
' notifications when the string is replaced, and formats it with arguments. The file also defines
' the old and new culture pair that a UI culture change reports.
Imports System.ComponentModel

Namespace Localization
<Serializable()> _
Public Class LocalizedText
    Inherits System.ComponentModel.Component
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Public Event TextChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' Default until the designer or the resources assign a value.
    ''' </summary>
    Private _Text As String = "LocalizedText"

    ''' <summary>
    ''' Localizable makes the designer store the value in resources, where ApplyResources can reset
    ''' it on a culture change. The setter raises both events on every assignment, even when the
    ''' value is equal.
    ''' </summary>
    <Localizable(True)> Public Property Text() As String
        Get
            Return _Text
        End Get
        Set(ByVal value As String)
            _Text = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Text"))
            RaiseEvent TextChanged(Me, EventArgs.Empty)
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return _Text
    End Function

    ''' <summary>
    ''' Each overload uses Text as the composite format string, so a placeholder beyond the given
    ''' arguments throws FormatException. With Text "{0} of {1}" and the values 3 and 7, the
    ''' two-argument form gives "3 of 7".
    ''' </summary>
    Public Overloads Function ToString(ByRef arg0 As Object) As String
        Return String.Format(Text, arg0)
    End Function

    Public Overloads Function ToString(ByRef arg0 As Object, ByRef arg1 As Object) As String
        Return String.Format(Text, arg0, arg1)
    End Function

    Public Overloads Function ToString(ByRef arg0 As Object, ByRef arg1 As Object, ByRef arg2 As Object) As String
        Return String.Format(Text, arg0, arg1, arg2)
    End Function

    Public Overloads Function ToString(ByRef args() As Object) As String
        Return String.Format(Text, args)
    End Function
End Class

''' <summary>
''' Immutable pair passed with UICultureChanger.UICultureChanged.
''' </summary>
Public Class UICultureChangedEventArgs
    Private _OldCulture As Globalization.CultureInfo
    Private _NewCulture As Globalization.CultureInfo

    Public ReadOnly Property OldCulture() As Globalization.CultureInfo
        Get
            Return _OldCulture
        End Get

    End Property

    Public ReadOnly Property NewCulture() As Globalization.CultureInfo
        Get
            Return _NewCulture
        End Get

    End Property

    Public Sub New(ByVal OldCulture As Globalization.CultureInfo, ByVal NewCulture As Globalization.CultureInfo)
        Me._OldCulture = OldCulture
        Me._NewCulture = NewCulture
    End Sub

End Class
End Namespace
