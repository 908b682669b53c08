Namespace Strings.Rtf
    ''' <summary>
    ''' Type of rtf string
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum RtfFormat
        ''' <summary>
        ''' Rtf format
        ''' </summary>
        ''' <remarks></remarks>
        Rtf
        ''' <summary>
        ''' PlainText format
        ''' </summary>
        ''' <remarks></remarks>
        PlainText
    End Enum
End Namespace
