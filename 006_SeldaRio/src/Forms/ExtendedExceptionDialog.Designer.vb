Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ExtendedExceptionDialog
    Inherits SeldaRio.Forms.ExceptionDialog

    'Die Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExtendedExceptionDialog))
        Me.ButtonSaveToDisk = New System.Windows.Forms.Button()
        Me.ButtonSendByMail = New System.Windows.Forms.Button()
        Me.ExceptionSavedMessage = New SeldaRio.Localization.LocalizedText()
        Me.SuspendLayout()
        '
        'ButtonSaveToDisk
        '
        Me.ButtonSaveToDisk.Image = CType(resources.GetObject("ButtonSaveToDisk.Image"), System.Drawing.Image)
        Me.ButtonSaveToDisk.Location = New System.Drawing.Point(223, 73)
        Me.ButtonSaveToDisk.Name = "ButtonSaveToDisk"
        Me.ButtonSaveToDisk.Size = New System.Drawing.Size(31, 25)
        Me.ButtonSaveToDisk.TabIndex = 5
        Me.ButtonSaveToDisk.UseVisualStyleBackColor = True
        '
        'ButtonSendByMail
        '
        Me.ButtonSendByMail.Image = CType(resources.GetObject("ButtonSendByMail.Image"), System.Drawing.Image)
        Me.ButtonSendByMail.Location = New System.Drawing.Point(190, 73)
        Me.ButtonSendByMail.Name = "ButtonSendByMail"
        Me.ButtonSendByMail.Size = New System.Drawing.Size(31, 25)
        Me.ButtonSendByMail.TabIndex = 6
        Me.ButtonSendByMail.UseVisualStyleBackColor = True
        '
        'ExceptionSavedMessage
        '
        Me.ExceptionSavedMessage.Text = "The Exception was successfully saved to ""{0}"""
        '
        'ExtendedExceptionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(377, 437)
        Me.Controls.Add(Me.ButtonSendByMail)
        Me.Controls.Add(Me.ButtonSaveToDisk)
        Me.Name = "ExtendedExceptionDialog"
        Me.Text = "ExtendedExceptionDialog"
        Me.Controls.SetChildIndex(Me.ButtonSaveToDisk, 0)
        Me.Controls.SetChildIndex(Me.ButtonSendByMail, 0)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonSaveToDisk As System.Windows.Forms.Button
    Friend WithEvents ButtonSendByMail As System.Windows.Forms.Button
    Friend WithEvents ExceptionSavedMessage As SeldaRio.Localization.LocalizedText
End Class
End Namespace
