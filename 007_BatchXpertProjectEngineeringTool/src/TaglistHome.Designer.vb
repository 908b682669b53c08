<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TaglistHome
    Inherits EngineeringControlBase

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents PictureBox3 As PictureBox
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape3 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape4 As SeldaRio.Forms.ArrowShape
    Friend WithEvents PictureBox2 As PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        PictureBox2 = New System.Windows.Forms.PictureBox()
        Label1 = New System.Windows.Forms.Label()
        PictureBox1 = New System.Windows.Forms.PictureBox()
        PictureBox3 = New System.Windows.Forms.PictureBox()
        ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        ArrowShape3 = New SeldaRio.Forms.ArrowShape()
        ArrowShape4 = New SeldaRio.Forms.ArrowShape()
        CType(PictureBox2, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' PictureBox2
        ' 
        PictureBox2.Image = My.Resources.Resources.Excel
        PictureBox2.Location = New Point(184, 82)
        PictureBox2.Name = "PictureBox2"
        PictureBox2.Size = New Size(192, 158)
        PictureBox2.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox2.TabIndex = 4
        PictureBox2.TabStop = False
        ' 
        ' Label1
        ' 
        Label1.Dock = DockStyle.Top
        Label1.Font = New Font("Microsoft Sans Serif", 15.75F, FontStyle.Bold, GraphicsUnit.Point, 0)
        Label1.Location = New Point(0, 0)
        Label1.Name = "Label1"
        Label1.Size = New Size(621, 57)
        Label1.TabIndex = 5
        Label1.Text = "Import/Export Control Module configurations from/to Excel Tag-lists"
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Image = My.Resources.Resources.Icon_BatchXpert_Big
        PictureBox1.Location = New Point(184, 421)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(192, 158)
        PictureBox1.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox1.TabIndex = 8
        PictureBox1.TabStop = False
        ' 
        ' PictureBox3
        ' 
        PictureBox3.Image = My.Resources.Resources.Project_Engineering_Tool_Big
        PictureBox3.Location = New Point(208, 277)
        PictureBox3.Name = "PictureBox3"
        PictureBox3.Size = New Size(123, 110)
        PictureBox3.SizeMode = PictureBoxSizeMode.Zoom
        PictureBox3.TabIndex = 9
        PictureBox3.TabStop = False
        ' 
        ' ArrowShape1
        ' 
        ArrowShape1.ArrowDirection = ArrowDirection.Down
        ArrowShape1.ArrowHeadSize = 10
        ArrowShape1.LineWidth = 5
        ArrowShape1.Location = New Point(208, 393)
        ArrowShape1.Name = "ArrowShape1"
        ArrowShape1.Size = New Size(26, 44)
        ArrowShape1.TabIndex = 10
        ArrowShape1.Text = "ArrowShape1"
        ' 
        ' ArrowShape2
        ' 
        ArrowShape2.ArrowDirection = ArrowDirection.Down
        ArrowShape2.ArrowHeadSize = 10
        ArrowShape2.LineWidth = 5
        ArrowShape2.Location = New Point(208, 236)
        ArrowShape2.Name = "ArrowShape2"
        ArrowShape2.Size = New Size(26, 44)
        ArrowShape2.TabIndex = 11
        ArrowShape2.Text = "ArrowShape2"
        ' 
        ' ArrowShape3
        ' 
        ArrowShape3.ArrowDirection = ArrowDirection.Up
        ArrowShape3.ArrowHeadSize = 10
        ArrowShape3.LineWidth = 5
        ArrowShape3.Location = New Point(305, 236)
        ArrowShape3.Name = "ArrowShape3"
        ArrowShape3.Size = New Size(26, 44)
        ArrowShape3.TabIndex = 12
        ArrowShape3.Text = "ArrowShape3"
        ' 
        ' ArrowShape4
        ' 
        ArrowShape4.ArrowDirection = ArrowDirection.Up
        ArrowShape4.ArrowHeadSize = 10
        ArrowShape4.LineWidth = 5
        ArrowShape4.Location = New Point(305, 393)
        ArrowShape4.Name = "ArrowShape4"
        ArrowShape4.Size = New Size(26, 44)
        ArrowShape4.TabIndex = 13
        ArrowShape4.Text = "ArrowShape4"
        ' 
        ' TaglistHome
        ' 
        Controls.Add(ArrowShape4)
        Controls.Add(ArrowShape3)
        Controls.Add(ArrowShape2)
        Controls.Add(ArrowShape1)
        Controls.Add(PictureBox3)
        Controls.Add(PictureBox1)
        Controls.Add(Label1)
        Controls.Add(PictureBox2)
        Name = "TaglistHome"
        Size = New Size(621, 600)
        CType(PictureBox2, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        CType(PictureBox3, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)

    End Sub

End Class
