Imports System.Drawing

Namespace Strings.Rtf
''' <summary>
''' Represents a collection of color table definitions in an
''' RTF document.
''' </summary>
<DebuggerStepThrough()> _
<DebuggerNonUserCode()> _
Public NotInheritable Class ColorTable
	Inherits TableBase(Of Color)

	''' <summary>
	''' Created only inside the assembly, bound to the given header.
	''' </summary>
	Friend Sub New(ByVal header As RtfHeader)
		MyBase.New(header)
	End Sub
End Class
End Namespace
