' Hosts a tree view inside a column of a data grid, so that tree nodes and grid rows form one
' table. The constructor puts the tree into a container column, and RowHeight keeps the tree's
' item height and the grid's row height equal so each node lines up with its row. Selection is
' mirrored both ways: the tree's AfterSelect selects the node's grid row, and the grid's
' SelectionChanged selects the row's node. FullRowSelect decides whether either side keeps a
' selection at all. Tree expand, collapse and select events are raised again with
' TreeGridNode-typed arguments, and every expand recalculates the tree column width from the
' visible nodes.
Imports System.ComponentModel

Namespace Forms
Public Class TreeGridView

    Public Enum EnumAutosize
        [None] = 0
        GrowOnly = 1
        GrowAndShrink = 2
    End Enum

    ''' <summary>
    ''' The tree already exists here, because field initializers run right after MyBase.New and
    ''' before the rest of the constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu

        ' Add Treeview
        Dim TreeColumn As New DataGridViewContainerColumn(Me.TreeView)
        ' TreeViewColumn looks the column up by this name, so both must change together.
        TreeColumn.Name = "TreeView"
        TreeColumn.HeaderText = "TreeView"
        SubItems.Columns.Add(TreeColumn)
        Me.TreeView.Visible = True

        Me.SubItems.AutoSize = True
        ' The tree's own line height is too low for the grid to draw the text of its cells, so the
        ' tree takes the grid's row height.
        Me.RowHeight = Me.SubItems.RowTemplate.Height

    End Sub

#Region " SubClasses "
    ''' <summary>
    ''' The selection stays visible when the tree loses focus, the missing border lets the tree
    ''' blend into its grid cell, and OwnerDrawText sends text drawing to the DrawNode handler
    ''' below.
    ''' </summary>
    Private WithEvents _TreeView As New AdvancedTreeView With {.HideSelection = False, .BorderStyle = System.Windows.Forms.BorderStyle.None, .DrawMode = TreeViewDrawMode.OwnerDrawText}

#End Region

#Region " Properties "

    Friend ReadOnly Property TreeView() As AdvancedTreeView
        Get
            Return Me._TreeView
        End Get
    End Property

    Friend ReadOnly Property SubItemGrid() As DataGridView
        Get
            Return Me.SubItems
        End Get
    End Property
    ''' <summary>
    ''' Wraps the inner tree's node collection, and the attribute keeps the nodes out of
    ''' designer-generated code.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Category("Data")> _
    Overloads ReadOnly Property Nodes() As TreeGridNodeCollection
        Get
            Return Me._Nodes
        End Get
    End Property

    ''' <summary>
    ''' This is the grid's own column collection, including the tree column added by the
    ''' constructor, so column indexes count that column too.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), _
     Category("Data")> _
    Overloads ReadOnly Property Columns() As DataGridViewColumnCollection
        Get
            Return Me.SubItems.Columns
        End Get
    End Property

    <Category("Appearance")> _
    Public Property ImageList() As System.Windows.Forms.ImageList
        Get
            Return TreeView.ImageList
        End Get
        Set(ByVal value As System.Windows.Forms.ImageList)
            TreeView.ImageList = value
        End Set
    End Property

    <Category("Behaviour")> _
    Public Property TreeColumnAutosizeMode() As EnumAutosize
        Get
            Return _TreeColumnAutosizeMode
        End Get
        Set(ByVal value As EnumAutosize)
            _TreeColumnAutosizeMode = value
        End Set
    End Property
    ''' <summary>
    ''' Only AutoSizeTreeViewColumn reads this, so a new mode takes effect on the next expand or
    ''' explicit autosize call.
    ''' </summary>
    Dim _TreeColumnAutosizeMode As EnumAutosize = EnumAutosize.GrowOnly
#End Region

