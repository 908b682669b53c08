' A read-only list of ControlWord filled once from an ICollection. The ControlWord overload of
' Contains uses ControlWord.Equals. The String overload compares only Value, with ordinal,
' case-sensitive matching.
Imports System.Collections

Namespace Strings.Rtf
''' <summary>
''' Represents a collection of RTF control words.
''' </summary>
<DebuggerNonUserCode()> _
<DebuggerDisplay("Count = {Count}")> _
<DebuggerStepThrough()> _
Public NotInheritable Class ControlWordCollection
	Inherits ReadOnlyCollectionBase

	Default Public ReadOnly Property Item(ByVal index As Integer) As ControlWord
		Get
			' An index out of range returns Nothing instead of throwing.
			If ((index < 0) OrElse (index > _
			  InnerList.Count - 1)) Then
				Return Nothing
			End If
			Return CType(InnerList.Item(index), ControlWord)
		End Get
	End Property

	Friend Sub New(ByVal c As ICollection)
		InnerList.AddRange(c)
	End Sub

	Public Function Contains(ByVal controlWord As ControlWord) As Boolean
		Return InnerList.Contains(controlWord)
	End Function

	Public Function Contains(ByVal value As String) As Boolean
		Dim controlWord As ControlWord
		For Each controlWord In Me
			If (controlWord.Value.Equals(value)) Then
				Return True
			End If
		Next
		Return False
	End Function

End Class
End Namespace
