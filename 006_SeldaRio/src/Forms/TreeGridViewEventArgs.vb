' Event arguments that carry nodes typed as TreeGridNode, so handlers of the TreeGridView events
' need no cast. Each class can be built from a node or by copying the node, the action and, for
' the cancel form, the Cancel flag from plain tree view arguments.
Namespace Forms
Public Class TreeGridViewCancelEventArgs
    Inherits TreeViewCancelEventArgs

    ''' <summary>
    ''' Casts the base node: a node of another type throws InvalidCastException, and Nothing stays
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return CType(MyBase.Node, TreeGridNode)
        End Get
    End Property

    Public Sub New(ByVal node As TreeGridNode, ByVal cancel As Boolean, ByVal action As System.Windows.Forms.TreeViewAction)
        MyBase.New(node, cancel, action)
    End Sub

    Public Sub New(ByVal treeViewEventArgs As TreeViewCancelEventArgs)
        MyBase.New(treeViewEventArgs.Node, treeViewEventArgs.Cancel, treeViewEventArgs.Action)
    End Sub

End Class

Public Class TreeGridViewEventArgs
    Inherits TreeViewEventArgs

    Public ReadOnly Property Node() As TreeGridNode
        Get
            Return CType(MyBase.Node, TreeGridNode)
        End Get
    End Property

    Public Sub New(ByVal Node As TreeGridNode)
        MyBase.New(Node)
    End Sub

    Public Sub New(ByVal node As TreeGridNode, ByVal action As System.Windows.Forms.TreeViewAction)
        MyBase.New(node, action)
    End Sub

    Public Sub New(ByVal treeViewEventArgs As TreeViewEventArgs)
        MyBase.New(treeViewEventArgs.Node, treeViewEventArgs.Action)
    End Sub

End Class
End Namespace
