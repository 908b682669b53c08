Imports System.Collections.ObjectModel
Imports SeldaRio.BatchXpert.DataBase


''' <summary>
''' User control listing one checkable entry per control module type, headed by a bold "All" entry.
''' Lookups by module type go through _ModuleList, while the entry order, selection and checkbox
''' events come from the ListView itself.
''' </summary>
Public Class ControlModuleList
    ''' <summary>
    ''' Raised with this control as sender whenever the ListView selection changes.
    ''' </summary>
    Public Event SelectedItemChanged As EventHandler(Of EventArgs)
    ''' <summary>
    ''' Dictionary used to store the <see cref="ControlModuleSelectionItem"/>s added to the <see cref="ListView"/>.
    ''' The Key of the Dictionary is the <see cref="EnumControlModules"/> that is selected by an associated <see cref="ControlModuleSelectionItem"/>.
    ''' <para/><note>This Dictionary does not contain the <see cref="ControlModuleSelctionItemAll"/> that is also added to the <see cref="ListView"/> by default.</note>
    ''' <seealso cref="_AllItem"/>
    ''' </summary>
    Private _ModuleList As New Dictionary(Of EnumControlModules, ControlModuleSelectionItem)
    ''' <summary>
    ''' Reference to the <see cref="ControlModuleSelctionItemAll"/> that is also added to the <see cref="ListView"/>.
    ''' <para/>This is also the item that is automatically selected when the control is built — i.e. when <see cref="ControlModuleList"/> is constructed.
    ''' <para/><note>This variable is not included in the <see cref="_ModuleList"/> Dictionary.</note> 
    ''' </summary>
    Private _AllItem As ControlModuleSelctionItemAll


    ''' <remarks>
    ''' This property is used to set / get the selected state and visibility state of the (Control Module) items in the ListView, 
    ''' but also serves as a wrapper for this functionality and enables the developer to feed individual Control Module items in the 
    ''' ControlModuleList UserControl with Code.
    ''' </remarks>

    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Action"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to process Actions will be used in the project.<br/>
    ''' False: Modules relevant to process Actions will not be used in the project.
    ''' </value>
    Public Property ActChecked As Boolean
        Get
            ' Every module property indexes _ModuleList directly. FillControlModuleList adds all
            ' twelve keys, so these lookups succeed only after the constructor has run.
            Return _ModuleList(EnumControlModules.Action).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Action).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.DigitalInput"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Digital Input will be used in the project.<br/>
    ''' False: Modules relevant to Digital Input will not be used in the project.
    ''' </value>
    Public Property DInChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.DigitalInput).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.DigitalInput).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.PIDController"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to PID Controllers will be used in the project.<br/>
    ''' False: Modules relevant to PID Controllers will not be used in the project.
    ''' </value>
    Public Property PIDChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.PIDController).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.PIDController).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.AnalogInput"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Analog Input will be used in the project.<br/>
    ''' False: Modules relevant to Analog Input will not be used in the project.
    ''' </value>
    Public Property AInChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.AnalogInput).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.AnalogInput).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.UnitProcedure"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: The project contains a Unit Procedure for every Action.<br/>
    ''' False: Modules relevant to Unit Procedures may not be present in the project.
    ''' </value>
    Public Property UnitChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.UnitProcedure).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.UnitProcedure).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Constant"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to constants will be used in the project.<br/>
    ''' False: Modules relevant to constants will not be used in the project.
    ''' </value>
    Public Property CntChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.Constant).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Constant).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Message"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Messages will be used in the project.<br/>
    ''' False: Modules relevant to Messages will not be used in the project.
    ''' </value>
    Public Property MsgChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.Message).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Message).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Switch"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Switches will be used in the project.<br/>
    ''' False: Modules relevant to Switches will not be used in the project.
    ''' </value>
    Public Property SwitchChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.Switch).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Switch).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.AnalogAlarm"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Analog Alarms will be used in the project.<br/>
    ''' False: Modules relevant to Analog Alarms will not be used in the project.
    ''' </value>
    Public Property ValXChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.AnalogAlarm).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.AnalogAlarm).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Matrix"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Matrices will be used in the project.<br/>
    ''' False: Modules relevant to Matrices will not be used in the project.
    ''' </value>
    Public Property MatChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.Matrix).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Matrix).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Factor"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Factors will be used in the project.<br/>
    ''' False: Modules relevant to Factors will not be used in the project.
    ''' </value>
    Public Property FCChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.Factor).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Factor).Checked = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the <see cref="ControlModuleSelectionItem.Checked"/> value of the 
    ''' <see cref="ControlModuleSelectionItem"/>, that represents the <see cref="EnumControlModules.Polygon"/> Control Module.
    ''' </summary>
    ''' <value>
    ''' True: Modules relevant to Polygon Assets may be used in the project.<br/>
    ''' False: Modules relevant to Polygon Assets will not be used in the project.
    ''' </value>
    Public Property PolygonChecked As Boolean
        Get
            Return _ModuleList(EnumControlModules.Polygon).Checked
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Polygon).Checked = value
        End Set
    End Property


    ''' <remarks>
    ''' Following section contains all Getter and setter methods for all Control Module s and their associated items
    ''' in the Listview
    ''' </remarks>

    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Action"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property ActVisible As Boolean
        Get
            ' Hidden entries keep their own checked state, and the Checked properties still read
            ' and write it while the entry is out of the ListView.
            Return _ModuleList(EnumControlModules.Action).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Action).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.DigitalInput"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property DInVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.DigitalInput).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.DigitalInput).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.AnalogInput"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property AInVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.AnalogInput).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.AnalogInput).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.PIDController"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property PIDVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.PIDController).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.PIDController).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.UnitProcedure"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property UnitVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.UnitProcedure).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.UnitProcedure).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Constant"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property CntVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.Constant).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Constant).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Message"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property MsgVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.Message).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Message).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Switch"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property SwitchVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.Switch).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Switch).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.AnalogAlarm"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property ValXVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.AnalogAlarm).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.AnalogAlarm).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Matrix"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property MatVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.Matrix).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Matrix).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Factor"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property FCVisible As Boolean
        Get
            Return _ModuleList(EnumControlModules.Factor).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Factor).Visible = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets whether the <see cref="ControlModuleSelectionItem"/> that represents <see cref="EnumControlModules.Polygon"/>
    ''' is added to / removed from the <see cref="ListView"/>.
    ''' </summary>
    Public Property PolygonVisible As Boolean
        Get
            ' Making an entry visible again appends it at the end of the ListView. For example, if
            ' Polygon is hidden and then shown, it moves below Factor instead of returning to its
            ' former place.
            Return _ModuleList(EnumControlModules.Polygon).Visible
        End Get
        Set(value As Boolean)
            _ModuleList(EnumControlModules.Polygon).Visible = value
        End Set
    End Property


    ''' <remarks>
    ''' From here on this UserControl contains the logic that populates the listview of this control.
    ''' This section contains the functions that are used to obtain the information that was selected by the user via Code.
    ''' </remarks>


    ''' <summary>
    ''' Gets a collection of all <see cref="ControlModuleSelectionItem"/>s that are added to the <see cref="ListView"/>.
    ''' </summary>
    Public ReadOnly Property Modules As ReadOnlyCollection(Of ControlModuleSelectionItem)
        Get
            ' Returns every entry in _ModuleList whether it is visible or not, and never the "All"
            ' entry. The collection is a snapshot, so later changes to the list do not show up in
            ' it.
            Dim moduleItems As New List(Of ControlModuleSelectionItem)
            For Each Module_ As ControlModuleSelectionItem In Me._ModuleList.Values
                moduleItems.Add(Module_)
            Next
            Return New ReadOnlyCollection(Of ControlModuleSelectionItem)(moduleItems)
        End Get
    End Property
    ''' <summary>
    ''' Gets whether any <see cref="ControlModuleSelectionItem"/> is added to this <see cref="ControlModuleList"/> that is Checked.<br/>
    ''' This property returns False if no Control Modules are added to this <see cref="ControlModuleList"/>.
    ''' </summary>
    Public ReadOnly Property isModuleSelected As Boolean
        Get
            ' Hidden entries are counted too. A hidden entry that was checked from code makes this
            ' True even though the user cannot see it.
            For Each Module_ As ControlModuleSelectionItem In Me._ModuleList.Values
                If Module_.Checked Then Return True
            Next
            Return False
        End Get
    End Property
    ''' <summary>
    ''' Gets the <see cref="ControlModuleSelectionItem"/> that is selected in the ListView.
    ''' <para/>While the returned <see cref="ControlModuleSelectionItem"/> is Selected in the ListView, it is not necessarily checked.
    ''' <para/>This property returns nothing if no <see cref="ControlModuleSelectionItem"/>s exist in the <see cref="ListView"/> or no <see cref="ControlModuleSelectionItem"/> is selected.
    ''' </summary>
    Public ReadOnly Property SelectedModule As ControlModuleSelectionItem
        Get
            ' Only the first selected entry is returned. If several are selected, the rest are
            ' ignored.
            If Me.ListView.SelectedItems.Count <= 0 Then Return Nothing
            ' Tag was set to the wrapper in the ControlModuleSelectionItem constructor. The result
            ' can be the "All" entry, whose ModuleType is EnumControlModules.All.
            Return Me.ListView.SelectedItems(0).Tag
        End Get
    End Property
    ''' <summary>
    ''' Gets the <see cref="EnumControlModules"/> that are checked by the <see cref="ControlModuleSelectionItem"/>s in the <see cref="ListView"/>.
    ''' </summary>
    Public ReadOnly Property CheckedModules As IEnumerable(Of EnumControlModules)
        Get
            Dim ModuleTypes As New List(Of EnumControlModules)
            ' Visibility is not considered, and the "All" entry is never part of the result
            ' because it is not in _ModuleList.
            For Each Module_ As ControlModuleSelectionItem In Me._ModuleList.Values
                If Module_.Checked Then
                    ModuleTypes.Add(Module_.ModuleType)
                End If
            Next
            Return New ReadOnlyCollection(Of EnumControlModules)(ModuleTypes)
        End Get
    End Property
    ''' <summary>
    ''' Creates a new <see cref="ControlModuleList"/> and setup the <see cref="ListView"/> 
    ''' </summary>
    ''' <remarks>
    ''' 1. The Entries for every Control Module are added to the List
    ''' 2. All entries will be checked (default)
    ''' 3. All entries will be visible in the listview (default)
    ''' </remarks>
    Public Sub New()
        ' Must run first, because FillControlModuleList adds items to ListView, which
        ' InitializeComponent creates.
        Me.InitializeComponent()
        Me.FillControlModuleList()
    End Sub

    ''' <summary>
    ''' Checks the checkbox associated with the <see cref="ListView"/> entry that represents "All" (the first entry in the list and at the same time the "master" checkbox for the rest of the list).<br/>
    ''' This means all Control Modules are selected.
    ''' </summary>
    Public Sub CheckAllItems()
        ' This only affects entries currently in the ListView, so hidden modules such as Matrix
        ' and Factor are left unchanged. If the "All" entry itself has been hidden, nothing
        ' changes at all.
        Me._AllItem.Checked = True
    End Sub
    ''' <summary>
    ''' Unchecks the checkbox associated with the <see cref="ListView"/> entry that represents "All" (the first entry in the list and at the same time the "master" checkbox for the rest of the list).<br/>
    ''' This means none of the Control Modules are selected.
    ''' </summary>
    Public Sub UncheckAllItems()
        Me._AllItem.Checked = False
    End Sub

    ''' <summary>
    ''' This Sub is used to fill the <see cref="_ModuleList"/> Dictionary and add the associated <see cref="ControlModuleSelectionItem"/>s to the <see cref="ListView"/>.
    ''' <para/>Note that for the sake of simplicity, this control is considered an all-purpose List of Control Modules, which is not always needed in as many variations.
    ''' If a Control Modules is not required in a particular instance, it is kept disabled and invisible on the listview. 
    ''' </summary>
    Private Sub FillControlModuleList()
        ' Created first so that it is index 0, which is selected at the end of this method. Its
        ' constructor adds it to the ListView and hooks ItemChecked, just like the other entries.
        Me._AllItem = New ControlModuleSelctionItemAll(Me.ListView)

        ' Each constructor adds its own ListViewItem to the ListView, so the visible order is the
        ' order of these calls. Dictionary.Add throws if the same module type is added twice.
        Dim item As New ControlModuleSelectionItem(EnumControlModules.Action, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.DigitalInput, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.AnalogInput, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.Constant, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.PIDController, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.AnalogAlarm, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.Message, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.Switch, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.UnitProcedure, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.Matrix, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)
        ' Hidden right after creation, so the user never sees Matrix by default. Because it is
        ' outside the ListView, the "All" entry does not check or uncheck it.
        Me._ModuleList(item.ModuleType).Visible = False

        item = New ControlModuleSelectionItem(EnumControlModules.Polygon, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)

        item = New ControlModuleSelectionItem(EnumControlModules.Factor, Me.ListView)
        _ModuleList.Add(item.ModuleType, item)
        ' Factor is hidden for the same reason as Matrix, so only code can change its checked
        ' state.
        Me._ModuleList(item.ModuleType).Visible = False

        ' Index 0 is the "All" entry, so SelectedModule returns it until the user picks something
        ' else.
        Me.ListView.SelectedIndices.Add(0)
    End Sub

    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged
        RaiseEvent SelectedItemChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Represents a BatchXpert <see cref="EnumControlModules"/> as a ListViewItem in a <see cref="ControlModuleList"/>
    ''' </summary>
    Public Class ControlModuleSelectionItem
        ''' <summary>
        ''' Wraps one ListViewItem and keeps a reference to its ListView, so the item can be removed
        ''' from the list and added back later.
        ''' </summary>
        Private _ModuleType As EnumControlModules
        Private _ListView As ListView
        Private _ListViewItem As New ListViewItem

        ''' <summary>
        ''' Represents the <see cref="EnumControlModules"/>item to a Listview
        ''' </summary>
        Friend ReadOnly Property ListViewItem As ListViewItem
            Get
                Return Me._ListViewItem
            End Get
        End Property

        ''' <summary>
        ''' Gets or sets whether the <see cref="EnumControlModules"/> represented by the <see cref="ControlModuleSelectionItem"/> is checked (True) or not (False).
        ''' </summary>
        Public Overridable Property Checked As Boolean
            Get
                ' Reads go through GetCheckedState, which marshals to the UI thread. Writes in the
                ' setter below do not.
                Return GetCheckedState()
            End Get
            Set(value As Boolean)
                ' Changing the checkbox raises the ListView's ItemChecked event, which every
                ' wrapper in the list receives.
                Me.ListViewItem.Checked = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets whether the <see cref="EnumControlModules"/>represented by the <see cref="ControlModuleSelectionItem"/> is visible in the <see cref="ControlModuleList"/>.
        ''' </summary>
        Public Property Visible As Boolean
            Get
                ' Visibility means membership in the ListView. A hidden entry is removed from the
                ' list, not drawn invisibly.
                Return Me._ListView.Items.Contains(Me.ListViewItem)
            End Get
            Set(value As Boolean)
                If value Then
                    ' The Contains check is needed because a ListViewItem that already belongs to
                    ' a ListView cannot be added again. Adding it a second time throws.
                    If Not Me._ListView.Items.Contains(Me.ListViewItem) Then
                        Me._ListView.Items.Add(Me.ListViewItem)
                    End If
                    Return
                End If
                ' Removing the item sets its ListView to Nothing. GetCheckedState then reads the
                ' checkbox directly, without Invoke.
                If Me._ListView.Items.Contains(Me.ListViewItem) Then Me._ListView.Items.Remove(Me.ListViewItem)
            End Set
        End Property

        ''' <summary>
        ''' Gets the <see cref="EnumControlModules"/> represented by the <see cref="ControlModuleSelectionItem"/>.
        ''' </summary>
        Public Overridable ReadOnly Property ModuleType As EnumControlModules
            Get
                Return Me._ModuleType
            End Get
        End Property

        ''' <summary>
        ''' Friend constructor, so only code in this assembly can create entries. Every instance
        ''' adds itself to the given ListView immediately.
        ''' </summary>
        Friend Sub New(moduleType As EnumControlModules, listView As ListView)
            Me._ModuleType = moduleType
            ' Tag links the ListViewItem back to this wrapper. SelectedModule and the "All" loop
            ' rely on it to get from the item to the wrapper.
            Me.ListViewItem.Tag = Me
            Me.ListViewItem.Text = moduleType.ToString
            Me._ListView = listView
            Me._ListView.Items.Add(Me.ListViewItem)
            ' Every wrapper subscribes to the same ItemChecked event, so each event reaches all of
            ' them. OnListViewItemChecked filters out events for other items.
            AddHandler Me._ListView.ItemChecked, AddressOf Me.OnListViewItemChecked
        End Sub

        Private Delegate Function GetBoolean() As Boolean
        Private Function GetCheckedState() As Boolean 'invoke is required because this property could be accessef via code from a different thread... otherwise proper get and set functions are used...
            ' Checks the item's current ListView, not _ListView, so that a hidden item (whose
            ' ListView is Nothing) is read directly.
            If Me.ListViewItem.ListView IsNot Nothing AndAlso Me.ListViewItem.ListView.InvokeRequired Then
                ' Calls itself again on the UI thread. Invoke returns Object, which is converted
                ' back to Boolean here.
                Return Me.ListViewItem.ListView.Invoke(New GetBoolean(AddressOf GetCheckedState))
            Else
                Return Me.ListViewItem.Checked
            End If
        End Function

        Public Overrides Function ToString() As String
            Return Me._ModuleType.ToString
        End Function

        Private Sub OnListViewItemChecked(sender As Object, e As ItemCheckedEventArgs)
            ' Ignores checkbox changes made to other items in the same ListView.
            If e.Item IsNot Me.ListViewItem Then Return
            ' Calls the overridable Checked property. For the "All" entry this runs its override,
            ' so a user click on "All" is passed on to every other entry in the list.
            Me.Checked = e.Item.Checked
        End Sub
    End Class
    ''' <summary>
    ''' Represents an "All Module" ListViewItem added to a <see cref="ControlModuleList"/>.
    ''' <para/>Its checked state always represents the state of all of the other <see cref="ControlModuleSelectionItem"/> that are associated with that <see cref="ControlModuleList"/>.<br/>
    ''' Meaning it will always be checked if all of the other <see cref="ControlModuleSelectionItem"/>s are checked. If nothing is checked, then it will also be unchecked.
    ''' </summary>
    Public Class ControlModuleSelctionItemAll
        Inherits ControlModuleSelectionItem
        ''' <summary>
        ''' Gets or sets whether the <see cref="ControlModuleSelctionItemAll"/> Module is checked (True) or not (False).
        ''' <para/> Setting this property will also set all the checked state of all of the other <see cref="ControlModuleSelectionItem"/>s in the ListView.
        ''' </summary>
        Public Overrides Property Checked As Boolean
            Get
                ' Returns only this entry's own checkbox. It is not recomputed from the other
                ' entries.
                Return MyBase.Checked
            End Get
            Set(value As Boolean)
                ' Does nothing when the "All" entry is not in a ListView, so neither the other
                ' entries nor its own checkbox change.
                If Me.ListViewItem Is Nothing OrElse Me.ListViewItem.ListView Is Nothing Then Return
                'First set the Checked state of all the other Module Selection items in the listview
                For Each ListViewItem As ListViewItem In Me.ListViewItem.ListView.Items
                    ' Skipped here because its own checkbox is set after the loop, through MyBase.
                    If TypeOf ListViewItem.Tag Is ControlModuleSelctionItemAll Then Continue For ' Dont change the state of this insatnce of Control Module Selection Item!
                    Dim CurrentItem As ControlModuleSelectionItem = TryCast(ListViewItem.Tag, ControlModuleSelectionItem)
                    ' Items whose Tag is not a ControlModuleSelectionItem are left unchanged.
                    If CurrentItem Is Nothing Then Continue For
                    ' Only items currently in the ListView are reached, so hidden entries keep
                    ' their state.
                    CurrentItem.Checked = value
                Next
                'Set the checked state also on this instance of Control Module Selection Item
                MyBase.Checked = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the <see cref="EnumControlModules.All"/> value for the "All Module".<br/>
        ''' To retrieve a list of all modules instead, which in some cases can be used equivalent to the <see cref="EnumControlModules.All"/> enum,
        ''' us <see cref="ControlModuleList.Modules"/>. 
        ''' </summary>
        Public Overrides ReadOnly Property ModuleType As EnumControlModules
            Get
                Return EnumControlModules.All
            End Get
        End Property

        Friend Sub New(listView As ListView)
            ' The module type passed here is never read back, because ModuleType and ToString are
            ' overridden below. The base constructor still adds the item to the ListView and hooks
            ' ItemChecked.
            MyBase.New(EnumControlModules.Action, listView)
            ' Replaces the text that the base constructor set from the enum name.
            Me.ListViewItem.Text = "All"
            ' Builds a bold font from the current font's family and size.
            Me.ListViewItem.Font = New Font(Me.ListViewItem.Font.FontFamily.Name, Me.ListViewItem.Font.Size, FontStyle.Bold)
        End Sub
        Public Overrides Function ToString() As String
            Return "All"
        End Function
    End Class
End Class
