Namespace Forms

    ''' <summary>
    ''' Representation of a TreeView node in a TreeGridView
    ''' </summary>
    <Serializable()> _
    Public Class TreeGridNode
        Inherits AdvancedTreeNode
        Implements IDisposable

#Region "Fields"

        Private _SubItems As TreeGridSubItems
        Private _TreeGridView As TreeGridView

#End Region

#Region ""

        Public Event TreeGridViewChanged As EventHandler(Of EventArgs)

#End Region

#Region "Properties"

        ''' <summary>
        ''' The tree nodes
        ''' </summary>
        Public Shadows ReadOnly Property Nodes() As TreeGridNodeCollection
            Get
                ' Builds a new wrapper on every call. It carries the current TreeGridView to the
                ' child nodes.
                Return New TreeGridNodeCollection(MyBase.Nodes, _TreeGridView)
            End Get
        End Property

        ''' <summary>
        ''' The TreeGridView that this TreeGridNode belongs to
        ''' </summary>
        Friend Property TreeGridView As TreeGridView
            Get
                Return _TreeGridView
            End Get
            Set(value As TreeGridView)
                If _TreeGridView IsNot Nothing Then
                    ' Takes this node's row out of the old grid before linking it elsewhere, so
                    ' the row never sits in two grids.
                    _TreeGridView.SubItems.Rows.Remove(_SubItems)
                End If
                _TreeGridView = value
                ' If control is set but setting to nothing is set then no need to add stuff
                If _TreeGridView IsNot Nothing Then
                    ' The row index is this node's position in a depth-first walk of the whole
                    ' tree, collapsed nodes included. For roots A (children A1, A2) and B, the
                    ' indexes are A=0, A1=1, A2=2, B=3.
                    Dim rowIndex As Integer = CalculateGridRowIndex(Me)
                    ' -1 means the node was not found under TreeView.Nodes, and no row is added.
                    If rowIndex >= 0 Then
                        ' Inserts when the index is inside the current rows. Otherwise the row is
                        ' appended at the end.
                        If _TreeGridView.SubItems.Rows.Count > rowIndex Then
                            _TreeGridView.SubItems.Rows.Insert(rowIndex, _SubItems)
                        Else
                            _TreeGridView.SubItems.Rows.Add(_SubItems)
                        End If

                        ' Root rows are always shown. Deeper rows are shown when every ancestor is expanded.
                        If AncestorsExpanded() Then
                            ShowSubItems()
                        Else
                            HideSubItems()
                        End If
                    End If
                End If
                ' Also raised when the node is unlinked by setting Nothing.
                OnTreeGridViewChanged()
            End Set
        End Property

        ''' <summary>
        ''' The TreeGridSubItems row for this node
        ''' </summary>
        Public ReadOnly Property SubItems() As TreeGridSubItems
            Get
                Return _SubItems
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TreeGridNode"/> class.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Each node owns exactly one subitems row, created here and disposed in Dispose.
            _SubItems = New TreeGridSubItems(Me)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TreeGridNode" /> class.
        ''' </summary>
        ''' <param name="text"></param>
        Public Sub New(ByVal text As String)
            MyBase.New(text)
            _SubItems = New TreeGridSubItems(Me)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TreeGridNode" /> class.
        ''' </summary>
        ''' <param name="serializationInfo">The SerializationInfo to populate with data. </param>
        ''' <param name="context">The destination (see StreamingContext) for this serialization.</param>
        Public Sub New(ByVal serializationInfo As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(serializationInfo, context)
            _SubItems = New TreeGridSubItems(Me)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TreeGridNode" /> class.
        ''' </summary>
        ''' <param name="text"></param>
        ''' <param name="children"></param>
        Public Sub New(ByVal text As String, ByVal children As System.Windows.Forms.TreeNode())
            MyBase.New(text, children)
            _SubItems = New TreeGridSubItems(Me)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TreeGridNode" /> class.
        ''' </summary>
        ''' <param name="text"></param>
        ''' <param name="ImageIndex"></param>
        ''' <param name="selectedImageIndex"></param>
        Public Sub New(ByVal text As String, ByVal ImageIndex As Integer, ByVal selectedImageIndex As Integer)
            MyBase.New(text, ImageIndex, selectedImageIndex)
            _SubItems = New TreeGridSubItems(Me)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="TreeGridNode" /> class.
        ''' </summary>
        ''' <param name="text"></param>
        ''' <param name="imageIndex"></param>
        ''' <param name="selectedImageIndex"></param>
        ''' <param name="children"></param>
        Public Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer, ByVal children As AdvancedTreeNode())
            MyBase.New(text, imageIndex, selectedImageIndex, children)
            _SubItems = New TreeGridSubItems(Me)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Shows this node and all subnodes its subitems
        ''' </summary>
        Friend Sub ShowSubItems()
            _SubItems.Visible = True
            If _TreeGridView IsNot Nothing Then
                ' Matches the grid row height to the tree's line height so rows line up with
                ' nodes.
                _SubItems.Height = _TreeGridView.TreeView.ItemHeight
            End If

            ' Also make children visible
            For Each Node As TreeGridNode In Nodes
                ' Children are shown only when this node is expanded. A collapsed child's own children stay hidden.
                If IsExpanded Then
                    Node.ShowSubItems()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns True when every ancestor of this node is expanded
        ''' </summary>
        Private Function AncestorsExpanded() As Boolean
            Dim p As System.Windows.Forms.TreeNode = Parent
            While p IsNot Nothing
                If Not p.IsExpanded Then Return False
                p = p.Parent
            End While
            Return True
        End Function

        ''' <summary>
        ''' Hides this node and all subnodes its subitems
        ''' </summary>
        Friend Sub HideSubItems()
            _SubItems.Visible = False
            ' Hiding applies to every descendant, whether visible or not.
            For Each Node As TreeGridNode In Nodes
                Node.HideSubItems()
            Next
        End Sub

