' Builds one text file per selected control-module kind for one PLC, each made of a header, one
' body entry per slot number from 0 to the configured amount, and a footer. ExecuteTask runs the
' selected generators in a fixed order and checks ShouldAbort between them. Each generator loads
' its three template parts through DataBlockTemplate and fetches that PLC's modules of the kind.
' It then walks the slot numbers with a pointer into the module list: a slot whose number matches
' the next module is rendered from that module, and any other slot from a DummyModule placeholder.
' The result is written under OutputPath, creating the folder when it is missing.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules

Namespace EngineeringTools.PLC.SimaticTia1500
Public Class SimaticTIA1500DataBlockGenerator
    Inherits EngineeringToolTaskBase

    ''' <summary>
    ''' The initializer runs once, when the generator is constructed, so every generator method
    ''' reads the data-block settings object taken at that point.
    ''' </summary>
    Private ReadOnly Property Settings As SimaticTIA1500DataBlockSettings = ApplicationSettings.Instance.SimaticTia1500Settings.DataBlockSettings
    ''' <summary>
    ''' Only membership matters: ExecuteTask calls Contains on this list, so the order and any
    ''' duplicates here have no effect on what is generated or in which order.
    ''' </summary>
    Public ReadOnly Property ModulesToGenerate As New List(Of SeldaRio.BatchXpert.DataBase.EnumControlModules)
    ''' <summary>
    ''' Selects the PLC passed to PLC.GetPLC in every generator and is also embedded in each output
    ''' file name, e.g. 2 gives "PLC2 ACT.awl".
    ''' </summary>
    Public Property PLCNo As Integer

    ''' <summary>
    ''' Holds the header, body and footer text for one module kind; the three parts stay Nothing
    ''' until Load has been called.
    ''' </summary>
    Private Class DataBlockTemplate
        Inherits SimaticTia1500TemplateBase

        Public Property Header As String
        Public Property Body As String
        Public Property Footer As String
        Public ReadOnly Property ModuleType As SeldaRio.BatchXpert.DataBase.EnumControlModules


        ''' <summary>
        ''' Writes the backing field directly because ModuleType is read-only; the value chosen here
        ''' decides which files Load reads.
        ''' </summary>
        Public Sub New(moduleType As SeldaRio.BatchXpert.DataBase.EnumControlModules)
            Me._ModuleType = moduleType
        End Sub

        ''' <summary>
        ''' Maps the module kind to three template names that share a prefix and end in .Header.txt,
        ''' .Body.txt and .Footer.txt, then reads each one through GetTemplateFile.
        ''' </summary>
        Public Sub Load()

            Select Case ModuleType

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.Act
                    Header = GetTemplateFile("Act.Header.txt")
                    Body = GetTemplateFile("Act.Body.txt")
                    Footer = GetTemplateFile("Act.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.AIn
                    Header = GetTemplateFile("AIn.Header.txt")
                    Body = GetTemplateFile("AIn.Body.txt")
                    Footer = GetTemplateFile("AIn.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.DIn
                    Header = GetTemplateFile("DIn.Header.txt")
                    Body = GetTemplateFile("DIn.Body.txt")
                    Footer = GetTemplateFile("DIn.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.PID
                    Header = GetTemplateFile("PID.Header.txt")
                    Body = GetTemplateFile("PID.Body.txt")
                    Footer = GetTemplateFile("PID.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.Msg
                    Header = GetTemplateFile("Msg.Header.txt")
                    Body = GetTemplateFile("Msg.Body.txt")
                    Footer = GetTemplateFile("Msg.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.Cnt
                    Header = GetTemplateFile("Cnt.Header.txt")
                    Body = GetTemplateFile("Cnt.Body.txt")
                    Footer = GetTemplateFile("Cnt.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.Switch
                    Header = GetTemplateFile("Switch.Header.txt")
                    Body = GetTemplateFile("Switch.Body.txt")
                    Footer = GetTemplateFile("Switch.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.Valx
                    Header = GetTemplateFile("Valx.Header.txt")
                    Body = GetTemplateFile("Valx.Body.txt")
                    Footer = GetTemplateFile("Valx.Footer.txt")

                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.Polygon
                    Header = GetTemplateFile("Polygon.Header.txt")
                    Body = GetTemplateFile("Polygon.Body.txt")
                    Footer = GetTemplateFile("Polygon.Footer.txt")

                ' The prefix for material modules is "Mat", not the enum name, so the template
                ' files must be named Mat.*.txt.
                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.MM
                    Header = GetTemplateFile("Mat.Header.txt")
                    Body = GetTemplateFile("Mat.Body.txt")
                    Footer = GetTemplateFile("Mat.Footer.txt")

                ' Frequency converters likewise use the "FConv" prefix rather than the enum name.
                Case SeldaRio.BatchXpert.DataBase.EnumControlModules.FC
                    Header = GetTemplateFile("FConv.Header.txt")
                    Body = GetTemplateFile("FConv.Body.txt")
                    Footer = GetTemplateFile("FConv.Footer.txt")

                ' Any kind without a case here, including one added to the enum later, fails at
                ' Load before the generator writes anything for it.
                Case Else
                    Throw New ArgumentException("The control module type is not valid to be loaded as data-block template")

            End Select

        End Sub
    End Class
    ''' <summary>
    ''' Data object for header templates; it exposes the running application's version for use in
    ''' the generated file.
    ''' </summary>
    Private Class GenericHeraderInfo
        Public ReadOnly Property Version As String
            Get
                Return My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Extra data handed to body templates next to a real module, offering the module's code and
    ''' its short-name-plus-number form in an order set by the symbolic-name setting.
    ''' </summary>
    Private Class ControlModuleExtensionProperties
        Dim _cm As DatabaseControlModuleBase
        Dim _GenerateSymbolicNames As Boolean

        Public Sub New(cm As DatabaseControlModuleBase, GenerateSymbolicNames As Boolean)
            _cm = cm
            _GenerateSymbolicNames = GenerateSymbolicNames
        End Sub
        ''' <summary>
        ''' With symbolic names on this returns the CODE entry (already sanitized by the caller),
        ''' otherwise the short module name followed by No.
        ''' </summary>
        ReadOnly Property SymbolOrNo As String
            Get
                If _GenerateSymbolicNames Then
                    Return _cm.Data("CODE")
                Else
                    Return SeldaRio.BatchXpert.DataBase.ControlModuleNameConverter.GetShortModuleNameOf(_cm.ModuleType) & _cm.No
                End If
            End Get
        End Property
        ''' <summary>
        ''' The mirror of SymbolOrNo: it returns the short-name-plus-number form when symbolic names
        ''' are on and CODE when they are off, so a template can always reach both forms.
        ''' </summary>
        ReadOnly Property NoOrSymbol As String
            Get
                If Not _GenerateSymbolicNames Then
                    Return _cm.Data("CODE")
                Else
                    Return SeldaRio.BatchXpert.DataBase.ControlModuleNameConverter.GetShortModuleNameOf(_cm.ModuleType) & _cm.No
                End If
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Placeholder rendered for slot numbers that have no configured module, so the body template
    ''' still produces an entry for every slot; it offers the same member names templates may read
    ''' from real modules.
    ''' </summary>
    Private Class DummyModule
        Private _Number As Integer = 1
        Private _Moduletype As SeldaRio.BatchXpert.DataBase.EnumControlModules

        Public ReadOnly Property Symbol() As String
            Get
                Return SeldaRio.BatchXpert.DataBase.ControlModuleNameConverter.GetShortModuleNameOf(_Moduletype) & _Number
            End Get
        End Property

        ''' <summary>
        ''' The Integer is converted to String implicitly on return.
        ''' </summary>
        Public ReadOnly Property No() As String
            Get
                Return _Number
            End Get
        End Property

        ''' <summary>
        ''' Unlike ControlModuleExtensionProperties, both SymbolOrNo and NoOrSymbol here return the
        ''' short-name-plus-number form, whatever the symbolic-name setting is.
        ''' </summary>
        Public ReadOnly Property SymbolOrNo As String
            Get
                Return SeldaRio.BatchXpert.DataBase.ControlModuleNameConverter.GetShortModuleNameOf(_Moduletype) & _Number
            End Get
        End Property

        Public ReadOnly Property NoOrSymbol As String
            Get
                Return SeldaRio.BatchXpert.DataBase.ControlModuleNameConverter.GetShortModuleNameOf(_Moduletype) & _Number
            End Get
        End Property

        ''' <summary>
        ''' Every placeholder slot is described with this fixed text.
        ''' </summary>
        Public ReadOnly Property Description As String
            Get
                Return "Spare"
            End Get
        End Property

        ''' <summary>
        ''' The number passed in replaces the field's default of 1, so a placeholder carries the
        ''' slot index it fills.
        ''' </summary>
        Sub New(ByVal moduleType As SeldaRio.BatchXpert.DataBase.EnumControlModules, ByVal moduleNumber As Integer)
            _Moduletype = moduleType
            _Number = moduleNumber
        End Sub
    End Class

    ''' <summary>
    ''' Allows cancellation to be requested; it is honoured only through ShouldAbort, which
    ''' ExecuteTask checks between module kinds and not inside a generator's loop.
    ''' </summary>
    Sub New()
        WorkerSupportsCancellation = True
    End Sub

    Public Overrides Sub ExecuteTask()

        ' Sums the configured amounts of all eleven kinds, whether or not each kind is in
        ' ModulesToGenerate.
        ProgressTotal = Settings.AmountActInDB + Settings.AmountAInInDB + Settings.AmountDInInDB + Settings.AmountPIDInDB + Settings.AmountCntInDB + Settings.AmountMsgInDB + Settings.AmountPolygonInDB + Settings.AmountSwitchInDB + Settings.AmountValxInDB + Settings.AmountMaterialInDB + Settings.AmountFCInDB
        ' The generation order is fixed here as Act, DIn, PID, AIn, Cnt, Msg, Switch, Valx,
        ' Polygon, MM, FC; after each step ShouldAbort is checked, and once it returns true every
        ' later kind is skipped while files already written remain.
        If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Act) Then GenerateDataBlockAct()
        If Not ShouldAbort() Then
            If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.DIn) Then GenerateDataBlockDIn()
            If Not ShouldAbort() Then
                If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.PID) Then GenerateDataBlockPID()
                If Not ShouldAbort() Then
                    If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.AIn) Then GenerateDataBlockAIn()
                    If Not ShouldAbort() Then
                        If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Cnt) Then GenerateDataBlockCnt()
                        If Not ShouldAbort() Then
                            If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Msg) Then GenerateDataBlockMsg()
                            If Not ShouldAbort() Then
                                If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Switch) Then GenerateDataBlockSwitch()
                                If Not ShouldAbort() Then
                                    If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Valx) Then GenerateDataBlockValx()
                                    If Not ShouldAbort() Then
                                        If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.Polygon) Then GenerateDataBlockPolygon()
                                        If Not ShouldAbort() Then
                                            If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.MM) Then GenerateDataBlockMaterial()
                                            If Not ShouldAbort() Then
                                                If ModulesToGenerate.Contains(SeldaRio.BatchXpert.DataBase.EnumControlModules.FC) Then GenerateDataBlockFConv()
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Writes the actuator data block; the other generators below repeat this structure and differ
    ''' only in module kind, list getter, amount setting and file name.
    ''' </summary>
    Private Sub GenerateDataBlockAct()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim SortedAct As List(Of Act)
        Dim form As String

        LogInfo("Start Generating Acts")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.Act)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        ' The merge below relies on this list being in ascending No order.
        SortedAct = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetActuators()

        ' Index of the next configured module still waiting for its slot.
        Dim PointerActInSorted = 0
        ' The bounds are inclusive, so an amount of 4 renders five entries, slots 0 to 4.
        For i = 0 To Settings.AmountActInDB
            Progress += 1

            ' Example with amount 4 and modules numbered 1 and 3: slot 0 is a placeholder, slot 1
            ' is module 1, slot 2 a placeholder, slot 3 module 3, slot 4 a placeholder. A module
            ' whose No is above the amount is never emitted. A module whose No is below the
            ' current slot (a duplicate or out of order) never matches, so it and every module
            ' after it in the list are left out and their slots become placeholders.
            If SortedAct.Count > PointerActInSorted AndAlso SortedAct(PointerActInSorted).No = i Then
                With SortedAct(PointerActInSorted)
                    ' The sanitized code is stored back into the module's Data entry before
                    ' rendering, so the body template and ControlModuleExtensionProperties both
                    ' read the sanitized value.
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, SortedAct(PointerActInSorted))
                End With
                PointerActInSorted += 1
            Else
                ' The placeholder gets the slot index as its number, keeping the entry count equal
                ' to the slot count.
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.Act, i))
            End If

        Next

        ' The footer is rendered with no data object.
        sb &= ProcessTemplate(Template.Footer, Nothing)

        ' The file name is appended to OutputPath by plain string concatenation, so OutputPath
        ' needs a trailing separator for the file to land inside that folder.
        form = OutputPath & $"PLC{PLCNo} ACT.awl"

        ' FileInfo is used only to reach the target directory; Create also builds any missing
        ' parent folders.
        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        ' The append flag is False, so an existing file of the same name is overwritten.
        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)

    End Sub

    ''' <summary>
    ''' Digital-input block, built the same way as the actuator block from GetDigitalInputs,
    ''' AmountDInInDB and the "DIn" templates.
    ''' </summary>
    Private Sub GenerateDataBlockDIn()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As System.Collections.Generic.List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.DIn)
        Dim form As String
        LogInfo("Start Generating DIns")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.DIn)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetDigitalInputs()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountDInInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.DIn, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} DIn.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)

    End Sub

    ''' <summary>
    ''' PID block, built from GetRegulators and AmountPIDInDB and written as "PLC{n} PID.awl".
    ''' </summary>
    Private Sub GenerateDataBlockPID()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of PID)
        Dim form As String

        LogInfo("Start Generating PIDs")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.PID)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetRegulators()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountPIDInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.PID, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} PID.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Analog-input block, built from GetAnalogInputs and AmountAInInDB and written as "PLC{n}
    ''' AIn.awl".
    ''' </summary>
    Private Sub GenerateDataBlockAIn()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of AIn)
        Dim form As String

        LogInfo("Start Generating AIns")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.AIn)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetAnalogInputs()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountAInInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.AIn, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} AIn.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Counter block, built from GetCounters and AmountCntInDB and written as "PLC{n} CNT.awl".
    ''' </summary>
    Private Sub GenerateDataBlockCnt()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of Counter)
        Dim form As String

        LogInfo("Start Generating Counters")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.Cnt)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetCounters()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountCntInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.Cnt, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} CNT.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Message block, built from GetMessages and AmountMsgInDB and written as "PLC{n} MSG.awl".
    ''' </summary>
    Private Sub GenerateDataBlockMsg()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of Msg)
        Dim form As String

        LogInfo("Start Generating Messages")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.Msg)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetMessages()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountMsgInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.Msg, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} MSG.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)

    End Sub

    ''' <summary>
    ''' Switch block, built from GetSwitches and AmountSwitchInDB and written as "PLC{n}
    ''' Switch.awl".
    ''' </summary>
    Private Sub GenerateDataBlockSwitch()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules.Switch)
        Dim form As String

        LogInfo("Start Generating Switches")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.Switch)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetSwitches()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountSwitchInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.Switch, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} Switch.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Block for the Valx kind, built from GetValues and AmountValxInDB and written as "PLC{n}
    ''' ValX.awl".
    ''' </summary>
    Private Sub GenerateDataBlockValx()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of Value)
        Dim form As String

        LogInfo("Start Generating Special Values")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.Valx)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetValues()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountValxInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.Valx, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} ValX.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)

    End Sub

    ''' <summary>
    ''' Polygon-table block, built from GetPolygonTables and AmountPolygonInDB and written as
    ''' "PLC{n} Polygon.awl".
    ''' </summary>
    Private Sub GenerateDataBlockPolygon()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of PolygonTable)
        Dim form As String

        LogInfo("Start Generating Polygon Tables")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.Polygon)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetPolygonTables()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountPolygonInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.Polygon, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} Polygon.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Material-module block, using the "Mat" templates, GetMaterialModules and AmountMaterialInDB,
    ''' written as "PLC{n} Material.awl".
    ''' </summary>
    Private Sub GenerateDataBlockMaterial()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of MM)
        Dim form As String

        LogInfo("Start Generating Material Modules")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.MM)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetMaterialModules()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountMaterialInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.MM, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} Material.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Frequency-converter block, using the "FConv" templates, GetFrequencyConverters and
    ''' AmountFCInDB, written as "PLC{n} FConv.awl"; it is the last kind ExecuteTask runs.
    ''' </summary>
    Private Sub GenerateDataBlockFConv()
        Dim Template As DataBlockTemplate
        Dim sb As String
        Dim Sortedmodules As List(Of FC)
        Dim form As String

        LogInfo("Start Generating Frequency Converter Modules")

        Template = New DataBlockTemplate(SeldaRio.BatchXpert.DataBase.EnumControlModules.FC)
        Template.Load()

        sb = ProcessTemplate(Template.Header, New GenericHeraderInfo())

        Sortedmodules = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetFrequencyConverters()

        Dim PointerInSorted = 0
        For i = 0 To Settings.AmountFCInDB
            Progress += 1

            If Sortedmodules.Count > PointerInSorted AndAlso Sortedmodules(PointerInSorted).No = i Then
                With Sortedmodules(PointerInSorted)
                    .Data("CODE") = SanitizeSymbolicName(.Data("CODE"))
                    sb &= ProcessCMBodyTemplate(Template.Body, Sortedmodules(PointerInSorted))
                End With
                PointerInSorted += 1
            Else
                sb &= ProcessTemplate(Template.Body, New DummyModule(SeldaRio.BatchXpert.DataBase.EnumControlModules.FC, i))
            End If

        Next

        sb &= ProcessTemplate(Template.Footer, Nothing)

        form = OutputPath & $"PLC{PLCNo} FConv.awl"

        Dim dir = New IO.FileInfo(form)
        If Not dir.Directory.Exists Then dir.Directory.Create()

        FileIO.FileSystem.WriteAllText(form, sb, False)

        LogInfo("Saved at: " + form)
    End Sub

    ''' <summary>
    ''' Turns a module code into a symbol name by trimming it, replacing each listed character with
    ''' the configured replacement, collapsing doubled underscores and dropping trailing
    ''' underscores. With "_" as the replacement, " Pump-1 (A) " becomes "Pump_1__A_" after the
    ''' replacements, "Pump_1_A_" after the collapse and "Pump_1_A" at the end.
    ''' </summary>
    Private Function SanitizeSymbolicName(symbol As String) As String
        Dim replacementStrings As Char() = {".", ":", "\", "/", "-", Chr(34), "'", "!", "#", "$", "%", "&", "(", ")", "=", "?", "|", " "}
        ' symbol must not be Nothing, since Trim is called on it; surrounding spaces are removed
        ' here before spaces become replacement characters.
        Dim sanitizedName As String = symbol.Trim()

        For Each c As Char In replacementStrings
            sanitizedName = sanitizedName.Replace(c, Settings.InvalidSymbolicCharReplacement)
        Next

        ' A single non-overlapping pass, so "___" becomes "__" and "____" becomes "__"; it acts on
        ' underscores whatever the replacement setting is.
        sanitizedName = sanitizedName.Replace("__", "_")

        ' Only trailing underscores are removed; a leading one stays.
        Return sanitizedName.TrimEnd("_")
    End Function

    ''' <summary>
    ''' Creates a new replacer for every call and fills the template's tokens from the given object,
    ''' which is Nothing for footers.
    ''' </summary>
    Private Function ProcessTemplate(template As String, Data As Object) As String

        Dim Replacer = New EvalTokenReplacerCompatible
        Return Replacer.ReplaceToken(template, Data)

    End Function

    ''' <summary>
    ''' Used only for real modules: ReplaceToken receives the module and a
    ''' ControlModuleExtensionProperties for it, whose SymbolOrNo and NoOrSymbol follow
    ''' Settings.GenerateSymbolNames.
    ''' </summary>
    Private Function ProcessCMBodyTemplate(template As String, Data As DatabaseControlModuleBase) As String

        Dim Replacer = New EvalTokenReplacerCompatible
        Return Replacer.ReplaceToken(template, Data, New ControlModuleExtensionProperties(Data, Settings.GenerateSymbolNames))

    End Function

End Class

End Namespace
