Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration

Namespace BatchXpert.Forms.Controls
''' <summary>
''' The batch areas of the installation's BatchConfig database with their recipes.
''' </summary>
Public Class RecipeTreeView
    Inherits TreeView

    Public Sub RefreshView()
        Nodes.Clear()
        Dim bc As New BatchConfig()
        For Each area In New BatchConfigReader(bc).GetBatchAreas()
            Dim areaNode As TreeNode = Nodes.Add(area.Name)
            areaNode.Tag = area
            For Each recipe In New RecipeReader(bc).GetRecipes(area)
                areaNode.Nodes.Add(recipe.Name).Tag = recipe
            Next
        Next
        ExpandAll()
    End Sub

    ''' <summary>The area of the chosen node, or Nothing.</summary>
    Public ReadOnly Property SelectedBatchArea As BatchArea
        Get
            If SelectedNode Is Nothing Then Return Nothing
            Return TryCast(If(SelectedNode.Parent, SelectedNode).Tag, BatchArea)
        End Get
    End Property

    ''' <summary>The chosen recipe, or Nothing.</summary>
    Public ReadOnly Property SelectedRecipe As Recipe
        Get
            Return TryCast(SelectedNode?.Tag, Recipe)
        End Get
    End Property
End Class
End Namespace
