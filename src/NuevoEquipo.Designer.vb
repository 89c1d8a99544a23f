<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NuevoEquipo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NuevoEquipo))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.backPanel = New System.Windows.Forms.Panel()
        Me.ResumePanel = New System.Windows.Forms.Panel()
        Me.ResumeTextBox = New System.Windows.Forms.TextBox()
        Me.FinishLabel = New System.Windows.Forms.Label()
        Me.ManagedByPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GuidTextBox = New System.Windows.Forms.TextBox()
        Me.AliasLabel = New System.Windows.Forms.Label()
        Me.ManagedByCheckBox = New System.Windows.Forms.CheckBox()
        Me.NamePanel = New System.Windows.Forms.Panel()
        Me.ChangeButton = New System.Windows.Forms.Button()
        Me.UserMTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.FirstNameLabel = New System.Windows.Forms.Label()
        Me.OULabel = New System.Windows.Forms.Label()
        Me.CreateInLabel = New System.Windows.Forms.Label()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.FondoPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.backPanel.SuspendLayout()
        Me.ResumePanel.SuspendLayout()
        Me.ManagedByPanel.SuspendLayout()
        Me.NamePanel.SuspendLayout()
        Me.SuspendLayout()
        'FondoPanel
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.PictureBox1)
        Me.FondoPanel.Controls.Add(Me.backPanel)
        Me.FondoPanel.Controls.Add(Me.OULabel)
        Me.FondoPanel.Controls.Add(Me.CreateInLabel)
        Me.FondoPanel.Controls.Add(Me.BackButton)
        Me.FondoPanel.Controls.Add(Me.NextButton)
        Me.FondoPanel.Controls.Add(Me.CancelButton)
        Me.FondoPanel.Controls.Add(Me.ShapeContainer1)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(485, 451)
        Me.FondoPanel.TabIndex = 1
        'PictureBox1
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(41, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        'backPanel
        Me.backPanel.Controls.Add(Me.ResumePanel)
        Me.backPanel.Controls.Add(Me.ManagedByPanel)
        Me.backPanel.Controls.Add(Me.NamePanel)
        Me.backPanel.Location = New System.Drawing.Point(26, 101)
        Me.backPanel.Name = "backPanel"
        Me.backPanel.Size = New System.Drawing.Size(429, 253)
        Me.backPanel.TabIndex = 9
        'ResumePanel
        Me.ResumePanel.Controls.Add(Me.ResumeTextBox)
        Me.ResumePanel.Controls.Add(Me.FinishLabel)
        Me.ResumePanel.Location = New System.Drawing.Point(44, 140)
        Me.ResumePanel.Name = "ResumePanel"
        Me.ResumePanel.Size = New System.Drawing.Size(107, 102)
        Me.ResumePanel.TabIndex = 8
        'ResumeTextBox
        Me.ResumeTextBox.Location = New System.Drawing.Point(14, 27)
        Me.ResumeTextBox.Multiline = True
        Me.ResumeTextBox.Name = "ResumeTextBox"
        Me.ResumeTextBox.Size = New System.Drawing.Size(391, 200)
        Me.ResumeTextBox.TabIndex = 1
        'FinishLabel
        Me.FinishLabel.AutoSize = True
        Me.FinishLabel.Location = New System.Drawing.Point(12, 10)
        Me.FinishLabel.Name = "FinishLabel"
        Me.FinishLabel.Size = New System.Drawing.Size(277, 13)
        Me.FinishLabel.TabIndex = 0
        Me.FinishLabel.Text = "Al hacer click en finalizar, el siguiente objeto será creado:"
        'ManagedByPanel
        Me.ManagedByPanel.Controls.Add(Me.Label3)
        Me.ManagedByPanel.Controls.Add(Me.GuidTextBox)
        Me.ManagedByPanel.Controls.Add(Me.AliasLabel)
        Me.ManagedByPanel.Controls.Add(Me.ManagedByCheckBox)
        Me.ManagedByPanel.Location = New System.Drawing.Point(234, 77)
        Me.ManagedByPanel.Name = "ManagedByPanel"
        Me.ManagedByPanel.Size = New System.Drawing.Size(125, 110)
        Me.ManagedByPanel.TabIndex = 8
        'Label3
        Me.Label3.AllowDrop = True
        Me.Label3.Location = New System.Drawing.Point(12, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(396, 50)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = resources.GetString("Label3.Text")
        'GuidTextBox
        Me.GuidTextBox.Enabled = False
        Me.GuidTextBox.Location = New System.Drawing.Point(16, 156)
        Me.GuidTextBox.Name = "GuidTextBox"
        Me.GuidTextBox.Size = New System.Drawing.Size(362, 20)
        Me.GuidTextBox.TabIndex = 2
        'AliasLabel
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Location = New System.Drawing.Point(14, 140)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(194, 13)
        Me.AliasLabel.TabIndex = 1
        Me.AliasLabel.Text = "ID unitaria del ordenador (GUID/UUID):"
        'ManagedByCheckBox
        Me.ManagedByCheckBox.AutoSize = True
        Me.ManagedByCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ManagedByCheckBox.Location = New System.Drawing.Point(17, 95)
        Me.ManagedByCheckBox.Name = "ManagedByCheckBox"
        Me.ManagedByCheckBox.Size = New System.Drawing.Size(187, 17)
        Me.ManagedByCheckBox.TabIndex = 0
        Me.ManagedByCheckBox.Text = "Este es un ordenador administrado"
        Me.ManagedByCheckBox.UseVisualStyleBackColor = True
        'NamePanel
        Me.NamePanel.Controls.Add(Me.ChangeButton)
        Me.NamePanel.Controls.Add(Me.UserMTextBox)
        Me.NamePanel.Controls.Add(Me.Label2)
        Me.NamePanel.Controls.Add(Me.Label1)
        Me.NamePanel.Controls.Add(Me.NameTextBox)
        Me.NamePanel.Controls.Add(Me.FirstNameLabel)
        Me.NamePanel.Location = New System.Drawing.Point(15, 11)
        Me.NamePanel.Name = "NamePanel"
        Me.NamePanel.Size = New System.Drawing.Size(136, 112)
        Me.NamePanel.TabIndex = 6
        'ChangeButton
        Me.ChangeButton.Location = New System.Drawing.Point(320, 153)
        Me.ChangeButton.Name = "ChangeButton"
        Me.ChangeButton.Size = New System.Drawing.Size(75, 23)
        Me.ChangeButton.TabIndex = 5
        Me.ChangeButton.Text = "Cambiar"
        Me.ChangeButton.UseVisualStyleBackColor = True
        'UserMTextBox
        Me.UserMTextBox.Location = New System.Drawing.Point(29, 154)
        Me.UserMTextBox.Name = "UserMTextBox"
        Me.UserMTextBox.ReadOnly = True
        Me.UserMTextBox.Size = New System.Drawing.Size(274, 20)
        Me.UserMTextBox.TabIndex = 4
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 129)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Usuario o Grupo:"
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(311, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "El siguiente usuario o grupo puede añadir el equipo a un dominio"
        'NameTextBox
        Me.NameTextBox.Location = New System.Drawing.Point(131, 58)
        Me.NameTextBox.MaxLength = 20
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(264, 20)
        Me.NameTextBox.TabIndex = 1
        'FirstNameLabel
        Me.FirstNameLabel.AutoSize = True
        Me.FirstNameLabel.Location = New System.Drawing.Point(26, 61)
        Me.FirstNameLabel.Name = "FirstNameLabel"
        Me.FirstNameLabel.Size = New System.Drawing.Size(100, 13)
        Me.FirstNameLabel.TabIndex = 0
        Me.FirstNameLabel.Text = "Nombre del Equipo:"
        'OULabel
        Me.OULabel.AutoSize = True
        Me.OULabel.Location = New System.Drawing.Point(210, 38)
        Me.OULabel.Name = "OULabel"
        Me.OULabel.Size = New System.Drawing.Size(0, 13)
        Me.OULabel.TabIndex = 5
        'CreateInLabel
        Me.CreateInLabel.AutoSize = True
        Me.CreateInLabel.Location = New System.Drawing.Point(115, 38)
        Me.CreateInLabel.Name = "CreateInLabel"
        Me.CreateInLabel.Size = New System.Drawing.Size(59, 13)
        Me.CreateInLabel.TabIndex = 4
        Me.CreateInLabel.Text = "Creado en:"
        'BackButton
        Me.BackButton.Location = New System.Drawing.Point(154, 381)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(81, 34)
        Me.BackButton.TabIndex = 3
        Me.BackButton.Text = "<Atrás"
        Me.BackButton.UseVisualStyleBackColor = True
        'NextButton
        Me.NextButton.Location = New System.Drawing.Point(241, 381)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(83, 34)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = "Siguiente>"
        Me.NextButton.UseVisualStyleBackColor = True
        'CancelButton
        Me.CancelButton.Location = New System.Drawing.Point(370, 381)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(86, 34)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        'ShapeContainer1
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(485, 451)
        Me.ShapeContainer1.TabIndex = 0
        Me.ShapeContainer1.TabStop = False
        'LineShape2
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 28
        Me.LineShape2.X2 = 455
        Me.LineShape2.Y1 = 356
        Me.LineShape2.Y2 = 356
        'LineShape1
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 28
        Me.LineShape1.X2 = 455
        Me.LineShape1.Y1 = 98
        Me.LineShape1.Y2 = 98
        'NuevoEquipo
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 451)
        Me.Controls.Add(Me.FondoPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "NuevoEquipo"
        Me.Text = "Nuevo Equipo"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.backPanel.ResumeLayout(False)
        Me.ResumePanel.ResumeLayout(False)
        Me.ResumePanel.PerformLayout()
        Me.ManagedByPanel.ResumeLayout(False)
        Me.ManagedByPanel.PerformLayout()
        Me.NamePanel.ResumeLayout(False)
        Me.NamePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents backPanel As System.Windows.Forms.Panel
    Friend WithEvents ManagedByPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GuidTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents ManagedByCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ResumePanel As System.Windows.Forms.Panel
    Friend WithEvents ResumeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FinishLabel As System.Windows.Forms.Label
    Friend WithEvents NamePanel As System.Windows.Forms.Panel
    Friend WithEvents ChangeButton As System.Windows.Forms.Button
    Friend WithEvents UserMTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    Friend WithEvents OULabel As System.Windows.Forms.Label
    Friend WithEvents CreateInLabel As System.Windows.Forms.Label
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
