' Forwards the TreeView's events to the node they concern, when that node is an AdvancedTreeNode,
' so each node can react to its own checks, expansions, label edits, selection, drawing, mouse and
' keys. Each override runs the base handler first, so the control's subscribers see an event
' before the node does. It then picks the target: e.Node for node events, the hit-tested node for
' mouse events that carry a location, the node under the pointer for Click, DoubleClick and hover,
' and SelectedNode for drag and key events. Nodes of other types, and points off the nodes, get
' nothing. Mouse-move tracking is opt-in: with MouseMoveEventDispatching on, the control remembers
' the node under the pointer and turns raw moves into enter, move and leave calls on it.
Imports System.Windows.Forms

Namespace Forms
    Public Class AdvancedTreeView
        Inherits TreeView

        ''' <summary>
        ''' Opt-in switch for enter/move/leave tracking; it starts off, so OnMouseMove and
        ''' OnMouseLeave forward nothing until it is set.
        ''' </summary>
        Private _MouseMoveEventDispatching As Boolean = False
        ''' <summary>
        ''' The AdvancedTreeNode that last got OnMouseEnter and has not yet got OnMouseLeave;
        ''' Nothing while the pointer is over no such node or tracking is off.
        ''' </summary>
        Private _MouseOverTreeNode As AdvancedTreeNode = Nothing

        Public Property MouseMoveEventDispatching() As Boolean
            Get
                Return _MouseMoveEventDispatching
            End Get
            Set(ByVal value As Boolean)
                _MouseMoveEventDispatching = value
                ' Switching tracking off drops the tracked node without calling its OnMouseLeave.
                ' Switching it back on starts fresh with the next move.
                If Not _MouseMoveEventDispatching Then _MouseOverTreeNode = Nothing
            End Set

        End Property


        Protected Overrides Sub OnAfterCheck(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnAfterCheck(e)
        End Sub

        Protected Overrides Sub OnAfterCollapse(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            MyBase.OnAfterCollapse(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnAfterCollapse(e)

        End Sub

        Protected Overrides Sub OnAfterExpand(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnAfterExpand(e)
        End Sub

        Protected Overrides Sub OnAfterLabelEdit(ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
            MyBase.OnAfterLabelEdit(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnAfterLabelEdit(e)
        End Sub

        Protected Overrides Sub OnAfterSelect(ByVal e As System.Windows.Forms.TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnAfterSelect(e)
        End Sub

        ''' <summary>
        ''' For the cancelable Before events the node gets the same args after the control's
        ''' subscribers, so whatever it sets on e.Cancel comes after what they set.
        ''' </summary>
        Protected Overrides Sub OnBeforeCheck(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            MyBase.OnBeforeCheck(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnBeforeCheck(e)
        End Sub

        Protected Overrides Sub OnBeforeCollapse(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            MyBase.OnBeforeCollapse(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnBeforeCollapse(e)
        End Sub

        Protected Overrides Sub OnBeforeExpand(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            MyBase.OnBeforeExpand(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnBeforeExpand(e)
        End Sub

        Protected Overrides Sub OnBeforeLabelEdit(ByVal e As System.Windows.Forms.NodeLabelEditEventArgs)
            MyBase.OnBeforeLabelEdit(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnBeforeLabelEdit(e)
        End Sub

        Protected Overrides Sub OnBeforeSelect(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
            MyBase.OnBeforeSelect(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnBeforeSelect(e)
        End Sub

        ''' <summary>
        ''' The TreeView raises DrawNode only in its owner-draw modes. The base call comes first, so
        ''' the node's drawing follows that of the control's subscribers.
        ''' </summary>
        Protected Overrides Sub OnDrawNode(ByVal e As System.Windows.Forms.DrawTreeNodeEventArgs)
            MyBase.OnDrawNode(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(e.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnDrawNode(e)
        End Sub

        Protected Overrides Sub OnItemDrag(ByVal e As System.Windows.Forms.ItemDragEventArgs)
            MyBase.OnItemDrag(e)
            ' The target is the selected node, not one taken from the event args. With nothing
            ' selected, or a plain TreeNode selected, nothing is forwarded.
            Dim mTreeNode As AdvancedTreeNode = TryCast(SelectedNode, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnItemDrag(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            MyBase.OnClick(e)
            ' Click and DoubleClick carry no location, so they go to the node under the pointer (Mono
            ' raises them before the selection moves). Off the nodes nothing is forwarded.
            Dim mTreeNode As AdvancedTreeNode = TryCast(GetNodeAt(PointToClient(MousePosition)), AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnClick(e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As System.EventArgs)
            MyBase.OnDoubleClick(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(GetNodeAt(PointToClient(MousePosition)), AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnDoubleClick(e)
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseClick(e)
            ' HitTest on the event's client coordinates gives the node at that point, or Nothing
            ' off the nodes, in which case nothing is forwarded.
            Dim mTreeNode As AdvancedTreeNode = TryCast(HitTest(e.Location).Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnMouseClick(e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(HitTest(e.Location).Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnMouseDoubleClick(e)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseDown(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(HitTest(e.Location).Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(HitTest(e.Location).Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseHover(ByVal e As System.EventArgs)
            MyBase.OnMouseHover(e)
            Dim mHit As TreeViewHitTestInfo
            Dim mTreeNode As AdvancedTreeNode
            ' Hover args carry no location, so the pointer's screen position is converted to
            ' client coordinates for the hit test.
            mHit = HitTest(PointToClient(MousePosition))
            mTreeNode = TryCast(mHit.Node, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnMouseHover(e)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
            MyBase.OnMouseLeave(e)
            ' Leaving the control is leaving the tracked node too.
            If _MouseMoveEventDispatching Then MouseMoveTreeNode(Nothing, Nothing)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseMove(e)
            If _MouseMoveEventDispatching Then
                Dim mHit = HitTest(e.Location)
                ' A node that is not an AdvancedTreeNode casts to Nothing, so moving onto it
                ' counts as leaving the tracked node.
                MouseMoveTreeNode(TryCast(mHit.Node, AdvancedTreeNode), e)
            End If
        End Sub

        ''' <summary>
        ''' Compares the node now under the pointer with the tracked one. Entering a node gives
        ''' OnMouseEnter then OnMouseMove, staying on it gives only OnMouseMove, and moving to empty
        ''' space gives OnMouseLeave. When both are Nothing, nothing happens.
        ''' </summary>
        Private Sub MouseMoveTreeNode(ByVal TreeNode As AdvancedTreeNode, ByVal e As System.Windows.Forms.MouseEventArgs)
            If _MouseMoveEventDispatching Then
                If _MouseOverTreeNode Is Nothing And Not TreeNode Is Nothing Then
                    _MouseOverTreeNode = TreeNode
                    _MouseOverTreeNode.OnMouseEnter(New System.EventArgs)
                    _MouseOverTreeNode.OnMouseMove(e)
                ElseIf Not _MouseOverTreeNode Is Nothing And TreeNode Is Nothing Then
                    _MouseOverTreeNode.OnMouseLeave(New System.EventArgs)
                    _MouseOverTreeNode = Nothing
                ElseIf Not _MouseOverTreeNode Is Nothing And Not TreeNode Is Nothing Then
                    If _MouseOverTreeNode.Equals(TreeNode) Then
                        _MouseOverTreeNode.OnMouseMove(e)
                    Else
                        ' Example: one move takes the pointer from row A straight to row B. A gets
                        ' OnMouseLeave, then B becomes tracked and gets OnMouseEnter and this
                        ' move, all within this one call.
                        _MouseOverTreeNode.OnMouseLeave(New System.EventArgs)
                        _MouseOverTreeNode = TreeNode
                        _MouseOverTreeNode.OnMouseEnter(New System.EventArgs)
                        _MouseOverTreeNode.OnMouseMove(e)
                    End If
                End If
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyDown(e)
            ' Key events have no node of their own, so they go to the selected node, which is the
            ' one keyboard navigation moves.
            Dim mTreeNode As AdvancedTreeNode = TryCast(SelectedNode, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(SelectedNode, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
            MyBase.OnKeyUp(e)
            Dim mTreeNode As AdvancedTreeNode = TryCast(SelectedNode, AdvancedTreeNode)
            If mTreeNode IsNot Nothing Then mTreeNode.OnKeyUp(e)
        End Sub

    End Class
End Namespace
