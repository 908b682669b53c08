Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace Strings.Rtf
  ''' <summary>
  ''' Represents a mutable Rich Text Format string, or builder of such.
  ''' </summary>
  Public NotInheritable Class RtfBuilder
    Implements IDisposable

#Region "Fields"
    ''' <summary>
    ''' Written into the header by ToString. AppendRtf and ConvertRtf spell the same code page in
    ''' their own wrapper strings, so change all three together.
    ''' </summary>
    Private Shared ReadOnly DefaultCodePage As String = "ansicpg1252"
    Private Shared ReadOnly DefaultFontIndex As Integer = 0
    Private Shared ReadOnly DefaultColorIndex As Integer = 0
    ''' <summary>
    ''' Matches a backslash that is not itself preceded by a backslash, then a run of letters,
    ''' digits or symbol characters. For "\f0\fs17 x" it yields "\f0" and "\fs17". An escaped "\\b"
    ''' yields nothing, and braces end a match.
    ''' </summary>
    Private Shared ReadOnly ControlWordRegex As Regex = New Regex("(?<!\\)\\[a-z0-9\*\~\-\:\|\`\'_]+(-[0-9]+)?", RegexOptions.IgnoreCase Or RegexOptions.Compiled)
#End Region

#Region "Constants"
    ''' <summary>
    ''' The current version of Rich Text Format.
    ''' </summary>
    Public Shared ReadOnly RtfVersion As Integer = 1
    ''' <summary>
    ''' The current character set of the Rich Text Format.
    ''' </summary>
    Public Shared ReadOnly CharacterSet As String = "ansi"
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gets a value indicating whether the <b>RtfBuilder</b> has been disposed.
    ''' </summary>
    Public ReadOnly Property Disposed() As Boolean
    Get
      Return _disposed
    End Get
    End Property
    Private _disposed As Boolean

    ''' <summary>
    ''' Created on first use, which is how the constructor fills the tables before any content
    ''' exists. Throws once the builder is disposed.
    ''' </summary>
    Public ReadOnly Property Header() As RtfHeader
    Get
      If Disposed Then
        Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
      ElseIf _header Is Nothing Then
        _header = New RtfHeader(Me)
      End If
      Return _header
    End Get
    End Property
    Private _header As RtfHeader

    ''' <summary>
    ''' Gets the length of the <B>RtfBuilder</B>.
    ''' </summary>
    Public ReadOnly Property Length() As Integer
    Get
      ' Counts the full RTF markup, header and tables included, and rebuilds it on every call; use
      ' Text.Length for the plain text. After Dispose this is the length of the type name.
      Return Me.ToString.Length
    End Get
    End Property

    ''' <summary>
    ''' Gets the value of the <b>RtfBuilder</b> in plain text.
    ''' </summary>
    Public ReadOnly Property Text() As String
    Get
      ' Plain text keeps the unescaped input, without control words. After Dispose this returns
      ' the type name instead of throwing.
      Return ToString(RtfFormat.PlainText)
    End Get
    End Property
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Initializes a new instance of the <b>RtfBuilder</b> class.
    ''' </summary>
    Public Sub New()
      ' This Font becomes entry 0 of the font table, the default every append falls back to.
      Me.New(New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point), Color.Black)
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the RtfBuilder class.
    ''' </summary>
    Public Sub New(ByVal defaultFont As Font, ByVal defaultColor As Color)
      If defaultFont Is Nothing Then
        Throw New ArgumentNullException("defaultFont")
      End If
      ' The default font and colour are the first entries, so they sit at index 0, where
      ' DefaultFontIndex and DefaultColorIndex point.
      Header.Fonts.Add(defaultFont)
      Header.Colors.Add(defaultColor)
      contentBuilder = New StringBuilder()
      plainTextBuilder = New StringBuilder()
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Appends single char to the current Rich Text object.
    ''' </summary>
    ''' <param name="value">The char to append.</param>
    Public Function Append(ByVal value As Char) As RtfBuilder
      Return Append(value, 1)
    End Function

    ''' <summary>
    ''' Appends the string representation of a specified char that is repeated a specified 
    ''' number of times to the current Rich Text object.
    ''' </summary>
    ''' <param name="value">The char to append.</param>
    ''' <param name="count">The number of times to append this character.</param>
    Public Function Append(ByVal value As Char, ByVal count As Integer) As RtfBuilder
      ' A count of zero appends an empty run that still writes its formatting words. A negative
      ' count makes the String constructor throw ArgumentOutOfRangeException.
      Return Append(New String(value, count))
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the default font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    Public Function Append(ByVal value As String) As RtfBuilder
      ' The value -1 for the colour indices means no explicit fore, back or highlight colour; the
      ' main overload resolves each one.
      Return Append(value, DefaultFontIndex)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    Public Function Append(ByVal value As String, ByVal font As Font) As RtfBuilder
      Return Append(value, EnsureFont(font))
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font.
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    Public Function Append(ByVal value As String, ByVal fontIndex As Integer) As RtfBuilder
      Return Append(value, fontIndex, -1, -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the default font and specified 
    ''' associated font style.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    Public Function Append(ByVal value As String, ByVal fontStyle As FontStyle) As RtfBuilder
      ' Registers the default font in the given style as a new table entry, unless an equal one is
      ' already there.
      Return Append(value, EnsureFont(fontStyle))
    End Function

