Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace ExpressionEvaluation
''' <summary>
''' Replaces the tokens of a text, such as "&lt;No&gt;" or "&lt;Format(No + 1, ""000"")&gt;", by the value
''' of the expression between the delimiters. Names are the public properties, fields and
''' functions of the exposed objects (the columns of a DataRow), searched in their order; an
''' expression may hold string and number literals, + - * / and &amp;, and parentheses. A token
''' that does not evaluate stays as it is.
''' </summary>
Public Class EvalTokenReplacer

    Private ReadOnly _Start As String
    Private ReadOnly _End As String

    Public Sub New(ByVal startDelimiter As String, ByVal endDelimiter As String)
        _Start = startDelimiter
        _End = endDelimiter
    End Sub

    Public Function ReplaceToken(ByVal text As String, ByVal exposedObjects As Object()) As String
        Dim pattern As String = Regex.Escape(_Start) & "((?:""[^""]*""|[^""" & Regex.Escape(_Start & _End) & "])+)" & Regex.Escape(_End)
        Return Regex.Replace(text, pattern, Function(m)
                                                Dim value As Object = Nothing
                                                If Not TryEvaluate(m.Groups(1).Value, exposedObjects, value) Then Return m.Value
                                                Return Convert.ToString(value, CultureInfo.InvariantCulture)
                                            End Function)
    End Function

    Private Function TryEvaluate(ByVal expression As String, ByVal objects As Object(), ByRef value As Object) As Boolean
        Dim tokens As List(Of String) = Regex.Matches(expression, "\s*(""[^""]*""|\d+(?:\.\d+)?|[A-Za-z_][\w.]*|\S)").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToList
        Dim position As Integer = 0
        Try
            value = ParseSum(tokens, position, objects)
            Return position = tokens.Count
        Catch ex As Exception When TypeOf ex Is MissingMemberException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is FormatException
            Return False
        End Try
    End Function

    Private Function ParseSum(ByVal tokens As List(Of String), ByRef position As Integer, ByVal objects As Object()) As Object
        Dim value As Object = ParseProduct(tokens, position, objects)
        While position < tokens.Count AndAlso (tokens(position) = "+" OrElse tokens(position) = "-" OrElse tokens(position) = "&")
            Dim op As String = tokens(position)
            position += 1
            Dim right As Object = ParseProduct(tokens, position, objects)
            If op = "&" Then
                value = Convert.ToString(value, CultureInfo.InvariantCulture) & Convert.ToString(right, CultureInfo.InvariantCulture)
            ElseIf op = "+" Then
                value = If(TypeOf value Is String OrElse TypeOf right Is String, Convert.ToString(value, CultureInfo.InvariantCulture) & Convert.ToString(right, CultureInfo.InvariantCulture), CObj(ToNumber(value) + ToNumber(right)))
            Else
                value = ToNumber(value) - ToNumber(right)
            End If
        End While
        Return value
    End Function

    Private Function ParseProduct(ByVal tokens As List(Of String), ByRef position As Integer, ByVal objects As Object()) As Object
        Dim value As Object = ParseOperand(tokens, position, objects)
        While position < tokens.Count AndAlso (tokens(position) = "*" OrElse tokens(position) = "/")
            Dim op As String = tokens(position)
            position += 1
            Dim right As Decimal = ToNumber(ParseOperand(tokens, position, objects))
            value = If(op = "*", ToNumber(value) * right, ToNumber(value) / right)
        End While
        Return value
    End Function

    Private Function ParseOperand(ByVal tokens As List(Of String), ByRef position As Integer, ByVal objects As Object()) As Object
        If position >= tokens.Count Then Throw New ArgumentException("expression ends early")
        Dim token As String = tokens(position)
        position += 1
        If token = "(" Then
            Dim inner As Object = ParseSum(tokens, position, objects)
            Expect(tokens, position, ")")
            Return inner
        ElseIf token = "-" Then
            Return -ToNumber(ParseOperand(tokens, position, objects))
        ElseIf token.StartsWith("""") Then
            Return token.Substring(1, token.Length - 2)
        ElseIf Char.IsDigit(token(0)) Then
            If token.Contains(".") Then Return Decimal.Parse(token, CultureInfo.InvariantCulture)
            Return Integer.Parse(token, CultureInfo.InvariantCulture)
        ElseIf Char.IsLetter(token(0)) OrElse token(0) = "_"c Then
            If position < tokens.Count AndAlso tokens(position) = "(" Then
                position += 1
                Dim args As New List(Of Object)
                If tokens(position) <> ")" Then
                    args.Add(ParseSum(tokens, position, objects))
                    While tokens(position) = ","
                        position += 1
                        args.Add(ParseSum(tokens, position, objects))
                    End While
                End If
                Expect(tokens, position, ")")
                Return CallFunction(token, args.ToArray, objects)
            End If
            Return ReadName(token, objects)
        End If
        Throw New ArgumentException("unexpected " & token)
    End Function

    Private Shared Sub Expect(ByVal tokens As List(Of String), ByRef position As Integer, ByVal token As String)
        If position >= tokens.Count OrElse tokens(position) <> token Then Throw New ArgumentException(token & " expected")
        position += 1
    End Sub

    Private Shared Function ToNumber(ByVal value As Object) As Decimal
        Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>A name, or a dotted path whose first part is a name of an exposed object.</summary>
    Private Shared Function ReadName(ByVal path As String, ByVal objects As Object()) As Object
        Dim parts As String() = path.Split("."c)
        For Each o In objects
            Dim value As Object = Nothing
            If Not TryReadMember(o, parts(0), value) Then Continue For
            For i As Integer = 1 To parts.Length - 1
                If Not TryReadMember(value, parts(i), value) Then Throw New MissingMemberException(path)
            Next
            Return value
        Next
        Throw New MissingMemberException(path)
    End Function

    Private Shared Function TryReadMember(ByVal o As Object, ByVal name As String, ByRef value As Object) As Boolean
        If o Is Nothing Then Return False
        Dim row As DataRow = TryCast(o, DataRow)
        If row IsNot Nothing Then
            If Not row.Table.Columns.Contains(name) Then Return False
            value = If(row.IsNull(name), "", row(name))
            Return True
        End If
        Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase
        Dim p As PropertyInfo = o.GetType.GetProperty(name, Flags, Nothing, Nothing, Type.EmptyTypes, Nothing)
        If p IsNot Nothing Then value = p.GetValue(o) : Return True
        Dim f As FieldInfo = o.GetType.GetField(name, Flags)
        If f IsNot Nothing Then value = f.GetValue(o) : Return True
        Dim m As MethodInfo = o.GetType.GetMethod(name, Flags, Nothing, Type.EmptyTypes, Nothing)
        If m IsNot Nothing AndAlso m.ReturnType IsNot GetType(Void) Then value = m.Invoke(o, Nothing) : Return True
        Return False
    End Function

    Private Shared Function CallFunction(ByVal name As String, ByVal args As Object(), ByVal objects As Object()) As Object
        Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.IgnoreCase
        For Each o In objects
            If o Is Nothing Then Continue For
            For Each m As MethodInfo In o.GetType.GetMethods(Flags)
                If Not m.Name.Equals(name, StringComparison.OrdinalIgnoreCase) OrElse m.GetParameters.Length <> args.Length Then Continue For
                Dim converted(args.Length - 1) As Object
                For i As Integer = 0 To args.Length - 1
                    converted(i) = ChangeType(args(i), m.GetParameters(i).ParameterType)
                Next
                Return m.Invoke(If(m.IsStatic, Nothing, o), converted)
            Next
        Next
        Throw New MissingMemberException(name)
    End Function

    Private Shared Function ChangeType(ByVal value As Object, ByVal type As Type) As Object
        If type Is GetType(Object) OrElse value Is Nothing OrElse type.IsInstanceOfType(value) Then Return value
        Return Convert.ChangeType(value, type, CultureInfo.InvariantCulture)
    End Function
End Class
End Namespace
