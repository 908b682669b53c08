' Generates one alarm-group source file for a single PLC from its unit-to-control-module
' assignments in the configuration database. ExecuteTask walks the rows ordered by unit. It emits
' a document header, then for each unit a unit header, one body per supported module row and a
' unit footer, and finally the document footer. Every fragment is filled by ProcessTemplate from
' the object passed with it: header info, a Unit, or a ModuleWrapper around the row. The assembled
' text overwrites PLC{n} AlarmGroups.awl under OutputPath.
Imports System.IO
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration


Namespace EngineeringTools.PLC.SimaticTia1500
Public Class SimaticTIA1500AlarmGroupGenerator
    Inherits EngineeringToolTaskBase

#Region "Inner Types"

    ''' <summary>
    ''' Holds the body text for one control-module type, loaded once in the constructor so
    ''' ExecuteTask can reuse it for every row of that type.
    ''' </summary>
    Private Class ModuleTemplate
        Inherits SimaticTia1500TemplateBase

        Public Property Body As String
        Public Property moduleType As EnumControlModules


        Public Sub New(moduleType As EnumControlModules)
            _moduleType = moduleType
            Load()
        End Sub

        Public Sub Load()
            Select Case moduleType
                Case EnumControlModules.Actuator
                    Body = GetTemplateFile("AlGroup.Act.txt")
                Case EnumControlModules.AnalogIn
                    Body = GetTemplateFile("AlGroup.AIn.txt")
                Case EnumControlModules.DigitalIn
                    Body = GetTemplateFile("AlGroup.DIn.txt")
                Case EnumControlModules.Pid
                    Body = GetTemplateFile("AlGroup.PID.txt")
                Case EnumControlModules.Message
                    Body = GetTemplateFile("AlGroup.Msg.txt")
                Case EnumControlModules.MixProofDevice
                    Body = GetTemplateFile("AlGroup.Cnt.txt")
                Case EnumControlModules.Switch
                    Body = GetTemplateFile("AlGroup.Switch.txt")
                Case EnumControlModules.Valx
                    Body = GetTemplateFile("AlGroup.Valx.txt")
                Case EnumControlModules.Polygone
                    Body = GetTemplateFile("AlGroup.Polygon.txt")
                Case EnumControlModules.Material
                    Body = GetTemplateFile("AlGroup.Mat.txt")
                Case EnumControlModules.FC
                    Body = GetTemplateFile("AlGroup.FC.txt")
                Case Else
                    ' Types without an alarm-group template fail here while the template is being
                    ' constructed, before any output is written.
                    Throw New ArgumentException($"The control module type is not valid to be loaded as template: {moduleType.ToString}")
            End Select
        End Sub

    End Class

    Private Class DocumentTemplate
        Public Property Header As String
        Public Property Footer As String

        Public Sub New()
            Load()
        End Sub

        Public Sub Load()
            Header = GetResourceFile("AlGroup.Header.txt")
            Footer = GetResourceFile("AlGroup.Footer.txt")
        End Sub

        Private Function GetResourceFile(FileName As String) As String
            Dim assembly = System.Reflection.Assembly.GetExecutingAssembly
            ' The resource name is this nested class's namespace plus the file name, so the text
            ' files must be embedded under that namespace; a missing resource gives Nothing and
            ' the StreamReader constructor then throws.
            Dim resourceName As String = Me.GetType().Namespace & "." & FileName
            Using reader As New StreamReader(assembly.GetManifestResourceStream(resourceName))
                Return reader.ReadToEnd()
            End Using
        End Function
    End Class

    Private Class UnitTemplate
        Public Property Header As String
        Public Property Footer As String


        Public Sub New()
            Load()
        End Sub
        Public Sub Load()
            Header = GetResourceFile("AlGroup.UnitHeader.txt")
            Footer = GetResourceFile("AlGroup.UnitFooter.txt")
        End Sub

        Private Function GetResourceFile(FileName As String) As String
            Dim assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim resourceName As String = Me.GetType().Namespace & "." & FileName
            Using reader As New StreamReader(assembly.GetManifestResourceStream(resourceName))
                Return reader.ReadToEnd()
            End Using
        End Function

    End Class

    Private Class GenericHeraderInfo
        Public ReadOnly Property Version As String
            Get
                Return $"{My.Application.Info.Version.Major}.{My.Application.Info.Version.Minor}"
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Exposes the row's MOD_NO and UNIT_NO columns as properties so module body templates can read
    ''' them; a DBNull in either column makes the cast throw.
    ''' </summary>
    Private Class ModuleWrapper
        Private _Data As DataRow
        Public ReadOnly Property No As Integer
            Get
                Return CInt(_Data("MOD_NO"))
            End Get
        End Property

        Public ReadOnly Property UnitNo As Integer
            Get
                Return CInt(_Data("UNIT_NO"))
            End Get
        End Property

        Public Sub New(data As DataRow)
            _Data = data
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' The PLC Number to grenerate the alarm Groups for.
    ''' </summary>
    ''' <returns></returns>
    Public Property PLCNo As Integer


    Public Overrides Sub ExecuteTask()

        LogInfo("Loading Module data", "Initialize")

        'Step 1 - Get Modules

        Dim sql = "SELECT  [UNIT_PLC_NO]
                                              ,[UNIT_NO]
                                              ,[MOD_PLC_NO]
                                              ,[MOD_NO]
                                              ,[MOD_TYPE]
                                          FROM [BatchConfig].[dbo].[BC_UNIT_CM]
                                          where [UNIT_PLC_NO] = @PLCNo AND [MOD_PLC_NO] = @PLCNo
                                          Order by [UNIT_NO], [MOD_TYPE], [MOD_NO] Asc"

        Dim cmd As New SqlClient.SqlCommand(sql, BatchConfig.SQLConnection)
        ' The same parameter filters both the unit's PLC and the module's PLC, so rows whose unit
        ' and module sit on different PLCs are left out.
        cmd.Parameters.Add("@PLCNo", SqlDbType.Int).Value = PLCNo
        Dim da As New SqlClient.SqlDataAdapter(cmd)
        Dim dt As New DataTable
        da.Fill(dt)
        ProgressTotal = dt.Rows.Count

        LogInfo("Loading Templates", "Initialize")

        'Step 2 - Load Document container templates
        Dim DocTemplate As New DocumentTemplate
        Dim UnitTemplate As New UnitTemplate

        ' Keys are the MOD_TYPE codes stored in the database; rows whose code has no entry here
        ' produce no output.
        Dim ControlModuleTemplates As New Dictionary(Of String, ModuleTemplate)
        ControlModuleTemplates.Add("ACT", New ModuleTemplate(EnumControlModules.Actuator))
        ControlModuleTemplates.Add("AIN", New ModuleTemplate(EnumControlModules.AnalogIn))
        ControlModuleTemplates.Add("CNT", New ModuleTemplate(EnumControlModules.MixProofDevice))
        ControlModuleTemplates.Add("DIN", New ModuleTemplate(EnumControlModules.DigitalIn))
        ControlModuleTemplates.Add("FC", New ModuleTemplate(EnumControlModules.FC))
        ControlModuleTemplates.Add("MAT", New ModuleTemplate(EnumControlModules.Material))
        ControlModuleTemplates.Add("MSG", New ModuleTemplate(EnumControlModules.Message))
        ControlModuleTemplates.Add("PID", New ModuleTemplate(EnumControlModules.Pid))


        'Step 3 Extract Data

        Dim OutString As String = ProcessTemplate(DocTemplate.Header, New GenericHeraderInfo)

        Dim currentUnit As SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit = Nothing

        For Each Row As DataRow In dt.Rows

            ' Relies on the ORDER BY UNIT_NO: rows of one unit are contiguous, so a change in
            ' UNIT_NO closes the previous unit with its footer and opens the next with its header,
            ' each exactly once.
            If currentUnit Is Nothing OrElse Row("UNIT_NO") <> currentUnit.No Then
                'Process Unit footer
                If Not currentUnit Is Nothing Then
                    OutString &= ProcessTemplate(UnitTemplate.Footer, currentUnit)
                End If
                LogInfo("Processing unit " & Row("UNIT_NO"), "Processing")
                Try
                    ' Loads the full Unit object so its members can fill the unit header and
                    ' footer tokens.
                    currentUnit = SeldaRio.BatchXpert.DataBase.BatchConfiguration.Unit.GetUnit(BatchConfig, CInt(Row("UNIT_NO")), PLCNo)
                Catch ex As Exception
                    Throw New ApplicationException("The Unit to control module assignment seem to be inconsistent. Please check the Batch Configuration from the Batch Configuration and repair errors if they exist. ", ex)
                End Try
                'Process Unit Header
                OutString &= ProcessTemplate(UnitTemplate.Header, currentUnit)
            End If

            If ControlModuleTemplates.ContainsKey(CStr(Row("MOD_TYPE"))) Then

                Dim Wrapper As New ModuleWrapper(Row)
                Dim Template = ControlModuleTemplates(CStr(Row("MOD_TYPE")))
                OutString &= ProcessTemplate(Template.Body, Wrapper)
            End If
        Next

        ' Closes the last unit; skipped when the query returned no rows, leaving only the document
        ' header and footer.
        If currentUnit IsNot Nothing Then OutString &= ProcessTemplate(UnitTemplate.Footer, currentUnit)
        OutString &= ProcessTemplate(DocTemplate.Footer, New GenericHeraderInfo)

        ' OutputPath is concatenated directly, so it must end with a path separator; PLCNo 3 gives
        ' "PLC3 AlarmGroups.awl".
        Dim FileName = OutputPath & $"PLC{PLCNo} AlarmGroups.awl"

        Dim info As New FileInfo(FileName)

        ' Creates a missing output folder so the write below has a directory to write into.
        If Not info.Directory.Exists Then
            info.Directory.Create()
        End If

        ' Append is False, so an existing file is overwritten.
        FileIO.FileSystem.WriteAllText(FileName, OutString, False)
        LogInfo($"Saved at: {FileName}")
    End Sub

    ''' <summary>
    ''' Creates a fresh replacer per call and fills the template's tokens from the given data
    ''' object.
    ''' </summary>
    Private Function ProcessTemplate(template As String, Data As Object) As String
        Dim replacer As New EvalTokenReplacerCompatible

        Return replacer.ReplaceToken(template, Data)
    End Function

End Class

End Namespace
