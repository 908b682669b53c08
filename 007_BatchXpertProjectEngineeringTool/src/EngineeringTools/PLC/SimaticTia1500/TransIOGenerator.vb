' Generates PLC source files for one PLC's actuators, digital inputs, regulators and analog inputs
' by filling text templates with data from the batch configuration. ExecuteTask calls one
' generator per requested module type. Each generator loads a TransIOTemplate and renders its
' header. For every control module it then renders a separator when the exported count is a
' multiple of ten, and a body if the module has an IO address; the footer follows, and the text is
' written to an .awl file under OutputPath. Template tokens resolve against the control module and
' a wrapper that derives data-block addresses from the module number, so PLCNo and
' ModulesToGenerate must be set before ExecuteTask runs.
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC.SimaticTia1500
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
Imports SeldaRio.Eval

Namespace EngineeringTools.PLC.SimaticTia1500
    ''' <summary>
    ''' Task whose two public properties are the only state shared by the four generators; each
    ''' generator builds its own template, text and counters.
    ''' </summary>
    Class TransIOGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Types other than Act, DIn, PID and AIn are ignored by ExecuteTask; a duplicate entry
        ''' counts toward ProgressTotal but its file is generated only once.
        ''' </summary>
        Public ReadOnly Property ModulesToGenerate As New List(Of EnumControlModules)
        ''' <summary>
        ''' Selects which PLC's modules are read from BatchConfig and is embedded in every output
        ''' file name, e.g. 3 gives "PLC3 TransAct.awl".
        ''' </summary>
        Public Property PLCNo As Integer
        Private ReadOnly Property Settings As SimaticTIA1500TransIOSettings = ApplicationSettings.Instance.SimaticTia1500Settings.TransIOSettings

        Public Overrides Sub ExecuteTask()
            ' The total is the raw list count, so duplicates or unhandled types raise it without
            ' adding any work.
            ProgressTotal = ModulesToGenerate.Count

            ' The order is fixed as Act, DIn, PID, AIn whatever order the list holds; an exception
            ' in one generator leaves the later files unwritten.
            If ModulesToGenerate.Contains(EnumControlModules.Act) Then GenerateFunctionBlockAct()
            If ModulesToGenerate.Contains(EnumControlModules.DIn) Then GenerateFunctionBlockDIn()
            If ModulesToGenerate.Contains(EnumControlModules.PID) Then GenerateDataBlockPID()
            If ModulesToGenerate.Contains(EnumControlModules.AIn) Then GenerateFunctionBlockAIn()
        End Sub

        ''' <summary>
        ''' Renders one text file for all actuators of the PLC; besides the main IO address, each
        ''' actuator's two feedback addresses are trimmed into its Data dictionary for the template.
        ''' </summary>
        Private Sub GenerateFunctionBlockAct()
            LogInfo("Start Generating Acts")
            Dim StatisticIOWritten As Integer = 0
            Dim Template As New TransIOTemplate(EnumControlModules.Act)
            Template.Load()

            Dim RenderedTemplate As String
            ' The header is resolved only against GenericHeaderInfo, so its tokens can refer to
            ' the application version but to no module.
            RenderedTemplate = ProcessTemplate(Template.Header, New GenericHeaderInfo())

            Dim Acts = BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetActuators()
            Dim ExportCMCount = 0

            ' The separator is rendered whenever ExportCMCount is a multiple of ten at the start
            ' of an iteration. Only exported modules advance the count, so exports 1, 11, 21 and
            ' so on are each preceded by one, and a module skipped while the count sits at such a
            ' value also emits one.
            For Each cm In Acts
                'print separator
                If ExportCMCount Mod 10 = 0 Then RenderedTemplate = RenderedTemplate & ProcessTemplate(Template.Separator, New Object() {cm, New ActWrapper(cm)})

                ' Sanitize inputs
                cm.Data("IO_ADRESS") = SanitizeIOAddress(cm.IOAddress)
                ' The trimmed copies go into Data before the IO check, so even skipped modules get
                ' these keys; the check itself reads the untrimmed IOAddress property.
                cm.Data("FBA1_IO_ADRESS") = SanitizeIOAddress(cm.FBa1)
                cm.Data("FBA2_IO_ADRESS") = SanitizeIOAddress(cm.FBa2)

                ' Nothing and empty addresses are logged separately at debug level, and neither
                ' advances the export counters.
                If cm.IOAddress Is Nothing Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was NULL", cm.ModuleType.ToString())
                ElseIf String.IsNullOrEmpty(cm.IOAddress) Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was empty", cm.ModuleType.ToString())
                Else
                    RenderedTemplate = RenderedTemplate & ProcessTemplate(Template.Body, New Object() {cm, New ActWrapper(cm)})
                    StatisticIOWritten += 1
                    ExportCMCount += 1
                End If
            Next

            ' The footer gets no data object, so its tokens cannot resolve to module values.
            RenderedTemplate &= ProcessTemplate(Template.Footer, Nothing)

            'Write all to disk
            Dim file As String = OutputPath & $"PLC{PLCNo} TransAct.awl"
            ' OutputPath is concatenated directly with the file name, so it has to end with a
            ' directory separator for the file to land inside that folder.
            Dim fileInfo As New IO.FileInfo(file)
            ' Creating the missing folder first keeps WriteAllText from failing on a fresh output
            ' path.
            If (Not fileInfo.Directory.Exists()) Then fileInfo.Directory.Create()
            ' Append is False, so a file left by a previous run is overwritten.
            FileIO.FileSystem.WriteAllText(file, RenderedTemplate, False)

            ' The warning level marks any run where at least one module was left out; e.g. 12
            ' actuators with 10 exported logs "10 Modules exported, 2 Modules without IO omitted"
            ' as a warning.
            If Acts.Count() = StatisticIOWritten Then
                LogInfo($"{StatisticIOWritten} Modules exported, {Acts.Count() - StatisticIOWritten} Modules without IO omitted")
            Else
                LogWarning($"{StatisticIOWritten} Modules exported, {Acts.Count() - StatisticIOWritten} Modules without IO omitted")
            End If
            LogInfo("Saved at: " & file)
        End Sub

        ''' <summary>
        ''' Same flow as GenerateFunctionBlockAct, but for digital inputs: only IO_ADRESS is
        ''' sanitized, DInWrapper supplies the address and the output is TransDIn.awl.
        ''' </summary>
        Private Sub GenerateFunctionBlockDIn()
            LogInfo("Start Generating Digital Inputs")
            Dim StatisticIOWritten As Integer = 0
            Dim template As New TransIOTemplate(EnumControlModules.DIn)
            template.Load()

            Dim RenderedTemplate As String = ProcessTemplate(template.Header, New GenericHeaderInfo())

            Dim DIns = BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetDigitalInputs()
            Dim ExportCMCount = 0

            For Each cm In DIns
                'print separator
                If ExportCMCount Mod 10 = 0 Then RenderedTemplate = RenderedTemplate & ProcessTemplate(template.Separator, New Object() {cm, New DInWrapper(cm)})
                ' Sanitize inputs
                cm.Data("IO_ADRESS") = SanitizeIOAddress(cm.IOAddress)

                If cm.IOAddress Is Nothing Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was NULL", cm.ModuleType.ToString())
                ElseIf String.IsNullOrEmpty(cm.IOAddress) Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was empty", cm.ModuleType.ToString())
                Else
                    RenderedTemplate = RenderedTemplate & ProcessTemplate(template.Body, New Object() {cm, New DInWrapper(cm)})
                    StatisticIOWritten += 1
                    ExportCMCount += 1
                End If
            Next
            RenderedTemplate &= ProcessTemplate(template.Footer, Nothing)
            'Write all to disk
            Dim file As String = OutputPath & $"PLC{PLCNo} TransDIn.awl"
            ' Same folder creation and overwrite behaviour as the actuator file.
            Dim fileInfo As New IO.FileInfo(file)
            If (Not fileInfo.Directory.Exists()) Then fileInfo.Directory.Create()
            FileIO.FileSystem.WriteAllText(file, RenderedTemplate, False)

            If DIns.Count() = StatisticIOWritten Then
                LogInfo($"{StatisticIOWritten} Modules exported, {DIns.Count() - StatisticIOWritten} Modules without IO omitted")
            Else
                LogWarning($"{StatisticIOWritten} Modules exported, {DIns.Count() - StatisticIOWritten} Modules without IO omitted")
            End If
            LogInfo("Saved at: " & file)
        End Sub

        ''' <summary>
        ''' Analog inputs differ from the other generators by picking a body template per IO type
        ''' from Template.Other. The keys used here must match those TransIOTemplate.Load adds for
        ''' AIn, or the dictionary lookup throws.
        ''' </summary>
        Private Sub GenerateFunctionBlockAIn()
            LogInfo("Start Generating Analog Inputs")
            Dim StatisticIOWritten As Integer = 0
            Dim Template As New TransIOTemplate(EnumControlModules.AIn)
            Template.Load()

            Dim RenderedTemplate As String = ProcessTemplate(Template.Header, New GenericHeaderInfo())

            Dim aIns = BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetAnalogInputs()
            Dim ExportCMCount = 0

            For Each cm In aIns
                'print separator
                If ExportCMCount Mod 10 = 0 Then RenderedTemplate = RenderedTemplate & ProcessTemplate(Template.Separator, New Object() {cm, New AInWrapper(cm)})

                ' Sanitize inputs
                cm.Data("IO_ADRESS") = SanitizeIOAddress(cm.IOAddress)

                If cm.IOAddress Is Nothing Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was NULL", cm.ModuleType.ToString())
                ElseIf String.IsNullOrEmpty(cm.IOAddress) Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was empty", cm.ModuleType.ToString())
                Else
                    ' E.g. an IO_Hart module renders "Body.Hart"; any IO type not listed below
                    ' falls back to the plain Body template.
                    Select Case cm.IoType
                        Case EnumControlModuleIOType.Communication
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.Com"), New Object() {cm, New AInWrapper(cm)})
                        Case EnumControlModuleIOType.IO_ProfibusDP
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.DP"), New Object() {cm, New AInWrapper(cm)})
                        Case EnumControlModuleIOType.IO_Hart
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.Hart"), New Object() {cm, New AInWrapper(cm)})
                        Case EnumControlModuleIOType.S7Compatible
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.S7Compatible"), New Object() {cm, New AInWrapper(cm)})
                        Case EnumControlModuleIOType.FullRange
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.FullRange"), New Object() {cm, New AInWrapper(cm)})
                        Case EnumControlModuleIOType.S7PT100
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.PT100"), New Object() {cm, New AInWrapper(cm)})
                        ' NoCategory renders no body, yet the counters below still increase, so
                        ' such a module is included in the exported count.
                        Case EnumControlModuleIOType.NoCategory
                            ' do not write an export
                        Case Else
                            RenderedTemplate &= ProcessTemplate(Template.Body, New Object() {cm, New AInWrapper(cm)})
                    End Select
                    StatisticIOWritten += 1
                    ExportCMCount += 1
                End If
            Next

            RenderedTemplate &= ProcessTemplate(Template.Footer, Nothing)
            'Write all to disk
            Dim file As String = OutputPath & $"PLC{PLCNo} TransAIn.awl"
            ' Output goes to PLC{n} TransAIn.awl with the same folder and overwrite handling as
            ' the other generators.
            Dim fileInfo As New IO.FileInfo(file)
            If (Not fileInfo.Directory.Exists()) Then fileInfo.Directory.Create()
            FileIO.FileSystem.WriteAllText(file, RenderedTemplate, False)

            If aIns.Count() = StatisticIOWritten Then
                LogInfo($"{StatisticIOWritten} Modules exported, {aIns.Count() - StatisticIOWritten} Modules without IO omitted")
            Else
                LogWarning($"{StatisticIOWritten} Modules exported, {aIns.Count() - StatisticIOWritten} Modules without IO omitted")
            End If
            LogInfo("Saved at: " & file)
        End Sub

        ''' <summary>
        ''' Regulators use the same flow, with only S7Compatible and FullRange having their own body
        ''' templates. Every other IO type, NoCategory included, uses Body.
        ''' </summary>
        Private Sub GenerateDataBlockPID()
            LogInfo("Start Generating Regulators")
            Dim StatisticIOWritten As Integer = 0
            Dim Template As New TransIOTemplate(EnumControlModules.PID)
            Template.Load()

            Dim RenderedTemplate As String = ProcessTemplate(Template.Header, New GenericHeaderInfo())

            Dim Pids = BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetRegulators()
            Dim ExportCMCount = 0

            For Each cm In Pids
                'print separator
                If ExportCMCount Mod 10 = 0 Then RenderedTemplate = RenderedTemplate & ProcessTemplate(Template.Separator, New Object() {cm, New PIDWrapper(cm)})

                ' Sanitize inputs
                cm.Data("IO_ADRESS") = SanitizeIOAddress(cm.IOAddress)

                If cm.IOAddress Is Nothing Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was NULL", cm.ModuleType.ToString())
                ElseIf String.IsNullOrEmpty(cm.IOAddress) Then
                    LogDebug($"Control module {cm.No}:{cm.Symbol} skipped because IOAddress was empty", cm.ModuleType.ToString())
                Else
                    Select Case cm.IoType
                        Case EnumControlModuleIOType.S7Compatible
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.S7Compatible"), New Object() {cm, New PIDWrapper(cm)})
                        Case EnumControlModuleIOType.FullRange
                            RenderedTemplate &= ProcessTemplate(Template.Other("Body.FullRange"), New Object() {cm, New PIDWrapper(cm)})
                        Case Else
                            RenderedTemplate &= ProcessTemplate(Template.Body, New Object() {cm, New PIDWrapper(cm)})
                    End Select
                    StatisticIOWritten += 1
                    ExportCMCount += 1
                End If
            Next

            RenderedTemplate &= ProcessTemplate(Template.Footer, Nothing)
            'Write all to disk
            Dim file As String = OutputPath & $"PLC{PLCNo} TransPID.awl"
            ' Output goes to PLC{n} TransPID.awl.
            Dim fileInfo As New IO.FileInfo(file)
            If (Not fileInfo.Directory.Exists()) Then fileInfo.Directory.Create()
            FileIO.FileSystem.WriteAllText(file, RenderedTemplate, False)

            If Pids.Count() = StatisticIOWritten Then
                LogInfo($"{StatisticIOWritten} Modules exported, {Pids.Count() - StatisticIOWritten} Modules without IO omitted")
            Else
                LogWarning($"{StatisticIOWritten} Modules exported, {Pids.Count() - StatisticIOWritten} Modules without IO omitted")
            End If
            LogInfo("Saved at: " & file)
        End Sub

        ''' <summary>
        ''' Both overloads create a fresh replacer per call and differ only in passing a single data
        ''' object or an array of objects; the array form lets body and separator templates see the
        ''' module and its wrapper together.
        ''' </summary>
        Private Function ProcessTemplate(template As String, Data As Object) As String
            Dim replacer As New EvalTokenReplacerCompatible()
            Return replacer.ReplaceToken(template, Data)
        End Function

        Private Function ProcessTemplate(template As String, Objects() As Object) As String
            Dim replacer As New EvalTokenReplacerCompatible()
            Return replacer.ReplaceToken(template, Objects)
        End Function

        ''' <summary>
        ''' Returns Nothing for Nothing and otherwise the address without leading or trailing
        ''' whitespace, so " I1.0 " becomes "I1.0" and a blank address becomes an empty string.
        ''' </summary>
        Private Function SanitizeIOAddress(InAddress As String) As String
            Try
                If InAddress Is Nothing Then Return Nothing

                Return InAddress.Trim()
            Catch ex As Exception
                Return InAddress
            End Try
        End Function

        ''' <summary>
        ''' Holds the template texts for one module type; they stay Nothing until Load is called,
        ''' which every generator does right after construction.
        ''' </summary>
        Private Class TransIOTemplate
            Inherits SimaticTia1500TemplateBase

            Public Property Header As String
            Public Property Body As String
            Public Property Footer As String
            ''' <summary>
            ''' Extra body variants keyed by name, filled only for AIn and PID. Because Load uses
            ''' Add, calling Load twice on one instance throws on the duplicate keys.
            ''' </summary>
            Public Property Other As Dictionary(Of String, String) = New Dictionary(Of String, String)
            Public Property Separator As String
            Private ReadOnly _ModuleType As EnumControlModules

            Public Sub New(moduleType As EnumControlModules)
                _ModuleType = moduleType
            End Sub

            Sub Load()
                ' The separator file is shared by all module types and is read before the type
                ' check, so an unsupported type still reads it before the exception.
                Me.Separator = Me.GetTemplateFile("TransSeperator.txt")

                Select Case _ModuleType
                    Case EnumControlModules.Act
                        Header = GetTemplateFile("TransAct.Header.txt")
                        ' Actuators read the Body2 file as their body template.
                        Body = GetTemplateFile("TransAct.Body2.txt")
                        Footer = GetTemplateFile("TransAct.Footer.txt")
                    Case EnumControlModules.AIn
                        Header = GetTemplateFile("TransAIn.Header.txt")
                        Body = GetTemplateFile("TransAIn.Body.txt")
                        Footer = GetTemplateFile("TransAIn.Footer.txt")
                        Other.Add(
                            "Body.Com",
                            GetTemplateFile("TransAIn.Body.Com.txt"))
                        Other.Add(
                            "Body.DP",
                            GetTemplateFile("TransAIn.Body.DP.txt"))
                        Other.Add(
                            "Body.FullRange",
                            GetTemplateFile("TransAIn.Body.FullRange.txt"))
                        Other.Add(
                            "Body.Hart",
                            GetTemplateFile("TransAIn.Body.Hart.txt"))
                        Other.Add(
                            "Body.PT100",
                            GetTemplateFile("TransAIn.Body.PT100.txt"))
                        Other.Add(
                            "Body.S7Compatible",
                            GetTemplateFile("TransAIn.Body.S7Compatible.txt"))
                    Case EnumControlModules.DIn
                        Header = GetTemplateFile("TransDIn.Header.txt")
                        Body = GetTemplateFile("TransDIn.Body.txt")
                        Footer = GetTemplateFile("TransDIn.Footer.txt")
                    Case EnumControlModules.PID
                        Header = GetTemplateFile("TransPID.Header.txt")
                        Body = GetTemplateFile("TransPID.Body.txt")
                        Footer = GetTemplateFile("TransPID.Footer.txt")
                        Other.Add(
                            "Body.FullRange",
                            GetTemplateFile("TransPID.Body.FullRange.txt"))
                        Other.Add(
                            "Body.S7Compatible",
                            GetTemplateFile("TransPID.Body.S7Compatible.txt"))
                    ' Only the four types handled by the generators above are accepted.
                    Case Else
                        Throw New ArgumentException("The control module type is not valid to be loaded as data-block template")
                End Select
            End Sub
        End Class

        ''' <summary>
        ''' Data source for header templates, exposing the version of the running application.
        ''' </summary>
        Private Class GenericHeaderInfo
            Public ReadOnly Property Version As String
                Get
                    Return String.Format("{0}.{1}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Supplies absolute DB13 bit addresses for an actuator; each actuator occupies 40 bytes,
        ''' and BaseOffset is the first byte of its block.
        ''' </summary>
        Private Class ActWrapper
            Private _cm As Act
            Const Length = 40
            Const Offset = 40
            Private BaseOffset As Integer = 0
            Public Sub New(cm As Act)
                _cm = cm
                ' Since Offset equals Length, this is No times 40: actuator 1 starts at byte 40,
                ' actuator 3 at byte 120.
                BaseOffset = ((cm.No - 1) * Length) + Offset
            End Sub

            ReadOnly Property Fba1Address() As String
                Get
                    ' DBX addresses are byte.bit; for actuator 1 this yields "DB13.DBX40.3", and
                    ' Fba2Address gives bit 4 of the same byte.
                    Return $"DB13.DBX{BaseOffset + 0}.3"
                End Get
            End Property

            ReadOnly Property Fba2Address() As String
                Get
                    Return $"DB13.DBX{BaseOffset + 0}.4"
                End Get
            End Property

            ReadOnly Property Fba1ActiveAddress() As String
                Get
                    Return $"DB13.DBX{BaseOffset + 1}.5"
                End Get
            End Property

            ReadOnly Property Fba2ActiveAddress() As String
                Get
                    Return $"DB13.DBX{BaseOffset + 1}.6"
                End Get
            End Property

            ReadOnly Property OutAddress() As String
                Get
                    ' Actuator 2, with base 80, gives "DB13.DBX83.6".
                    Return $"DB13.DBX{BaseOffset + 3}.6"
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Digital inputs occupy 32 bytes each in DB18.
        ''' </summary>
        Private Class DInWrapper
            Private _cm As DIn
            Const Length = 32
            Const Offset = 32
            Private BaseOffset As Integer = 0
            Public Sub New(cm As DIn)
                _cm = cm
                ' Input 5 starts at 5 × 32 = 160, so SigAddress is "DB18.DBX160.4".
                BaseOffset = ((cm.No - 1) * Length) + Offset
            End Sub

            ReadOnly Property SigAddress() As String
                Get
                    Return $"DB18.DBX{BaseOffset + 0}.4"
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Analog inputs occupy 92 bytes each in DB23.
        ''' </summary>
        Private Class AInWrapper
            Private _cm As AIn
            Const Length = 92
            Const Offset = 92
            Private BaseOffset As Integer = 0
            Public Sub New(cm As AIn)
                _cm = cm
                ' Input 1 starts at byte 92, input 2 at byte 184.
                BaseOffset = ((cm.No - 1) * Length) + Offset
            End Sub

            ReadOnly Property PValAddress() As String
                Get
                    ' DBD addresses a double word; for input 1 this is byte 92 + 84, giving
                    ' "DB23.DBD176", while NpaAddress is bit 3 of the block's first byte,
                    ' "DB23.DBX92.3".
                    Return $"DB23.DBD{BaseOffset + 84}"
                End Get
            End Property

            ReadOnly Property NpaAddress() As String
                Get
                    Return $"DB23.DBX{BaseOffset}.3"
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Regulators occupy 160 bytes each in DB33, and all three properties return double-word
        ''' addresses.
        ''' </summary>
        Private Class PIDWrapper
            Private _cm As PID
            Const Length = 160
            Const Offset = 160
            Private BaseOffset As Integer = 0
            Public Sub New(cm As PID)
                _cm = cm
                ' Regulator 2 starts at byte 320.
                BaseOffset = ((cm.No - 1) * Length) + Offset
            End Sub

            ReadOnly Property OValAddress() As String
                Get
                    ' Offsets 4, 16 and 20 within the block give DB33.DBD324, DBD336 and DBD340
                    ' for regulator 2 from OValAddress, SPAddress and PValAddress.
                    Return $"DB33.DBD{BaseOffset + 4}"
                End Get
            End Property

            ReadOnly Property SPAddress() As String
                Get
                    Return $"DB33.DBD{BaseOffset + 16}"
                End Get
            End Property

            ReadOnly Property PValAddress() As String
                Get
                    Return $"DB33.DBD{BaseOffset + 20}"
                End Get
            End Property
        End Class

    End Class

End Namespace
