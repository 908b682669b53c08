' Shows a checkbox list of process module kinds (Recipes, Phases, Parameters) beneath a bold "All"
' entry. FillModuleList adds each item with its text as its key, and the properties look items up
' by that key, so the key strings must match exactly. Check states read from another thread are
' marshalled to the control's thread. Checking or unchecking "All" copies its state to every item
' in the list.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Utils
Public Class ProcessModuleList

    Private Delegate Function GetCheckStateDelegate(Key As String) As Boolean
    Public Property RecipesChecked As Boolean
        Get
            Return GetCheckState("Recipes")
        End Get
        Set(value As Boolean)
            Me.ListView.Items.Item("Recipes").Checked = value
        End Set
    End Property
    Public Property PhasesChecked As Boolean
        Get
            Return GetCheckState("Phases")
        End Get
        Set(value As Boolean)
            Me.ListView.Items.Item("Phases").Checked = value
        End Set
    End Property
    Public Property ParametersChecked As Boolean
        Get
            Return GetCheckState("Parameters")
        End Get
        Set(value As Boolean)
            Me.ListView.Items.Item("Parameters").Checked = value
        End Set
    End Property
    Public ReadOnly Property IsModuleSelected As Boolean
        Get
            Return Me.RecipesChecked = True Or Me.PhasesChecked = True Or Me.ParametersChecked = True
        End Get
    End Property
    ''' <summary>
    ''' When called off the UI thread, this function runs itself again on the control's thread with
    ''' the key as the only argument, so the ListView is only read on the thread that owns it.
    ''' </summary>
    Private Function GetCheckState(Key As String) As Boolean
        If Me.InvokeRequired Then
            Return Me.Invoke(New GetCheckStateDelegate(AddressOf GetCheckState), {Key})
        Else
            Return Me.ListView.Items.Item(Key).Checked
        End If
    End Function

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        Me.InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        FillModuleList()

    End Sub
    Private Sub FillModuleList()

        Me.ListView.Items.Add("All", "All", 0).Font = New Font("Microsoft Sans Serif", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        Me.ListView.Items.Add("Recipes", "Recipes", 0)
        Me.ListView.Items.Add("Phases", "Phases", 0)
        Me.ListView.Items.Add("Parameters", "Parameters", 0)

    End Sub

    Private Sub ListView_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles ListView.ItemChecked
        ' Changes to child items return here, so unchecking one child leaves "All" checked.
        If e.Item Is Nothing OrElse e.Item.Text <> "All" Then Return 'exit immediately if a child node is checked.
        Dim isChecked As Boolean = e.Item.Checked
        For Each lvi As ListViewItem In Me.ListView.Items
            lvi.Checked = isChecked
        Next

    End Sub
End Class
