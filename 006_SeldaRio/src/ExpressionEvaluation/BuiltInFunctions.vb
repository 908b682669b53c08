Imports System.Globalization

Namespace ExpressionEvaluation.BuiltInFunctions
''' <summary>String functions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalStrings
    Public Function Format(ByVal value As Object, ByVal pattern As String) As String
        Return String.Format(CultureInfo.InvariantCulture, "{0:" & pattern & "}", value)
    End Function
    Public Function PadLeft(ByVal value As Object, ByVal width As Integer) As String
        Return Convert.ToString(value, CultureInfo.InvariantCulture).PadLeft(width)
    End Function
    Public Function PadRight(ByVal value As Object, ByVal width As Integer) As String
        Return Convert.ToString(value, CultureInfo.InvariantCulture).PadRight(width)
    End Function
    Public Function Left(ByVal value As String, ByVal length As Integer) As String
        Return If(value.Length <= length, value, value.Substring(0, length))
    End Function
    Public Function Upper(ByVal value As String) As String
        Return value.ToUpperInvariant
    End Function
    Public Function Replace(ByVal value As String, ByVal oldValue As String, ByVal newValue As String) As String
        Return value.Replace(oldValue, newValue)
    End Function
End Class

''' <summary>Arithmetic functions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalMath
    Public Function Max(ByVal a As Decimal, ByVal b As Decimal) As Decimal
        Return Math.Max(a, b)
    End Function
    Public Function Min(ByVal a As Decimal, ByVal b As Decimal) As Decimal
        Return Math.Min(a, b)
    End Function
    Public Function IntDiv(ByVal a As Integer, ByVal b As Integer) As Integer
        Return a \ b
    End Function
    Public Function Modulo(ByVal a As Integer, ByVal b As Integer) As Integer
        Return a Mod b
    End Function
End Class

''' <summary>Date functions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalDate
    Public Function Now() As Date
        Return Date.Now
    End Function
    Public Function FormatDate(ByVal pattern As String) As String
        Return Date.Now.ToString(pattern, CultureInfo.InvariantCulture)
    End Function
End Class

''' <summary>Conversions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalConvert
    Public Function ToInt(ByVal value As Object) As Integer
        Return Convert.ToInt32(value, CultureInfo.InvariantCulture)
    End Function
    Public Function ToText(ByVal value As Object) As String
        Return Convert.ToString(value, CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
