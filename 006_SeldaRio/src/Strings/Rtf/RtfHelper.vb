Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Namespace Strings.Rtf
  Public Class RtfHelper

    ' Static RegEx's
    Private Shared RTFtoTextRegEx As New Regex("\\[\\{}]|\\u(-?\d+)\??|\{\*?\\[^{}]+}|[{}]|\\\n?[A-Za-z]+\n?(?:-?\d+)?[ ]?", RegexOptions.Compiled)

    Private Shared FindRtfHexIdentifiersRegEx As New Regex("\\'[0-9a-fA-F][0-9a-fA-F]", RegexOptions.Compiled)

    ''' <summary>
    ''' Converts and RTF to string
    ''' </summary>
    ''' <param name="RTF"></param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function RTFtoText(ByVal RTF As String) As String
      ' Control words and groups are stripped first; escaped \\ \{ \} stay for UnescapeRTF, and
      ' \uN? becomes its character.
      Return UnescapeRTF(RTFtoTextRegEx.Replace(RTF, Function(m As Match) As String
                                                         If m.Groups(1).Success Then Return ChrW(CInt(m.Groups(1).Value) And &HFFFF)
                                                         If m.Length = 2 AndAlso m.Value(0) = "\"c AndAlso "\{}".Contains(m.Value(1)) Then Return m.Value
                                                         Return ""
                                                       End Function))
    End Function

    ''' <summary>
    ''' Replaces escaped characters with their literal characters
    ''' </summary>
    ''' <param name="RTF"></param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    Public Shared Function UnescapeRTF(ByVal RTF As String) As String
      ' Each quote word includes its delimiting space, so "\lquote x" becomes "'x".
      ' An escaped backslash is split out first so it cannot take part in any other escape.
      Dim parts As String() = RTF.Split(New String() {"\\"}, StringSplitOptions.None)
      For i As Integer = 0 To parts.Length - 1
        parts(i) = ReplaceHexIdentifiers(parts(i).Replace("[space]", " ") _
                                     .Replace("[tab]", vbTab) _
                                     .Replace("\{", "{") _
                                     .Replace("\}", "}") _
                                     .Replace("\~", "~") _
                                     .Replace("\-", "-") _
                                     .Replace("\_", "_") _
                                     .Replace("\lquote ", "'") _
                                     .Replace("\rquote ", "'") _
                                     .Replace("\ldblquote ", """") _
                                     .Replace("\rdblquote ", """"))
      Next
      Return String.Join("\", parts)
    End Function

    Public Shared Function ReplaceHexIdentifiers(ByVal rtf As String) As String
      For Each m As Match In FindRtfHexIdentifiersRegEx.Matches(rtf)
        ' Remove(0, 2) drops the \' prefix, leaving two hex digits from 00 to FF; \'41 becomes
        ' Chr(65), "A". Chr maps 128 to 255 through the current ANSI code page. Replace swaps
        ' every occurrence at once, so a repeated match finds nothing left to replace.
        rtf = rtf.Replace(m.Value, Chr(Int32.Parse(m.Value.Remove(0, 2), Globalization.NumberStyles.HexNumber)))
      Next
      Return rtf
    End Function

  End Class
End Namespace
