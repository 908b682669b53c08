' Serves as the grid row paired with a TreeGridNode and holds a back-reference to that node.
' Setting the row's selection passes it on to the node's tree view.
Imports System.Windows.Forms

Namespace Forms
<Serializable()> _
Public Class TreeGridSubItems
    Inherits DataGridViewRow


    Private _TreeNode As TreeGridNode
    Friend Property TreeNode() As TreeGridNode
        Get
            Return _TreeNode
        End Get
        Set(value As TreeGridNode)
            _TreeNode = value
        End Set
    End Property
    Friend Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Sub New()
        ' The row cannot be resized and starts with one text cell, so Cells(0) exists.
        MyBase.Resizable = DataGridViewTriState.False

        Me.Cells.Add(New DataGridViewTextBoxCell)
        Me.Cells(0).ToolTipText = "Treeview Column"
    End Sub
    Public Sub New(ByVal TreeNode As TreeGridNode)
        Me.New()

        _TreeNode = TreeNode
    End Sub

    Public Overrides Property Selected() As Boolean
        Get
            Return MyBase.Selected
        End Get
        Set(value As Boolean)
            MyBase.Selected = value
            ' This runs for either value, so deselecting also selects the node; _TreeNode must be
            ' set and inside a TreeView, which the parameterless constructor does not provide.
            _TreeNode.TreeView.SelectedNode = _TreeNode
        End Set
    End Property
End Class
End Namespace
