' Builds .awl source text files for one PLC of the batch configuration, one file per selected
' control-module type. ExecuteTask goes through the selected types in a fixed order and calls the
' generator for each. A generator loads a header, body and footer template through
' DataBlockTemplate and renders the header with GenericHeraderInfo. It then renders the body once
' for every module number from 0 up to the larger of the configured block size and the highest
' configured number, and appends the footer. Configured modules are rendered with their CODE
' sanitized and with ControlModuleExtensionProperties as an extra token source; numbers with no
' module get a DummyModule spare. PLCNo and ModulesToGenerate must be set before the task runs.
Imports BatchXpert_Project_Engineering_Tool.ApplicationSettings
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.PLC.SimaticV5
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.Utils

Namespace EngineeringTools.PLC.SimaticV5
    Public Class SimaticV5xDataBlockGenerator
        Inherits EngineeringToolTaskBase

        ''' <summary>
        ''' Settings are read from the application settings singleton once, when the generator is
        ''' constructed. An existing instance does not see later changes to those settings.
        ''' </summary>
        Private _Settings As SimaticV5xDataBlockSettings = ApplicationSettings.Instance.SimaticV5xSettings.DataBlockSettings
        Private ReadOnly Property Settings As SimaticV5xDataBlockSettings
            Get
                Return _Settings
            End Get
        End Property

        ''' <summary>
        ''' Callers fill this list before the task runs. The read-only property stops the list from
        ''' being replaced, not from being added to. Duplicate entries change nothing, because
        ''' ExecuteTask only tests Contains.
        ''' </summary>
        Private _ModulesToGenerate As New List(Of EnumControlModules)
        Public ReadOnly Property ModulesToGenerate As List(Of EnumControlModules)
            Get
                Return _ModulesToGenerate
            End Get
        End Property

        ''' <summary>
        ''' Number of the PLC whose modules are read from BatchConfig. It is also part of every
        ''' output file name; for example, PLC 3 gives "PLC3 ACT.awl" for the actuator block.
        ''' </summary>
        Public Property PLCNo As Integer

        Public Sub New()
            ' Enabling cancellation lets ShouldAbort end a run between block types. No check is
            ' made inside a generator's loop, so a block that has started is always rendered and
            ' written in full first.
            Me.WorkerSupportsCancellation = True
        End Sub

        ''' <summary>
        ''' Runs the generators in this order: actuators, DIn, PID, AIn, counters, messages,
        ''' switches, Valx, polygon tables, material modules, FC. A type is skipped unless it is in
        ''' ModulesToGenerate. Because the abort check sits between types, an abort keeps the files
        ''' already written and skips the rest.
        ''' </summary>
        Public Overrides Sub ExecuteTask()
            ' ProgressTotal adds up the configured block sizes of all eleven types, whether they
            ' are selected or not. Each generator then adds one to Progress for every slot it
            ' renders.
            ProgressTotal = Settings.AmountActInDB + Settings.AmountAInInDB + Settings.AmountDInInDB + Settings.AmountPIDInDB + Settings.AmountCntInDB + Settings.AmountMsgInDB + Settings.AmountPolygonInDB + Settings.AmountSwitchInDB + Settings.AmountValxInDB + Settings.AmountMaterialInDB + Settings.AmountFCInDB
            ' Selecting AOut produces the actuator block, because the AOut template set is the one
            ' loaded from the "Act" files.
            If ModulesToGenerate.Contains(EnumControlModules.AOut) Then
                GenerateDataBlockAct()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.DIn) Then
                GenerateDataBlockDIn()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.PID) Then
                GenerateDataBlockPID()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.AIn) Then
                GenerateDataBlockAIn()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.Counter) Then
                GenerateDataBlockCnt()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.Msg) Then
                GenerateDataBlockMsg()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.VSwitch) Then
                GenerateDataBlockSwitch()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.Valx) Then
                GenerateDataBlockValx()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.PolygonTable) Then
                GenerateDataBlockPolygon()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.MM) Then
                GenerateDataBlockMaterial()
            End If
            If ShouldAbort() Then Exit Sub
            If ModulesToGenerate.Contains(EnumControlModules.FC) Then
                GenerateDataBlockFConv()
            End If
        End Sub

        ''' <summary>
        ''' Renders one body entry for every number from 0 upward. Each entry is either the
        ''' configured actuator with that number or a spare, so the body is repeated without holes
        ''' in the numbering.
        ''' </summary>
        Private Sub GenerateDataBlockAct()
            LogInfo("Start Generating Acts")

            Dim Template As New DataBlockTemplate(EnumControlModules.AOut)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            '------------------------------------------------------------------------------------
            'The datablock generator, generates a weird when you dont want a continues list of 
            'Number for instance from 0 to 100.

            'NO: Start from first CM, Signal list may contain gape
            'YES: Generates dummy Dataloops for the gabes in the signal list

            Dim actuators As List(Of Act) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetActuators
            Dim LastCMNo As Integer = 0
            ' The highest number is taken from the last list item, so the list is expected in
            ' ascending No order. With an empty list, LastCMNo stays 0 and the configured amount
            ' alone sets the upper bound.
            If actuators.Count > 0 Then LastCMNo = actuators.Item(actuators.Count - 1).No
            ' CMIx is a cursor into the actuator list and moves on only when the actuator at it
            ' matches the current slot. Matching is by equality with i, so a duplicate or
            ' out-of-order number is never matched. That leaves the cursor in place and turns
            ' every later slot into a spare.
            Dim CMIx As Integer = 0
            ' The bound is inclusive, so Max+1 slots are rendered. Example: AmountActInDB = 5 and
            ' actuators numbered 0, 2 and 7 give slots 0 to 7. Slots 0, 2 and 7 come from the
            ' configuration; 1, 3, 4, 5 and 6 are spares. With no actuators and an amount of 5,
            ' slots 0 to 5 are all spares.
            For i = 0 To Math.Max(Settings.AmountActInDB, LastCMNo)
                Progress += 1
                If actuators.Count > CMIx AndAlso actuators(CMIx).No = i Then
                    Dim act As ControlModules.DatabaseControlModuleBase = actuators(CMIx)

                    ' The sanitized CODE is written back into the module's own data. This way the
                    ' body template and SymbolOrNo/NoOrSymbol both read the cleaned name.
                    act.Data("CODE") = SanitizeSymbolicName(act.Data("CODE"))
                    Code += ProcessCMBodyTemplate(Template.Body, act)
                    CMIx = CMIx + 1
                Else
                    ' A spare uses the same body template as a configured module. DummyModule
                    ' supplies the token values for it, using the slot number i.
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.AOut, i))
                End If
            Next

            ' The footer is rendered without any data object.
            Code += ProcessTemplate(Template.Footer, Nothing)

            ' OutputPath is joined by plain string concatenation. It therefore needs its own
            ' trailing directory separator for the file to land inside that folder.
            Dim filename As String = OutputPath & String.Format("PLC{0} ACT.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            ' The target folder, including any missing parent folders, is created on demand before
            ' writing.
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            ' Append is False, so each run replaces an existing file with the same name.
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk as the actuator block, over the PLC's digital inputs. AmountDInInDB sets
        ''' the minimum number of slots, and the output goes to "PLC{n} DIn.awl".
        ''' </summary>
        Private Sub GenerateDataBlockDIn()
            LogInfo("Start Generating DIns")

            Dim Template As New DataBlockTemplate(EnumControlModules.DIn)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim DigitalInputs As List(Of DIn) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetDigitalInputs
            Dim LastCMNo As Integer = 0
            If DigitalInputs.Count > 0 Then LastCMNo = DigitalInputs.Item(DigitalInputs.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountDInInDB, LastCMNo)
                Progress += 1
                ' Count is checked before indexing, so once every input has been consumed the
                ' remaining slots fall through to spares without reading past the list end.
                If DigitalInputs.Count > CMIx AndAlso DigitalInputs(CMIx).No = i Then
                    Dim DIn As ControlModules.DatabaseControlModuleBase = DigitalInputs(CMIx)

                    DIn.Data("CODE") = SanitizeSymbolicName(DIn.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, DIn)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.DIn, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} DIn.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's regulators. AmountPIDInDB sets the minimum size, and the
        ''' result is written to "PLC{n} PID.awl".
        ''' </summary>
        Private Sub GenerateDataBlockPID()
            LogInfo("Start Generating PIDs")

            Dim Template As New DataBlockTemplate(EnumControlModules.PID)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim PIDs As List(Of PID) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetRegulators
            Dim LastCMNo As Integer = 0
            If PIDs.Count > 0 Then LastCMNo = PIDs.Item(PIDs.Count - 1).No
            Dim CMIx As Integer = 0
            ' With AmountPIDInDB = 0 and no regulators, one spare numbered 0 is still written,
            ' because the loop runs from 0 to 0.
            For i = 0 To Math.Max(Settings.AmountPIDInDB, LastCMNo)
                Progress += 1
                If PIDs.Count > CMIx AndAlso PIDs(CMIx).No = i Then
                    Dim PID As ControlModules.DatabaseControlModuleBase = PIDs(CMIx)

                    PID.Data("CODE") = SanitizeSymbolicName(PID.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, PID)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.PID, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} PID.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's analog inputs, sized by AmountAInInDB and written to
        ''' "PLC{n} AIn.awl".
        ''' </summary>
        Private Sub GenerateDataBlockAIn()
            LogInfo("Start Generating AIns")

            Dim Template As New DataBlockTemplate(EnumControlModules.AIn)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim Analogins As List(Of AIn) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetAnalogInputs
            Dim LastCMNo As Integer = 0
            If Analogins.Count > 0 Then LastCMNo = Analogins.Item(Analogins.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountAInInDB, LastCMNo)
                Progress += 1
                ' An analog input numbered above the configured amount still gets its slot,
                ' because the loop bound grows to LastCMNo.
                If Analogins.Count > CMIx AndAlso Analogins(CMIx).No = i Then
                    Dim Ain As ControlModules.DatabaseControlModuleBase = Analogins(CMIx)

                    Ain.Data("CODE") = SanitizeSymbolicName(Ain.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, Ain)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.AIn, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} AIn.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's counters, using the Counter template set and
        ''' AmountCntInDB, written to "PLC{n} CNT.awl".
        ''' </summary>
        Private Sub GenerateDataBlockCnt()
            LogInfo("Start Generating Counters")

            Dim Template As New DataBlockTemplate(EnumControlModules.Counter)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim Counters As List(Of Counter) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetCounters
            Dim LastCMNo As Integer = 0
            If Counters.Count > 0 Then LastCMNo = Counters.Item(Counters.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountCntInDB, LastCMNo)
                Progress += 1
                If Counters.Count > CMIx AndAlso Counters(CMIx).No = i Then
                    Dim Cnt As ControlModules.DatabaseControlModuleBase = Counters(CMIx)

                    Cnt.Data("CODE") = SanitizeSymbolicName(Cnt.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, Cnt)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.Counter, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} CNT.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's messages, sized by AmountMsgInDB and written to "PLC{n}
        ''' MSG.awl". LastMsgNo plays the role LastCMNo has in the other generators.
        ''' </summary>
        Private Sub GenerateDataBlockMsg()
            LogInfo("Start Generating Messages")

            Dim Template As New DataBlockTemplate(EnumControlModules.Msg)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim Messages As List(Of Msg) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetMessages
            Dim LastMsgNo As Integer = 0
            If Messages.Count > 0 Then LastMsgNo = Messages.Item(Messages.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountMsgInDB, LastMsgNo)
                Progress += 1
                If Messages.Count > CMIx AndAlso Messages(CMIx).No = i Then
                    Dim Msg As ControlModules.DatabaseControlModuleBase = Messages(CMIx)

                    Msg.Data("CODE") = SanitizeSymbolicName(Msg.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, Msg)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.Msg, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} MSG.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's switches, using the VSwitch template set and
        ''' AmountSwitchInDB, written to "PLC{n} Switch.awl".
        ''' </summary>
        Private Sub GenerateDataBlockSwitch()
            LogInfo("Start Generating Switches")

            Dim Template As New DataBlockTemplate(EnumControlModules.VSwitch)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim Switches As List(Of ControlModules.Switch) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetSwitches
            Dim LastCMNo As Integer = 0
            If Switches.Count > 0 Then LastCMNo = Switches.Item(Switches.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountSwitchInDB, LastCMNo)
                Progress += 1
                If Switches.Count > CMIx AndAlso Switches(CMIx).No = i Then
                    Dim switch As ControlModules.DatabaseControlModuleBase = Switches(CMIx)

                    switch.Data("CODE") = SanitizeSymbolicName(switch.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, switch)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.VSwitch, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} Switch.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's value modules, using the Valx template set and
        ''' AmountValxInDB, written to "PLC{n} ValX.awl".
        ''' </summary>
        Private Sub GenerateDataBlockValx()
            LogInfo("Start Generating Special Values")

            Dim Template As New DataBlockTemplate(EnumControlModules.Valx)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim ValueModules As List(Of Value) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetValues
            Dim LastCMNo As Integer = 0
            If ValueModules.Count > 0 Then LastCMNo = ValueModules.Item(ValueModules.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountValxInDB, LastCMNo)
                Progress += 1
                If ValueModules.Count > CMIx AndAlso ValueModules(CMIx).No = i Then
                    Dim Val As ControlModules.DatabaseControlModuleBase = ValueModules(CMIx)

                    Val.Data("CODE") = SanitizeSymbolicName(Val.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, Val)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.Valx, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} ValX.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's polygon tables, sized by AmountPolygonInDB and written to
        ''' "PLC{n} Polygon.awl".
        ''' </summary>
        Private Sub GenerateDataBlockPolygon()
            LogInfo("Start Generating Polygon Tables")

            Dim Template As New DataBlockTemplate(EnumControlModules.PolygonTable)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim PLTs As List(Of PolygonTable) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetPolygonTables
            Dim LastCMNo As Integer = 0
            If PLTs.Count > 0 Then LastCMNo = PLTs.Item(PLTs.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountPolygonInDB, LastCMNo)
                Progress += 1
                If PLTs.Count > CMIx AndAlso PLTs(CMIx).No = i Then
                    Dim PLT As ControlModules.DatabaseControlModuleBase = PLTs(CMIx)

                    PLT.Data("CODE") = SanitizeSymbolicName(PLT.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, PLT)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.PolygonTable, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} Polygon.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's material modules, using the MM template set ("Mat" files)
        ''' and AmountMaterialInDB, written to "PLC{n} Material.awl".
        ''' </summary>
        Private Sub GenerateDataBlockMaterial()
            LogInfo("Start Generating Material Modules")

            Dim Template As New DataBlockTemplate(EnumControlModules.MM)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim MMs As List(Of MM) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetMaterialModules
            Dim LastCMNo As Integer = 0
            If MMs.Count > 0 Then LastCMNo = MMs.Item(MMs.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountMaterialInDB, LastCMNo)
                Progress += 1
                If MMs.Count > CMIx AndAlso MMs(CMIx).No = i Then
                    Dim MM As ControlModules.DatabaseControlModuleBase = MMs(CMIx)

                    MM.Data("CODE") = SanitizeSymbolicName(MM.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, MM)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.MM, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} Material.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Same slot walk over the PLC's frequency converters, using the FC template set ("FConv"
        ''' files) and AmountFCInDB, written to "PLC{n} FConv.awl". It is the last block ExecuteTask
        ''' can produce.
        ''' </summary>
        Private Sub GenerateDataBlockFConv()
            LogInfo("Start Generating Frequency Converter Modules")

            Dim Template As New DataBlockTemplate(EnumControlModules.FC)
            Template.Load()

            Dim Code As String = ProcessTemplate(Template.Header, New GenericHeraderInfo)

            Dim FCs As List(Of ControlModules.FC) = SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo).GetFrequencyConverters
            Dim LastCMNo As Integer = 0
            If FCs.Count > 0 Then LastCMNo = FCs.Item(FCs.Count - 1).No
            Dim CMIx As Integer = 0
            For i = 0 To Math.Max(Settings.AmountFCInDB, LastCMNo)
                Progress += 1
                If FCs.Count > CMIx AndAlso FCs(CMIx).No = i Then
                    Dim FC As ControlModules.DatabaseControlModuleBase = FCs(CMIx)

                    FC.Data("CODE") = SanitizeSymbolicName(FC.Data("CODE"))

                    Code += ProcessCMBodyTemplate(Template.Body, FC)
                    CMIx = CMIx + 1
                Else
                    Code += ProcessTemplate(Template.Body, New DummyModule(EnumControlModules.FC, i))
                End If
            Next

            Code += ProcessTemplate(Template.Footer, Nothing)

            Dim filename As String = OutputPath & String.Format("PLC{0} FConv.awl", PLCNo)
            Dim fileinfo As New IO.FileInfo(filename)
            If Not fileinfo.Directory.Exists Then
                fileinfo.Directory.Create()
            End If
            My.Computer.FileSystem.WriteAllText(filename, Code, False)
            LogInfo("Saved at: " & filename)
        End Sub

        ''' <summary>
        ''' Turns a module CODE into a name usable as a symbol. It replaces each listed punctuation
        ''' character and the space with the configured replacement, then tidies up underscores.
        ''' Example with replacement "_": " Motor-1 (A)" trims to "Motor-1 (A)", becomes
        ''' "Motor_1__A_", collapses to "Motor_1_A_" and ends as "Motor_1_A".
        ''' </summary>
        Private Function SanitizeSymbolicName(ByVal symbol As String) As String
            Dim invalidsymbolicchars() As Char = {".", ":", "\", "/", "-", """", "'", "!", "#", "$", "%", "&", "(", ")", "=", "?", "|", " "}
            ' Trimming comes first, so leading and trailing spaces are dropped instead of turning
            ' into replacement characters.
            Dim result As String = symbol.Trim
            For Each c As Char In invalidsymbolicchars
                result = result.Replace(c, Settings.InvalidSymbolicCharReplacement)
            Next
            ' String.Replace makes a single pass, so each pair of underscores shrinks once: "____"
            ' becomes "__", not "_". Only trailing underscores and null characters are trimmed;
            ' leading underscores stay.
            Return result.Replace("__", "_").TrimEnd("_", vbNullChar)
        End Function

        ''' <summary>
        ''' A new token replacer is created for every call, and the template's tokens are filled
        ''' from the given object. Here that object is GenericHeraderInfo for headers, DummyModule
        ''' for spare bodies and Nothing for footers.
        ''' </summary>
        Private Function ProcessTemplate(ByVal template As String, ByVal Data As Object) As String
            Dim tr As New EvalTokenReplacerCompatible()
            Return tr.ReplaceToken(template, Data)
        End Function

        ''' <summary>
        ''' Passes the module together with an extension object, so a body template can use
        ''' SymbolOrNo and NoOrSymbol alongside the module's own values. GenerateSymbolNames is read
        ''' again on every call.
        ''' </summary>
        Private Function ProcessCMBodyTemplate(ByVal template As String, ByVal Data As DatabaseControlModuleBase) As String
            Dim tr As New EvalTokenReplacerCompatible()
            Return tr.ReplaceToken(template, Data, New ControlModuleExtensionProperties(Data, Settings.GenerateSymbolNames))
        End Function

        ''' <summary>
        ''' Holds the header, body and footer texts for one module type. These stay Nothing until
        ''' Load runs, which is why every generator calls Load right after construction.
        ''' </summary>
        Private Class DataBlockTemplate
            Inherits SimaticV5xTemplateBase

            Private _moduleType As EnumControlModules
            Public Property Header As String
            Public Property Body As String
            Public Property Footer As String

            Public ReadOnly Property ModuleType As EnumControlModules
                Get
                    Return _moduleType
                End Get
            End Property

            Public Sub New(ByVal moduleType As EnumControlModules)
                _moduleType = moduleType
            End Sub

            ''' <summary>
            ''' Maps the module type to a template file prefix. AOut uses "Act", Counter uses "Cnt",
            ''' VSwitch uses "Switch", PolygonTable uses "Polygon", MM uses "Mat" and FC uses
            ''' "FConv". Each type always loads exactly three files: Header, Body and Footer.
            ''' </summary>
            Public Sub Load()
                Select Case ModuleType
                    Case EnumControlModules.AOut
                        Header = GetTemplateFile("Act.Header.txt")
                        Body = GetTemplateFile("Act.Body.txt")
                        Footer = GetTemplateFile("Act.Footer.txt")
                    Case EnumControlModules.AIn
                        Header = GetTemplateFile("AIn.Header.txt")
                        Body = GetTemplateFile("AIn.Body.txt")
                        Footer = GetTemplateFile("AIn.Footer.txt")
                    Case EnumControlModules.DIn
                        Header = GetTemplateFile("DIn.Header.txt")
                        Body = GetTemplateFile("DIn.Body.txt")
                        Footer = GetTemplateFile("DIn.Footer.txt")
                    Case EnumControlModules.PID
                        Header = GetTemplateFile("PID.Header.txt")
                        Body = GetTemplateFile("PID.Body.txt")
                        Footer = GetTemplateFile("PID.Footer.txt")
                    Case EnumControlModules.Msg
                        Header = GetTemplateFile("Msg.Header.txt")
                        Body = GetTemplateFile("Msg.Body.txt")
                        Footer = GetTemplateFile("Msg.Footer.txt")
                    Case EnumControlModules.Counter
                        Header = GetTemplateFile("Cnt.Header.txt")
                        Body = GetTemplateFile("Cnt.Body.txt")
                        Footer = GetTemplateFile("Cnt.Footer.txt")
                    Case EnumControlModules.VSwitch
                        Header = GetTemplateFile("Switch.Header.txt")
                        Body = GetTemplateFile("Switch.Body.txt")
                        Footer = GetTemplateFile("Switch.Footer.txt")
                    Case EnumControlModules.Valx
                        Header = GetTemplateFile("Valx.Header.txt")
                        Body = GetTemplateFile("Valx.Body.txt")
                        Footer = GetTemplateFile("Valx.Footer.txt")
                    Case EnumControlModules.PolygonTable
                        Header = GetTemplateFile("Polygon.Header.txt")
                        Body = GetTemplateFile("Polygon.Body.txt")
                        Footer = GetTemplateFile("Polygon.Footer.txt")
                    Case EnumControlModules.MM
                        Header = GetTemplateFile("Mat.Header.txt")
                        Body = GetTemplateFile("Mat.Body.txt")
                        Footer = GetTemplateFile("Mat.Footer.txt")
                    Case EnumControlModules.FC
                        Header = GetTemplateFile("FConv.Header.txt")
                        Body = GetTemplateFile("FConv.Body.txt")
                        Footer = GetTemplateFile("FConv.Footer.txt")
                    Case Else
                        ' Any other EnumControlModules value ends the run with an
                        ' ArgumentException. ExecuteTask only builds templates for the eleven
                        ' types handled above.
                        Throw New ArgumentException("The control module type is not valid to be loaded as data-block template")
                End Select
            End Sub

        End Class

        ''' <summary>
        ''' Data object for header templates; its only value is the application version.
        ''' </summary>
        Private Class GenericHeraderInfo
            Public ReadOnly Property Version As String
                Get
                    Return String.Format("{0}.{1}", My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wraps one configured module and gives it two derived names, whose form depends on the
        ''' GenerateSymbolNames setting captured at construction.
        ''' </summary>
        Private Class ControlModuleExtensionProperties
            Private _cm As DatabaseControlModuleBase

            Private _GenerateSymbolicNames As Boolean

            Public Sub New(ByVal cm As DatabaseControlModuleBase, ByVal GenerateSymbolicNames As Boolean)
                _cm = cm
                _GenerateSymbolicNames = GenerateSymbolicNames
            End Sub

            ''' <summary>
            ''' When symbolic names are enabled, returns the sanitized CODE. Otherwise it returns
            ''' the short type name followed by the number, so module 12 gives that short name with
            ''' "12" appended.
            ''' </summary>
            Public ReadOnly Property SymbolOrNo As String
                Get
                    If _GenerateSymbolicNames Then
                        Return _cm.Data("CODE")
                    Else
                        Return ControlModuleNameConverter.GetShortModuleNameOf(_cm.ModuleType) & _cm.No
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Always returns the opposite form to SymbolOrNo: CODE when symbolic names are
            ''' disabled, and short name plus number when they are enabled.
            ''' </summary>
            Public ReadOnly Property NoOrSymbol As String
                Get
                    If Not _GenerateSymbolicNames Then
                        Return _cm.Data("CODE")
                    Else
                        Return ControlModuleNameConverter.GetShortModuleNameOf(_cm.ModuleType) & _cm.No
                    End If
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Data object for spare slots. It exposes Symbol, No, Description and both combined-name
        ''' properties, so a body template rendered with it gets values for those tokens.
        ''' </summary>
        Private Class DummyModule
            ''' <summary>
            ''' The initial value 1 is always overwritten by the constructor, the only way to create
            ''' an instance.
            ''' </summary>
            Private _Number As Integer = 1
            Private _Moduletype As EnumControlModules

            Public ReadOnly Property Symbol As String
                Get
                    Return ControlModuleNameConverter.GetShortModuleNameOf(_Moduletype) & _Number
                End Get
            End Property

            ''' <summary>
            ''' The Integer is returned as text through Visual Basic's implicit conversion, so slot
            ''' 7 yields "7".
            ''' </summary>
            Public ReadOnly Property No As String
                Get
                    Return _Number
                End Get
            End Property

            Public ReadOnly Property Description As String
                Get
                    Return "Spare"
                End Get
            End Property

            ''' <summary>
            ''' Symbol, SymbolOrNo and NoOrSymbol all return the same short-name-plus-number text. A
            ''' spare therefore ignores the GenerateSymbolNames setting, and slot 4 gets identical
            ''' text from all three.
            ''' </summary>
            Public ReadOnly Property SymbolOrNo As String
                Get
                    Return ControlModuleNameConverter.GetShortModuleNameOf(_Moduletype) & _Number
                End Get
            End Property

            Public ReadOnly Property NoOrSymbol As String
                Get
                    Return ControlModuleNameConverter.GetShortModuleNameOf(_Moduletype) & _Number
                End Get
            End Property

            Public Sub New(ByVal moduleType As EnumControlModules, ByVal moduleNumber As Integer)
                _Moduletype = moduleType
                _Number = moduleNumber
            End Sub
        End Class

    End Class
End Namespace
