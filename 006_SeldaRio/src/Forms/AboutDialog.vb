' Fills the three tabs of an about dialog on demand: each tab's Enter event calls its refresh
' routine, so the data is read again each time that tab is entered. The assemblies tab lists every
' assembly loaded in the current AppDomain, sorted into Resources, System and Application groups.
' Each row keeps its Assembly object in Tag, so a double-click can pass it to PropertyGridDialog.
' The general tab reads My.Application.Info, while the host tab shows machine, user, memory and OS
' values, with byte counts formatted through one ByteSizeConverter.
Imports Microsoft.VisualBasic.ApplicationServices
Namespace Forms
  ''' <summary>
  ''' Shows informations about the application, the host and loaded assemblies.
  ''' </summary>
  Public Class AboutDialog

#Region "Konstruktor"

    Public Sub New()

      ' Dieser Aufruf ist für den Designer erforderlich.
      InitializeComponent()

      ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first so the designer controls exist; the extra text
    ''' is appended on a new line after whatever TextBoxThirdParty already holds.
    ''' </summary>
    Public Sub New(ByVal additionalCopyright As String)
      Me.New()

      TextBoxThirdParty.Text &= vbCrLf & additionalCopyright

      ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
#End Region

#Region "Assemblies"
    ''' <summary>
    ''' Clears the items, classifies each loaded assembly by its simple name, stores the assembly in
    ''' the row, and sorts the finished list.
    ''' </summary>
    Public Sub RefreshAssemblys()
      ListViewAssamblies.Items.Clear()

      Dim applicationAssemblys As ListViewGroup = ListViewAssamblies.Groups.Add("Application", "Application")
      Dim SystemAssemblys As ListViewGroup = ListViewAssamblies.Groups.Add("System", "System")
      Dim ResourcesAssemblys As ListViewGroup = ListViewAssamblies.Groups.Add("Resources", "Resources")
      Dim item As ListViewItem
      For Each Assembly As System.Reflection.Assembly In System.AppDomain.CurrentDomain.GetAssemblies()
        ' Tested first, so a satellite name such as "System.Windows.Forms.resources" lands in
        ' Resources although it also contains "System.". Only this test ignores case, and only
        ' resource rows get a fourth column with the culture.
        If (Assembly.GetName().Name.ToLower().EndsWith("resources")) Then
          item = ListViewAssamblies.Items.Add(Assembly.GetName().Name)
          item.Group = ResourcesAssemblys
          item.SubItems.Add(Assembly.GetName().Version.ToString())
          item.SubItems.Add(Assembly.ImageRuntimeVersion)
          item.SubItems.Add(Assembly.GetName.CultureInfo.ToString())
        ElseIf (Assembly.GetName().Name.Contains("System.") _
                Or Assembly.GetName().Name.Contains("Microsoft.") _
                Or Assembly.GetName().Name = "System" _
                Or Assembly.GetName().Name.Contains("mscorlib") _
                Or Assembly.GetName().Name.Contains("vshost")) Then
          ' Reached for names containing "System.", "Microsoft.", "mscorlib" or "vshost" anywhere,
          ' or equal to "System". These checks are case-sensitive, and all other names fall
          ' through to Application.
          item = ListViewAssamblies.Items.Add(Assembly.GetName().Name)
          item.Group = SystemAssemblys
          item.SubItems.Add(Assembly.GetName().Version.ToString())
          item.SubItems.Add(Assembly.ImageRuntimeVersion)
        Else
          item = ListViewAssamblies.Items.Add(Assembly.GetName().Name)
          item.Group = applicationAssemblys
          item.SubItems.Add(Assembly.GetName().Version.ToString())
          item.SubItems.Add(Assembly.ImageRuntimeVersion)
        End If

        ' The double-click handler reads this Tag back from the selected row.
        item.Tag = Assembly
      Next

      ' Sorting compares the item text, which is the assembly name, so "System.Xml" is listed
      ' before "System.Data".
      ListViewAssamblies.Sorting = System.Windows.Forms.SortOrder.Descending
      ListViewAssamblies.Sort()

    End Sub
#End Region

#Region "General"
    Public Sub RefreshGeneral()
      Dim title As String
      'Titel übernehmen oder den Assamblynamen nehmen
      If My.Application.Info.Title <> "" Then
        title = My.Application.Info.Title
      Else
        title = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
      End If
      Me.Text = String.Format("Info {0}", title)
      'Version setzen
      LabelProductName.Text = My.Application.Info.ProductName
      LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
      LabelCopyright.Text = My.Application.Info.Copyright
      LabelCompanyName.Text = My.Application.Info.CompanyName
      TextBoxDescription.Text = My.Application.Info.Description

    End Sub
#End Region

#Region "HostInfo"
    Public Sub RefreshHostInfo()
      ListViewHostInfo.Items.Clear()

      ' One converter serves all three memory rows: each FromBytes call replaces the previous
      ' value before toStringDezimal reads it.
      Dim bsc As New SeldaRio.Converters.ByteSizeConverter()
      Dim generalGroup As ListViewGroup = ListViewHostInfo.Groups.Add("General", "General")
      Dim memoryGroup As ListViewGroup = ListViewHostInfo.Groups.Add("Memory", "Memory")
      Dim osGroup As ListViewGroup = ListViewHostInfo.Groups.Add("Operating System", "Operating System")
      Dim item As ListViewItem

      item = ListViewHostInfo.Items.Add("Host Name")
      item.SubItems.Add(My.Computer.Name)
      item.Group = generalGroup
      item = ListViewHostInfo.Items.Add("User Name")
      item.SubItems.Add(My.User.Name)
      item.Group = generalGroup
      item = ListViewHostInfo.Items.Add("CLR Version")
      item.SubItems.Add(Environment.Version.ToString)
      item.Group = generalGroup

      item = ListViewHostInfo.Items.Add("Application Memory")
      ' Environment.WorkingSet is the physical memory mapped to this process, in bytes.
      bsc.FromBytes(Environment.WorkingSet)
      item.SubItems.Add(bsc.toStringDezimal())
      item.Group = memoryGroup
      item = ListViewHostInfo.Items.Add("Available Memory")
      ' CLng converts the unsigned byte count to Long before it is passed to FromBytes.
      bsc.FromBytes(CLng(My.Computer.Info.AvailablePhysicalMemory))
      item.SubItems.Add(bsc.toStringDezimal())
      item.Group = memoryGroup
      item = ListViewHostInfo.Items.Add("Total Memory")
      bsc.FromBytes(CLng(My.Computer.Info.TotalPhysicalMemory))
      item.SubItems.Add(bsc.toStringDezimal())
      item.Group = memoryGroup

      item = ListViewHostInfo.Items.Add("OS Name")
      item.SubItems.Add(My.Computer.Info.OSFullName)
      item.Group = osGroup
      item = ListViewHostInfo.Items.Add("OS Platform")
      item.SubItems.Add(My.Computer.Info.OSPlatform)
      item.Group = osGroup
      item = ListViewHostInfo.Items.Add("OS Version")
      item.SubItems.Add(Environment.OSVersion.ToString)
      item.Group = osGroup

    End Sub
#End Region

#Region "Events"
    ''' <summary>
    ''' Enter fires on every visit to the tab, so the list is rebuilt each time rather than kept
    ''' from an earlier visit.
    ''' </summary>
    Private Sub TabPageAssamblys_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPageAssamblys.Enter
      RefreshAssemblys()
    End Sub

    Private Sub TabPageGeneral_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPageGeneral.Enter
      RefreshGeneral()
    End Sub

    Private Sub TabPageHostInfo_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPageHostInfo.Enter
      RefreshHostInfo()
    End Sub

    Private Sub ListViewAssamblies_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewAssamblies.DoubleClick
      ' Does nothing when no row is selected; with several selected, only the first one is shown.
      If ListViewAssamblies.SelectedItems.Count > 0 Then
        Using dialog As New PropertyGridDialog()
          dialog.ShowDialog(ListViewAssamblies.SelectedItems.Item(0).Tag)
        End Using
      End If

    End Sub
#End Region

  End Class
End Namespace
