' Writes the batch configuration's areas, classes, phases, parameters and properties into the
' matching sheets of an Excel localization workbook, either opening the existing file or starting
' one from an embedded template. ExecuteTask builds the database reader, opens the package, then
' calls one export method for each requested category before saving once at the end. Each export
' method maps header titles to column numbers with BuildColumnHeaderMapping, overwrites rows from
' row 2 downward, and deletes any rows left below the last row written. The reader field has to be
' set by ExecuteTask before any export method runs.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports OfficeOpenXml
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.Database


Namespace EngineeringTools.Database


    ''' <summary>
    ''' Exports the batchelements to an Excel LocalizationList.
    ''' </summary>
    Public Class LocationListExporter
        Inherits EngineeringToolTaskBase

#Region "Properties"

        ''' <summary>
        ''' Created at the start of each ExecuteTask run and shared by all export methods; it stays
        ''' Nothing until then.
        ''' </summary>
        Private _BatchReader As SeldaRio.BatchXpert.DataBase.BatchConfigReader
        Private ReadOnly Property Settings As BasicSettings
            Get
                Return _Settings
            End Get
        End Property
        ''' <summary>
        ''' Taken from the application settings singleton when the exporter is constructed; only its
        ''' connection string is used, in ExecuteTask.
        ''' </summary>
        Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

        ''' <summary>
        ''' The list file to export to. 
        ''' Will be created from file in Resource (as embedded resource) if not existing.
        ''' </summary>
        Public Property TaglistFileName As String

        ''' <summary>
        ''' The categories to export; the others keep their sheets as they are.
        ''' </summary>
        Public ReadOnly Property CategoriesToExport As New List(Of LocalizationList.LocalizationCategories)


#End Region

