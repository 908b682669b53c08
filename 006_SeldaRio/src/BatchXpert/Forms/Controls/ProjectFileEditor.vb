Imports SeldaRio.BatchXpert.Configuration

Namespace BatchXpert.Forms.Controls
''' <summary>
''' Edits a BatchXpert project file in a property grid; the folders show only with ShowProjectPaths.
''' </summary>
Public Class ProjectFileEditor
    Inherits UserControl

    Private WithEvents Grid As New PropertyGrid With {.Dock = DockStyle.Fill, .ToolbarVisible = False}
    Private _ShowProjectPaths As Boolean = True

    Public Sub New()
        Controls.Add(Grid)
    End Sub

    Public Property ProjectFile As BatchXpertProjectFile
        Get
            Return Grid.SelectedObject
        End Get
        Set(value As BatchXpertProjectFile)
            Grid.SelectedObject = value
            isDirty = False
        End Set
    End Property

    Public Property EditEnabled As Boolean
        Get
            Return Grid.Enabled
        End Get
        Set(value As Boolean)
            Grid.Enabled = value
        End Set
    End Property

    ''' <summary>True once the user changed a value of the shown project file.</summary>
    Public Property isDirty As Boolean

    Public Property ShowProjectPaths As Boolean
        Get
            Return _ShowProjectPaths
        End Get
        Set(value As Boolean)
            _ShowProjectPaths = value
            Grid.BrowsableAttributes = New System.ComponentModel.AttributeCollection(If(value, New System.ComponentModel.BrowsableAttribute(True), New System.ComponentModel.CategoryAttribute("Languages")))
        End Set
    End Property

    Private Sub Grid_PropertyValueChanged(s As Object, e As PropertyValueChangedEventArgs) Handles Grid.PropertyValueChanged
        isDirty = True
    End Sub
End Class
End Namespace
