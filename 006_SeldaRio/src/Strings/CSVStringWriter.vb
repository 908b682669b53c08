Imports System.Text

Namespace Strings
''' <summary>
''' Writes the rows of a table as delimited text, one line a row; a field that holds the
''' delimiter, a quote or a line break is quoted (every field with QuoteAllFields), quotes doubled.
''' </summary>
Public Class CSVStringWriter

    Public Property Delimiter As Char = ";"c
    Public Property QuoteAllFields As Boolean
    ''' <summary>Writes the column names as the first line.</summary>
    Public Property WriteHeader As Boolean = True
    ''' <summary>Written before the header line, e.g. "//" where the header is to be a comment.</summary>
    Public Property HeaderToken As String = ""
    ''' <summary>An empty field stays empty instead of being quoted.</summary>
    Public Property IgnoreEmptyFields As Boolean

    Public Overloads Function ToString(ByVal table As DataTable) As String
        Dim text As New StringBuilder
        If WriteHeader Then
            text.Append(HeaderToken)
            AppendLine(text, table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        End If
        For Each row As DataRow In table.Rows
            AppendLine(text, row.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))
        Next
        Return text.ToString
    End Function

    Private Sub AppendLine(ByVal text As StringBuilder, ByVal fields As IEnumerable(Of String))
        text.AppendLine(String.Join(Delimiter, fields.Select(Function(f) If((QuoteAllFields AndAlso Not (IgnoreEmptyFields AndAlso f = "")) OrElse f.IndexOfAny({Delimiter, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0, """" & f.Replace("""", """""") & """", f))))
    End Sub
End Class
End Namespace
