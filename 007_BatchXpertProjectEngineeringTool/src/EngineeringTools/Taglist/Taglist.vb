Imports System.Globalization
Imports OfficeOpenXml
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Taglist
''' <summary>
''' A tag-list workbook: one sheet per control module type (Act, DIn, PID, ...), the column titles
''' in row 1 and a module in each row below that has a number.
''' </summary>
Public Class Taglist

    ''' <summary>The columns of each module table; a sheet fills those it has (titles in any case).</summary>
    Private Shared ReadOnly ColumnNames As String() = {"NO", "CODE", "TEXT_0", "TEXT_1", "TEXT_2", "IO", "FB1", "FB2", "Switch", "Runtime", "Station", "Station Address",
                                                       "Comment", "EngUnit", "IO Type", "Unit Assignment", "Class"}

    Private ReadOnly _FileName As String

    Public Sub New(ByVal fileName As String)
        _FileName = fileName
    End Sub

    ''' <summary>The sheet of a module type: its short name (Act, DIn, Cnt, ...), Unit for units.</summary>
    Public Shared Function SheetName(ByVal moduleType As EnumControlModules) As String
        If moduleType = EnumControlModules.Unit Then Return "Unit"
        Return ControlModuleNameConverter.GetShortModuleNameOf(moduleType)
    End Function

    ''' <summary>
    ''' The modules of each type, from its sheet; a missing sheet throws. An empty cell reads as "",
    ''' a column that the sheet lacks as DBNull. Older lists spell the column "Station Adress".
    ''' </summary>
    Public Function ReadModules(ByVal moduleTypes As IEnumerable(Of EnumControlModules)) As Dictionary(Of EnumControlModules, DataTable)
        Dim result As New Dictionary(Of EnumControlModules, DataTable)
        Using package As New ExcelPackage(New IO.FileInfo(_FileName))
            For Each moduleType In moduleTypes.Distinct.Where(Function(t) t <> EnumControlModules.All)
                Dim sheet As ExcelWorksheet = package.Workbook.Worksheets(SheetName(moduleType))
                If sheet Is Nothing Then Throw New ArgumentException(String.Format("The tag-list '{0}' has no worksheet '{1}' for the modules of type {2}", _FileName, SheetName(moduleType), moduleType))
                Dim table As New DataTable(SheetName(moduleType))
                For Each name In ColumnNames
                    table.Columns.Add(name)
                Next
                Dim columns As New Dictionary(Of Integer, String)
                For c As Integer = 1 To sheet.Dimension.End.Column
                    Dim title As String = sheet.Cells(1, c).Text.Trim.Replace("Station Adress", "Station Address")
                    If table.Columns.Contains(title) Then columns(c) = title
                Next
                Dim noColumn As Integer = columns.FirstOrDefault(Function(c) c.Value.Equals("NO", StringComparison.OrdinalIgnoreCase)).Key
                For r As Integer = 2 To sheet.Dimension.End.Row
                    If noColumn = 0 OrElse Not IsNumeric(sheet.Cells(r, noColumn).Value) Then Continue For
                    Dim row As DataRow = table.NewRow
                    For Each column In columns
                        row(column.Value) = Convert.ToString(sheet.Cells(r, column.Key).Value, CultureInfo.InvariantCulture)
                    Next
                    table.Rows.Add(row)
                Next
                result.Add(moduleType, table)
            Next
        End Using
        Return result
    End Function
End Class
End Namespace