#End Region

#Region "Events"

        ''' <summary>
        ''' Gets called when expanding is done
        ''' </summary>
        ''' <param name="e"></param>
        Friend Overrides Sub OnAfterExpand(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            ' Show The subnodes of this node to
            For Each Node As TreeGridNode In Nodes
                ' Only direct children are passed here. ShowSubItems goes further only into
                ' visible descendants.
                Node.ShowSubItems()
            Next
            MyBase.OnAfterExpand(e)
        End Sub

        ''' <summary>
        ''' Gets called when collapsing is done
        ''' </summary>
        ''' <param name="e"></param>
        Friend Overrides Sub OnAfterCollapse(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            ' Hide the subnodes of this node to
            For Each Node As TreeGridNode In Nodes
                Node.HideSubItems()
            Next
            MyBase.OnAfterCollapse(e)
        End Sub

        ''' <summary>
        ''' Raised after TreeGridView has been changed
        ''' </summary>
        Protected Overridable Sub OnTreeGridViewChanged()
            RaiseEvent TreeGridViewChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Calculates the DataGridView rowIndex to insert the SubItems row at
        ''' </summary>
        ''' <param name="treeNode"></param>
        ''' <returns></returns>
        Private Function CalculateGridRowIndex(ByVal treeNode As System.Windows.Forms.TreeNode) As Integer
            Dim index As Integer = -1
            For Each Node As TreeNode In TreeView.Nodes
                If CountTreeNodesUnitl(treeNode, Node, index) Then
                    Return index
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Counts the amount of treenodes before treeNode excluding node index
        ''' </summary>
        ''' <param name="treeNode"></param>
        ''' <param name="startNode"></param>
        ''' <returns></returns>
        Private Function CountTreeNodesUnitl(ByVal treeNode As System.Windows.Forms.TreeNode, ByVal startNode As System.Windows.Forms.TreeNode, ByRef Index As Integer) As Boolean
            ' The counter goes up before the match test, so the first node gets 0 when the caller
            ' starts at -1.
            Index += 1
            If treeNode Is startNode Then Return True
            For Each Node As TreeNode In startNode.Nodes
                If CountTreeNodesUnitl(treeNode, Node, Index) Then Return True
            Next
            Return False
        End Function

#End Region

#Region "IDisposable Support"

        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' Removes the row from the grid and raises TreeGridViewChanged before the row
                    ' itself is disposed.
                    TreeGridView = Nothing

                    _SubItems.Dispose()
                End If
            End If
            ' Set even when disposing is False, so later calls do nothing.
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
