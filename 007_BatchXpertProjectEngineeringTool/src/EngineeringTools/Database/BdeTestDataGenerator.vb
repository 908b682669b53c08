' Generates test BDE data for the recipe selected in a recipe tree view. Both constructors wrap
' the held BDE and BatchConfig in a BDETestDataBuilder, and the Generate button copies the
' checkbox and numeric settings into that builder, then calls it once per requested batch.
Imports System.ComponentModel
Imports SeldaRio.BatchXpert.DataBase

Namespace EngineeringTools.Database
Public Class BdeTestDataGenerator
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        _Bde = New BDE()
        _Bc = New BatchConfig()
        TestDataBuilder = New BDETestDataBuilder(_Bde, _Bc)
    End Sub

    Sub New(bde As BDE, bc As BatchConfig)

        ' This call is required by the designer.
        InitializeComponent()
        _Bde = bde
        _Bc = bc
        TestDataBuilder = New BDETestDataBuilder(_Bde, _Bc)

    End Sub

    Private Sub HandleError(ex As Exception)
        MsgBox(ex.Message)
    End Sub

    Private _Bde As BDE
    Private _Bc As BatchConfig

    Private TestDataBuilder As BDETestDataBuilder

    Private Sub ButtonGenerateData_Click(sender As Object, e As EventArgs) Handles ButtonGenerateData.Click
        Try
            ' Or evaluates both checks, and a missing area or recipe stops before the builder is
            ' touched.
            If (RecipeTreeView1.SelectedBatchArea Is Nothing) Or (RecipeTreeView1.SelectedRecipe Is Nothing) Then
                MsgBox("Please select an recipe from the list to generate data for")
                Return
            End If

            TestDataBuilder.RandomizeParameterValues = CheckBoxRandomizeParameters.Checked
            TestDataBuilder.GenerateManualInterventions = CheckBoxGenerateInterventions.Checked
            TestDataBuilder.PercentageInterventions = NumericUpDownInterventionFactor.Value

            Dim amount = NumericUpDownAmountBatches.Value
            ' With amount 3 and batch number 100, batches 100, 101 and 102 are created and the
            ' control is left at 103.
            For i As Decimal = 1 To amount
                TestDataBuilder.CreateBdeDataForRecipe(RecipeTreeView1.SelectedBatchArea.No, RecipeTreeView1.SelectedRecipe.No, NumericUpDownBatchNo.Value)
                NumericUpDownBatchNo.Value += 1
            Next
            MsgBox("Data created. You can now view them in the Report Viewer")
        Catch ex As Exception
            ' An error part way through keeps the batches already created and the advanced batch
            ' number.
            HandleError(ex)
        End Try
    End Sub

    Private Sub BdeTestDataGenerator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RecipeTreeView1.RefreshView()
    End Sub
End Class
End Namespace