#Region " Colors "
    ''' <summary>
    ''' Setting the colour also pushes it to the grid background and the tree, so the parts look
    ''' like one surface; the getter reads only the base value.
    ''' </summary>
    Overrides Property BackColor() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
            SubItems.BackgroundColor = Value
            TreeView.BackColor = Value
        End Set
    End Property


    ''' <summary>
    ''' The fore colour is copied to the grid and the tree in the same way.
    ''' </summary>
    Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.ForeColor = Value
            SubItems.ForeColor = Value
            TreeView.ForeColor = Value
        End Set
    End Property

#End Region

#Region " Treeview "

    ''' <summary>
    ''' This must stay below _TreeView: field initializers run in declaration order, and if it were
    ''' placed above, Me._TreeView would still be Nothing and this line would throw.
    ''' </summary>
    Private _Nodes As New TreeGridNodeCollection(Me._TreeView.Nodes, Me)

    ReadOnly Property TreeViewColumn() As DataGridViewColumn
        Get
            Return Me.SubItems.Columns("TreeView")
        End Get
    End Property
#End Region

#Region " Selection "
    Public Property FullRowSelect() As Boolean
        Get
            Return _FullRowSelect
        End Get
        Set(ByVal value As Boolean)
            ' Turning FullRowSelect off also clears _MultiSelect and switches the grid to
            ' row-header selection. The field's default of True does not touch the grid's
            ' SelectionMode; only this setter does.
            _FullRowSelect = value
            If Not _FullRowSelect Then
                _MultiSelect = False
                SubItems.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            Else
                SubItems.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            End If
        End Set
    End Property

    Private _FullRowSelect As Boolean = True

    Private _MultiSelect As Boolean = False

    ''' <summary>
    ''' Returns Nothing when nothing is selected or when the selected node is not a TreeGridNode.
    ''' </summary>
    Public Property SelectedNode() As TreeGridNode
        Get
            Return TryCast(TreeView.SelectedNode, TreeGridNode)
        End Get
        Set(ByVal value As TreeGridNode)
            TreeView.SelectedNode = value
        End Set
    End Property
#End Region

#Region " Items "

    ''' <summary>
    ''' The setter copies the tree's resulting ItemHeight, not value, to the row template and to
    ''' every existing row, so the rows match whatever height the tree accepted.
    ''' </summary>
    Public Property RowHeight() As Integer
        Get
            Return TreeView.ItemHeight
        End Get
        Set(ByVal value As Integer)
            TreeView.ItemHeight = value
            SubItems.RowTemplate.Height = TreeView.ItemHeight
            For Each item As DataGridViewRow In SubItems.Rows
                item.Height = TreeView.ItemHeight
            Next
        End Set
    End Property


#End Region

#Region " Expanding/Collapsing "

    ''' <summary>
    ''' Passes the control itself instead of the child that gets focus, so focusing the tree or grid
    ''' computes the scroll position for the whole control rather than for that child.
    ''' </summary>
    Protected Overrides Function ScrollToControl(ByVal activeControl As System.Windows.Forms.Control) As System.Drawing.Point
        Return MyBase.ScrollToControl(Me)
    End Function

    ''' <summary>
    ''' Expands the node together with all of its descendants.
    ''' </summary>
    Public Sub ExpandAll(ByVal parentNode As TreeNode)
        parentNode.ExpandAll()
    End Sub

    Public Sub ExpandAll()
        For Each item As TreeNode In TreeView.Nodes
            ExpandAll(item)
        Next
    End Sub

    Public Sub CollapseAll(ByVal parentNode As TreeNode)
        parentNode.Collapse()
    End Sub

    Public Sub CollapseAll()
        For Each item As TreeNode In TreeView.Nodes
            CollapseAll(item)
        Next
    End Sub

    ''' <summary>
    ''' Expands only the direct children; parentNode itself and its grandchildren keep their state.
    ''' </summary>
    Public Sub ExpandLevel(ByVal parentNode As TreeNode)
        For Each level1Item As TreeNode In parentNode.Nodes
            level1Item.Expand()
        Next
    End Sub

    Public Sub CollapseLevel(ByVal parentNode As TreeNode)
        For Each level1Item As TreeNode In parentNode.Nodes
            level1Item.Collapse()
        Next
    End Sub

#End Region

