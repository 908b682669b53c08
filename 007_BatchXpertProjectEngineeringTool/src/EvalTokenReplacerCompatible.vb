' Wraps one shared EvalTokenReplacer so callers pass only their own objects: each ReplaceToken
' overload collects the given objects, appends new EvalStrings, EvalMath, EvalDate and EvalConvert
' instances, and hands the text and combined array to that replacer.
Imports SeldaRio.ExpressionEvaluation
Imports SeldaRio.ExpressionEvaluation.BuiltInFunctions
Imports SeldaRio.Strings

Public Class EvalTokenReplacerCompatible

    ''' <summary>
    ''' One instance, created with "&lt;" and "&gt;", serves every call on this object.
    ''' </summary>
    Dim Eval As New EvalTokenReplacer("<", ">")

    Public Function ReplaceToken(text As String, exposedObjects As Object()) As String

        Dim objects As New List(Of Object)
        If exposedObjects IsNot Nothing Then
            For Each o In exposedObjects
                objects.Add(o)
            Next
        End If
        ' Caller objects go in before the helpers, so they always lead the array.
        objects.Add(New EvalStrings)
        objects.Add(New EvalMath)
        objects.Add(New EvalDate)
        objects.Add(New EvalConvert)

        Return Eval.ReplaceToken(text, objects.ToArray)

    End Function

    Public Function ReplaceToken(text As String, exposedObject As Object) As String
        Dim objects As New List(Of Object)
        If exposedObject IsNot Nothing Then objects.Add(exposedObject)
        objects.Add(New EvalStrings)
        objects.Add(New EvalMath)
        objects.Add(New EvalDate)
        objects.Add(New EvalConvert)

        Return Eval.ReplaceToken(text, objects.ToArray)
    End Function

    ''' <summary>
    ''' The exposed object first, then the extension object with the names it adds.
    ''' </summary>
    Public Function ReplaceToken(text As String, exposedObject As Object, extensionObject As Object) As String
        ' The array overload checks only the array for Nothing, so a Nothing element here is
        ' passed on.
        Return ReplaceToken(text, New Object() {exposedObject, extensionObject})
    End Function

End Class
