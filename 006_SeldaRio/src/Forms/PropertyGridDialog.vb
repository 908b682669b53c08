Namespace Forms
Public Class PropertyGridDialog
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A dialog already showing Obj, to be shown with the plain Show or ShowDialog.
    ''' </summary>
    Public Sub New(ByVal Obj As Object)
        Me.New()
        PropertyGrid.SelectedObject = Obj
        If Not (Obj Is Nothing) Then Me.Text = Me.Text & ": " & Obj.ToString()
    End Sub

    Public Overloads Sub Show(ByVal Obj As Object)
        PropertyGrid.SelectedObject = Obj
        ' Each call appends to the current title, so reusing one instance stacks the suffixes; a
        ' null object leaves the title as it is.
        If Not (Obj Is Nothing) Then Me.Text = Me.Text & ": " & Obj.ToString()
        MyBase.Show()
    End Sub

    Public Overloads Sub ShowDialog(ByVal Obj As Object)
        PropertyGrid.SelectedObject = Obj
        If Not (Obj Is Nothing) Then Me.Text = Me.Text & ": " & Obj.ToString()
        MyBase.ShowDialog()
    End Sub

End Class
End Namespace