#Region "ForeColor"
    ''' <summary>
    ''' Appends the string to the current Rich Text object using the default font and 
    ''' specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function Append(ByVal value As String, ByVal foreColor As Color) As RtfBuilder
      ' Each Color overload registers its colours first, so the index passed on points into the
      ' colour table.
      Return Append(value, DefaultFontIndex, EnsureColor(foreColor), -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the default font and 
    ''' specified foreground and background colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function Append(ByVal value As String, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return Append(value, DefaultFontIndex, EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font and 
    ''' specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function Append(ByVal value As String, ByVal font As Font, ByVal foreColor As Color) As RtfBuilder
      Return Append(value, EnsureFont(font), EnsureColor(foreColor), -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font and 
    ''' specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontIndex As Integer, ByVal foreColor As Color) As RtfBuilder
      Return Append(value, fontIndex, EnsureColor(foreColor), -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the font from the specifed font style and 
    ''' specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontStyle As FontStyle, ByVal foreColor As Color) As RtfBuilder
      Return Append(value, EnsureFont(fontStyle), EnsureColor(foreColor), -1, -1)
    End Function
#End Region

#Region "ForeColor & BackColor"
    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function Append(ByVal value As String, ByVal font As Font, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return Append(value, EnsureFont(font), EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontIndex As Integer, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return Append(value, fontIndex, EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the font from the specifed font style and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontStyle As FontStyle, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return Append(value, EnsureFont(fontStyle), EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function
#End Region

#Region "ForeColor, BackColor & HighlightColor"
    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    ''' <param name="highlightColor">The highlight color to apply.</param>
    Public Function Append(ByVal value As String, ByVal font As Font, ByVal foreColor As Color, ByVal backColor As Color, ByVal highlightColor As Color) As RtfBuilder
      Return Append(value, EnsureFont(font), EnsureColor(foreColor), EnsureColor(backColor), EnsureColor(highlightColor))
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the font from the specifed font style and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    ''' <param name="highlightColor">The highlight color to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontIndex As Integer, ByVal foreColor As Color, ByVal backColor As Color, ByVal highlightColor As Color) As RtfBuilder
      Return Append(value, fontIndex, EnsureColor(foreColor), EnsureColor(backColor), EnsureColor(highlightColor))
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the font from the specifed font style and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    ''' <param name="highlightColor">The highlight color to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontStyle As FontStyle, ByVal foreColor As Color, ByVal backColor As Color, ByVal highlightColor As Color) As RtfBuilder
      Return Append(value, EnsureFont(fontStyle), EnsureColor(foreColor), EnsureColor(backColor), EnsureColor(highlightColor))
    End Function

    ''' <summary>
    ''' Appends the string to the current Rich Text object using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    ''' <param name="foreColorIndex">The index of the foreground color in the color table to apply.</param>
    ''' <param name="backColorIndex">The index of the background color in the color table to apply.</param>
    ''' <param name="highlightColorIndex">The index of the highlight color in the color table to apply.</param>
    Public Function Append(ByVal value As String, ByVal fontIndex As Integer, ByVal foreColorIndex As Integer, ByVal backColorIndex As Integer, ByVal highlightColorIndex As Integer) As RtfBuilder
      ' All Append overloads end here. Index arguments are table positions. -1 means the default
      ' for font and fore colour, white for back colour, and no highlight.
      If Disposed Then
        Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
      ElseIf value Is Nothing Then
        Throw New ArgumentNullException("value")
      End If
      ' Only -1 is mapped to the default. Any other index outside the table makes Item return
      ' Nothing, and the size lookup below then throws NullReferenceException.
      Dim rtfFontTbin As Integer = If(fontIndex = -1, DefaultFontIndex, fontIndex)
      Dim rtfFont As Font = Header.Fonts.Item(rtfFontTbin)
      ' RTF \fs counts half-points, rounded up: 8.25 gives 16.5 and then \fs17. Font.Size is in
      ' the font's own unit, so this is a point size only for point-based fonts.
      Dim rtfFontSize As Integer = CInt(Math.Ceiling(rtfFont.Size * 2))
      Dim rtfBold As Boolean = rtfFont.Bold
      Dim rtfItalic As Boolean = rtfFont.Italic
      Dim rtfUnderline As Boolean = rtfFont.Underline
      Dim rtfStrikeout As Boolean = rtfFont.Strikeout
      ' Any value below zero means the run has no highlight of its own.
      Dim rtfHighlight As Boolean = (highlightColorIndex > -1)

      Dim rtfFontClbin As Integer = If(foreColorIndex = -1, DefaultColorIndex, foreColorIndex)
      ' Without a back colour the run gets white, which is added to the colour table on first use.
      ' The table can therefore grow by one entry even when no colour was asked for.
      Dim rtfBkClbin As Integer = If(backColorIndex = -1, Header.Colors.Add(Color.White), backColorIndex)

      ' Every run restates font, size, colours and each toggle with its explicit off form, so no
      ' formatting carries over from the run before it.
      contentBuilder.AppendFormat("\f{0}\fs{1}\cf{2}\cb{3}", rtfFontTbin, rtfFontSize, rtfFontClbin, rtfBkClbin)
      If rtfBold Then
        contentBuilder.Append("\b")
      Else
        contentBuilder.Append("\b0")
      End If
      If rtfItalic Then
        contentBuilder.Append("\i")
      Else
        contentBuilder.Append("\i0")
      End If
      If rtfUnderline Then
        contentBuilder.Append("\ul")
      Else
        contentBuilder.Append("\ulnone")
      End If
      If rtfStrikeout Then
        contentBuilder.Append("\strike")
      Else
        contentBuilder.Append("\strike0")
      End If
      If rtfHighlight Then
        contentBuilder.AppendFormat("\highlight{0}", highlightColorIndex)
      Else
        ' Without its own highlight the run uses its back colour, so a highlight from an earlier
        ' run stops here.
        contentBuilder.AppendFormat("\highlight{0}", rtfBkClbin)
      End If
      ' The space ends the last control word, so text starting with a letter or digit is not read
      ' as part of it; readers drop that space. Braces and backslashes in the text are escaped.
      contentBuilder.AppendFormat(" {0}", EnsureSafeRtf(value))
      ' The plain-text side keeps the raw value, so Text and the RTF differ in length.
      plainTextBuilder.Append(value)
      Return Me
    End Function
#End Region

    ''' <summary>
    ''' Appends the formatted string to the current Rich Text object using the default font and colors.
    ''' <seealso cref="String.Format"/>
    ''' </summary>
    ''' <param name="format">
    ''' A composite format string. It may contain none, one or more occurrences of zero-based 
    ''' indexed placeholders that correspond to objects in the params array. The formatted string 
    ''' will be appended to the end of the existing contents of this RtfBuilder.
    ''' </param>
    ''' <param name="args">
    ''' An object array that contains zero or more objects to format. If <i>format</i> is not a 
    ''' composite format string, this array may be empty but must not be null.
    ''' </param>
    Public Function AppendFormat(ByVal format As String, ByVal ParamArray args() As Object) As RtfBuilder
      ' The formatted result goes through Append, so any braces it produces are escaped as text.
      ' String.Format throws ArgumentNullException for a null format and FormatException for a bad
      ' placeholder.
      Return Me.Append(String.Format(format, args))
    End Function

    ''' <summary>
    ''' Appends the formatted string to the current Rich Text object using the default font and colors.
    ''' <seealso cref="String.Format"/>
    ''' </summary>
    ''' <param name="provider">
    ''' An object that provides format-specific information about <i>format</i> and <i>args</i>, such as 
    ''' the formatting conventions used when converting numeric and datetime values to their string 
    ''' representations.
    ''' </param>
    ''' <param name="format">
    ''' A composite format string. It may contain none, one or more occurrences of zero-based 
    ''' indexed placeholders that correspond to objects in the params array. The formatted string 
    ''' will be appended to the end of the existing contents of this RtfBuilder.
    ''' </param>
    ''' <param name="args">
    ''' An object array that contains zero or more objects to format. If <i>format</i> is not a 
    ''' composite format string, this array may be empty but must not be null.
    ''' </param>
    Public Function AppendFormat(ByVal provider As IFormatProvider, ByVal format As String, ByVal ParamArray args() As Object) As RtfBuilder
      Return Me.Append(String.Format(provider, format, args))
    End Function

    ''' <summary>
    ''' Appends the line terminator to the end of the current Rich Text object.
    ''' </summary>
    Public Function AppendLine() As RtfBuilder
      Return AppendLine(1)
    End Function

    ''' <summary>
    ''' Writes count \par words but adds only one line terminator to the plain text, whatever count
    ''' is. A count of zero or less writes no \par at all. The raw line break is for the markup
    ''' only; RTF readers ignore it.
    ''' </summary>
    Public Function AppendLine(ByVal count As Integer) As RtfBuilder
      If Disposed Then
        Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
      End If
      contentBuilder.AppendLine()
      For i As Integer = 0 To count - 1
        contentBuilder.Append("\par")
      Next
      plainTextBuilder.AppendLine()
      Return Me
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current 
    ''' Rich Text object using the default font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    Public Function AppendLine(ByVal value As String) As RtfBuilder
      Return AppendLine(value, DefaultFontIndex)
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current 
    ''' Rich Text object using the specified font.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    Public Function AppendLine(ByVal value As String, ByVal font As Font) As RtfBuilder
      Return AppendLine(value, EnsureFont(font))
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current 
    ''' Rich Text object using the default font and specified associated font style.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontStyle As FontStyle) As RtfBuilder
      Return AppendLine(value, EnsureFont(fontStyle))
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current 
    ''' Rich Text object using the specified font.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontIndex As Integer) As RtfBuilder
      Return AppendLine(value, fontIndex, -1, -1, -1)
    End Function

