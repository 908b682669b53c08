Namespace Forms
'''----------------------------------------------------------------------------------------------------------------------
''' <summary>
''' 	Small dialog for a password input. Holds the typed in password as
''' 	long as the dialog instance is available.
''' </summary>
'''----------------------------------------------------------------------------------------------------------------------
Public Class PasswordDialog
    ''' <summary>
    ''' Read straight from the text box, so the password is available only while this dialog
    ''' instance exists.
    ''' </summary>
    Public ReadOnly Property Password() As String
        Get
            Return PasswordTextBox.Text
        End Get
    End Property

    Public Function ShowDialog() As System.Windows.Forms.DialogResult
        MyBase.ShowDialog()      'Show Dialog
        Return Me.DialogResult   'Return the result
    End Function

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Setting DialogResult closes the modal form; with the control box hidden, this button is
        ' the way out.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
End Namespace
