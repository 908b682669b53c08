' Presents a WinForms TreeNodeCollection as a typed list of TreeGridNode, and keeps each node's
' grid link in step with its membership. Every add or insert puts the node into the wrapped
' collection and then points it at the owning TreeGridView. Removal walks the node's subtree and
' clears that link on each node before taking the node out. Nodes added with a key are also
' recorded in a dictionary that is created on first use and pruned by Remove. Typed enumeration
' runs over a filtered snapshot, while the untyped enumerator hands out the wrapped collection's
' own.
Imports System.Windows.Forms

Namespace Forms
<Serializable()> _
Public Class TreeGridNodeCollection
    Implements IList(Of TreeGridNode)

    ''' <summary>
    ''' Holds the nodes themselves; counting, lookup, copying and indexing all forward to it.
    ''' </summary>
    Private _TreeNodeCollection As TreeNodeCollection
    ''' <summary>
    ''' Grid that is assigned to every node added or inserted through this collection.
    ''' </summary>
    Private _TreeGridView As TreeGridView
    ''' <summary>
    ''' Stays Nothing until the first keyed Add or Insert, which is why Remove checks it before
    ''' pruning.
    ''' </summary>
    Private _Keys As Dictionary(Of String, TreeNode)
    ''' <summary>
    ''' Only stores the two references; the key dictionary is not created here.
    ''' </summary>
    Friend Sub New(ByVal TreeNodeCollection As TreeNodeCollection, ByVal TreeGridView As TreeGridView)
        _TreeNodeCollection = TreeNodeCollection
        _TreeGridView = TreeGridView
    End Sub



    ''' <summary>
    ''' The node is put into the wrapped collection first, and only then linked to the grid.
    ''' </summary>
    Public Overloads Sub Add(ByVal item As TreeGridNode) Implements System.Collections.Generic.ICollection(Of TreeGridNode).Add
        _TreeNodeCollection.Add(item)
        item.TreeGridView = _TreeGridView
    End Sub

    Public Sub Clear() Implements System.Collections.Generic.ICollection(Of TreeGridNode).Clear
        ' Removing inside this loop works because GetEnumerator iterates a copied list rather than
        ' the live collection.
        For Each item As TreeGridNode In Me
            Remove(item)
        Next
    End Sub

    Public Function Contains(ByVal item As TreeGridNode) As Boolean Implements System.Collections.Generic.ICollection(Of TreeGridNode).Contains
        Return _TreeNodeCollection.Contains(item)
    End Function

    Public Sub CopyTo(ByVal array() As TreeGridNode, ByVal arrayIndex As Integer) Implements System.Collections.Generic.ICollection(Of TreeGridNode).CopyTo
        _TreeNodeCollection.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.Generic.ICollection(Of TreeGridNode).Count
        Get
            Return _TreeNodeCollection.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.Generic.ICollection(Of TreeGridNode).IsReadOnly
        Get
            Return _TreeNodeCollection.IsReadOnly
        End Get
    End Property

    ''' <summary>
    ''' The rows of the item and its descendants leave the grid; the descendants stay under the
    ''' item, and the item's key is freed. Any exception is turned into a False return instead of
    ''' being thrown.
    ''' </summary>
    Public Function Remove(ByVal item As TreeGridNode) As Boolean Implements System.Collections.Generic.ICollection(Of TreeGridNode).Remove
        Try
            DetachFromGrid(item)
            _TreeNodeCollection.Remove(item)
            If _Keys IsNot Nothing Then
                ' ToList collects the matching keys before any is removed, since a Dictionary
                ' cannot change while it is being enumerated; every key mapped to this node is
                ' freed, not just the first.
                For Each key In _Keys.Where(Function(k) k.Value Is item).Select(Function(k) k.Key).ToList()
                    _Keys.Remove(key)
                Next
            End If

            Return True
        Catch ex As Exception

            Return False
        End Try

    End Function
    ''' <summary>
    ''' Recurses depth first, so each descendant loses its grid link before its parent does; the
    ''' descendants stay attached to the parent as child nodes.
    ''' </summary>
    Private Shared Sub DetachFromGrid(ByVal item As TreeGridNode)
        For Each subItem As TreeGridNode In item.Nodes
            DetachFromGrid(subItem)
        Next
        item.TreeGridView = Nothing
    End Sub

    <DebuggerStepThrough()> _
    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of TreeGridNode) Implements System.Collections.Generic.IEnumerable(Of TreeGridNode).GetEnumerator
        'use GetEnumerator2 to get a non type safe enumerator
        Dim tempList As New List(Of TreeGridNode)

        ' Entries that are not TreeGridNode are skipped, and the list is a snapshot, so changes
        ' made to the collection during an enumeration do not affect it.
        For Each item As TreeNode In _TreeNodeCollection
            If TypeOf item Is TreeGridNode Then
                tempList.Add(CType(item, TreeGridNode))
            End If
        Next
        Return tempList.GetEnumerator

    End Function

    Public Function IndexOf(ByVal item As TreeGridNode) As Integer Implements System.Collections.Generic.IList(Of TreeGridNode).IndexOf
        Return _TreeNodeCollection.IndexOf(item)
    End Function

    Public Overloads Sub Insert(ByVal index As Integer, ByVal item As TreeGridNode) Implements System.Collections.Generic.IList(Of TreeGridNode).Insert
        _TreeNodeCollection.Insert(index, item)
        item.TreeGridView = _TreeGridView
    End Sub

    Default Public Property Item(ByVal index As Integer) As TreeGridNode Implements System.Collections.Generic.IList(Of TreeGridNode).Item
        Get
            ' Throws InvalidCastException if the node at this index is not a TreeGridNode.
            Return CType(_TreeNodeCollection(index), TreeGridNode)
        End Get
        Set(ByVal value As TreeGridNode)
            ' Like Remove and Add: the replaced node's rows leave the grid and the new node joins it.
            DetachFromGrid(Item(index))
            _TreeNodeCollection(index) = value
            value.TreeGridView = _TreeGridView
        End Set
    End Property

    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.Generic.IList(Of TreeGridNode).RemoveAt
        ' The node is fetched by index first so the same object can be unlinked from the grid and
        ' then passed to Remove.
        Dim TempCell As TreeGridNode = Item(index)
        TempCell.TreeGridView = Nothing
        _TreeNodeCollection.Remove(TempCell)
    End Sub
    ''' <summary>
    ''' Unlike GetEnumerator, this returns the wrapped collection's own untyped enumerator, with no
    ''' filtering and no copy.
    ''' </summary>
    Public Function GetEnumerator2() As IEnumerator
        Return _TreeNodeCollection.GetEnumerator
    End Function
    ''' <summary>
    ''' Backs the non-generic IEnumerable, so a loop over the collection typed as IEnumerable sees
    ''' every wrapped node, just as GetEnumerator2 does.
    ''' </summary>
    Private Function GetEnumerator_Generic() As IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return GetEnumerator2()
    End Function
    Public Overloads Function Add(ByVal text As String) As TreeGridNode
        ' Builds the node from the text alone; no key is recorded.
        Dim Ret As New TreeGridNode(text)
        _TreeNodeCollection.Add(Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Add(ByVal key As String, ByVal text As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        ' The key is registered before the node is added, so a duplicate or Nothing key makes
        ' Dictionary.Add throw and leaves the collection unchanged: after Add("a", "x"), a second
        ' Add("a", "y") throws and only the first node remains.
        _Keys.Add(key, Ret)
        _TreeNodeCollection.Add(Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Add(ByVal key As String, ByVal text As String, _
                                  ByVal ImageIndex As Integer) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        ' Same path as the keyed Add above, with the image index set on the new node first.
        Ret.ImageIndex = ImageIndex
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Add(Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Add(ByVal key As String, ByVal text As String, _
            ByVal ImageKey As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        ' Same path as the keyed Add, with the image key set on the new node first.
        Ret.ImageKey = ImageKey
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Add(Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Add(ByVal key As String, ByVal text As String, _
                                  ByVal ImageIndex As Integer, ByVal selectedImageIndex As Integer) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        Ret.ImageIndex = ImageIndex
        ' Both the normal and the selected image index are set before the key is registered.
        Ret.SelectedImageIndex = selectedImageIndex
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Add(Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Add(ByVal key As String, ByVal text As String, _
        ByVal ImageKey As String, ByVal selectedImageKey As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        ' Both image keys are set before the key is registered, as in the index-based overload.
        Ret.ImageKey = ImageKey
        Ret.SelectedImageKey = selectedImageKey
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Add(Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Insert(ByVal index As Integer, ByVal text As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        ' Inserts at the given position in the wrapped collection; nothing goes into the key
        ' dictionary.
        _TreeNodeCollection.Insert(index, Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Insert(ByVal index As Integer, ByVal key As String, _
                                     ByVal text As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        ' As in the keyed Add overloads, a duplicate key throws here before the insert, so no node
        ' is placed at the index.
        _Keys.Add(key, Ret)
        _TreeNodeCollection.Insert(index, Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Insert(ByVal index As Integer, ByVal key As String, _
                                     ByVal text As String, ByVal ImageIndex As Integer) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        Ret.ImageIndex = ImageIndex

        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Insert(index, Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Insert(ByVal index As Integer, ByVal key As String, _
        ByVal text As String, ByVal ImageKey As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        Ret.ImageKey = ImageKey
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Insert(index, Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Insert(ByVal index As Integer, ByVal key As String, _
                                     ByVal text As String, ByVal ImageIndex As Integer, _
                                     ByVal selectedImageIndex As Integer) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        Ret.ImageIndex = ImageIndex
        Ret.SelectedImageIndex = selectedImageIndex
        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Insert(index, Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function

    Public Overloads Function Insert(ByVal index As Integer, ByVal key As String, _
        ByVal text As String, ByVal ImageKey As String, _
        ByVal selectedImageKey As String) As TreeGridNode
        Dim Ret As New TreeGridNode(text)
        Ret.ImageKey = ImageKey
        Ret.SelectedImageKey = selectedImageKey

        If _Keys Is Nothing Then _Keys = New Dictionary(Of String, TreeNode)

        _Keys.Add(key, Ret)
        _TreeNodeCollection.Insert(index, Ret)
        Ret.TreeGridView = _TreeGridView
        Return Ret
    End Function
End Class
End Namespace
