' Shows a tabbed preview of taglist rows, one tab and grid per control module type, and returns
' only the rows the user ticked. The constructor calls Init, which builds each grid with a leading
' checkbox column, binds it to its DataTable and records it in Dict. SelectAll, SelectNone,
' GetSelectedModules and SortKeepingSelection all work on Dict and expect the checkbox to be
' column 0. The Import and Cancel buttons set the dialog result and close the form.
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Taglist.Import
Public Class ImportPreview
    ''' <summary>
    ''' One grid per module type, keyed as in the constructor's dictionary; Init runs only from the
    ''' constructor, and a second run would throw on Dict.Add for an existing key.
    ''' </summary>
    Private Dict As New Dictionary(Of EnumControlModules, DataGridView)
    Public Sub New(Modules As Dictionary(Of EnumControlModules, DataTable))

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Init(Modules)
    End Sub

    Private Sub Init(Modules As Dictionary(Of EnumControlModules, DataTable))
        ' Removes any pages already on the control, so only module tabs remain.
        TabControl.TabPages.Clear()

        For Each ModuleType As EnumControlModules In Modules.Keys

            Dim Table As DataTable = Modules(ModuleType)

            Dim Page As New TabPage(ModuleType.ToString)
            Dim Grid As DataGridView = New DataGridView()
            Page.Controls.Add(Grid)
            Grid.Dock = DockStyle.Fill
            ' Added before DataSource is set, so this column is index 0 and the bound columns
            ' follow it.
            Grid.Columns.Add(New DataGridViewCheckBoxColumn With {.HeaderText = "Selection", .FalseValue = False, .TrueValue = True})
            Grid.Columns.Item(0).ContextMenuStrip = Me.ContextMenuStripSelection
            Grid.ContextMenuStrip = Me.ContextMenuStripSelection
            ' Sorting the bound grid rebuilds its rows and drops the unbound ticks, so the bound
            ' columns are sorted by SortKeepingSelection, which puts the ticks back.
            AddHandler Grid.ColumnAdded, Sub(s As Object, e As DataGridViewColumnEventArgs) e.Column.SortMode = DataGridViewColumnSortMode.Programmatic
            ' The checkbox column was added before the ColumnAdded handler, so it keeps its own
            ' sort mode and SortKeepingSelection ignores clicks on its header.
            AddHandler Grid.ColumnHeaderMouseClick, AddressOf SortKeepingSelection
            ' Binding through a BindingSource makes each row's DataBoundItem a DataRowView, which
            ' GetSelectedModules and SortKeepingSelection cast to reach the DataRow.
            Dim bs As New BindingSource
            bs.DataSource = Table
            Grid.DataSource = bs
            ' Without the new-row placeholder, every grid row has a DataBoundItem, so the
            ' DataRowView casts elsewhere do not meet Nothing.
            Grid.AllowUserToAddRows = False
            Grid.AllowUserToDeleteRows = False
            TabControl.TabPages.Add(Page)
            Dict.Add(ModuleType, Grid)

        Next

    End Sub
    Private Sub SelectAll()
        For Each Grid As DataGridView In Dict.Values
            Dim Column As DataGridViewColumn = Grid.Columns(0)
            If TypeOf Column Is DataGridViewCheckBoxColumn Then
                For Each Row As DataGridViewRow In Grid.Rows
                    Row.Cells(Column.Index).Value = True
                Next

            End If
        Next
    End Sub

    Private Sub SelectNone()
        For Each Grid As DataGridView In Dict.Values
            Dim Column As DataGridViewColumn = Grid.Columns(0)
            If TypeOf Column Is DataGridViewCheckBoxColumn Then
                For Each Row As DataGridViewRow In Grid.Rows
                    Row.Cells(Column.Index).Value = False
                Next

            End If
        Next
    End Sub

    ''' <summary>
    ''' Every module key gets an entry, even when nothing is ticked; for 3 rows with rows 1 and 3
    ''' ticked, the table holds the source's columns and 2 rows.
    ''' </summary>
    Public Function GetSelectedModules() As Dictionary(Of EnumControlModules, DataTable)
        Dim selectedModules As New Dictionary(Of EnumControlModules, DataTable)
        For Each Key As EnumControlModules In Dict.Keys
            Dim Grid As DataGridView = Dict(Key)
            Dim Column As DataGridViewColumn = Grid.Columns(0)
            Dim DataTable As New DataTable
            selectedModules.Add(Key, DataTable)

            If TypeOf Column Is DataGridViewCheckBoxColumn Then
                For Each Row As DataGridViewRow In Grid.Rows
                    Dim DataRow As DataRow = CType(Row.DataBoundItem, DataRowView).Row
                    ' The schema is copied from the first row only, with names and types but no
                    ' keys or constraints; a grid with no rows gives a table with no columns.
                    If DataTable.Columns.Count = 0 Then
                        For Each c As DataColumn In DataRow.Table.Columns
                            DataTable.Columns.Add(c.ColumnName, c.DataType)
                        Next
                    End If
                    ' EditedFormattedValue also counts a tick still being edited in the cell and
                    ' not yet committed.
                    If Not Row.Cells(Column.Index).EditedFormattedValue = True Then
                        Continue For
                    End If
                    ' ImportRow copies the values into the new table and leaves the source row in
                    ' place.
                    DataTable.ImportRow(DataRow)
                Next

            End If
        Next
        Return selectedModules
    End Function

    Private Sub SortKeepingSelection(sender As Object, e As DataGridViewCellMouseEventArgs)
        Dim Grid As DataGridView = sender
        Dim Column As DataGridViewColumn = Grid.Columns(e.ColumnIndex)
        ' Only the bound columns were set to Programmatic, so clicks on the checkbox header end
        ' here.
        If Column.SortMode <> DataGridViewColumnSortMode.Programmatic Then Exit Sub
        ' Ticks are remembered by DataRow identity because sorting rebuilds the grid rows and
        ' loses the unbound checkbox values.
        Dim Ticked As New HashSet(Of DataRow)(Grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) r.Cells(0).EditedFormattedValue = True).Select(Function(r) CType(r.DataBoundItem, DataRowView).Row))
        ' Toggles direction: a column already sorted ascending goes descending; any other state
        ' goes ascending, so clicks run ascending, descending, ascending.
        Grid.Sort(Column, If(Grid.SortedColumn Is Column AndAlso Grid.SortOrder = SortOrder.Ascending, ComponentModel.ListSortDirection.Descending, ComponentModel.ListSortDirection.Ascending))
        For Each Row As DataGridViewRow In Grid.Rows
            ' Unticked rows are set to False explicitly, so each row's checkbox has a value after
            ' the sort.
            Row.Cells(0).Value = Ticked.Contains(CType(Row.DataBoundItem, DataRowView).Row)
        Next
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAll()
    End Sub

    Private Sub UnselectAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnselectAllToolStripMenuItem.Click
        SelectNone()
    End Sub

    Private Sub ToolStripButtonImportSelected_Click(sender As Object, e As EventArgs) Handles ToolStripButtonImportSelected.Click
        ' Setting DialogResult before Close passes the choice back to the code that showed the
        ' form.
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub ToolStripButtonCancel_Click(sender As Object, e As EventArgs) Handles ToolStripButtonCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
End Namespace
