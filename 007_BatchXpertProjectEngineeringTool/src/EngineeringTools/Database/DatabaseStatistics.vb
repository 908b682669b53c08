' Counts the items in the batch configuration database and shows them in two grouped list views:
' control modules per PLC and process modules per batch area. Both the form's Load event and the
' toolbar Refresh button run the same two refresh routines, in the same order. Each routine reads
' its data through a BatchConfigReader built on the connection held in the basic settings. It adds
' one group of rows per PLC or area, then a final totals group. The totals come from the shared
' CMCount dictionary: AddModuleCount adds each per-group figure into it, and GetModuleCount reads
' the sums back.
Imports System.ComponentModel
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Database
Public Class DatabaseStatistics
#Region "Variables"

    ''' <summary>
    ''' The settings object is taken from ApplicationSettings.Instance once, when the form is
    ''' constructed; BatchConfigConnection is then read from it on every refresh.
    ''' </summary>
    Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings
    ''' <summary>
    ''' Running totals keyed by the exact row label, such as "Actuators" or "Phases", summed over
    ''' all PLCs or areas. A total row can only find its sum if its label is spelled exactly as in
    ''' the per-group rows.
    ''' </summary>
    Private CMCount As New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Per-PLC sum used for the "Total IO" row; it is reset to zero at the start of each PLC's
    ''' pass.
    ''' </summary>
    Private CMIOCount As Integer = 0

#End Region

#Region "Private Procedure"
    Private Sub Log(ByVal Text As String)
        OnLogEvent(Me, New EngineeringToolLogEventArgs(MessageLogViewEvent.EnumEventType.Information, Text, "General", "Database"))
    End Sub
#End Region

#Region "Properties"
    Private ReadOnly Property Settings As BasicSettings
        Get
            Return _Settings
        End Get
    End Property

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Rebuilds the control module list view. It adds one group per PLC, with a row for each module
    ''' type, and then an "All" group whose rows read the sums that CMCount built up during the
    ''' loop.
    ''' </summary>
    Private Sub RefreshControlModuleCount()
        Me.ListViewControlModules.Items.Clear()
        ' Clearing CMCount makes a refresh start its totals from zero, so pressing Refresh again
        ' does not double the figures.
        CMCount.Clear()

        Dim BatchConfig As New BatchConfig(Me.Settings.BatchConfigConnection)
        Dim BatchConfigReader As New BatchConfigReader(BatchConfig)
        For Each PLC As BatchConfiguration.PLC In BatchConfigReader.GetPLCs()
            ' The group key is the PLC number and the header text is the PLC name; every row added
            ' in this pass is placed in this group.
            Dim Grp As System.Windows.Forms.ListViewGroup = ListViewControlModules.Groups.Add(PLC.No, PLC.Name)
            Dim Key As String
            Dim Count As Integer
            Dim lvi As System.Windows.Forms.ListViewItem
            ' New: Add CM's IO-Counts
            CMIOCount = 0
            ' The IO total only includes the types followed by a CMIOCount += Count line:
            ' actuators, digital inputs, analog inputs and regulators.
            Key = "Actuators"
            Count = PLC.GetActuators.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            ' The integer count becomes the second column's text; the icon is looked up under the
            ' same name as the row label.
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            CMIOCount += Count
            Key = "Digital Inputs"
            Count = PLC.GetDigitalInputs.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            CMIOCount += Count
            Key = "Analog Inputs"
            Count = PLC.GetAnalogInputs.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            CMIOCount += Count
            Key = "Regulators"
            Count = PLC.GetRegulators.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            CMIOCount += Count
            Key = "Counters"
            ' Counters, messages, switches and units are listed and summed across PLCs, but are
            ' not added to CMIOCount.
            Count = PLC.GetCounters.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            Key = "Messages"
            Count = PLC.GetMessages.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            Key = "Switches"
            Count = PLC.GetSwitches.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            lvi.Group = Grp
            '
            Key = "Units"
            Count = PLC.GetUnits.Count
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '

            Key = "Total IO (Act, DIn, AIn, PID)"
            ' Example: 5 actuators, 10 digital inputs, 3 analog inputs and 2 regulators give a row
            ' value of 20. Storing 20 under this label makes the "All" group show the IO total
            ' summed over every PLC.
            lvi = Me.ListViewControlModules.Items.Add(Key)
            lvi.SubItems.Add(CMIOCount)
            lvi.ImageKey = "Control Modules"
            lvi.Group = Grp
            AddModuleCount(Key, CMIOCount)
        Next
        ' When scan is complete, show values over all PLCs
        Dim Grp2 As System.Windows.Forms.ListViewGroup = ListViewControlModules.Groups.Add("All", "All")
        ' Each row here shows the cross-PLC sum from CMCount; with no PLCs, GetModuleCount returns
        ' 0 for every label.
        Dim Key2 As String
        Dim Count2 As Integer
        Dim lvi2 As System.Windows.Forms.ListViewItem
        Key2 = "Actuators"
        ' Example: PLC 1 with 4 actuators and PLC 2 with 6 leave CMCount("Actuators") at 10, and
        ' that is the value shown here.
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Digital Inputs"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Analog Inputs"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Regulators"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Counters"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Messages"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Switches"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2
        '
        Key2 = "Units"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2


        Key2 = "Total IO (Act, DIn, AIn, PID)"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewControlModules.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = "Control Modules"
        lvi2.Group = Grp2

    End Sub

    ''' <summary>
    ''' Rebuilds the process module list view, with one group per batch area and a "Total" group.
    ''' Phases, parameters and properties are counted by walking each area's classes rather than
    ''' read as single counts.
    ''' </summary>
    Private Sub RefreshProcessModuleCount()
        Me.ListViewProcessModuels.Items.Clear()
        ' CMCount is cleared again, so the totals in this view do not include the control module
        ' sums that were just built.
        CMCount.Clear()

        Dim BatchConfig As New BatchConfig(Me.Settings.BatchConfigConnection)
        Dim BatchConfigReader As New BatchConfigReader(BatchConfig)
        For Each Area As BatchConfiguration.BatchArea In BatchConfigReader.GetBatchAreas()
            Dim Grp As System.Windows.Forms.ListViewGroup = ListViewProcessModuels.Groups.Add(Area.No, Area.Name)
            Dim Key As String
            Dim Count As Integer
            Dim lvi As System.Windows.Forms.ListViewItem
            Key = "Classes"
            Count = Area.GetClasses.Count
            lvi = Me.ListViewProcessModuels.Items.Add(Key)
            lvi.SubItems.Add(Count)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, Count)
            '
            Dim PhasesCount As Integer = 0
            ' These three counters restart for every area, so each area's rows show only its own
            ' classes.
            Dim ParameterCount As Integer = 0
            Dim PropertyCount As Integer = 0

            ' Phases and properties are summed per class, and parameters per phase within each
            ' class. For example, two classes with 3 and 2 phases, where each phase has 4
            ' parameters, give 5 phases and 20 parameters.
            For Each Cls As BatchConfiguration.Class In Area.GetClasses
                PhasesCount += Cls.GetPhases.Count
                PropertyCount += Cls.GetProperties.Count
                For Each Phs As BatchConfiguration.Phase In Cls.GetPhases
                    ParameterCount += Phs.GetParameters.Count
                Next
            Next
            '
            Key = "Phases"
            lvi = Me.ListViewProcessModuels.Items.Add(Key)
            lvi.SubItems.Add(PhasesCount)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, PhasesCount)
            '
            Key = "Parameters"
            lvi = Me.ListViewProcessModuels.Items.Add(Key)
            lvi.SubItems.Add(ParameterCount)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, ParameterCount)
            '
            Key = "Properties"
            lvi = Me.ListViewProcessModuels.Items.Add(Key)
            lvi.SubItems.Add(PropertyCount)
            lvi.ImageKey = Key
            lvi.Group = Grp
            AddModuleCount(Key, PropertyCount)
            '
        Next

        ' When scan is complete, show values over all areas
        Dim Grp2 As System.Windows.Forms.ListViewGroup = ListViewProcessModuels.Groups.Add("Total", "Total")
        Dim Key2 As String
        Dim Count2 As Integer
        Dim lvi2 As System.Windows.Forms.ListViewItem
        Key2 = "Areas"
        ' The area count comes from a second GetBatchAreas call, not from CMCount, because the
        ' loop keeps no per-area row for it.
        Count2 = BatchConfigReader.GetBatchAreas().Count
        lvi2 = Me.ListViewProcessModuels.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2

        Key2 = "Classes"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewProcessModuels.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2

        Key2 = "Properties"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewProcessModuels.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2

        Key2 = "Phases"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewProcessModuels.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2


        Key2 = "Parameters"
        Count2 = GetModuleCount(Key2)
        lvi2 = Me.ListViewProcessModuels.Items.Add(Key2)
        lvi2.SubItems.Add(Count2)
        lvi2.ImageKey = Key2
        lvi2.Group = Grp2


    End Sub

    ''' <summary>
    ''' Returns the running total stored under a label, or 0 when nothing was ever recorded for it.
    ''' </summary>
    Private Function GetModuleCount(ByVal ModuleName As String) As Integer
        If Not CMCount.ContainsKey(ModuleName) Then
            GetModuleCount = 0
        Else
            GetModuleCount = CMCount(ModuleName)
        End If
    End Function

    ''' <summary>
    ''' Adds Count to the existing total for the label, or creates the entry on first use. Repeated
    ''' labels across PLCs or areas therefore accumulate, rather than replace each other.
    ''' </summary>
    Private Sub AddModuleCount(ByVal ModuleName As String, ByVal Count As Integer)
        If CMCount.ContainsKey(ModuleName) Then
            CMCount(ModuleName) = CMCount(ModuleName) + Count
        Else
            CMCount.Add(ModuleName, Count)
        End If
    End Sub
#End Region

#Region "Event Functions"
    Private Sub ToolStripButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRefresh.Click
        ' The control view is refreshed first. An exception there skips the process view, because
        ' both calls share one handler that passes the error to ErrorHandler.
        Try
            RefreshControlModuleCount()
            RefreshProcessModuleCount()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills both views when the form loads, in the same order and with the same error handling as
    ''' the Refresh button.
    ''' </summary>
    Private Sub Database_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            RefreshControlModuleCount()
            RefreshProcessModuleCount()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region


End Class
End Namespace
