' Shows a PropertyGrid's selected object as read-only while its ReadOnly property is true, which
' it is by default. On each new selection, the grid registers a type description provider for that
' object and adds an object-level ReadOnlyAttribute before refreshing. The provider consults the
' grid's flag on every property query, so toggling ReadOnly only needs a refresh, not a new
' provider. The _refreshing flag keeps Refresh from re-entering the selection logic.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System


Namespace Forms

    Public Class ReadOnlyPropertyGrid
        Inherits PropertyGrid

        ''' <summary>
        ''' Defaults to True, so a new grid shows objects read-only until told otherwise.
        ''' </summary>
        Private _readOnly As Boolean = True
        ''' <summary>
        ''' True only while Refresh runs; during that time no provider is added and no further
        ''' refresh starts.
        ''' </summary>
        Private _refreshing As Boolean
        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(ByVal value As Boolean)
                _readOnly = value
                ' Takes effect on the current selection at once; with nothing selected the call
                ' does nothing.
                SetObjectAsReadOnly(SelectedObject, _readOnly)
            End Set
        End Property

        Protected Overrides Sub OnSelectedObjectsChanged(ByVal e As EventArgs)
            ' Once for each object selected; the provider follows ReadOnly as it changes.
            If SelectedObject IsNot Nothing AndAlso Not _refreshing Then TypeDescriptor.AddProvider(New ReadOnlyProvider(SelectedObject, Me), SelectedObject)
            SetObjectAsReadOnly(SelectedObject, _readOnly)
            MyBase.OnSelectedObjectsChanged(e)

        End Sub

        Private Sub SetObjectAsReadOnly(ByVal targetObject As Object, ByVal isReadOnly As Boolean)
            ' Refresh sets the selection again (under Mono), which comes back here; the flag ends
            ' that round.
            If (SelectedObject IsNot Nothing) AndAlso Not _refreshing Then
                ' The attribute's value comes from the field, not the parameters, and is attached
                ' to this one instance.
                TypeDescriptor.AddAttributes(SelectedObject, New ReadOnlyAttribute(_readOnly))
                _refreshing = True
                Try
                    ' Rebuilds the rows, which queries properties again through the registered
                    ' descriptor.
                    Refresh()
                Finally
                    _refreshing = False
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Mono's grid honours the ReadOnlyAttribute of each property, not that of the object: while
        ''' the grid is ReadOnly, the object's properties are given read-only.
        ''' </summary>
        Private Class ReadOnlyProvider
            Inherits TypeDescriptionProvider

            Private ReadOnly _grid As ReadOnlyPropertyGrid

            Public Sub New(ByVal instance As Object, ByVal grid As ReadOnlyPropertyGrid)
                ' The provider in place before this one becomes the parent, so every description
                ' not overridden here is delegated to it.
                MyBase.New(TypeDescriptor.GetProvider(instance))
                _grid = grid
            End Sub

            Public Overrides Function GetTypeDescriptor(ByVal objectType As Type, ByVal instance As Object) As ICustomTypeDescriptor
                ' A fresh wrapper per request lets the grid's current ReadOnly value be read each
                ' time.
                Return New Descriptor(MyBase.GetTypeDescriptor(objectType, instance), _grid)
            End Function

            Private Class Descriptor
                Inherits CustomTypeDescriptor

                Private ReadOnly _grid As ReadOnlyPropertyGrid

                Public Sub New(ByVal parent As ICustomTypeDescriptor, ByVal grid As ReadOnlyPropertyGrid)
                    MyBase.New(parent)
                    _grid = grid
                End Sub

                Public Overrides Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection
                    Dim properties = MyBase.GetProperties(attributes)
                    If Not _grid.ReadOnly Then Return properties
                    ' Each property is recreated with ReadOnlyAttribute.Yes, so an object with
                    ' three properties yields three copies that all report IsReadOnly true.
                    Return New PropertyDescriptorCollection(properties.Cast(Of PropertyDescriptor).Select(Function(p) TypeDescriptor.CreateProperty(p.ComponentType, p, ReadOnlyAttribute.Yes)).ToArray())
                End Function
            End Class
        End Class
    End Class
End Namespace
