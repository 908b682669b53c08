Namespace BatchXpert.DataBase.BatchConfiguration
''' <summary>
''' A master recipe of a batch area (BC_RECIPE_TEXT), with the classes it runs (BC_RECIPES), their
''' steps (BC_STEP_PHASES) and the set points of each step (BC_STEP_SETPOINTS).
''' </summary>
Public Class Recipe
    Inherits BatchConfigObject

    Public Shared Function GetRecipe(ByVal bc As BatchConfig, ByVal recipeNo As Integer, ByVal batchArea As Integer) As Recipe
        Dim found = Read(Of Recipe)(bc, Nothing, "BC_RECIPE_TEXT", String.Format("NO = {0} AND BC_AREA_NO = {1}", recipeNo, batchArea))
        If found.Count = 0 Then Throw New ArgumentException(String.Format("Recipe {0} of batch area {1} does not exist", recipeNo, batchArea))
        Return found(0)
    End Function

    Public ReadOnly Property RecipeClasses As List(Of RecipeClass)
        Get
            Return Read(Of RecipeClass)(BatchConfig, Me, "BC_RECIPES", String.Format("RECIPE_NO = {0} AND BC_AREA_NO = {1}", No, Data("BC_AREA_NO")), "BC_CLASS_NO")
        End Get
    End Property
End Class

Public Class RecipeClass
    Inherits BatchConfigObject

    Public ReadOnly Property [Class] As [Class]
        Get
            Return Read(Of [Class])(BatchConfig, Nothing, "BC_CLASSES", "NO = " & CInt(Data("BC_CLASS_NO"))).Single
        End Get
    End Property

    Friend ReadOnly Property Key As String
        Get
            Return String.Format("RECIPE_NO = {0} AND BC_AREA_NO = {1} AND BC_CLASS_NO = {2}", Data("RECIPE_NO"), Data("BC_AREA_NO"), Data("BC_CLASS_NO"))
        End Get
    End Property

    Public ReadOnly Property RecipeSteps As List(Of RecipeStep)
        Get
            Return Read(Of RecipeStep)(BatchConfig, Me, "BC_STEP_PHASES", Key, "STEP_NO")
        End Get
    End Property
End Class

Public Class RecipeStep
    Inherits BatchConfigObject

    Public ReadOnly Property StepNo As Integer
        Get
            Return CInt(Data("STEP_NO"))
        End Get
    End Property

    Public ReadOnly Property PhaseNo As Integer
        Get
            Return CInt(Data("BC_PHASE_NO"))
        End Get
    End Property

    Public ReadOnly Property RecipeParameters As List(Of RecipeParameter)
        Get
            Return Read(Of RecipeParameter)(BatchConfig, Me, "BC_STEP_SETPOINTS", DirectCast(Parent, RecipeClass).Key & " AND STEP_NO = " & StepNo, "BC_PARAM_NO")
        End Get
    End Property
End Class

Public Class RecipeParameter
    Inherits BatchConfigObject

    Public ReadOnly Property Value As Double
        Get
            Return If(Data.IsNull("VALUE"), 0, CDbl(Data("VALUE")))
        End Get
    End Property

    Public ReadOnly Property Parameter As Parameter
        Get
            Dim recipeStep As RecipeStep = DirectCast(Parent, RecipeStep)
            Return Read(Of Parameter)(BatchConfig, Nothing, "BC_PARAMS", String.Format("BC_CLASS_NO = {0} AND BC_PHASE_NO = {1} AND NO = {2}", Data("BC_CLASS_NO"), recipeStep.PhaseNo, Data("BC_PARAM_NO"))).Single
        End Get
    End Property
End Class

''' <summary>Reads the recipes of a batch area.</summary>
Public Class RecipeReader

    Private ReadOnly _bc As BatchConfig

    Public Sub New(ByVal bc As BatchConfig)
        _bc = bc
    End Sub

    Public Function GetRecipes(ByVal area As BatchArea) As List(Of Recipe)
        Return BatchConfigObject.Read(Of Recipe)(_bc, area, "BC_RECIPE_TEXT", "BC_AREA_NO = " & area.No)
    End Function

    ''' <summary>The recipes that run the class (BC_RECIPES).</summary>
    Public Function GetRecipesOfClass(ByVal [class] As [Class]) As List(Of Recipe)
        Dim result As New List(Of Recipe)
        For Each use In _bc.Rows("BC_RECIPES", "BC_CLASS_NO = " & [class].No, "BC_AREA_NO, RECIPE_NO")
            result.AddRange(BatchConfigObject.Read(Of Recipe)(_bc, Nothing, "BC_RECIPE_TEXT", String.Format("NO = {0} AND BC_AREA_NO = {1}", use("RECIPE_NO"), use("BC_AREA_NO"))))
        Next
        Return result
    End Function
End Class
End Namespace
