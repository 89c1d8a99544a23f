<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NuevoGrupo
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NuevoGrupo))
        Me.FondoPanel = New System.Windows.Forms.Panel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.BackPanel = New System.Windows.Forms.Panel
        Me.MailPanel = New System.Windows.Forms.Panel
        Me.AdminGroupComboBox = New System.Windows.Forms.ComboBox
        Me.TextLabel = New System.Windows.Forms.Label
        Me.AdminGroupLabel = New System.Windows.Forms.Label
        Me.AliasTextBox = New System.Windows.Forms.TextBox
        Me.AliasLabel = New System.Windows.Forms.Label
        Me.MailCheckBox = New System.Windows.Forms.CheckBox
        Me.NamePanel = New System.Windows.Forms.Panel
        Me.TypeGroupBox = New System.Windows.Forms.GroupBox
        Me.SecurityRadioButton = New System.Windows.Forms.RadioButton
        Me.DistributionRadioButton = New System.Windows.Forms.RadioButton
        Me.ScopeGroupBox = New System.Windows.Forms.GroupBox
        Me.DomUniversalRadioButton = New System.Windows.Forms.RadioButton
        Me.DomLocalRadioButton = New System.Windows.Forms.RadioButton
        Me.DomGlobalRadioButton = New System.Windows.Forms.RadioButton
        Me.GroupNameTextBox = New System.Windows.Forms.TextBox
        Me.GroupNameLabel = New System.Windows.Forms.Label
        Me.ResumePanel = New System.Windows.Forms.Panel
        Me.ResumeTextBox = New System.Windows.Forms.TextBox
        Me.FinishLabel = New System.Windows.Forms.Label
        Me.BackButton = New System.Windows.Forms.Button
        Me.NextButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OULabel = New System.Windows.Forms.Label
        Me.CreatedInLabel = New System.Windows.Forms.Label
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape3 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.FondoPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BackPanel.SuspendLayout()
        Me.MailPanel.SuspendLayout()
        Me.NamePanel.SuspendLayout()
        Me.TypeGroupBox.SuspendLayout()
        Me.ScopeGroupBox.SuspendLayout()
        Me.ResumePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.PictureBox1)
        Me.FondoPanel.Controls.Add(Me.BackPanel)
        Me.FondoPanel.Controls.Add(Me.BackButton)
        Me.FondoPanel.Controls.Add(Me.NextButton)
        Me.FondoPanel.Controls.Add(Me.CancelButton)
        Me.FondoPanel.Controls.Add(Me.OULabel)
        Me.FondoPanel.Controls.Add(Me.CreatedInLabel)
        Me.FondoPanel.Controls.Add(Me.ShapeContainer2)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(485, 451)
        Me.FondoPanel.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(38, 22)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'BackPanel
        '
        Me.BackPanel.Controls.Add(Me.MailPanel)
        Me.BackPanel.Controls.Add(Me.NamePanel)
        Me.BackPanel.Controls.Add(Me.ResumePanel)
        Me.BackPanel.Location = New System.Drawing.Point(29, 100)
        Me.BackPanel.Name = "BackPanel"
        Me.BackPanel.Size = New System.Drawing.Size(416, 256)
        Me.BackPanel.TabIndex = 7
        '
        'MailPanel
        '
        Me.MailPanel.Controls.Add(Me.AdminGroupComboBox)
        Me.MailPanel.Controls.Add(Me.TextLabel)
        Me.MailPanel.Controls.Add(Me.AdminGroupLabel)
        Me.MailPanel.Controls.Add(Me.AliasTextBox)
        Me.MailPanel.Controls.Add(Me.AliasLabel)
        Me.MailPanel.Controls.Add(Me.MailCheckBox)
        Me.MailPanel.Location = New System.Drawing.Point(23, 126)
        Me.MailPanel.Name = "MailPanel"
        Me.MailPanel.Size = New System.Drawing.Size(117, 99)
        Me.MailPanel.TabIndex = 1
        '
        'AdminGroupComboBox
        '
        Me.AdminGroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AdminGroupComboBox.FormattingEnabled = True
        Me.AdminGroupComboBox.Location = New System.Drawing.Point(25, 134)
        Me.AdminGroupComboBox.Name = "AdminGroupComboBox"
        Me.AdminGroupComboBox.Size = New System.Drawing.Size(366, 21)
        Me.AdminGroupComboBox.TabIndex = 14
        '
        'TextLabel
        '
        Me.TextLabel.AutoSize = True
        Me.TextLabel.Location = New System.Drawing.Point(21, 167)
        Me.TextLabel.MaximumSize = New System.Drawing.Size(375, 300)
        Me.TextLabel.Name = "TextLabel"
        Me.TextLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextLabel.Size = New System.Drawing.Size(375, 65)
        Me.TextLabel.TabIndex = 13
        Me.TextLabel.Text = resources.GetString("TextLabel.Text")
        '
        'AdminGroupLabel
        '
        Me.AdminGroupLabel.AutoSize = True
        Me.AdminGroupLabel.Location = New System.Drawing.Point(21, 116)
        Me.AdminGroupLabel.Name = "AdminGroupLabel"
        Me.AdminGroupLabel.Size = New System.Drawing.Size(153, 13)
        Me.AdminGroupLabel.TabIndex = 11
        Me.AdminGroupLabel.Text = "Grupo Administrativo asociado:"
        '
        'AliasTextBox
        '
        Me.AliasTextBox.Location = New System.Drawing.Point(24, 75)
        Me.AliasTextBox.Name = "AliasTextBox"
        Me.AliasTextBox.Size = New System.Drawing.Size(367, 20)
        Me.AliasTextBox.TabIndex = 10
        '
        'AliasLabel
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Location = New System.Drawing.Point(21, 61)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(32, 13)
        Me.AliasLabel.TabIndex = 9
        Me.AliasLabel.Text = "Alias:"
        '
        'MailCheckBox
        '
        Me.MailCheckBox.AutoSize = True
        Me.MailCheckBox.Location = New System.Drawing.Point(24, 25)
        Me.MailCheckBox.Name = "MailCheckBox"
        Me.MailCheckBox.Size = New System.Drawing.Size(226, 17)
        Me.MailCheckBox.TabIndex = 8
        Me.MailCheckBox.Text = "Crear una dirección de email de Exchange"
        Me.MailCheckBox.UseVisualStyleBackColor = True
        '
        'NamePanel
        '
        Me.NamePanel.Controls.Add(Me.TypeGroupBox)
        Me.NamePanel.Controls.Add(Me.ScopeGroupBox)
        Me.NamePanel.Controls.Add(Me.GroupNameTextBox)
        Me.NamePanel.Controls.Add(Me.GroupNameLabel)
        Me.NamePanel.Location = New System.Drawing.Point(9, 7)
        Me.NamePanel.Name = "NamePanel"
        Me.NamePanel.Size = New System.Drawing.Size(122, 97)
        Me.NamePanel.TabIndex = 0
        '
        'TypeGroupBox
        '
        Me.TypeGroupBox.Controls.Add(Me.SecurityRadioButton)
        Me.TypeGroupBox.Controls.Add(Me.DistributionRadioButton)
        Me.TypeGroupBox.Location = New System.Drawing.Point(223, 116)
        Me.TypeGroupBox.Name = "TypeGroupBox"
        Me.TypeGroupBox.Size = New System.Drawing.Size(140, 102)
        Me.TypeGroupBox.TabIndex = 5
        Me.TypeGroupBox.TabStop = False
        Me.TypeGroupBox.Text = "Tipo de Grupo"
        '
        'SecurityRadioButton
        '
        Me.SecurityRadioButton.AutoSize = True
        Me.SecurityRadioButton.Location = New System.Drawing.Point(11, 29)
        Me.SecurityRadioButton.Name = "SecurityRadioButton"
        Me.SecurityRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.SecurityRadioButton.TabIndex = 2
        Me.SecurityRadioButton.TabStop = True
        Me.SecurityRadioButton.Text = "Security"
        Me.SecurityRadioButton.UseVisualStyleBackColor = True
        '
        'DistributionRadioButton
        '
        Me.DistributionRadioButton.AutoSize = True
        Me.DistributionRadioButton.Location = New System.Drawing.Point(11, 64)
        Me.DistributionRadioButton.Name = "DistributionRadioButton"
        Me.DistributionRadioButton.Size = New System.Drawing.Size(79, 17)
        Me.DistributionRadioButton.TabIndex = 3
        Me.DistributionRadioButton.TabStop = True
        Me.DistributionRadioButton.Text = "Disitribution"
        Me.DistributionRadioButton.UseVisualStyleBackColor = True
        '
        'ScopeGroupBox
        '
        Me.ScopeGroupBox.Controls.Add(Me.DomUniversalRadioButton)
        Me.ScopeGroupBox.Controls.Add(Me.DomLocalRadioButton)
        Me.ScopeGroupBox.Controls.Add(Me.DomGlobalRadioButton)
        Me.ScopeGroupBox.Location = New System.Drawing.Point(49, 116)
        Me.ScopeGroupBox.Name = "ScopeGroupBox"
        Me.ScopeGroupBox.Size = New System.Drawing.Size(142, 102)
        Me.ScopeGroupBox.TabIndex = 4
        Me.ScopeGroupBox.TabStop = False
        Me.ScopeGroupBox.Text = "Scope del Grupo"
        '
        'DomUniversalRadioButton
        '
        Me.DomUniversalRadioButton.AutoSize = True
        Me.DomUniversalRadioButton.Location = New System.Drawing.Point(11, 75)
        Me.DomUniversalRadioButton.Name = "DomUniversalRadioButton"
        Me.DomUniversalRadioButton.Size = New System.Drawing.Size(110, 17)
        Me.DomUniversalRadioButton.TabIndex = 4
        Me.DomUniversalRadioButton.TabStop = True
        Me.DomUniversalRadioButton.Text = "Dominio Universal"
        Me.DomUniversalRadioButton.UseVisualStyleBackColor = True
        '
        'DomLocalRadioButton
        '
        Me.DomLocalRadioButton.AutoSize = True
        Me.DomLocalRadioButton.Location = New System.Drawing.Point(11, 29)
        Me.DomLocalRadioButton.Name = "DomLocalRadioButton"
        Me.DomLocalRadioButton.Size = New System.Drawing.Size(88, 17)
        Me.DomLocalRadioButton.TabIndex = 2
        Me.DomLocalRadioButton.TabStop = True
        Me.DomLocalRadioButton.Text = "Dominio local"
        Me.DomLocalRadioButton.UseVisualStyleBackColor = True
        '
        'DomGlobalRadioButton
        '
        Me.DomGlobalRadioButton.AutoSize = True
        Me.DomGlobalRadioButton.Location = New System.Drawing.Point(11, 52)
        Me.DomGlobalRadioButton.Name = "DomGlobalRadioButton"
        Me.DomGlobalRadioButton.Size = New System.Drawing.Size(94, 17)
        Me.DomGlobalRadioButton.TabIndex = 3
        Me.DomGlobalRadioButton.TabStop = True
        Me.DomGlobalRadioButton.Text = "Dominio global"
        Me.DomGlobalRadioButton.UseVisualStyleBackColor = True
        '
        'GroupNameTextBox
        '
        Me.GroupNameTextBox.Location = New System.Drawing.Point(24, 52)
        Me.GroupNameTextBox.MaxLength = 20
        Me.GroupNameTextBox.Name = "GroupNameTextBox"
        Me.GroupNameTextBox.Size = New System.Drawing.Size(367, 20)
        Me.GroupNameTextBox.TabIndex = 1
        '
        'GroupNameLabel
        '
        Me.GroupNameLabel.AutoSize = True
        Me.GroupNameLabel.Location = New System.Drawing.Point(21, 27)
        Me.GroupNameLabel.Name = "GroupNameLabel"
        Me.GroupNameLabel.Size = New System.Drawing.Size(96, 13)
        Me.GroupNameLabel.TabIndex = 0
        Me.GroupNameLabel.Text = "Nombre del Grupo:"
        '
        'ResumePanel
        '
        Me.ResumePanel.Controls.Add(Me.ResumeTextBox)
        Me.ResumePanel.Controls.Add(Me.FinishLabel)
        Me.ResumePanel.Location = New System.Drawing.Point(232, 81)
        Me.ResumePanel.Name = "ResumePanel"
        Me.ResumePanel.Size = New System.Drawing.Size(158, 93)
        Me.ResumePanel.TabIndex = 9
        '
        'ResumeTextBox
        '
        Me.ResumeTextBox.Location = New System.Drawing.Point(14, 27)
        Me.ResumeTextBox.Multiline = True
        Me.ResumeTextBox.Name = "ResumeTextBox"
        Me.ResumeTextBox.Size = New System.Drawing.Size(391, 200)
        Me.ResumeTextBox.TabIndex = 1
        '
        'FinishLabel
        '
        Me.FinishLabel.AutoSize = True
        Me.FinishLabel.Location = New System.Drawing.Point(12, 10)
        Me.FinishLabel.Name = "FinishLabel"
        Me.FinishLabel.Size = New System.Drawing.Size(277, 13)
        Me.FinishLabel.TabIndex = 0
        Me.FinishLabel.Text = "Al hacer click en finalizar, el siguiente objeto será creado:"
        '
        'BackButton
        '
        Me.BackButton.Location = New System.Drawing.Point(148, 382)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(81, 34)
        Me.BackButton.TabIndex = 6
        Me.BackButton.Text = "<Atrás"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(235, 382)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(83, 34)
        Me.NextButton.TabIndex = 5
        Me.NextButton.Text = "Siguiente>"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(364, 382)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(86, 34)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OULabel
        '
        Me.OULabel.AutoSize = True
        Me.OULabel.Location = New System.Drawing.Point(191, 39)
        Me.OULabel.Name = "OULabel"
        Me.OULabel.Size = New System.Drawing.Size(0, 13)
        Me.OULabel.TabIndex = 2
        '
        'CreatedInLabel
        '
        Me.CreatedInLabel.AutoSize = True
        Me.CreatedInLabel.Location = New System.Drawing.Point(101, 39)
        Me.CreatedInLabel.Name = "CreatedInLabel"
        Me.CreatedInLabel.Size = New System.Drawing.Size(59, 13)
        Me.CreatedInLabel.TabIndex = 1
        Me.CreatedInLabel.Text = "Creado en:"
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape3, Me.LineShape2})
        Me.ShapeContainer2.Size = New System.Drawing.Size(485, 451)
        Me.ShapeContainer2.TabIndex = 0
        Me.ShapeContainer2.TabStop = False
        '
        'LineShape3
        '
        Me.LineShape3.Name = "LineShape3"
        Me.LineShape3.X1 = 28
        Me.LineShape3.X2 = 445
        Me.LineShape3.Y1 = 356
        Me.LineShape3.Y2 = 356
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 28
        Me.LineShape2.X2 = 445
        Me.LineShape2.Y1 = 98
        Me.LineShape2.Y2 = 98
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(485, 451)
        Me.ShapeContainer1.TabIndex = 1
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 242
        Me.LineShape1.X2 = 317
        Me.LineShape1.Y1 = -14
        Me.LineShape1.Y2 = 9
        '
        'NuevoGrupo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 451)
        Me.Controls.Add(Me.FondoPanel)
        Me.Controls.Add(Me.ShapeContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "NuevoGrupo"
        Me.Text = "NuevoGrupo"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BackPanel.ResumeLayout(False)
        Me.MailPanel.ResumeLayout(False)
        Me.MailPanel.PerformLayout()
        Me.NamePanel.ResumeLayout(False)
        Me.NamePanel.PerformLayout()
        Me.TypeGroupBox.ResumeLayout(False)
        Me.TypeGroupBox.PerformLayout()
        Me.ScopeGroupBox.ResumeLayout(False)
        Me.ScopeGroupBox.PerformLayout()
        Me.ResumePanel.ResumeLayout(False)
        Me.ResumePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape3 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents CreatedInLabel As System.Windows.Forms.Label
    Friend WithEvents OULabel As System.Windows.Forms.Label
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents BackPanel As System.Windows.Forms.Panel
    Friend WithEvents NamePanel As System.Windows.Forms.Panel
    Friend WithEvents TypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SecurityRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DistributionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ScopeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DomLocalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DomGlobalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents GroupNameLabel As System.Windows.Forms.Label
    Friend WithEvents MailPanel As System.Windows.Forms.Panel
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents AdminGroupLabel As System.Windows.Forms.Label
    Friend WithEvents AliasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents MailCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ResumePanel As System.Windows.Forms.Panel
    Friend WithEvents ResumeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FinishLabel As System.Windows.Forms.Label
    Friend WithEvents AdminGroupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DomUniversalRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
