' Defines a tree node type that carries its own copy of the usual tree view events, so handlers
' can be attached to a single node instead of to the whole tree. Each event is raised only through
' its matching Friend On method, which passes the node itself as sender and forwards the caller's
' event args object unchanged. Nothing in this class calls those methods, so an event fires only
' when other code in the same assembly routes a tree view notification to the node.
Option Strict On
Imports System.Runtime.Serialization 'Required for serialization 
Imports System.ComponentModel

Namespace Forms
#Region "AdvancedTreeNode"
''' <summary>
''' Advanced treenode implementation. Class is only used for free relocation of treeview nodes.
''' </summary>
''' <remarks></remarks>
Public Class AdvancedTreeNode
    Inherits TreeNode

#Region "Methods"
#Region "Constructors"
#Region "Make events visible"
    'If you want to use your item in a designer then you must rename the event without the "Event"
    'This is needed because the Designer automatically creates the declaration
    'and because the declaration must be declared in the class the designer will
    'create the declaration in this class wich is bad. Therefore you must
    'declaer the events without the "Event" and make them visible with a re event.

    Public Event BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
    ''' <summary>
    ''' Each event keeps the tree view's own argument type, so a handler written for the tree view
    ''' can be reused here. The sender, however, is this node rather than the tree view.
    ''' </summary>
    Public Event AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    Public Event BeforeCollapse(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
    Public Event AfterCollapse(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    Public Event BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
    Public Event AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    Public Event AfterCheck(ByVal sender As Object, ByVal e As TreeViewEventArgs)
    ''' <summary>
    ''' For the Before events that take TreeViewCancelEventArgs, a handler can set e.Cancel. The
    ''' caller sees that value after the On method returns, because it holds the same args object.
    ''' </summary>
    Public Event BeforeCheck(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
    Public Event AfterLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs)
    Public Event BeforeLabelEdit(ByVal sender As Object, ByVal e As NodeLabelEditEventArgs)
    Public Event ItemDrag(ByVal sender As Object, ByVal e As ItemDragEventArgs)
    Public Event Click(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event MouseHover(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
    Public Event MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
    ''' <summary>
    ''' DrawNode hands over DrawTreeNodeEventArgs, so a handler can paint this node itself. Whatever
    ''' the handler sets on e is visible to the caller once the raise returns.
    ''' </summary>
    Public Event DrawNode(ByVal sender As Object, ByVal e As DrawTreeNodeEventArgs)
    Public Event KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
    Public Event KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Public Event KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)

#End Region

    ''' <summary>
    ''' Every constructor only forwards to the matching TreeNode constructor and adds no state, so a
    ''' node built here starts out the same as a plain TreeNode.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    Sub New(ByVal text As String)
        MyBase.New(text)
    End Sub

    ''' <summary>
    ''' TreeNode deserialization calls this signature. Without it, a serialized node could not be
    ''' restored as this subclass.
    ''' </summary>
    Sub New(ByVal serializationInfo As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        MyBase.New(serializationInfo, context)
    End Sub

    ''' <summary>
    ''' Children are typed as plain TreeNode here, so a mix of ordinary and advanced nodes can be
    ''' passed in.
    ''' </summary>
    Sub New(ByVal text As String, ByVal children() As TreeNode)
        MyBase.New(text, children)
    End Sub

    Sub New(ByVal text As String, ByVal ImageIndex As Integer, ByVal selectedImageIndex As Integer)
        MyBase.New(text, ImageIndex, selectedImageIndex)
    End Sub

    ''' <summary>
    ''' The cast from AdvancedTreeNode() to TreeNode() is a reference conversion that array
    ''' covariance allows. It succeeds for any array of this type, including an empty one.
    ''' </summary>
    Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer, ByVal children() As AdvancedTreeNode)
        MyBase.New(text, imageIndex, selectedImageIndex, DirectCast(children, TreeNode()))

    End Sub

#End Region

#Region "Do not forget the raise functions"
#Region "Raise functions"

    ''' <summary>
    ''' These On methods are Friend Overridable, so only code in this assembly can raise the events.
    ''' A subclass can override one to act before or instead of raising it.
    ''' </summary>
    Friend Overridable Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
        RaiseEvent BeforeExpand(Me, e)
    End Sub

    Friend Overridable Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
        RaiseEvent AfterExpand(Me, e)
    End Sub


    Friend Overridable Sub OnBeforeCollapse(ByVal e As TreeViewCancelEventArgs)
        RaiseEvent BeforeCollapse(Me, e)
    End Sub

    Friend Overridable Sub OnAfterCollapse(ByVal e As TreeViewEventArgs)
        RaiseEvent AfterCollapse(Me, e)
    End Sub


    ''' <summary>
    ''' A BeforeSelect handler that sets e.Cancel is reported back through the same args object. It
    ''' is up to the caller to check that flag and drop the selection.
    ''' </summary>
    Friend Overridable Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
        RaiseEvent BeforeSelect(Me, e)
    End Sub

    Friend Overridable Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        RaiseEvent AfterSelect(Me, e)
    End Sub


    Friend Overridable Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
        RaiseEvent AfterCheck(Me, e)
    End Sub

    Friend Overridable Sub OnBeforeCheck(ByVal e As TreeViewCancelEventArgs)
        RaiseEvent BeforeCheck(Me, e)
    End Sub


    ''' <summary>
    ''' NodeLabelEditEventArgs is passed on as is. A CancelEdit set by a handler is therefore seen
    ''' by the caller after the raise.
    ''' </summary>
    Friend Overridable Sub OnAfterLabelEdit(ByVal e As NodeLabelEditEventArgs)
        RaiseEvent AfterLabelEdit(Me, e)
    End Sub

    Friend Overridable Sub OnBeforeLabelEdit(ByVal e As NodeLabelEditEventArgs)
        RaiseEvent BeforeLabelEdit(Me, e)
    End Sub


    ''' <summary>
    ''' ItemDrag passes the caller's ItemDragEventArgs, with its Item and Button values, straight to
    ''' handlers.
    ''' </summary>
    Friend Overridable Sub OnItemDrag(ByVal e As ItemDragEventArgs)
        RaiseEvent ItemDrag(Me, e)
    End Sub


    ''' <summary>
    ''' The click, mouse and key raises all follow the same pattern. The sender is swapped for this
    ''' node and the arguments are left untouched.
    ''' </summary>
    Friend Overridable Sub OnClick(ByVal e As EventArgs)
        RaiseEvent Click(Me, e)
    End Sub

    Friend Overridable Sub OnDoubleClick(ByVal e As EventArgs)
        RaiseEvent DoubleClick(Me, e)
    End Sub

    Friend Overridable Sub OnMouseClick(ByVal e As MouseEventArgs)
        RaiseEvent MouseClick(Me, e)
    End Sub

    Friend Overridable Sub OnMouseDoubleClick(ByVal e As MouseEventArgs)
        RaiseEvent MouseDoubleClick(Me, e)
    End Sub

    Friend Overridable Sub OnMouseDown(ByVal e As MouseEventArgs)
        RaiseEvent MouseDown(Me, e)
    End Sub

    Friend Overridable Sub OnMouseUp(ByVal e As MouseEventArgs)
        RaiseEvent MouseUp(Me, e)
    End Sub

    Friend Overridable Sub OnMouseHover(ByVal e As EventArgs)
        RaiseEvent MouseHover(Me, e)
    End Sub

    Friend Overridable Sub OnMouseEnter(ByVal e As EventArgs)
        RaiseEvent MouseEnter(Me, e)
    End Sub

    Friend Overridable Sub OnMouseLeave(ByVal e As EventArgs)
        RaiseEvent MouseLeave(Me, e)
    End Sub

    Friend Overridable Sub OnMouseMove(ByVal e As MouseEventArgs)
        RaiseEvent MouseMove(Me, e)
    End Sub

    ''' <summary>
    ''' This raise returns nothing, so any painting result reaches the caller only through e.
    ''' </summary>
    Friend Overridable Sub OnDrawNode(ByVal e As DrawTreeNodeEventArgs)
        RaiseEvent DrawNode(Me, e)
    End Sub


    Friend Overridable Sub OnKeyDown(ByVal e As KeyEventArgs)
        RaiseEvent KeyDown(Me, e)
    End Sub

    Friend Overridable Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        RaiseEvent KeyPress(Me, e)
    End Sub

    ''' <summary>
    ''' If no handler is attached, RaiseEvent does nothing, so calling any of these methods without
    ''' subscribers is harmless.
    ''' </summary>
    Friend Overridable Sub OnKeyUp(ByVal e As KeyEventArgs)
        RaiseEvent KeyUp(Me, e)
    End Sub


#End Region
#End Region

#End Region

End Class

#End Region

End Namespace