#Region "ForeColor"
    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text 
    ''' object using the default font and specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal foreColor As Color) As RtfBuilder
      Return AppendLine(value, DefaultFontIndex, EnsureColor(foreColor), -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text 
    ''' object using the default font and specified foreground and background colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return AppendLine(value, DefaultFontIndex, EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text 
    ''' object using the default font and specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontIndex As Integer, ByVal foreColor As Color) As RtfBuilder
      Return AppendLine(value, fontIndex, EnsureColor(foreColor), -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text 
    ''' object using the default font and specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal font As Font, ByVal foreColor As Color) As RtfBuilder
      Return AppendLine(value, EnsureFont(font), EnsureColor(foreColor), -1, -1)
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text 
    ''' object using the default font and specified foreground color.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontStyle As FontStyle, ByVal foreColor As Color) As RtfBuilder
      Return AppendLine(value, EnsureFont(fontStyle), EnsureColor(foreColor), -1, -1)
    End Function
#End Region

#Region "ForeColor | BackColor"
    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text object 
    ''' using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal font As Font, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return AppendLine(value, EnsureFont(font), EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text object 
    ''' using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontStyle As FontStyle, ByVal foreColor As Color, ByVal backColor As Color) As RtfBuilder
      Return AppendLine(value, EnsureFont(fontStyle), EnsureColor(foreColor), EnsureColor(backColor), -1)
    End Function
#End Region

#Region "ForeColor | BackColor | HighlightColor"
    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text object 
    ''' using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="font">The font to use for Rich Text presentation.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    ''' <param name="highlightColor">The highlight color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal font As Font, ByVal foreColor As Color, ByVal backColor As Color, ByVal highlightColor As Color) As RtfBuilder
      Return AppendLine(value, EnsureFont(font), EnsureColor(foreColor), EnsureColor(backColor), EnsureColor(highlightColor))
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text object 
    ''' using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontStyle">The associated font style to apply to the default font.</param>
    ''' <param name="foreColor">The foreground color to apply.</param>
    ''' <param name="backColor">The background color to apply.</param>
    ''' <param name="highlightColor">The highlight color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontStyle As FontStyle, ByVal foreColor As Color, ByVal backColor As Color, ByVal highlightColor As Color) As RtfBuilder
      Return AppendLine(value, EnsureFont(fontStyle), EnsureColor(foreColor), EnsureColor(backColor), EnsureColor(highlightColor))
    End Function

    ''' <summary>
    ''' Appends the string followed by the line terminator to the end of the current Rich Text object 
    ''' using the specified font and colors.
    ''' </summary>
    ''' <param name="value">The string to append.</param>
    ''' <param name="fontIndex">The index of the font in the font table to use for Rich Text presentation.</param>
    ''' <param name="foreColorIndex">The index of the foreground color to apply.</param>
    ''' <param name="backColorIndex">The index of the background color to apply.</param>
    ''' <param name="highlightColorIndex">The index of the highlight color to apply.</param>
    Public Function AppendLine(ByVal value As String, ByVal fontIndex As Integer, ByVal foreColorIndex As Integer, ByVal backColorIndex As Integer, ByVal highlightColorIndex As Integer) As RtfBuilder
      ' Text comes first, then the paragraph break. Append returns Me, so its result is not
      ' needed.
      Append(value, fontIndex, foreColorIndex, backColorIndex, highlightColorIndex)
      Return AppendLine()
    End Function
#End Region

    ''' <summary>
    ''' Appends raw rtf-formatted string to the current Rich Text object.
    ''' </summary>
    ''' <param name="rtf">The string to append.</param>
    Public Function AppendRtf(ByVal rtf As String) As RtfBuilder
      ' Raw markup is stored as given, with no escaping. The caller keeps its braces balanced and
      ' its \f and \cf indices valid for this builder's tables.
      contentBuilder.Append(rtf)
      Using rtb As New RichTextBox()
        ' Doubled braces are literal braces for String.Format. The fragment is wrapped in a
        ' minimal document only to read its plain text through RichTextBox, and that document has
        ' no font or colour tables. ConvertRtf builds the same wrapper.
        rtb.Rtf = String.Format("{{\rtf{0}\{1}\ansicpg1252\deff{2}\deflang4105\uc1 {3}\par}}", RtfBuilder.RtfVersion, RtfBuilder.CharacterSet, DefaultFontIndex, rtf)
        plainTextBuilder.Append(rtb.Text)
      End Using
      Return Me
    End Function

    ''' <summary>
    ''' Appends the formatted raw rtf-formatted string to the current Rich Text object.
    ''' <seealso cref="String.Format(String, Object())"/>
    ''' </summary>
    ''' <param name="format">					A composite format string.</param>
    ''' <param name="args">	An object array that contains zero or more objects to format.</param>
    ''' <exception cref="System.ArgumentNullException">One or more specified parameters is a null reference.</exception>
    Public Function AppendRtf(ByVal format As String, ByVal ParamArray args As Object()) As RtfBuilder
      ' The format is itself RTF, so literal RTF braces must be doubled here, as in "{{\b bold}}";
      ' otherwise String.Format reads them as placeholders.
      Return AppendRtf(String.Format(format, args))
    End Function

    ''' <summary>
    ''' Gets the collection of control words in the current Rich Text String.
    ''' </summary>
    ''' <returns>
    ''' <see cref="SeldaRio.Strings.Rtf.ControlWordCollection"/> containing all control words in the 
    ''' current Rich Text String.
    ''' </returns>
    Public Function GetControlWords() As ControlWordCollection
      ' Scans the whole document from ToString, so header words such as \rtf1, \fonttbl and
      ' \colortbl are included.
      Return GetControlWords(Me)
    End Function

    ''' <summary>
    ''' Saves the current string to a file.
    ''' </summary>
    ''' <param name="filePath">The name of the file to write to.</param>
    ''' <exception cref="System.ArgumentException"><paramref name="filePath"/> was null or empty.</exception>
    ''' <exception cref="System.IO.IOException">The specified file exists and cannot be overwritten.  -or- An I/O error occurred.</exception>
    ''' <returns>
    ''' <see cref="System.IO.FileInfo"/> object which represents the written file.
    ''' </returns>
    Public Function SaveFile(ByVal filePath As String) As FileInfo
      Return SaveFile(Me, filePath, RtfFormat.Rtf)
    End Function

    ''' <summary>
    ''' Saves the current string to a file.
    ''' </summary>
    ''' <param name="filePath">The name of the file to write to.</param>
    ''' <param name="format">One of the enumeration values that specifies the rich text format to convert to.</param>
    ''' <exception cref="System.ArgumentException"><paramref name="filePath"/> was null or empty.</exception>
    ''' <exception cref="System.ComponentModel.InvalidEnumArgumentException">
    '''  The value of the <paramref name="format"/> parameter is not defined in <see cref="RtfFormat"/>.
    ''' </exception>
    ''' <exception cref="System.IO.IOException">The specified file exists and cannot be overwritten.  -or- An I/O error occurred.</exception>
    ''' <returns>
    ''' <see cref="System.IO.FileInfo"/> object which represents the written file.
    ''' </returns>
    ''' <remarks>Files written using rich text format conversions must supply a '.rtf' file extension.</remarks>
    Public Function SaveFile(ByVal filePath As String, ByVal format As RtfFormat) As FileInfo
      Return SaveFile(Me, filePath, format)
    End Function

    ''' <summary>
    ''' Clears all components from the current <b>RtfBuilder</b>.
    ''' </summary>
    Public Sub Clear()
      ' Only the content and plain text are reset. The font and colour tables stay, so indices
      ' handed out earlier keep pointing at the same entries.
      contentBuilder = Nothing
      plainTextBuilder = Nothing
      contentBuilder = New StringBuilder()
      plainTextBuilder = New StringBuilder()
    End Sub

    ''' <summary>
    ''' Returns a representation of the Rich Text using the current Rich Text format.
    ''' </summary>
    Public Overrides Function ToString() As String
      ' A disposed builder reports its type name instead of throwing, so logging or a debugger
      ' display still works.
      If Disposed Then
        Return GetType(RtfBuilder).FullName
      Else
        ' Rebuilt from the current tables on every call, so fonts and colours added after earlier
        ' text still appear in the header.
        headerBuilder = New StringBuilder("{")
        With headerBuilder
          '{\rtf1\deflang4105
          .AppendFormat("\rtf{0}", RtfBuilder.RtfVersion)
          .AppendFormat("\{0}", RtfBuilder.CharacterSet)
          .AppendFormat("\{0}", RtfBuilder.DefaultCodePage)
          .AppendFormat("\deff{0}", RtfBuilder.DefaultFontIndex)
          ' The same fixed \deflang value is used in the AppendRtf and ConvertRtf wrappers.
          .Append("\deflang4105")
          '{\fonttbl{\f0\fnil\fcharset0 Tahoma;}{\f1\fnil\fcharset0 Verdana;}}
          Dim fontTable As FontTable = Me.Header.Fonts
          If (fontTable.Count > 0) Then
            .Append("{\fonttbl")
            Dim font As Font
            Dim j As Integer = 0
            For Each font In fontTable
              ' j is the table position. It is the number EnsureFont handed out and the one \fN in
              ' the content refers to, so the table must keep insertion order. Every font is
              ' written as \fnil\fcharset0, whatever its actual character set.
              .AppendFormat("{{\f{0}\fnil\fcharset0 {1};}}", j, font.Name)
              j = j + 1
            Next
            .Append("}"c)
          End If
          '{\colortbl;\red105\green105\blue105;\red0\green0\blue255;...}
          Dim colorTable As ColorTable = Me.Header.Colors
          ' No leading empty entry is written, so \cf0 refers to the default colour added in the
          ' constructor.
          If (colorTable.Count > 0) Then
            .Append("{\colortbl")
            Dim color As Color
            For Each color In colorTable
              ' Color.R, G and B are 0 to 255; alpha is dropped.
              .AppendFormat("\red{0}\green{1}\blue{2};", color.R, color.G, color.B)
            Next
            .Append("}"c)
          End If
          .Append(contentBuilder.ToString())
          ' Closes the group opened by the "{" that headerBuilder started with.
          .Append("}"c)
          Return .ToString()
        End With
      End If
    End Function

    ''' <summary>
    ''' Converts the current Rich Text to a String of the specified format. 
    ''' </summary>
    ''' <param name="format">One of the values of the <see cref="RtfFormat"/> enumeration.</param>
    Public Overloads Function ToString(ByVal format As RtfFormat) As String
      ' Checked before Disposed, so an undefined format throws even on a disposed builder.
      If Not [Enum].IsDefined(GetType(Strings.Rtf.RtfFormat), format) Then
        Throw New InvalidEnumArgumentException(String.Format("'format' is not a valid {0} value.", GetType(Rtf.RtfFormat).Name))
      End If
      If Disposed Then
        Return GetType(RtfBuilder).FullName
      End If
      ' Every defined format other than Rtf yields the plain text.
      Dim ret As Boolean = (format <> RtfFormat.Rtf)
      If ret Then
        Return plainTextBuilder.ToString()
      End If
      Return Me.ToString()
    End Function

    ''' <summary>
    ''' Releases all resources used by the <see cref="RtfBuilder"/> instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
      ' A second call does nothing. Disposing the header calls back into this method once, but the
      ' header marks itself disposed first, so the cycle stops. Afterwards Header, Append and
      ' AppendLine throw, while ToString returns the type name.
      If Not Me.Disposed Then
        If _header IsNot Nothing Then
          _header.Dispose()
        End If
        _header = Nothing
        contentBuilder = Nothing
        headerBuilder = Nothing
        plainTextBuilder = Nothing
        _disposed = True
      End If
    End Sub

    '// contentBuilder contains all the raw formatting codes
    Private contentBuilder As StringBuilder
    '// plainTextBuilder contains all the text data
    Private plainTextBuilder As StringBuilder
    '// headerBuilder is build during ToString() request.
    Private headerBuilder As StringBuilder

    ''' <summary>
    ''' Returns the table position to use as \fN. The font is added only when the table does not
    ''' already contain it.
    ''' </summary>
    Private Function EnsureFont(ByVal font As Font) As Integer
      If Header.Fonts.Contains(font) Then
        Return Header.Fonts.IndexOf(font)
      Else
        Return Header.Fonts.Add(font)
      End If
    End Function

    ''' <summary>
    ''' Builds the default font in the requested style. If an equal font is already in the table,
    ''' the new instance is disposed and the stored one is used. Otherwise the new instance is added
    ''' and must stay usable as long as the table.
    ''' </summary>
    Private Function EnsureFont(ByVal fontStyle As FontStyle) As Integer
      Dim f As Font = Header.Fonts.Item(DefaultFontIndex)
      Dim ff As Font = New Font(f, fontStyle)
      If Header.Fonts.Contains(ff) Then
        Dim idx As Integer = Header.Fonts.IndexOf(ff)
        ff.Dispose()
        ff = Nothing
        Return idx
      Else
        Return EnsureFont(ff)
      End If
    End Function

    ''' <summary>
    ''' Returns the position to use as \cfN, \cbN or \highlightN. The colour is added only when it
    ''' is not already in the table.
    ''' </summary>
    Private Function EnsureColor(ByVal color As Color) As Integer
      If Header.Colors.Contains(color) Then
        Return Header.Colors.IndexOf(color)
      Else
        Return Header.Colors.Add(color)
      End If
    End Function

    ''' <summary>
    ''' Backslashes must be doubled first; if this ran after the braces, the backslashes added
    ''' before them would be doubled too. Example: a{b}\c becomes a\{b\}\\c.
    ''' </summary>
    Private Function EnsureSafeRtf(ByVal value As String) As String
      Dim str As String = value.Replace("\", "\\")
      str = str.Replace("}", "\}")
      str = str.Replace("{", "\{")
      ' Characters beyond ASCII are written as \uN? (N the signed UTF-16 code, ? for readers
      ' without Unicode), since the document declares code page 1252.
      Dim safe As New System.Text.StringBuilder
      For Each c As Char In str
        If AscW(c) < 128 Then safe.Append(c) Else safe.Append("\u" & CShort(If(AscW(c) > 32767, AscW(c) - 65536, AscW(c))) & "?")
      Next
      Return safe.ToString()
    End Function

#End Region

#Region "Static"
    ''' <summary>
    ''' Converts the input to the current Rich Text String.
    ''' </summary>
    ''' <param name="rtf">String containing Rich Text.</param>
    ''' <returns>
    ''' String containing the Rich Text in the '.rtf' format, or null if <paramref name="rtf"/> was 
    ''' null or was not a Rich Text string.
    ''' </returns>
    ''' <exception cref="System.Security.SecurityException">
    ''' The caller does not have the appropriate permission to access memory stream.
    ''' </exception>
    Public Shared Function ConvertRtf(ByVal rtf As String) As String
      ' Wraps the input in a minimal document so fragments without a header load. Markup the
      ' RichTextBox cannot parse raises ArgumentException, which becomes Nothing.
      Using rtb As New RichTextBox()
        Try
          rtb.Rtf = String.Format("{{\rtf{0}\{1}\ansicpg1252\deff{2}\deflang4105\uc1 {3}\par}}", RtfBuilder.RtfVersion, RtfBuilder.CharacterSet, DefaultFontIndex, rtf)
        Catch ex As ArgumentException
          Return Nothing
        End Try
        Return rtb.Text
      End Using
    End Function

    ''' <summary>
    ''' Creates an <see cref="RtfBuilder"/> object with a default font of "Tahoma" size 8.25 
    ''' and black as the default color.
    ''' </summary>
    ''' <returns> 
    ''' An <see cref="RtfBuilder"/> object with a default font and default colors.
    ''' </returns>
    Public Shared Function CreateDefault() As RtfBuilder
      ' The font stays in the builder's font table, so it is not disposed here.
      Return New RtfBuilder(New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point), Color.Black)
    End Function

    ''' <summary>
    ''' Gets the collection of control words in the current Rich Text String.
    ''' </summary>
    ''' <param name="builder">The <see cref="RtfBuilder"/> to get the control words of.</param>
    ''' <returns>
    ''' <see cref="SeldaRio.Strings.Rtf.ControlWordCollection"/> containing all control words in the 
    ''' current Rich Text String.
    ''' </returns>
    ''' <exception cref="System.ArgumentNullException"><paramref name="builder"/> was null.</exception>
    ''' <exception cref="System.ObjectDisposedException"><paramref name="builder"/> was disposed.</exception>
    Public Shared Function GetControlWords(ByVal builder As RtfBuilder) As ControlWordCollection
      If builder Is Nothing Then
        Throw New ArgumentNullException("builder")
      ElseIf builder.Disposed Then
        Throw New ObjectDisposedException(GetType(RtfBuilder).Name)
      End If
      ' Match positions and lengths refer to the full ToString output, header included.
      Dim controlWords As MatchCollection = ControlWordRegex.Matches(builder.ToString)
      ' count is the last index, because a VB array bound is the upper index. Three matches give
      ' count 2 and three elements; no matches give -1 and an empty array.
      Dim count As Integer = controlWords.Count - 1
      Dim controlWordArray(count) As ControlWord
      For i As Integer = 0 To count
        Dim match As Match = controlWords.Item(i)
        controlWordArray(i) = New ControlWord(match.Value, match.Length, match.Index)
      Next
      Return New ControlWordCollection(controlWordArray)
    End Function

    ''' <summary>
    ''' Saves the current string to a file.
    ''' </summary>
    ''' <param name="builder">The RtfBuilder to save.</param>
    ''' <param name="filePath">The name of the file to write to.</param>
    ''' <exception cref="System.ArgumentException"><paramref name="filePath"/> was null or empty.</exception>
    ''' <exception cref="System.IO.IOException">The specified file exists and cannot be overwritten.  -or- An I/O error occurred.</exception>
    ''' <returns>
    ''' <see cref="System.IO.FileInfo"/> object which represents the written file.
    ''' </returns>
    Public Shared Function SaveFile(ByVal builder As RtfBuilder, ByVal filePath As String) As FileInfo
      Return SaveFile(builder, filePath, RtfFormat.Rtf)
    End Function

    ''' <summary>
    ''' Saves the current string to a file.
    ''' </summary>
    ''' <param name="builder">The RtfBuilder to save.</param>
    ''' <param name="filePath">The name of the file to write to.</param>
    ''' <param name="format">One of the enumeration values that specifies the rich text format to convert to.</param>
    ''' <exception cref="System.ArgumentException"><paramref name="filePath"/> was null or empty.</exception>
    ''' <exception cref="System.ComponentModel.InvalidEnumArgumentException">
    '''  The value of the <paramref name="format"/> parameter is not defined in <see cref="RtfFormat"/>.
    ''' </exception>
    ''' <exception cref="System.IO.IOException">The specified file exists and cannot be overwritten.  -or- An I/O error occurred.</exception>
    ''' <returns>
    ''' <see cref="System.IO.FileInfo"/> object which represents the written file.
    ''' </returns>
    ''' <remarks>Files written using rich text format conversions must supply a '.rtf' file extension.</remarks>
    Public Shared Function SaveFile(ByVal builder As RtfBuilder, ByVal filePath As String, ByVal format As RtfFormat) As FileInfo
      If builder Is Nothing Then
        Throw New ArgumentNullException("builder")
      ElseIf String.IsNullOrEmpty(filePath) Then
        Throw New ArgumentNullException("filePath")
      End If
      Try
        ' ToString(format) throws InvalidEnumArgumentException for an undefined format before the
        ' file is touched. WriteAllText overwrites an existing file and writes UTF-8 without a
        ' byte-order mark.
        File.WriteAllText(filePath, builder.ToString(format))
        Return New FileInfo(filePath)
      Catch ex As IOException
        Throw
      End Try
    End Function
#End Region

  End Class
End Namespace
