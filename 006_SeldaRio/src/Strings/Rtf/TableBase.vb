' A base for the header's lookup tables, built on ReadOnlyCollectionBase's inner list. Every
' member first checks, through the header, whether the owning builder is disposed. Add keeps
' entries unique, so each value keeps one stable index that formatting codes can refer to.
Imports System.Diagnostics

Namespace Strings.Rtf
<DebuggerStepThrough(), DebuggerNonUserCode(), DebuggerDisplay("Count = {Count}")> _
Public MustInherit Class TableBase(Of TElement)
  Inherits ReadOnlyCollectionBase

  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Friend ReadOnly Property Header() As RtfHeader
  Get
    Return _header
  End Get
  End Property
  <DebuggerBrowsable(DebuggerBrowsableState.Never)> _
  Private _header As RtfHeader

  ''' <summary>
  ''' An index outside the list returns Nothing instead of throwing: with two entries, both -1 and 2
  ''' yield Nothing.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal index As Integer) As TElement
  Get
    If Header.Builder.Disposed Then
      Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
    ElseIf index < 0 OrElse index > InnerList.Count - 1 Then
      Return Nothing
    Else
      Return CType(InnerList.Item(index), TElement)
    End If
  End Get
  End Property

  Friend Sub New(ByVal header As RtfHeader)
    _header = header
  End Sub

  ''' <summary>
  ''' A duplicate returns its existing index and leaves Count unchanged. For example, adding a color
  ''' already at index 1 returns 1, while a new value is appended and gets the next index.
  ''' </summary>
  Public Overridable Function Add(ByVal value As TElement) As Integer
    If Header.Builder.Disposed Then
      Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
    ElseIf Contains(value) Then
      Return IndexOf(value)
    End If
    Return InnerList.Add(value)
  End Function

  Public Overridable Function Contains(ByVal value As TElement) As Boolean
    If Header.Builder.Disposed Then
      Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
    End If
    Return InnerList.Contains(value)
  End Function

  ''' <summary>
  ''' Returns -1 when the value is absent.
  ''' </summary>
  Public Function IndexOf(ByVal value As TElement) As Integer
    If Header.Builder.Disposed Then
      Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
    End If
    Return InnerList.IndexOf(value)
  End Function

End Class
End Namespace
