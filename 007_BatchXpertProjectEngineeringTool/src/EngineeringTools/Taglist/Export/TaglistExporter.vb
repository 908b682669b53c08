' Writes the control module configuration of one PLC into an Excel tag list workbook through the
' OfficeOpenXml (EPPlus) package. ExecuteTask either opens the workbook at TaglistFileName after
' the user confirms, or builds a new one from an embedded template picked by the export settings.
' It then walks twelve module kinds in a fixed order and advances Progress once per kind. For each
' kind listed in ModulesToExport, it hands the worksheet of that name to the matching export
' routine. Each routine maps the header row to column numbers and writes every module of PLCNo
' into row No + 1. The workbook is saved only if all routines finish, and it is disposed either
' way.
Imports System.IO
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
Imports OfficeOpenXml
Imports SeldaRio.BatchXpert.Forms

Namespace EngineeringTools.Taglist.Export
''' <summary>
''' Export task that fills the tag list workbook; callers set TaglistFileName, PLCNo and
''' ModulesToExport before ExecuteTask runs.
''' </summary>
Friend Class TaglistExporter
    Inherits EngineeringToolTaskBase


    ''' <summary>
    ''' Settings read when the task is created; they choose the template version for new workbooks
    ''' and whether IO and feedback addresses are written.
    ''' </summary>
    Private _Settings As ExportTaglistSettings = ApplicationSettings.Instance.TagListExportSettings
    Private ReadOnly Property Settings As ExportTaglistSettings
        Get
            Return _Settings
        End Get
    End Property

    ''' <summary>
    ''' Full path of the target workbook; ExecuteTask builds a FileInfo from it, so it must be set
    ''' to a valid path first.
    ''' </summary>
    Private _TaglistFileName As String
    Public Property TaglistFileName() As String
        Get
            Return _TaglistFileName
        End Get
        Set(ByVal value As String)
            _TaglistFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Module kinds to export, tested only with Contains, so order and duplicates have no effect;
    ''' kinds left out still advance Progress but write nothing.
    ''' </summary>
    Private _ModulesToExport As New List(Of EnumControlModules)
    Public ReadOnly Property ModulesToExport As List(Of EnumControlModules)
        Get
            Return _ModulesToExport
        End Get
    End Property

    ''' <summary>
    ''' Number of the PLC whose modules are exported; SerializeUnitAssignments also treats units of
    ''' this PLC as local and writes them without a PLC prefix.
    ''' </summary>
    Private _PLCNo As Integer
    Public Property PLCNo As Integer
        Get
            Return _PLCNo
        End Get
        Set(value As Integer)
            _PLCNo = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a new package from an embedded template workbook chosen by
    ''' Settings.ExportTaglistVersion and binds it to the target file; MostRecent uses the same V08
    ''' template as TaglistV08.
    ''' </summary>
    Private Function CreateNewTaglistFromResource(filename As FileInfo) As ExcelPackage
        LogInfo("Tag-list not existing, creating new file from template")

        Dim TaglistPackage As ExcelPackage
        Dim _assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

        Select Case Settings.ExportTaglistVersion
            Case ExportTaglistSettings.EnumExportTaglistVersion.TaglistV04
                LogInfo("Creating Tag-list V04")
                TaglistPackage = New ExcelPackage(_assembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.TagListeV04.xlsx"))
            Case ExportTaglistSettings.EnumExportTaglistVersion.TaglistV05
                LogInfo("Creating Tag-list V05")
                TaglistPackage = New ExcelPackage(_assembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.TagListeV05.xlsx"))
            Case ExportTaglistSettings.EnumExportTaglistVersion.TaglistV06
                LogInfo("Creating Tag-list V06")
                TaglistPackage = New ExcelPackage(_assembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.TagListeV06.xlsx"))
            Case ExportTaglistSettings.EnumExportTaglistVersion.TaglistV07
                LogInfo("Creating Tag-list V07")
                TaglistPackage = New ExcelPackage(_assembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.TagListeV07.xlsx"))
            Case ExportTaglistSettings.EnumExportTaglistVersion.TaglistV08
                LogInfo("Creating Tag-list V08")
                TaglistPackage = New ExcelPackage(_assembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.TagListeV08.xlsx"))
            Case ExportTaglistSettings.EnumExportTaglistVersion.MostRecent
                LogInfo("Creating Tag-list V08")
                TaglistPackage = New ExcelPackage(_assembly.GetManifestResourceStream("BatchXpert_Project_Engineering_Tool.TagListeV08.xlsx"))
            Case Else
                LogInfo("Invalid Tag-list version. using Most Recent")
                ' Any unrecognised version is replaced by MostRecent in the settings object, so
                ' the recursive call below hits the MostRecent case and returns after one extra
                ' level.
                Settings.ExportTaglistVersion = ExportTaglistSettings.EnumExportTaglistVersion.MostRecent
                Return CreateNewTaglistFromResource(filename)
        End Select
        ' A package opened from a resource stream has no file of its own; setting File makes the
        ' later Save in ExecuteTask write to the chosen path.
        TaglistPackage.File = filename
        Return TaglistPackage

    End Function

    ''' <summary>
    ''' Runs the whole export: open or create the workbook, export each selected module kind into
    ''' its named sheet, then save and dispose.
    ''' </summary>
    Public Overrides Sub ExecuteTask()

        Dim fileInfo As New FileInfo(TaglistFileName)

        Dim TaglistPackage As ExcelPackage

        ' A missing file is created silently from the template with no confirmation prompt.
        If Not fileInfo.Exists Then
            TaglistPackage = CreateNewTaglistFromResource(fileInfo)
        Else
            ' Answering No returns before any package is opened, so the existing file stays
            ' untouched; on Yes the export overwrites only the cells it writes, and every other
            ' cell keeps its old content.
            If MsgBox("The Selected Tag-list already exists. The Existing list will be updated and information will be overwritten with data from the database. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                Exit Sub
            End If

            LogInfo("Tag-list already existing, opening existing tag-list for export")


            ' Opening from the FileInfo ties the package to the same path, so Save overwrites the
            ' existing workbook in place.
            TaglistPackage = New ExcelPackage(fileInfo)
        End If

        ' The package is already open here; the Finally disposes it even when an export routine
        ' throws, and in that case Save is skipped, so the file on disk stays unchanged.
        Try
        ' Twelve matches the twelve Progress increments below; each increment comes before the
        ' Contains test, so progress moves even for kinds that are not selected.
        ProgressTotal = 12

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.ACT) Then

            ' Sheet names are fixed per kind; when no sheet of that name exists, the lookup yields
            ' Nothing, which the export routine turns into a warning instead of an error.
            ExportActuators(TaglistPackage.Workbook.Worksheets("Act"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.DIN) Then
            ExportDigitalInputs(TaglistPackage.Workbook.Worksheets("DIn"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.REG) Then
            ExportRegulators(TaglistPackage.Workbook.Worksheets("PID"))
        End If


        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.AIN) Then
            ' Sheet order here only decides the order of writing; each routine touches its own
            ' sheet, so reordering these blocks changes progress steps but not the output.
            ExportAnalogInputs(TaglistPackage.Workbook.Worksheets("AIn"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.COUNTER) Then
            ExportCounter(TaglistPackage.Workbook.Worksheets("Cnt"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.MESSAGE) Then
            ExportMessages(TaglistPackage.Workbook.Worksheets("Msg"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.SWITCH) Then
            ExportSwitches(TaglistPackage.Workbook.Worksheets("Switch"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.VALUEX) Then
            ExportValueX(TaglistPackage.Workbook.Worksheets("ValX"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.MaterialModule) Then
            ExportMaterialModule(TaglistPackage.Workbook.Worksheets("MM"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.POLYGON) Then
            ExportPolygonTable(TaglistPackage.Workbook.Worksheets("Polygon"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.FrequencyConverter) Then
            ExportFrequencyConverter(TaglistPackage.Workbook.Worksheets("FC"))
        End If

        Progress += 1
        If ModulesToExport.Contains(EnumControlModules.UNIT) Then
            ExportUnit(TaglistPackage.Workbook.Worksheets("Unit"))
        End If

        ' Logged before Save, so the message appears even if saving then fails.
        LogInfo("Tag-list exported to : " + TaglistPackage.File.FullName)

        ' Writes to the path held in TaglistPackage.File, set either from the opened FileInfo or
        ' in CreateNewTaglistFromResource.
        TaglistPackage.Save()
        Finally
            TaglistPackage.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per actuator of PLCNo; on top of the common columns it fills switch count,
    ''' running time, station, comment, IO and both feedback addresses when those headers exist.
    ''' </summary>
    Private Sub ExportActuators(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Actuators is missing in the Taglist. Modules cannot be exported. Please add the 'Act' Table and try again or Unchecked the Actuators", "Export")
            Exit Sub
        End If

        ' The initial 1 is never used, because every iteration overwrites RowIndex from the module
        ' number.
        Dim RowIndex As Integer = 1

        ' Built once per sheet; keys are lower-case header texts, so every lookup below uses
        ' lower-case names.
        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each ACT In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetActuators

            ' The row depends only on the module number, not on loop order: No 5 goes to row 6,
            ' just below the header row. Gaps in numbering leave rows untouched, and two modules
            ' with the same No end in the same row, where the later one wins.
            RowIndex = ACT.No + 1
            ' The no, code and text_0 to text_2 columns are read from the map without a
            ' ContainsKey test; if a header is missing, the lookup throws, the export stops and
            ' nothing is saved.
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = ACT.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = ACT.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = ACT.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = ACT.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = ACT.Data("TEXT_2")

            If pColumnMapping.ContainsKey("switch") Then
                Worksheet.Cells(RowIndex, pColumnMapping("switch")).Value = ACT.SwitchCount
            End If

            If pColumnMapping.ContainsKey("runtime") Then
                Worksheet.Cells(RowIndex, pColumnMapping("runtime")).Value = ACT.RunningTime
            End If

            If pColumnMapping.ContainsKey("station") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station")).Value = ACT.StationName
            End If

            ' Both the "adress" and the "address" header spellings are served; a sheet that has
            ' both gets the station address in both columns.
            If pColumnMapping.ContainsKey("station adress") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station adress")).Value = ACT.StationAddress
            End If

            If pColumnMapping.ContainsKey("station address") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station address")).Value = ACT.StationAddress
            End If

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = ACT.Comment
            End If

            ' IO columns need the header and the ExportIOAdress setting; the non-short-circuit And
            ' evaluates both sides, which has no side effect here.
            If pColumnMapping.ContainsKey("io") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("io")).Value = ACT.IOAddress
            End If

            ' The two feedback address columns follow the same rule as the IO column, and only the
            ' actuator sheet has them.
            If pColumnMapping.ContainsKey("fb1") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("fb1")).Value = ACT.FBa1
            End If

            If pColumnMapping.ContainsKey("fb2") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("fb2")).Value = ACT.FBa2
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                ' Holds the semicolon-separated unit numbers built by SerializeUnitAssignments.
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(ACT)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same row layout as the actuator export, limited to station, comment, IO address and unit
    ''' assignment beyond the common columns.
    ''' </summary>
    Private Sub ExportDigitalInputs(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Digital Inputs is missing in the Taglist. Modules cannot be exported. Please add the 'DIn' Table and try again or Unchecked the Digital Inputs", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        ' Modules come from the PLC numbered PLCNo; each row again lands at No + 1.
        For Each DIn In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetDigitalInputs

            RowIndex = DIn.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = DIn.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = DIn.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = DIn.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = DIn.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = DIn.Data("TEXT_2")

            If pColumnMapping.ContainsKey("station") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station")).Value = DIn.StationName
            End If

            If pColumnMapping.ContainsKey("station adress") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station adress")).Value = DIn.StationAddress
            End If

            If pColumnMapping.ContainsKey("station address") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station address")).Value = DIn.StationAddress
            End If

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = DIn.Comment
            End If

            If pColumnMapping.ContainsKey("io") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("io")).Value = DIn.IOAddress
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(DIn)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Regulator export; unlike actuators and digital inputs it also requires an engunit column and
    ''' can write the IO type.
    ''' </summary>
    Private Sub ExportRegulators(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Regulators is missing in the Taglist. Modules cannot be exported. Please add the 'PID' Table and try again or Unchecked the Regulators", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each Reg In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetRegulators

            RowIndex = Reg.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = Reg.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = Reg.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = Reg.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = Reg.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = Reg.Data("TEXT_2")
            ' engunit has no ContainsKey test, so a PID sheet without that header throws and the
            ' whole export is left unsaved.
            Worksheet.Cells(RowIndex, pColumnMapping("engunit")).Value = Reg.EngineeringUnit

            If pColumnMapping.ContainsKey("station") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station")).Value = Reg.StationName
            End If

            If pColumnMapping.ContainsKey("station adress") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station adress")).Value = Reg.StationAddress
            End If

            If pColumnMapping.ContainsKey("station address") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station address")).Value = Reg.StationAddress
            End If

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = Reg.Comment
            End If

            If pColumnMapping.ContainsKey("io") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("io")).Value = Reg.IOAddress
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(Reg)
            End If

            ' The IO type is written as its enum member name via ToString, not as a number.
            If pColumnMapping.ContainsKey("io type") Then
                Worksheet.Cells(RowIndex, pColumnMapping("io type")).Value = Reg.IoType.ToString()
            End If

        Next
    End Sub

    ''' <summary>
    ''' Analog input export, with the same columns and the same required engunit header as the
    ''' regulator export.
    ''' </summary>
    Private Sub ExportAnalogInputs(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Analog Inputs is missing in the Taglist. Modules cannot be exported. Please add the 'AIn' Table and try again or Unchecked the Analog Inputs", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each AIn In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetAnalogInputs

            RowIndex = AIn.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = AIn.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = AIn.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = AIn.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = AIn.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = AIn.Data("TEXT_2")
            ' Required column, as in the regulator export; a missing engunit header aborts the
            ' export.
            Worksheet.Cells(RowIndex, pColumnMapping("engunit")).Value = AIn.EngineeringUnit

            If pColumnMapping.ContainsKey("station") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station")).Value = AIn.StationName
            End If

            If pColumnMapping.ContainsKey("station adress") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station adress")).Value = AIn.StationAddress
            End If

            If pColumnMapping.ContainsKey("station address") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station address")).Value = AIn.StationAddress
            End If

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = AIn.Comment
            End If

            If pColumnMapping.ContainsKey("io") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("io")).Value = AIn.IOAddress
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(AIn)
            End If

            ' Written as the enum member name, matching the PID sheet.
            If pColumnMapping.ContainsKey("io type") Then
                Worksheet.Cells(RowIndex, pColumnMapping("io type")).Value = AIn.IoType.ToString()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Counter export: common columns plus a required engunit, then the optional comment and unit
    ''' assignment; no station or IO columns.
    ''' </summary>
    Private Sub ExportCounter(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Counters is missing in the Taglist. Modules cannot be exported. Please add the 'Cnt' Table and try again or Unchecked the Counters", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each Cnt In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetCounters

            ' Counter No 12 lands in row 13; rows of removed counters keep whatever an earlier
            ' export left there.
            RowIndex = Cnt.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = Cnt.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = Cnt.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = Cnt.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = Cnt.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = Cnt.Data("TEXT_2")
            Worksheet.Cells(RowIndex, pColumnMapping("engunit")).Value = Cnt.EngineeringUnit

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = Cnt.Comment
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(Cnt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Message export with the common columns plus optional comment and unit assignment only.
    ''' </summary>
    Private Sub ExportMessages(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Messages is missing in the Taglist. Modules cannot be exported. Please add the 'Msg' Table and try again or Unchecked the Messages", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each Msg In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetMessages

            RowIndex = Msg.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = Msg.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = Msg.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = Msg.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = Msg.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = Msg.Data("TEXT_2")

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = Msg.Comment
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(Msg)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Switch export, laid out exactly like the message export.
    ''' </summary>
    Private Sub ExportSwitches(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Switches is missing in the Taglist. Modules cannot be exported. Please add the 'Switch' Table and try again or Unchecked the Switches", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each Swit In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetSwitches

            RowIndex = Swit.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = Swit.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = Swit.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = Swit.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = Swit.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = Swit.Data("TEXT_2")

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = Swit.Comment
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(Swit)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the modules returned by GetValues into the ValX sheet, with the same columns as
    ''' messages and switches.
    ''' </summary>
    Private Sub ExportValueX(ByVal Worksheet As ExcelWorksheet)
        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Values is missing in the Taglist. Modules cannot be exported. Please add the 'ValX' Table and try again or Unchecked the Values", "Export")
            Exit Sub
        End If
        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each ValX In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetValues

            RowIndex = ValX.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = ValX.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = ValX.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = ValX.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = ValX.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = ValX.Data("TEXT_2")

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = ValX.Comment
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(ValX)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Material module export into the MM sheet, with the common columns plus comment and unit
    ''' assignment.
    ''' </summary>
    Private Sub ExportMaterialModule(ByVal Worksheet As ExcelWorksheet)

        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Material Modules is missing in the Taglist. Modules cannot be exported. Please add the 'MM' Table and try again or Unchecked the Material Modules", "Export")
            Exit Sub
        End If

        Dim RowIndex As Integer = 1


        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each MM In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetMaterialModules

            RowIndex = MM.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = MM.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = MM.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = MM.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = MM.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = MM.Data("TEXT_2")

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = MM.Comment
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(MM)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Polygon table export into the Polygon sheet, with the same column set as material modules.
    ''' </summary>
    Private Sub ExportPolygonTable(ByVal Worksheet As ExcelWorksheet)

        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Polygon Tables is missing in the Taglist. Modules cannot be exported. Please add the 'Polygon' Table and try again or Unchecked the Polygon Tables", "Export")
            Exit Sub
        End If


        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each Poly In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetPolygonTables

            RowIndex = Poly.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = Poly.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = Poly.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = Poly.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = Poly.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = Poly.Data("TEXT_2")

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = Poly.Comment
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(Poly)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Frequency converter export: common columns plus station, comment, IO address and unit
    ''' assignment, but no feedback addresses.
    ''' </summary>
    Private Sub ExportFrequencyConverter(ByVal Worksheet As ExcelWorksheet)

        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Frequency Converter is missing in the Taglist. Modules cannot be exported. Please add the 'FC' Table and try again or Unchecked the Polygon Tables", "Export")
            Exit Sub
        End If


        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each FC In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetFrequencyConverters

            RowIndex = FC.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = FC.No
            Worksheet.Cells(RowIndex, pColumnMapping("code")).Value = FC.Symbol
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = FC.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = FC.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = FC.Data("TEXT_2")


            If pColumnMapping.ContainsKey("station") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station")).Value = FC.StationName
            End If

            If pColumnMapping.ContainsKey("station adress") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station adress")).Value = FC.StationAddress
            End If

            If pColumnMapping.ContainsKey("station address") Then
                Worksheet.Cells(RowIndex, pColumnMapping("station address")).Value = FC.StationAddress
            End If

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = FC.Comment
            End If

            ' Controlled by the same ExportIOAdress setting as the IO columns of the other sheets.
            If pColumnMapping.ContainsKey("io") And Settings.ExportIOAdress Then
                Worksheet.Cells(RowIndex, pColumnMapping("io")).Value = FC.IOAddress
            End If

            If pColumnMapping.ContainsKey("unit assignment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("unit assignment")).Value = SerializeUnitAssignments(FC)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unit export into the Unit sheet; it writes no code column and no unit assignment, and can
    ''' write a class path built from the unit's parents.
    ''' </summary>
    Private Sub ExportUnit(ByVal Worksheet As ExcelWorksheet)

        If Worksheet Is Nothing Then
            LogWarning("The Worksheet for Units is missing in the Taglist. Modules cannot be exported. Please add the 'Unit' Table and try again or Unchecked the Polygon Tables", "Export")
            Exit Sub
        End If


        Dim RowIndex As Integer = 1

        Dim pColumnMapping = BuildColumnHeaderMapping(Worksheet)
        For Each U In BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetUnits

            ' Units use the same No + 1 row rule, so unit 1 goes to row 2.
            RowIndex = U.No + 1
            Worksheet.Cells(RowIndex, pColumnMapping("no")).Value = U.No
            Worksheet.Cells(RowIndex, pColumnMapping("text_0")).Value = U.Data("TEXT_0")
            Worksheet.Cells(RowIndex, pColumnMapping("text_1")).Value = U.Data("TEXT_1")
            Worksheet.Cells(RowIndex, pColumnMapping("text_2")).Value = U.Data("TEXT_2")

            If pColumnMapping.ContainsKey("comment") Then
                Worksheet.Cells(RowIndex, pColumnMapping("comment")).Value = U.Comment
            End If

            If pColumnMapping.ContainsKey("class") Then
                ' Joins the name of the parent's parent and the parent with a dot; for a parent
                ' "Reactor" whose parent is "Area", the cell reads "Area.Reactor".
                Worksheet.Cells(RowIndex, pColumnMapping("class")).Value = $"{U.Parent.Parent.Name}.{U.Parent.Name}"
            End If

        Next
    End Sub

    ''' <summary>
    ''' Maps each header in row 1 to its column number, scanning from column 1 to the last used
    ''' column of the sheet.
    ''' </summary>
    Private Function BuildColumnHeaderMapping(ByVal Worksheet As ExcelWorksheet) As Dictionary(Of String, Integer)
        Dim pColumnMapping As New Dictionary(Of String, Integer)

        For i As Integer = 1 To Worksheet.Dimension.End.Column
            Try
                ' An empty header cell fails on ToString and a repeated header fails on Add;
                ' either way the scan stops, so with headers No, Code, (blank), Comment only no
                ' and code are mapped and the comment column is never written.
                pColumnMapping.Add(Worksheet.Cells(1, i).Value.ToString.ToLower, i)
            Catch ex As Exception
                Exit For
            End Try
        Next

        Return pColumnMapping
    End Function

    ''' <summary>
    ''' Lists the units a module is assigned to as a semicolon-separated string and returns an empty
    ''' string when there are none.
    ''' </summary>
    Private Function SerializeUnitAssignments(ByVal CM As ControlModules.DatabaseControlModuleBase) As String
        Dim result As String = ""

        For Each Unit In CM.GetUnits
            ' Units of the exported PLC are written as their plain number.
            If PLCNo = Unit.Plc.No Then
                result &= Unit.No & ";"
            Else
                ' Units of another PLC get the PLC number times 1000 added; with PLCNo 1, unit 3
                ' of PLC 1 and unit 4 of PLC 2 give "3;2004".
                result &= ((Unit.Plc.No * 1000) + Unit.No).ToString & ";"
            End If
        Next

        ' Every entry is followed by a separator, so the trailing one is removed here.
        Return result.TrimEnd(New Char() {";"c})
    End Function


End Class
End Namespace
