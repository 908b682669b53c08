Namespace Converters
''' <summary>
''' Holds a size in bytes and writes it with a decimal unit (1 kB = 1000 bytes).
''' </summary>
Public Class ByteSizeConverter

    Private Shared ReadOnly Units() As String = {"Bytes", "kB", "MB", "GB", "TB", "PB"}

    Private _bytes As Long

    Public Sub FromBytes(ByVal bytes As Long)
        _bytes = bytes
    End Sub

    Public Function toStringDezimal() As String
        Dim value As Double = _bytes
        Dim unit As Integer = 0
        While Math.Abs(value) >= 1000 AndAlso unit < Units.Length - 1
            value /= 1000
            unit += 1
        End While
        Return value.ToString(If(unit = 0, "0", "0.00")) & " " & Units(unit)
    End Function

End Class
End Namespace
