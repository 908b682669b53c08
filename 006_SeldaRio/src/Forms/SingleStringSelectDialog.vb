' Asks for one line of text in a form whose window caption serves as the prompt. Callers preset
' the text and caption through the constructors, the properties or the Show and ShowDialog
' overloads, and read UserInputText after the form closes. The OK and Cancel buttons, Enter and
' Escape all set DialogResult and close the form, and ShowDialog returns that result.
Namespace Forms
Public Class SingleStringSelectDialog
    Property UserInputText() As String
        Get
            Return TextBox.Text
        End Get
        Set(ByVal Value As String)
            TextBox.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' The prompt is the caption itself, so setting it replaces any title given to a constructor or
    ''' a Show overload.
    ''' </summary>
    Property PromptMessage() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property

    Sub New()
        MyBase.New()
        'Windows Form Designer-Unterstützung
        InitializeComponent()
    End Sub

    Sub New(ByVal DialogTitle As String)
        MyBase.New()
        InitializeComponent()
        Text = DialogTitle
    End Sub

    Sub New(ByVal DialogTitle As String, ByVal UserInputText As String)
        MyBase.New()
        InitializeComponent()
        TextBox.Text = UserInputText
        Text = DialogTitle
    End Sub

    Overloads Sub Show()
        MyBase.Show()
    End Sub

    Overloads Sub Show(ByVal UserInputText As String)
        TextBox.Text = UserInputText
        TextBox.Focus()
        MyBase.Show()
    End Sub

    Overloads Sub Show(ByVal UserInputText As String, ByVal DialogTitle As String)
        Text = DialogTitle
        TextBox.Text = UserInputText
        TextBox.Focus()
        MyBase.Show()
    End Sub

    ''' <summary>
    ''' If the form is closed another way, such as with the window's close box, WinForms sets Cancel
    ''' for a modal dialog, so the return is never left unset.
    ''' </summary>
    Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
        MyBase.ShowDialog()     ' Anzeigen der Dialogbox
        Return Me.DialogResult  ' Rückgabe des Ergebnisses aus der Dialogbox
    End Function

    Overloads Function ShowDialog(ByVal UserInputText As String) As System.Windows.Forms.DialogResult
        TextBox.Text = UserInputText
        TextBox.Focus()
        MyBase.ShowDialog()     ' Anzeigen der Dialogbox
        Return Me.DialogResult  ' Rückgabe des Ergebnisses aus der Dialogbox
    End Function

    Overloads Function ShowDialog(ByVal UserInputText As String, ByVal DialogTitle As String) As System.Windows.Forms.DialogResult
        Text = DialogTitle
        TextBox.Text = UserInputText
        TextBox.Focus()
        MyBase.ShowDialog()     ' Anzeigen der Dialogbox
        Return Me.DialogResult  ' Rückgabe des Ergebnisses aus der Dialogbox
    End Function

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Close is called explicitly because setting DialogResult alone does not close a form
        ' opened with the modeless Show.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Chr(13) is Enter and Chr(27) is Escape, and this form-level handler sees them only when
    ''' KeyPreview is on or no child control takes the key.
    ''' </summary>
    Private Sub frmSingleStringSelect_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If e.KeyChar = Chr(13) Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        ElseIf e.KeyChar = Chr(27) Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox.KeyPress
        If e.KeyChar = Chr(13) Then
            Me.DialogResult = DialogResult.OK
            ' Handled stops the text box from processing the key any further.
            e.Handled = True         'Swallow !!!
            Me.Close()
        ElseIf e.KeyChar = Chr(27) Then
            Me.DialogResult = DialogResult.Cancel
            e.Handled = True         'Swallow !!!
            Me.Close()
        Else
            ' All other keys pass to the text box unchanged, so normal typing still works.
            e.Handled = False
        End If
    End Sub
End Class
End Namespace
