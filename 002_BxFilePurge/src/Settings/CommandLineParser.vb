Imports System.Text

Namespace Settings
''' <summary>
''' Reads the named parameters of a command line: "-name", "-name=value" or "-name='value with
''' spaces'" ("/" may stand for "-"). The first word, the program, is skipped. Names are found
''' whatever their case; a parameter without a value holds an empty string.
''' </summary>
Public Class CommandLineParser

    Private ReadOnly _items As New Hashtable(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property Items As Hashtable
        Get
            Return _items
        End Get
    End Property

    Public Sub New(ByVal commandLine As String)
        Dim words As List(Of String) = SplitWords(commandLine)
        For i As Integer = 1 To words.Count - 1
            Dim word As String = words(i)
            If Not (word.StartsWith("-") OrElse word.StartsWith("/")) Then Continue For
            Dim separator As Integer = word.IndexOf("="c)
            If separator < 0 Then
                _items(word.Substring(1)) = String.Empty
            Else
                _items(word.Substring(1, separator - 1)) = Unquote(word.Substring(separator + 1))
            End If
        Next
    End Sub

    Public Function IsParamDefined(ByVal name As String) As Boolean
        Return _items.ContainsKey(name)
    End Function

    ''' <summary>
    ''' The value of the parameter, or defaultValue when the command line does not name it.
    ''' </summary>
    Public Function TryGetParamValue(ByVal name As String, ByVal defaultValue As String) As String
        If _items.ContainsKey(name) Then Return CStr(_items(name))
        Return defaultValue
    End Function

    ''' <summary>
    ''' Splits at white space outside of quotes; the quotes stay in the words.
    ''' </summary>
    Private Shared Function SplitWords(ByVal commandLine As String) As List(Of String)
        Dim words As New List(Of String)
        Dim word As New StringBuilder
        Dim quote As Char = Nothing
        For Each c As Char In commandLine
            If quote = Nothing AndAlso Char.IsWhiteSpace(c) Then
                If word.Length > 0 Then words.Add(Unquote(word.ToString()))
                word.Clear()
                Continue For
            End If
            If quote = Nothing AndAlso (c = "'"c OrElse c = """"c) Then
                quote = c
            ElseIf c = quote Then
                quote = Nothing
            End If
            word.Append(c)
        Next
        If word.Length > 0 Then words.Add(Unquote(word.ToString()))
        Return words
    End Function

    Private Shared Function Unquote(ByVal text As String) As String
        If text.Length >= 2 AndAlso (text(0) = "'"c OrElse text(0) = """"c) AndAlso text(text.Length - 1) = text(0) Then
            Return text.Substring(1, text.Length - 2)
        End If
        Return text
    End Function

    Public Shared Sub WriteApplicationHeaderToConsole()
        Dim info = My.Application.Info
        Console.WriteLine(info.Title & " " & info.Version.ToString())
        Console.WriteLine(info.Copyright)
        Console.WriteLine()
    End Sub

    Public Shared Sub WriteExceptionToConsole(ByVal ex As Exception)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(ex.Message)
        Console.ResetColor()
    End Sub

End Class
End Namespace
