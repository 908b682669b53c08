Namespace Project
Partial Class ProjectHandling
    Inherits EngineeringControlBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ButtonNewProject = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ButtonCreateProjectFromBak = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'ButtonNewProject
        '
        Me.ButtonNewProject.Location = New System.Drawing.Point(3, 3)
        Me.ButtonNewProject.Name = "ButtonNewProject"
        Me.ButtonNewProject.Size = New System.Drawing.Size(174, 60)
        Me.ButtonNewProject.TabIndex = 0
        Me.ButtonNewProject.Text = "Create new Project"
        Me.ToolTip1.SetToolTip(Me.ButtonNewProject, "Allows you to create an new Project")
        Me.ButtonNewProject.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(183, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(330, 30)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "Create new Project from Current local Installation"
        Me.ToolTip1.SetToolTip(Me.Button1, "Creates an new Project based on the current PC setup, this is intended for legac" &
        "y projects. Only usefull for old projects")
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ButtonCreateProjectFromBak
        '
        Me.ButtonCreateProjectFromBak.Location = New System.Drawing.Point(183, 36)
        Me.ButtonCreateProjectFromBak.Name = "ButtonCreateProjectFromBak"
        Me.ButtonCreateProjectFromBak.Size = New System.Drawing.Size(330, 27)
        Me.ButtonCreateProjectFromBak.TabIndex = 2
        Me.ButtonCreateProjectFromBak.Text = "Create from Backup file"
        Me.ToolTip1.SetToolTip(Me.ButtonCreateProjectFromBak, "If you have an Backup file, you can create an new Project from that. ")
        Me.ButtonCreateProjectFromBak.UseVisualStyleBackColor = True
        '
        'ProjectHandling
        '
        Me.Controls.Add(Me.ButtonCreateProjectFromBak)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ButtonNewProject)
        Me.Name = "ProjectHandling"
        Me.Size = New System.Drawing.Size(584, 251)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button1 As Button
    Friend WithEvents ButtonCreateProjectFromBak As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents ButtonNewProject As Button
End Class
End Namespace
