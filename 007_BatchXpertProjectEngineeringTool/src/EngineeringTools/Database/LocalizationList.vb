Imports OfficeOpenXml

Namespace EngineeringTools.Database

    ''' <summary>
    ''' Reads a localization list workbook. Every read call opens the file again from FileName;
    ''' nothing is cached between calls.
    ''' </summary>
    Public Class LocalizationList
    #Region "Properties"

        ''' <summary>
        ''' Data access to LocalisationList. 
        ''' Read-only class, the excel file is considered a dataconnection, no DB.
        ''' </summary>
        Public Property FileName As String

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Create a new Handler to a Localization List. File should exist.
        ''' </summary>
        ''' <param name="fileName">Full path to file (code will not add .xlsx)</param>
        Public Sub New(ByVal fileName As String)
            ' The path is only stored here, so a missing file only shows up when a read method
            ' opens it.
            _FileName = fileName
        End Sub

#End Region


#Region "LocalisationList Reading"

        ''' <summary>
        ''' Contains the possible values for LocalizationCategory.
        ''' These are also sheetnames in the LocalizationList.xlsx file.
        ''' The order that these names are defined is the order in which the Tablesheets will be loaded and returned.
        ''' </summary>
        Public Enum LocalizationCategories
            ''' <summary>
            ''' Member names are used through ToString as worksheet names, so renaming a member
            ''' changes which sheet is read.
            ''' </summary>
            [Areas]
            [Classes]
            [Phases]
            [Parameters]
            [Properties]
            [Enumerations]
        End Enum

        ''' <summary>
        ''' Loads the contents of the Localization List as DataTables
        ''' </summary>
        Public Function ReadCategories() As Dictionary(Of LocalizationCategories, DataTable)
            ' GetValues sorts by underlying value, which here is declaration order. All six sheets
            ' are then required, because any missing one throws.
            Return ReadCategories(System.Enum.GetValues(GetType(LocalizationCategories)))
        End Function

        ''' <summary>
        ''' Imports the requested categories from the LocalizationList.
        ''' Only sheets with the name "Areas", "Classes", "Phases", "Parameters", "Properties" and "Enumerations" are imported.
        ''' </summary>
        Public Function ReadCategories(
                ByVal categoriesToLoad As IEnumerable(Of LocalizationCategories)
            ) As Dictionary(Of LocalizationCategories, DataTable)

            ' Keyed by category, so passing the same category twice makes Add throw.
            Dim [imports] As New Dictionary(Of LocalizationCategories, DataTable)
            For Each cat As LocalizationCategories In categoriesToLoad
                'Open Excel
                Dim xlsFile As New IO.FileInfo(FileName)
                Using xls As New ExcelPackage(xlsFile)

                ' Sheets are looked up by exact category name. A missing sheet comes back as
                ' Nothing and is reported below.
                Dim xlst As ExcelWorksheet = xls.Workbook.Worksheets(cat.ToString)
                If xlst Is Nothing Then
                    Throw New ArgumentException("The Excel Workbook does not contain an Worksheet for module type '" & cat.ToString & "'." _
                                                & "it should be named '" & cat.ToString & "'")
                End If

                ' Area, Class and Phase give the table its shape but are never read from the
                ' sheet, so they stay DBNull.
                Dim DTTable As New DataTable
                DTTable.Columns.Add("ID")
                DTTable.Columns.Add("Area")
                DTTable.Columns.Add("Class")
                DTTable.Columns.Add("Phase")
                DTTable.Columns.Add("Text_0")
                DTTable.Columns.Add("Text_1")
                DTTable.Columns.Add("Text_2")

                Dim KnownColumnTitles As New Dictionary(Of String, Integer)
                ' read the headers to find the correct columns
                For i As Integer = 1 To xlst.Dimension.End.Column
                    If xlst.Cells(1, i).Value IsNot Nothing Then
                        Dim coltitle As String = xlst.Cells(1, i).Value.ToString.ToUpper
                        ' Every repeated title counts, even unused ones, and case is ignored, so
                        ' "Text_0" next to "TEXT_0" also throws.
                        If KnownColumnTitles.ContainsKey(coltitle) Then
                            ' two columns with same title in excel
                            Throw New ArgumentException(
                                String.Format(
                                    "the excel file {0} (Worksheet {1}) contains one or more " _
                                  & "columns with the same name",
                                    xls.File.Name, xlst.Name))
                        End If

                        'Only add known columns from the list below
                        If coltitle = "ID".ToUpper Or _
                        coltitle = "Text_0".ToUpper Or _
                        coltitle = "Text_1".ToUpper Or _
                        coltitle = "Text_2".ToUpper Then
                            KnownColumnTitles.Add(xlst.Cells(1, i).Value.ToString.ToUpper, i)
                        End If
                    End If
                Next

                ' Row 1 holds the titles; data starts at row 2.
                For i As Integer = 2 To xlst.Dimension.End.Row
                    Dim NewRow As DataRow = DTTable.NewRow()

                    ' Keys are upper case, and DataTable falls back to a case-insensitive column
                    ' match, so "TEXT_0" fills "Text_0". Columns missing from the sheet stay
                    ' DBNull.
                    For Each knownColumn In KnownColumnTitles.Keys
                        Dim cellValue = xlst.Cells(i, KnownColumnTitles(knownColumn)).Value
                        If cellValue Is Nothing Then
                            NewRow(knownColumn) = ""
                        Else
                            NewRow(knownColumn) = cellValue
                        End If
                    Next

                    ' Rows without a numeric ID are dropped, such as blank or note rows. With no
                    ' ID column every row is dropped, since IsNumeric of DBNull is False.
                    If IsNumeric(NewRow("ID")) Then
                        DTTable.Rows.Add(NewRow)
                    End If
                Next

                [imports].Add(cat, StripInvalidTexts(DTTable))
                End Using
            Next
            Return [imports]
        End Function

        ''' <summary>
        ''' Returns a list of the categories that exist in the localization list file.
        ''' no categories are read, just the names.
        ''' </summary>
        Public Function GetExistingCategories() As IEnumerable(Of String)
            ' Returns every sheet name in workbook order, not only names that match
            ' LocalizationCategories.
            Dim allnames As New List(Of String)
            Dim xlsFile As New IO.FileInfo(FileName)
            Using xls As New ExcelPackage(xlsFile)

            For Each sheet In xls.Workbook.Worksheets
                allnames.Add(sheet.Name)
            Next
            End Using
            Return allnames
        End Function

        Private Function StripInvalidTexts(moduletable As DataTable) As DataTable
            Return moduletable

        End Function

#End Region

    End Class


End Namespace
