<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ToolBase
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ToolBase))
        Me.ButtonPingDetails = New System.Windows.Forms.Button()
        Me.TextBoxPingErrorText = New System.Windows.Forms.TextBox()
        Me.ButtonPingSettings = New System.Windows.Forms.Button()
        Me.ButtonPingHold = New System.Windows.Forms.Button()
        Me.ButtonPingRun = New System.Windows.Forms.Button()
        Me.PictureBoxPingRunning = New System.Windows.Forms.PictureBox()
        Me.PictureBoxPingState = New System.Windows.Forms.PictureBox()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ComboBoxRepeatRate = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBoxPingRunning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxPingState, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPingDetails
        '
        Me.ButtonPingDetails.Image = CType(resources.GetObject("ButtonPingDetails.Image"), System.Drawing.Image)
        Me.ButtonPingDetails.Location = New System.Drawing.Point(127, 41)
        Me.ButtonPingDetails.Name = "ButtonPingDetails"
        Me.ButtonPingDetails.Size = New System.Drawing.Size(88, 32)
        Me.ButtonPingDetails.TabIndex = 16
        Me.ButtonPingDetails.Text = "Details"
        Me.ButtonPingDetails.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPingDetails.UseVisualStyleBackColor = True
        '
        'TextBoxPingErrorText
        '
        Me.TextBoxPingErrorText.BackColor = System.Drawing.SystemColors.Menu
        Me.TextBoxPingErrorText.Location = New System.Drawing.Point(221, 3)
        Me.TextBoxPingErrorText.Multiline = True
        Me.TextBoxPingErrorText.Name = "TextBoxPingErrorText"
        Me.TextBoxPingErrorText.Size = New System.Drawing.Size(242, 43)
        Me.TextBoxPingErrorText.TabIndex = 15
        '
        'ButtonPingSettings
        '
        Me.ButtonPingSettings.Image = CType(resources.GetObject("ButtonPingSettings.Image"), System.Drawing.Image)
        Me.ButtonPingSettings.Location = New System.Drawing.Point(127, 3)
        Me.ButtonPingSettings.Name = "ButtonPingSettings"
        Me.ButtonPingSettings.Size = New System.Drawing.Size(88, 32)
        Me.ButtonPingSettings.TabIndex = 14
        Me.ButtonPingSettings.Text = "Settings"
        Me.ButtonPingSettings.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPingSettings.UseVisualStyleBackColor = True
        '
        'ButtonPingHold
        '
        Me.ButtonPingHold.Image = CType(resources.GetObject("ButtonPingHold.Image"), System.Drawing.Image)
        Me.ButtonPingHold.Location = New System.Drawing.Point(43, 41)
        Me.ButtonPingHold.Name = "ButtonPingHold"
        Me.ButtonPingHold.Size = New System.Drawing.Size(78, 32)
        Me.ButtonPingHold.TabIndex = 13
        Me.ButtonPingHold.Text = "Hold"
        Me.ButtonPingHold.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPingHold.UseVisualStyleBackColor = True
        '
        'ButtonPingRun
        '
        Me.ButtonPingRun.Image = CType(resources.GetObject("ButtonPingRun.Image"), System.Drawing.Image)
        Me.ButtonPingRun.Location = New System.Drawing.Point(43, 3)
        Me.ButtonPingRun.Name = "ButtonPingRun"
        Me.ButtonPingRun.Size = New System.Drawing.Size(78, 32)
        Me.ButtonPingRun.TabIndex = 12
        Me.ButtonPingRun.Text = "Run"
        Me.ButtonPingRun.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPingRun.UseVisualStyleBackColor = True
        '
        'PictureBoxPingRunning
        '
        Me.PictureBoxPingRunning.Image = CType(resources.GetObject("PictureBoxPingRunning.Image"), System.Drawing.Image)
        Me.PictureBoxPingRunning.Location = New System.Drawing.Point(5, 41)
        Me.PictureBoxPingRunning.Name = "PictureBoxPingRunning"
        Me.PictureBoxPingRunning.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxPingRunning.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxPingRunning.TabIndex = 11
        Me.PictureBoxPingRunning.TabStop = False
        '
        'PictureBoxPingState
        '
        Me.PictureBoxPingState.Location = New System.Drawing.Point(5, 3)
        Me.PictureBoxPingState.Name = "PictureBoxPingState"
        Me.PictureBoxPingState.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxPingState.TabIndex = 10
        Me.PictureBoxPingState.TabStop = False
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "OK")
        Me.ImageList.Images.SetKeyName(1, "Failed")
        Me.ImageList.Images.SetKeyName(2, "Unknown")
        '
        'ComboBoxRepeatRate
        '
        Me.ComboBoxRepeatRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxRepeatRate.FormattingEnabled = True
        Me.ComboBoxRepeatRate.Items.AddRange(New Object() {"Repeat Once", "Repeat Slow (5000)", "Repeat Fast (2000)", "Repeat Very Fast (1000)", "Repeat Realtime (500)"})
        Me.ComboBoxRepeatRate.Location = New System.Drawing.Point(221, 52)
        Me.ComboBoxRepeatRate.Name = "ComboBoxRepeatRate"
        Me.ComboBoxRepeatRate.Size = New System.Drawing.Size(242, 21)
        Me.ComboBoxRepeatRate.TabIndex = 17
        '
        'ToolBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBoxRepeatRate)
        Me.Controls.Add(Me.ButtonPingDetails)
        Me.Controls.Add(Me.TextBoxPingErrorText)
        Me.Controls.Add(Me.ButtonPingSettings)
        Me.Controls.Add(Me.ButtonPingHold)
        Me.Controls.Add(Me.ButtonPingRun)
        Me.Controls.Add(Me.PictureBoxPingRunning)
        Me.Controls.Add(Me.PictureBoxPingState)
        Me.Name = "ToolBase"
        Me.Size = New System.Drawing.Size(471, 83)
        CType(Me.PictureBoxPingRunning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxPingState, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonPingDetails As System.Windows.Forms.Button
    Friend WithEvents TextBoxPingErrorText As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPingSettings As System.Windows.Forms.Button
    Friend WithEvents ButtonPingHold As System.Windows.Forms.Button
    Friend WithEvents ButtonPingRun As System.Windows.Forms.Button
    Friend WithEvents PictureBoxPingRunning As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxPingState As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents ComboBoxRepeatRate As System.Windows.Forms.ComboBox

End Class