#Region "Create LocationList From Resource"

        ''' <summary>
        ''' Create a new LocalisationList file.
        ''' </summary>
        Private Function CreateNewTaglistFromResource(ByVal filename As System.IO.FileInfo _
                            ) As ExcelPackage

            ' Only reached when the target file does not exist yet.
            Me.LogInfo("Localization list not existing, creating new file from template")
            'Retrieve embedded resource
            Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            ' The package is loaded from the template stream, and File is set to the target path
            ' so that the later Save writes to that path.
            Return New OfficeOpenXml.ExcelPackage( _
                thisAssembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.LocalizationListV01.xlsx")) With _
                {.File = filename}
        End Function

#End Region

#Region "Exportcode"

        ''' <summary>
        ''' Execute export.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            ' The reader is rebuilt on every run, so each export reflects the database at the time
            ' of execution.
            _BatchReader = New SeldaRio.BatchXpert.DataBase.BatchConfigReader(New SeldaRio.BatchXpert.DataBase.BatchConfig(Settings.BatchConfigConnectionString))
            Dim xlFileInfo As New System.IO.FileInfo(TaglistFileName)
            Dim xlPackage As ExcelPackage
            If Not xlFileInfo.Exists Then
                xlPackage = CreateNewTaglistFromResource(xlFileInfo)
            Else
                ' Answering No returns before any package is opened, so the existing file is left
                ' untouched.
                Dim res = MsgBox("The Selected Localization List already exists. The Existing list will be updated and information will be overwritten with data from the database. Continue?",
                                 MsgBoxStyle.YesNo)
                If (res = MsgBoxResult.No) Then
                    Exit Sub
                End If
                LogInfo("Localization already existing, opening existing Localization List for export")
                xlPackage = New ExcelPackage(xlFileInfo)
            End If

            ' The package is disposed even if an export throws; in that case Save is never reached
            ' and nothing is written.
            Using xlPackage
            'Exportsequence
            ProgressTotal = 7
            ' There is one increment before the first category and one after each category, so the
            ' counter advances even for categories that are skipped.
            Progress += 1
            ' Sheets are looked up by their exact names; categories that are not requested keep
            ' their sheets unchanged.
            If CategoriesToExport.Contains(LocalizationList.LocalizationCategories.Areas) Then Me.ExportAreas(xlPackage.Workbook.Worksheets("Areas"))
            Progress += 1
            If CategoriesToExport.Contains(LocalizationList.LocalizationCategories.Classes) Then Me.ExportClasses(xlPackage.Workbook.Worksheets("Classes"))
            Progress += 1
            If CategoriesToExport.Contains(LocalizationList.LocalizationCategories.Parameters) Then Me.ExportParameters(xlPackage.Workbook.Worksheets("Parameters"))
            Progress += 1
            If CategoriesToExport.Contains(LocalizationList.LocalizationCategories.Phases) Then Me.ExportPhases(xlPackage.Workbook.Worksheets("Phases"))
            Progress += 1
            If CategoriesToExport.Contains(LocalizationList.LocalizationCategories.Properties) Then Me.ExportProperties(xlPackage.Workbook.Worksheets("Properties"))
            Progress += 1

            LogInfo("Localization List exported to : " & xlPackage.File.FullName)
            ' Everything is saved in a single write at the end, to the existing file or to the
            ' path set on a package created from the template.
            xlPackage.Save()
            End Using
        End Sub

        ''' <summary>
        ''' rowIDX starts at 1 because row 1 holds the headers, so the first area goes to row 2.
        ''' </summary>
        Private Sub ExportAreas(ByVal Worksheet As ExcelWorksheet)
            Dim rowIDX As Integer = 1

            'build column index to name-mapping
            Dim header = BuildColumnHeaderMapping(Worksheet)

            'export areas
            For Each area As BatchArea In _BatchReader.GetBatchAreas
                rowIDX += 1
                ' The header keys are lowercase, so the sheet must have all seven titles in any
                ' letter case; a missing title makes this lookup throw.
                Worksheet.Cells(rowIDX, header("id")).Value = area.No
                ' Areas are the top level and have no parent, so the area, class and phase columns
                ' are cleared.
                Worksheet.Cells(rowIDX, header("area")).Value = ""
                Worksheet.Cells(rowIDX, header("class")).Value = ""
                Worksheet.Cells(rowIDX, header("phase")).Value = ""
                Worksheet.Cells(rowIDX, header("text_0")).Value = area.Data("TEXT_0")
                Worksheet.Cells(rowIDX, header("text_1")).Value = area.Data("TEXT_1")
                Worksheet.Cells(rowIDX, header("text_2")).Value = area.Data("TEXT_2")
            Next
            ' Rows of elements that are no longer in the database are removed.
            If Worksheet.Dimension.End.Row > rowIDX Then Worksheet.DeleteRow(rowIDX + 1, Worksheet.Dimension.End.Row - rowIDX)
        End Sub

        Private Sub ExportClasses(ByVal Worksheet As ExcelWorksheet)
            Dim rowIDX As Integer = 1

            'build column index to name-mapping
            Dim header = BuildColumnHeaderMapping(Worksheet)

            'export classes
            For Each area In _BatchReader.GetBatchAreas
                For Each class1 In area.GetClasses
                    rowIDX += 1
                    Worksheet.Cells(rowIDX, header("id")).Value = class1.No
                    ' The class's parent is written as text in the area column.
                    Worksheet.Cells(rowIDX, header("area")).Value = class1.Parent.ToString
                    Worksheet.Cells(rowIDX, header("class")).Value = ""
                    Worksheet.Cells(rowIDX, header("phase")).Value = ""
                    Worksheet.Cells(rowIDX, header("text_0")).Value = class1.Data("TEXT_0")
                    Worksheet.Cells(rowIDX, header("text_1")).Value = class1.Data("TEXT_1")
                    Worksheet.Cells(rowIDX, header("text_2")).Value = class1.Data("TEXT_2")
                Next
            Next
            ' Rows below the last row written are removed. For example, if the sheet previously
            ' ended at row 10 and 6 classes were written (rowIDX = 7), rows 8 to 10 are deleted,
            ' which is 3 rows.
            If Worksheet.Dimension.End.Row > rowIDX Then Worksheet.DeleteRow(rowIDX + 1, Worksheet.Dimension.End.Row - rowIDX)
        End Sub

        Private Sub ExportPhases(ByVal Worksheet As ExcelWorksheet)
            Dim rowIDX As Integer = 1

            'build column index to name-mapping
            Dim header = BuildColumnHeaderMapping(Worksheet)

            'export phases
            For Each area In _BatchReader.GetBatchAreas
                For Each class1 In area.GetClasses
                    For Each phase1 In class1.GetPhases

                        rowIDX += 1
                        ' Phases, parameters and properties write ID into the id column, while
                        ' areas and classes write No.
                        Worksheet.Cells(rowIDX, header("id")).Value = phase1.ID
                        ' Two steps up the parent chain give the area; one step up gives the
                        ' class.
                        Worksheet.Cells(rowIDX, header("area")).Value = phase1.Parent.Parent.ToString
                        Worksheet.Cells(rowIDX, header("class")).Value = phase1.Parent.ToString
                        Worksheet.Cells(rowIDX, header("phase")).Value = ""
                        Worksheet.Cells(rowIDX, header("text_0")).Value = phase1.Data("TEXT_0")
                        Worksheet.Cells(rowIDX, header("text_1")).Value = phase1.Data("TEXT_1")
                        Worksheet.Cells(rowIDX, header("text_2")).Value = phase1.Data("TEXT_2")
                    Next
                Next
            Next
            If Worksheet.Dimension.End.Row > rowIDX Then Worksheet.DeleteRow(rowIDX + 1, Worksheet.Dimension.End.Row - rowIDX)
        End Sub

        Private Sub ExportParameters(ByVal Worksheet As ExcelWorksheet)
            Dim rowIDX As Integer = 1

            'build column index to name-mapping
            Dim header = BuildColumnHeaderMapping(Worksheet)

            'export parameters
            For Each area In _BatchReader.GetBatchAreas
                For Each class1 In area.GetClasses
                    For Each phase1 In class1.GetPhases
                        For Each param In phase1.GetParameters

                            rowIDX += 1
                            Worksheet.Cells(rowIDX, header("id")).Value = param.ID
                            ' A parameter's ancestry is phase, then class, then area, so three
                            ' steps up give the area.
                            Worksheet.Cells(rowIDX, header("area")).Value = param.Parent.Parent.Parent.ToString
                            Worksheet.Cells(rowIDX, header("class")).Value = param.Parent.Parent.ToString
                            Worksheet.Cells(rowIDX, header("phase")).Value = param.Parent.ToString
                            Worksheet.Cells(rowIDX, header("text_0")).Value = param.Data("TEXT_0")
                            Worksheet.Cells(rowIDX, header("text_1")).Value = param.Data("TEXT_1")
                            Worksheet.Cells(rowIDX, header("text_2")).Value = param.Data("TEXT_2")
                        Next
                    Next
                Next
            Next
            If Worksheet.Dimension.End.Row > rowIDX Then Worksheet.DeleteRow(rowIDX + 1, Worksheet.Dimension.End.Row - rowIDX)
        End Sub

        Private Sub ExportProperties(ByVal Worksheet As ExcelWorksheet)
            Dim rowIDX As Integer = 1

            'build column index to name-mapping
            Dim header = BuildColumnHeaderMapping(Worksheet)

            'export properties
            For Each area In _BatchReader.GetBatchAreas
                For Each class1 In area.GetClasses
                    ' Properties belong directly to classes, not to phases, so the phase column
                    ' stays empty.
                    For Each prop In class1.GetProperties
                        rowIDX += 1
                        Worksheet.Cells(rowIDX, header("id")).Value = prop.ID
                        Worksheet.Cells(rowIDX, header("area")).Value = prop.Parent.Parent.ToString
                        Worksheet.Cells(rowIDX, header("class")).Value = prop.Parent.ToString
                        Worksheet.Cells(rowIDX, header("phase")).Value = ""
                        Worksheet.Cells(rowIDX, header("text_0")).Value = prop.Data("TEXT_0")
                        Worksheet.Cells(rowIDX, header("text_1")).Value = prop.Data("TEXT_1")
                        Worksheet.Cells(rowIDX, header("text_2")).Value = prop.Data("TEXT_2")
                    Next
                Next
            Next
            If Worksheet.Dimension.End.Row > rowIDX Then Worksheet.DeleteRow(rowIDX + 1, Worksheet.Dimension.End.Row - rowIDX)
        End Sub

        ''' <summary>
        ''' Reads row 1 from left to right and maps each lowercased title to its column number.
        ''' </summary>
        Private Function BuildColumnHeaderMapping(ByVal Worksheet As ExcelWorksheet) As Dictionary(Of String, Integer)
            Dim columnMap As New Dictionary(Of String, Integer)
            For i = 1 To Worksheet.Dimension.End.Column
                Try
                    ' An empty header cell makes ToString fail, and a repeated title makes Add
                    ' fail; either one ends the scan. With the headers ID, Area, Class, (empty),
                    ' Text_0, the map holds only id, area and class, so a later lookup of text_0
                    ' throws.
                    columnMap.Add(Worksheet.Cells(1, i).Value.ToString.ToLower, i)
                Catch ex As Exception
                    Exit For
                End Try
            Next
            Return columnMap
        End Function

#End Region

    End Class

End Namespace
