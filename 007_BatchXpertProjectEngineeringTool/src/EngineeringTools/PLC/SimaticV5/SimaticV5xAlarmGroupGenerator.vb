' Generates a .awl source text with alarm group definitions for one PLC by filling text templates
' with data from the batch configuration. ExecuteTask reads the unit-to-module assignments and
' builds one string in order: a document header, then for each unit a unit header, a body per
' module and a unit footer, and finally a document footer. That string is written to disk.
' Templates come from embedded resources or from the base template class. A token replacer fills
' them against a data object, which is the unit, a module wrapper or a version holder, and the row
' order from the query drives the unit grouping.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC.SimaticV5
Imports SeldaRio.BatchXpert.DataBase
Imports System.Data.SqlClient
Imports System.IO

Namespace EngineeringTools.PLC.SimaticV5
Public Class SimaticV5xAlarmGroupGenerator
    Inherits EngineeringToolTaskBase

    Public Property PLCNo As Integer


    Public Overrides Sub ExecuteTask()
        LogInfo("Loading Module data", "Initialize")
        ' Only modules whose unit and module both sit on this PLC are read. Sorting by UNIT_NO
        ' first is required, because the loop starts a new unit block whenever UNIT_NO changes, so
        ' unsorted rows would split one unit into several blocks.
        Dim SqlCmd_CM As String = "SELECT  [UNIT_PLC_NO]
                                              ,[UNIT_NO]
                                              ,[MOD_PLC_NO]
                                              ,[MOD_NO]
                                              ,[MOD_TYPE]
                                          FROM [BatchConfig].[dbo].[BC_UNIT_CM]
                                          where [UNIT_PLC_NO] = @PLCNo AND [MOD_PLC_NO] = @PLCNo
                                          Order by [UNIT_NO], [MOD_TYPE], [MOD_NO] Asc"
        Dim SqlCmd As New SqlCommand(SqlCmd_CM, BatchConfig.SQLConnection)
        SqlCmd.Parameters.Add("@PLCNo", SqlDbType.Int).Value = Me.PLCNo
        Dim da As New SqlDataAdapter(SqlCmd)
        Dim DT As New DataTable
        da.Fill(DT)

        ProgressTotal = DT.Rows.Count

        LogInfo("Loading Templates", "Initialize")
        Dim DocumentTemplate As New DocumentTemplate
        Dim UnitTemplate As New UnitTemplate
        ' Keys are the MOD_TYPE strings from the database; rows of any other type produce no body.
        Dim ModuleTemplates As New Dictionary(Of String, ModuleTemplate)
        'The list of the template files for every module type
        ModuleTemplates.Add("ACT", New ModuleTemplate(EnumControlModules.Act))
        ModuleTemplates.Add("AIN", New ModuleTemplate(EnumControlModules.AI))
        ModuleTemplates.Add("CNT", New ModuleTemplate(EnumControlModules.Cnt))
        ModuleTemplates.Add("DIN", New ModuleTemplate(EnumControlModules.DI))
        ModuleTemplates.Add("FC", New ModuleTemplate(EnumControlModules.FC))
        ModuleTemplates.Add("MAT", New ModuleTemplate(EnumControlModules.Mat))
        ModuleTemplates.Add("MSG", New ModuleTemplate(EnumControlModules.MSG))
        ModuleTemplates.Add("PID", New ModuleTemplate(EnumControlModules.PID))

        ' OutStream accumulates the whole file in memory by string concatenation.
        Dim OutStream As String = ProcessTemplate(DocumentTemplate.Header, New GenericHeraderInfo)
        Dim CurrentUnit As BatchConfiguration.Unit = Nothing
        For Each drControlModule As DataRow In DT.Rows
            ' A change of UNIT_NO against the previous row closes the open unit with its footer
            ' and opens the next one.
            If CurrentUnit Is Nothing OrElse drControlModule.Item("UNIT_NO") <> CurrentUnit.No Then
                If CurrentUnit IsNot Nothing Then
                    OutStream += ProcessTemplate(UnitTemplate.Footer, CurrentUnit)
                End If
                LogInfo("Processing unit " & drControlModule.Item("UNIT_NO"), "Processing")

                Try
                    ' Any failure to load the unit is wrapped so the user is pointed at the
                    ' configuration data; the original exception stays as InnerException.
                    CurrentUnit = BatchConfiguration.Unit.GetUnit(BatchConfig, drControlModule.Item("UNIT_NO"), Me.PLCNo)
                Catch ex As Exception
                    Throw New ApplicationException("The Unit to control module assignment seem to be inconsistent. " &
                                                   "Please check the Batch Configuration from the Batch Configuration and repair errors if they exist. ", ex)
                End Try

                OutStream += ProcessTemplate(UnitTemplate.Header, CurrentUnit)
            End If
            If ModuleTemplates.ContainsKey(drControlModule.Item("MOD_TYPE")) Then
                Dim CurrentModule As New ModuleWrapper(drControlModule)
                Dim CurrentTemplate = ModuleTemplates(drControlModule.Item("MOD_TYPE"))
                OutStream += ProcessTemplate(CurrentTemplate.Body, CurrentModule)
            End If
        Next
        ' The last unit is still open after the loop and needs its footer here. With no rows, only
        ' the document header and footer are written.
        If CurrentUnit IsNot Nothing Then OutStream += ProcessTemplate(UnitTemplate.Footer, CurrentUnit)
        OutStream += ProcessTemplate(DocumentTemplate.Footer, New GenericHeraderInfo)

        ' OutputPath is joined without a separator; PLCNo 2 gives "PLC2 AlarmGroups.awl".
        Dim FilePath As String = OutputPath & $"PLC{ PLCNo} AlarmGroups.awl"
        Dim FileIN As FileInfo = New FileInfo(FilePath)
        If Not FileIN.Directory.Exists Then
            FileIN.Directory.Create()
        End If
        ' Append is False, so an existing file is overwritten.
        FileIO.FileSystem.WriteAllText(FilePath, OutStream, False)
        LogInfo("Saved at: " & FilePath)
    End Sub

    ''' <summary>
    ''' Replaces the tokens in template with values taken from Data, using a new replacer for each
    ''' call.
    ''' </summary>
    Private Function ProcessTemplate(template As String, Data As Object) As String
        Dim Replacer As New EvalTokenReplacerCompatible
        Return Replacer.ReplaceToken(template, Data)
    End Function

    ''' <summary>
    ''' Holds the body template of one module type, loaded at construction; types without a case
    ''' throw ArgumentException.
    ''' </summary>
    Private Class ModuleTemplate
        Inherits SimaticV5xTemplateBase
        Public Property Body As String
        Public Property moduleType As EnumControlModules

        Public Sub Load()
            Select Case moduleType
                Case EnumControlModules.Act
                    Body = GetTemplateFile("AlGroup.Act.txt")
                Case EnumControlModules.AI
                    Body = GetTemplateFile("AlGroup.AIn.txt")
                Case EnumControlModules.DI
                    Body = GetTemplateFile("AlGroup.DIn.txt")
                Case EnumControlModules.PID
                    Body = GetTemplateFile("AlGroup.PID.txt")
                Case EnumControlModules.MSG
                    Body = GetTemplateFile("AlGroup.Msg.txt")
                Case EnumControlModules.Cnt
                    Body = GetTemplateFile("AlGroup.Cnt.txt")
                Case EnumControlModules.Switch
                    Body = GetTemplateFile("AlGroup.Switch.txt")
                Case EnumControlModules.Valx
                    Body = GetTemplateFile("AlGroup.Valx.txt")
                Case EnumControlModules.Ply
                    Body = GetTemplateFile("AlGroup.Polygon.txt")
                Case EnumControlModules.Mat
                    Body = GetTemplateFile("AlGroup.Mat.txt")
                Case EnumControlModules.FC
                    Body = GetTemplateFile("AlGroup.FC.txt")
                Case Else
                    Throw New ArgumentException("The control module type is not valid to be loaded as template: " & moduleType.ToString)
            End Select
        End Sub

        Public Sub New(moduleType As EnumControlModules)
            ' Sets the backing field before Load, because Load selects the file by this type.
            _moduleType = moduleType
            Load()
        End Sub
    End Class

    Private Class DocumentTemplate
        Public Property Header As String
        Public Property Footer As String
        Public Sub Load()
            Header = GetResourceFile("AlGroup.Header.txt")
            Footer = GetResourceFile("AlGroup.Footer.txt")
        End Sub
        Private Function GetResourceFile(FileName As String) As String
            Dim _assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

            ' Resource names are this class's namespace plus the file name, so the text files must
            ' be embedded under that namespace. An unknown name yields no stream, and the
            ' StreamReader constructor then throws.
            Dim ResourceName = Me.GetType().Namespace & "." & FileName
            Using Reader As New StreamReader(_assembly.GetManifestResourceStream(ResourceName))
                Return Reader.ReadToEnd()
            End Using
        End Function
        Public Sub New()
            Load()
        End Sub
    End Class

    Private Class UnitTemplate
        Public Property Header As String
        Public Property Footer As String
        Public Sub Load()
            Header = GetResourceFile("AlGroup.UnitHeader.txt")
            Footer = GetResourceFile("AlGroup.UnitFooter.txt")
        End Sub
        ''' <summary>
        ''' Same lookup as in DocumentTemplate, here reading the unit header and footer texts.
        ''' </summary>
        Private Function GetResourceFile(FileName As String) As String
            Dim _assembly As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

            Dim ResourceName = Me.GetType().Namespace & "." & FileName
            Using Reader As New StreamReader(_assembly.GetManifestResourceStream(ResourceName))
                Return Reader.ReadToEnd()
            End Using
        End Function
        Public Sub New()
            Load()
        End Sub
    End Class
    Private Class GenericHeraderInfo
        Public ReadOnly Property Version As String
            Get
                Return $"{My.Application.Info.Version.Major}.{My.Application.Info.Version.Minor}"
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Exposes MOD_NO and UNIT_NO of a query row as Integer properties so the module body templates
    ''' can reference them.
    ''' </summary>
    Private Class ModuleWrapper
        Public ReadOnly Property No As Integer
            Get
                Return _Data("MOD_NO")
            End Get
        End Property
        Public ReadOnly Property UnitNo As Integer
            Get
                Return _Data("UNIT_NO")
            End Get
        End Property

        Private _Data As DataRow

        Public Sub New(data As DataRow)
            _Data = data
        End Sub
    End Class
End Class
End Namespace
