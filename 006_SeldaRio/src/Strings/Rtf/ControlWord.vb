' Holds a control word's text, length and index. Two words count as equal only when all three
' match, and the hash XORs the three component hashes, so equal words hash alike. ToString returns
' the text.
Namespace Strings.Rtf
	''' <summary>
	''' Represents an RTF control word, complete with numeric
	''' value and code index.
	''' </summary>
	<DebuggerStepThrough()> _
	<DebuggerNonUserCode()> _
	<DebuggerDisplay("Index = {Index}, Value = {Value}")> _
	Public NotInheritable Class ControlWord

		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _length As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _index As Integer
		<DebuggerBrowsable(DebuggerBrowsableState.Never)> _
		Private _value As String

		Public ReadOnly Property Length() As Integer
			Get
				Return _length
			End Get
		End Property

		Public ReadOnly Property Index() As Integer
			Get
				Return _index
			End Get
		End Property

		Public ReadOnly Property Value() As String
			Get
				' Nothing is turned into String.Empty here, so Equals, GetHashCode and ToString
				' never receive Nothing from Value.
				If _value Is Nothing Then
					_value = String.Empty
				End If
				Return _value
			End Get
		End Property

		Friend Sub New(ByVal value As String, ByVal length As Integer, ByVal index As Integer)
			_value = value
			_length = length
			_index = index
		End Sub

		Public Overrides Function Equals(ByVal obj As Object) As Boolean
			If TypeOf (obj) Is ControlWord Then
				' TypeOf Nothing Is ControlWord is False, so a Nothing argument returns False here
				' and never reaches the typed overload.
				Return Me.Equals(CType(obj, ControlWord))
			End If
			Return False
		End Function

		Public Overloads Function Equals(ByVal controlWord As ControlWord) As Boolean
			' The typed overload reads controlWord.Value directly, so it needs a non-Nothing
			' argument.
			If (controlWord.Value.Equals(Value)) Then
				If (controlWord.Index.Equals(Index)) Then
					If (controlWord.Length.Equals(Length)) Then
						Return True
					End If
				End If
			End If
			Return False
		End Function

		Public Overrides Function GetHashCode() As Integer
			Return (Value.GetHashCode Xor _
			  Index.GetHashCode Xor _
			  Length.GetHashCode)
		End Function

		Public Overrides Function ToString() As String
			Return Value
		End Function

	End Class
End Namespace
