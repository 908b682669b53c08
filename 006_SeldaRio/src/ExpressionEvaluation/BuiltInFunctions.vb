Namespace ExpressionEvaluation.BuiltInFunctions
' The built-in function sets that EvalTokenReplacerCompatible exposes to every template beside its
' objects; a public function added to one of them can be called in a token, e.g. <Name(No)>.
' The shipped templates call none.

''' <summary>String functions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalStrings
End Class

''' <summary>Arithmetic functions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalMath
End Class

''' <summary>Date functions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalDate
End Class

''' <summary>Conversions for the tokens of EvalTokenReplacer.</summary>
Public Class EvalConvert
End Class
End Namespace
