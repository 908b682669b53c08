' Holds the font and color tables for one RtfBuilder, creating each table only when it is first
' asked for. Both table getters throw once the owning builder reports itself disposed. Disposal
' runs in both directions: disposing the header disposes its font table and then the builder, and
' the builder's own Dispose disposes the header.
Namespace Strings.Rtf
  <System.Diagnostics.DebuggerNonUserCode()> _
  <System.Diagnostics.DebuggerStepThrough()> _
  Public NotInheritable Class RtfHeader
    Implements IDisposable
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Friend ReadOnly Property Builder() As RtfBuilder
    Get
      Return _builder
    End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _builder As RtfBuilder

    Public ReadOnly Property Colors() As ColorTable
    Get
      If Builder.Disposed Then
        Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
      ElseIf _colors Is Nothing Then
        _colors = New ColorTable(Me)
      End If
      Return _colors
    End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _colors As ColorTable

    ''' <summary>
    ''' Fonts are read through this table when the builder writes its header and formatting codes,
    ''' so every font index used in content refers to a position here.
    ''' </summary>
    Public ReadOnly Property Fonts() As FontTable
    Get
      If Builder.Disposed Then
        Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
      ElseIf _fonts Is Nothing Then
        _fonts = New FontTable(Me)
      End If
      Return _fonts
    End Get
    End Property
    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private _fonts As FontTable

    Friend Sub New(ByVal builder As RtfBuilder)
      _builder = builder
    End Sub

    Friend Sub Dispose() Implements IDisposable.Dispose
      If Not disposed Then
        If Me._fonts IsNot Nothing Then
          Me._fonts.Dispose()
        End If
        ' The flag is set before Builder.Dispose runs because the builder's Dispose calls back
        ' into this method, and the flag makes that re-entry return at once instead of looping.
        disposed = True
        Me.Builder.Dispose()
      End If
    End Sub

    <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
    Private disposed As Boolean

  End Class
End Namespace
