' Edits either a connection string property or a SqlConnection property through a modal connection
' settings dialog. EditValue picks the dialog overload by the value's runtime type. It returns the
' dialog's SQL connection, or only that connection's string when the value was a string. Values of
' other types go to the base editor, which returns them unchanged.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Data.SqlClient
Imports System.Windows.Forms.Design

Namespace Design
    Public Class SQLConnectionUIEditor
        Inherits UITypeEditor

        Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

            If TypeOf value Is String Then

                Dim SQLConnDialog As New Forms.SQLConnectionSettingDialog
                Call SQLConnDialog.ShowDialog(value.ToString)
                ' The result is read from the dialog's SQL member after the dialog closes, with no
                ' check of how it was closed.
                Return SQLConnDialog.SQL.ConnectionString

            ElseIf TypeOf value Is SqlConnection Then

                Dim SQLConnDialog As New Forms.SQLConnectionSettingDialog
                Call SQLConnDialog.ShowDialog(DirectCast(value, SqlConnection))
                Return SQLConnDialog.SQL

            Else
                Return MyBase.EditValue(context, provider, value)
            End If

        End Function
        Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
            ' Modal makes the property grid show a button that opens EditValue.
            Return UITypeEditorEditStyle.Modal
        End Function

    End Class

End Namespace
