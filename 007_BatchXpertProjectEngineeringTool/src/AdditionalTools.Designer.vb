<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdditionalTools
    Inherits EngineeringControlBase

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdditionalTools))
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ButtonSqlUpdateFileCompiler = New System.Windows.Forms.Button()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Controls.Add(Me.ButtonSqlUpdateFileCompiler)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(483, 69)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sql Update file compiler"
        '
        'TextBox1
        '
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(189, 16)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(291, 50)
        Me.TextBox1.TabIndex = 1
        Me.TextBox1.Text = "Create Compact Sql Update files, that can be executed on the clients Database. The Files are created from *.sql Script Files" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ButtonSqlUpdateFileCompiler
        '
        Me.ButtonSqlUpdateFileCompiler.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonSqlUpdateFileCompiler.Image = CType(resources.GetObject("ButtonSqlUpdateFileCompiler.Image"), System.Drawing.Image)
        Me.ButtonSqlUpdateFileCompiler.Location = New System.Drawing.Point(3, 16)
        Me.ButtonSqlUpdateFileCompiler.Margin = New System.Windows.Forms.Padding(3, 3, 10, 3)
        Me.ButtonSqlUpdateFileCompiler.Name = "ButtonSqlUpdateFileCompiler"
        Me.ButtonSqlUpdateFileCompiler.Size = New System.Drawing.Size(186, 50)
        Me.ButtonSqlUpdateFileCompiler.TabIndex = 0
        Me.ButtonSqlUpdateFileCompiler.Text = "SQL Update File Compiler"
        Me.ButtonSqlUpdateFileCompiler.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonSqlUpdateFileCompiler.UseVisualStyleBackColor = True
        '
        'AdditionalTools
        '
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "AdditionalTools"
        Me.Size = New System.Drawing.Size(483, 333)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents ButtonSqlUpdateFileCompiler As Button
    Friend WithEvents TextBox1 As TextBox
End Class