#Region " Autosizing "

    ''' <summary>
    ''' Returns the widest visible tree row in pixels, never less than 50: each root's subtree width
    ''' plus 20. For example, with an indent of 19 and an expanded root whose widest child sits at
    ''' level 1 with 80 px of text, that child gives 80 + 19 + 19 = 118, so the result is 138. Every
    ''' root must be a TreeGridNode, because the loop variable's type casts each one.
    ''' </summary>
    Private Function GetVisibleTreeNodeWidth() As Integer
        Dim maxWidth As Integer = 50
        For Each node As TreeGridNode In Me.TreeView.Nodes
            Dim w As Integer = MeasureVisibleTreeNodeWidth(node) + 20
            If w > maxWidth Then
                maxWidth = w
            End If
        Next
        Return maxWidth
    End Function

    ''' <summary>
    ''' The width is the text width plus one indent per level plus one more indent. Children count
    ''' only when the node is expanded, so collapsed branches never widen the column.
    ''' </summary>
    Private Function MeasureVisibleTreeNodeWidth(ByVal startNode As TreeNode) As Integer
        Dim textwidth As Integer = SeldaRio.Strings.StringTools.MeasureStringWidth(startNode.Text, TreeView.Font)
        Dim nodeWidth As Integer = textwidth + (startNode.Level * startNode.TreeView.Indent) + startNode.TreeView.Indent
        If startNode.IsExpanded Then
            For Each child As TreeNode In startNode.Nodes
                Dim w As Integer = MeasureVisibleTreeNodeWidth(child)
                If w > nodeWidth Then
                    nodeWidth = w
                End If
            Next
        End If
        Return nodeWidth
    End Function

    ''' <summary>
    ''' Acts on the grid's first column. GrowOnly widens it only when it is narrower than the tree,
    ''' GrowAndShrink sets it exactly, and None leaves both the width and the minimum width
    ''' untouched.
    ''' </summary>
    Public Sub AutoSizeTreeViewColumn()
        Dim treeWidth As Integer = GetVisibleTreeNodeWidth()
        Select Case Me.TreeColumnAutosizeMode
            Case EnumAutosize.GrowOnly
                If Me.Columns.Count > 0 Then
                    If Me.Columns(0).Width < treeWidth Then
                        Me.Columns(0).Width = treeWidth
                    End If
                End If
            Case EnumAutosize.GrowAndShrink
                If Me.Columns.Count > 0 Then
                    Me.Columns(0).Width = treeWidth
                End If
        End Select
        ' The minimum width stops the column from being dragged narrower than the visible nodes.
        ' In GrowAndShrink it follows the tree down as well as up.
        If SubItems.Columns.Count > 0 And Me.TreeColumnAutosizeMode <> EnumAutosize.None Then
            SubItems.Columns(0).MinimumWidth = treeWidth
        End If
    End Sub

    ''' <summary>
    ''' The grid's own autoresize runs first, so the tree width set afterwards wins for the first
    ''' column.
    ''' </summary>
    Public Sub AutosizeColumns()
        SubItemGrid.AutoResizeColumns()
        AutoSizeTreeViewColumn()
    End Sub
#End Region

#Region " Event Handlers "

    ''' <summary>
    ''' With FullRowSelect on, the node's own grid row becomes the only selected row; otherwise the
    ''' grid selection is cleared. AfterNodeSelect is raised in both cases, and the node must be a
    ''' TreeGridNode because the CType throws otherwise.
    ''' </summary>
    Private Sub TreeColumn_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _TreeView.AfterSelect
        If FullRowSelect Then
            Dim tgn = TryCast(e.Node, TreeGridNode)
            If tgn IsNot Nothing Then
                SubItems.ClearSelection()
                tgn.SubItems.Selected = True
            End If
        Else
            SubItems.ClearSelection()
        End If
        RaiseEvent AfterNodeSelect(Me, New TreeGridViewEventArgs(CType(e.Node, TreeGridNode), e.Action))
    End Sub

    Private Sub _TreeView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _TreeView.BeforeSelect
        ' A handler's Cancel is handed back to the tree.
        Dim args As New TreeGridViewCancelEventArgs(CType(e.Node, TreeGridNode), e.Cancel, e.Action)
        RaiseEvent BeforeNodeSelect(Me, args)
        e.Cancel = args.Cancel
    End Sub

    ''' <summary>
    ''' The first selected cell picks the row, and a TreeGridSubItems row points back to its node.
    ''' That node is selected only while it is still attached to a tree. Without FullRowSelect, any
    ''' grid selection deselects the tree node.
    ''' </summary>
    Private Sub SubItems_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SubItems.SelectionChanged
        If FullRowSelect Then
            If SubItems.SelectedCells.Count > 0 Then
                Dim dgr = TryCast(SubItems.SelectedCells(0).OwningRow, TreeGridSubItems)
                If dgr IsNot Nothing Then
                    If Not dgr.TreeNode Is Nothing Then
                        If Not dgr.TreeNode.TreeView Is Nothing Then
                            dgr.TreeNode.TreeView.SelectedNode = dgr.TreeNode
                        End If
                    End If
                End If
            End If
        Else
            TreeView.SelectedNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The selected node is filled with the highlight colours whether or not the tree has focus.
    ''' Other nodes use their own ForeColor, or the tree's when theirs is Color.Empty, on the system
    ''' window colour rather than BackColor. Text uses the node's font, or the tree's font when the
    ''' node has none, and is centred vertically.
    ''' </summary>
    Private Sub DrawTreeNodeHighlightSelectedEvenWithoutFocus(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs) Handles _TreeView.DrawNode
        Dim textColor As Color
        Dim senderTreeView = CType(sender, System.Windows.Forms.TreeView)
        If e.Node Is senderTreeView.SelectedNode Then
            textColor = SystemColors.HighlightText
            e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
        Else
            textColor = CType(IIf(e.Node.ForeColor = Color.Empty, CType(sender, System.Windows.Forms.TreeView).ForeColor, e.Node.ForeColor), Color)
            e.Graphics.FillRectangle(SystemBrushes.Window, e.Bounds)
        End If
        TextRenderer.DrawText(e.Graphics, e.Node.Text, If(e.Node.NodeFont, e.Node.TreeView.Font), e.Bounds, textColor, TextFormatFlags.VerticalCenter)
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' The handlers below raise these from the inner tree's events, and any Cancel set on a Before
    ''' event is copied back to the tree.
    ''' </summary>
    Event BeforeTreeExpand As EventHandler(Of TreeGridViewCancelEventArgs)
    Event AfterTreeExpand As EventHandler(Of TreeGridViewEventArgs)

    Event BeforeTreeCollapse As EventHandler(Of TreeGridViewCancelEventArgs)
    Event AfterTreeCollapse As EventHandler(Of TreeGridViewEventArgs)

    Event BeforeNodeSelect As EventHandler(Of TreeGridViewCancelEventArgs)
    Event AfterNodeSelect As EventHandler(Of TreeGridViewEventArgs)

#End Region

#Region " ReRaising Events "

    ''' <summary>
    ''' Expanding shows more nodes, so the column is resized before handlers hear of it. Collapsing
    ''' does not resize, so GrowAndShrink only shrinks on the next expand or explicit call.
    ''' </summary>
    Private Sub TreeColumn_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _TreeView.AfterExpand
        AutoSizeTreeViewColumn()
        RaiseEvent AfterTreeExpand(Me, New TreeGridViewEventArgs(e))
    End Sub

    Private Sub _TreeView_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _TreeView.BeforeExpand
        ' A handler's Cancel is handed back to the tree.
        Dim args As New TreeGridViewCancelEventArgs(e)
        RaiseEvent BeforeTreeExpand(Me, args)
        e.Cancel = args.Cancel
    End Sub

    Private Sub _TreeView_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles _TreeView.BeforeCollapse
        ' A handler's Cancel is handed back to the tree.
        Dim args As New TreeGridViewCancelEventArgs(e)
        RaiseEvent BeforeTreeCollapse(Me, args)
        e.Cancel = args.Cancel
    End Sub

    Private Sub _TreeView_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles _TreeView.AfterCollapse
        RaiseEvent AfterTreeCollapse(Me, New TreeGridViewEventArgs(e))
    End Sub

    ''' <summary>
    ''' Wheel turns over the inner tree are passed to this control's OnMouseWheel, so its own
    ''' MouseWheel handlers see them.
    ''' </summary>
    Private Sub _TreeView_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _TreeView.MouseWheel
        Me.OnMouseWheel(e)
    End Sub

#End Region

End Class
End Namespace
