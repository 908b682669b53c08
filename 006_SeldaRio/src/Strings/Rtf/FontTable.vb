' Stores a clone of each added font, so callers may dispose their own copy. Dispose releases every
' clone once, clears the list and disposes the header's Builder. The disposed flag makes later
' calls do nothing.
Imports System.Drawing

Namespace Strings.Rtf
''' <summary>
''' Represents a collection of font faces, declared in an RTF header.
''' </summary>
<DebuggerNonUserCode()> _
<DebuggerStepThrough()> _
Public NotInheritable Class FontTable
	Inherits TableBase(Of Font)
	Implements IDisposable

	Friend Sub New(ByVal header As RtfHeader)
		MyBase.New(header)
	End Sub

	Public Overrides Function Add(ByVal value As Font) As Integer
		Return MyBase.Add(CType(value.Clone, Font))
	End Function

	<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
	Private disposed As Boolean

	Friend Sub Dispose() Implements IDisposable.Dispose
		If (Not Me.disposed) Then
			Dim so As Font
			For Each so In Me
				so.Dispose()
				so = Nothing
			Next
			Me.disposed = True
			Me.InnerList.Clear()
			Me.Header.Builder.Dispose()
		End If
	End Sub

End Class
End Namespace
