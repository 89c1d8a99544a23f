<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NuevoUsuario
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NuevoUsuario))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.backPanel = New System.Windows.Forms.Panel()
        Me.PasswordPanel = New System.Windows.Forms.Panel()
        Me.DisabledAccountCheckBox = New System.Windows.Forms.CheckBox()
        Me.NeverExpiresPassCheckBox = New System.Windows.Forms.CheckBox()
        Me.CannotPassCheckBox = New System.Windows.Forms.CheckBox()
        Me.PassChangeCheckBox = New System.Windows.Forms.CheckBox()
        Me.ConfirmPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.ConfirmPasswordLabel = New System.Windows.Forms.Label()
        Me.PasswordTextBox = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.NamePanel = New System.Windows.Forms.Panel()
        Me.LogonNameTextBox = New System.Windows.Forms.TextBox()
        Me.UserLogonNameLabel = New System.Windows.Forms.Label()
        Me.FullNameTextBox = New System.Windows.Forms.TextBox()
        Me.FullNameLabel = New System.Windows.Forms.Label()
        Me.LastNameTextBox = New System.Windows.Forms.TextBox()
        Me.LastNameLabel = New System.Windows.Forms.Label()
        Me.FirstNameTextBox = New System.Windows.Forms.TextBox()
        Me.FirstNameLabel = New System.Windows.Forms.Label()
        Me.MailPanel = New System.Windows.Forms.Panel()
        Me.MailboxStoreComboBox = New System.Windows.Forms.ComboBox()
        Me.MailboxStoreLabel = New System.Windows.Forms.Label()
        Me.ServerComboBox = New System.Windows.Forms.ComboBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.AliasTextBox = New System.Windows.Forms.TextBox()
        Me.AliasLabel = New System.Windows.Forms.Label()
        Me.MailBoxCheckBox = New System.Windows.Forms.CheckBox()
        Me.ResumePanel = New System.Windows.Forms.Panel()
        Me.ResumeTextBox = New System.Windows.Forms.TextBox()
        Me.FinishLabel = New System.Windows.Forms.Label()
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
        Me.PasswordPanel.SuspendLayout()
        Me.NamePanel.SuspendLayout()
        Me.MailPanel.SuspendLayout()
        Me.ResumePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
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
        Me.FondoPanel.TabIndex = 0
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(38, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 10
        Me.PictureBox1.TabStop = False
        '
        'backPanel
        '
        Me.backPanel.Controls.Add(Me.PasswordPanel)
        Me.backPanel.Controls.Add(Me.NamePanel)
        Me.backPanel.Controls.Add(Me.MailPanel)
        Me.backPanel.Controls.Add(Me.ResumePanel)
        Me.backPanel.Location = New System.Drawing.Point(26, 101)
        Me.backPanel.Name = "backPanel"
        Me.backPanel.Size = New System.Drawing.Size(429, 253)
        Me.backPanel.TabIndex = 9
        '
        'PasswordPanel
        '
        Me.PasswordPanel.Controls.Add(Me.DisabledAccountCheckBox)
        Me.PasswordPanel.Controls.Add(Me.NeverExpiresPassCheckBox)
        Me.PasswordPanel.Controls.Add(Me.CannotPassCheckBox)
        Me.PasswordPanel.Controls.Add(Me.PassChangeCheckBox)
        Me.PasswordPanel.Controls.Add(Me.ConfirmPasswordTextBox)
        Me.PasswordPanel.Controls.Add(Me.ConfirmPasswordLabel)
        Me.PasswordPanel.Controls.Add(Me.PasswordTextBox)
        Me.PasswordPanel.Controls.Add(Me.PasswordLabel)
        Me.PasswordPanel.Location = New System.Drawing.Point(30, 7)
        Me.PasswordPanel.Name = "PasswordPanel"
        Me.PasswordPanel.Size = New System.Drawing.Size(144, 85)
        Me.PasswordPanel.TabIndex = 7
        '
        'DisabledAccountCheckBox
        '
        Me.DisabledAccountCheckBox.AutoSize = True
        Me.DisabledAccountCheckBox.Location = New System.Drawing.Point(32, 194)
        Me.DisabledAccountCheckBox.Name = "DisabledAccountCheckBox"
        Me.DisabledAccountCheckBox.Size = New System.Drawing.Size(125, 17)
        Me.DisabledAccountCheckBox.TabIndex = 7
        Me.DisabledAccountCheckBox.Text = "Cuenta deshabilitada"
        Me.DisabledAccountCheckBox.UseVisualStyleBackColor = True
        '
        'NeverExpiresPassCheckBox
        '
        Me.NeverExpiresPassCheckBox.AutoSize = True
        Me.NeverExpiresPassCheckBox.Location = New System.Drawing.Point(32, 165)
        Me.NeverExpiresPassCheckBox.Name = "NeverExpiresPassCheckBox"
        Me.NeverExpiresPassCheckBox.Size = New System.Drawing.Size(147, 17)
        Me.NeverExpiresPassCheckBox.TabIndex = 6
        Me.NeverExpiresPassCheckBox.Text = "El password nunca expira"
        Me.NeverExpiresPassCheckBox.UseVisualStyleBackColor = True
        '
        'CannotPassCheckBox
        '
        Me.CannotPassCheckBox.AutoSize = True
        Me.CannotPassCheckBox.Location = New System.Drawing.Point(32, 139)
        Me.CannotPassCheckBox.Name = "CannotPassCheckBox"
        Me.CannotPassCheckBox.Size = New System.Drawing.Size(219, 17)
        Me.CannotPassCheckBox.TabIndex = 5
        Me.CannotPassCheckBox.Text = "El usuario no puede cambiar el password"
        Me.CannotPassCheckBox.UseVisualStyleBackColor = True
        '
        'PassChangeCheckBox
        '
        Me.PassChangeCheckBox.AutoSize = True
        Me.PassChangeCheckBox.Location = New System.Drawing.Point(32, 111)
        Me.PassChangeCheckBox.Name = "PassChangeCheckBox"
        Me.PassChangeCheckBox.Size = New System.Drawing.Size(301, 17)
        Me.PassChangeCheckBox.TabIndex = 4
        Me.PassChangeCheckBox.Text = "El usuario ha de cambiar el password en el siguiente Login"
        Me.PassChangeCheckBox.UseVisualStyleBackColor = True
        '
        'ConfirmPasswordTextBox
        '
        Me.ConfirmPasswordTextBox.Location = New System.Drawing.Point(166, 68)
        Me.ConfirmPasswordTextBox.Name = "ConfirmPasswordTextBox"
        Me.ConfirmPasswordTextBox.Size = New System.Drawing.Size(242, 20)
        Me.ConfirmPasswordTextBox.TabIndex = 3
        Me.ConfirmPasswordTextBox.UseSystemPasswordChar = True
        '
        'ConfirmPasswordLabel
        '
        Me.ConfirmPasswordLabel.AutoSize = True
        Me.ConfirmPasswordLabel.Location = New System.Drawing.Point(29, 71)
        Me.ConfirmPasswordLabel.Name = "ConfirmPasswordLabel"
        Me.ConfirmPasswordLabel.Size = New System.Drawing.Size(94, 13)
        Me.ConfirmPasswordLabel.TabIndex = 2
        Me.ConfirmPasswordLabel.Text = "Confirm Password:"
        '
        'PasswordTextBox
        '
        Me.PasswordTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PasswordTextBox.Location = New System.Drawing.Point(166, 24)
        Me.PasswordTextBox.Name = "PasswordTextBox"
        Me.PasswordTextBox.Size = New System.Drawing.Size(242, 20)
        Me.PasswordTextBox.TabIndex = 1
        Me.PasswordTextBox.UseSystemPasswordChar = True
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(29, 27)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 0
        Me.PasswordLabel.Text = "Password:"
        '
        'NamePanel
        '
        Me.NamePanel.Controls.Add(Me.LogonNameTextBox)
        Me.NamePanel.Controls.Add(Me.UserLogonNameLabel)
        Me.NamePanel.Controls.Add(Me.FullNameTextBox)
        Me.NamePanel.Controls.Add(Me.FullNameLabel)
        Me.NamePanel.Controls.Add(Me.LastNameTextBox)
        Me.NamePanel.Controls.Add(Me.LastNameLabel)
        Me.NamePanel.Controls.Add(Me.FirstNameTextBox)
        Me.NamePanel.Controls.Add(Me.FirstNameLabel)
        Me.NamePanel.Location = New System.Drawing.Point(243, 4)
        Me.NamePanel.Name = "NamePanel"
        Me.NamePanel.Size = New System.Drawing.Size(120, 91)
        Me.NamePanel.TabIndex = 6
        '
        'LogonNameTextBox
        '
        Me.LogonNameTextBox.Location = New System.Drawing.Point(142, 143)
        Me.LogonNameTextBox.MaxLength = 20
        Me.LogonNameTextBox.Name = "LogonNameTextBox"
        Me.LogonNameTextBox.Size = New System.Drawing.Size(101, 20)
        Me.LogonNameTextBox.TabIndex = 9
        '
        'UserLogonNameLabel
        '
        Me.UserLogonNameLabel.AutoSize = True
        Me.UserLogonNameLabel.Location = New System.Drawing.Point(21, 146)
        Me.UserLogonNameLabel.Name = "UserLogonNameLabel"
        Me.UserLogonNameLabel.Size = New System.Drawing.Size(115, 13)
        Me.UserLogonNameLabel.TabIndex = 8
        Me.UserLogonNameLabel.Text = "Nombre Usuario Login:"
        '
        'FullNameTextBox
        '
        Me.FullNameTextBox.Location = New System.Drawing.Point(142, 108)
        Me.FullNameTextBox.MaxLength = 200
        Me.FullNameTextBox.Name = "FullNameTextBox"
        Me.FullNameTextBox.Size = New System.Drawing.Size(248, 20)
        Me.FullNameTextBox.TabIndex = 7
        '
        'FullNameLabel
        '
        Me.FullNameLabel.AutoSize = True
        Me.FullNameLabel.Location = New System.Drawing.Point(21, 111)
        Me.FullNameLabel.Name = "FullNameLabel"
        Me.FullNameLabel.Size = New System.Drawing.Size(94, 13)
        Me.FullNameLabel.TabIndex = 6
        Me.FullNameLabel.Text = "Nombre Completo:"
        '
        'LastNameTextBox
        '
        Me.LastNameTextBox.Location = New System.Drawing.Point(142, 68)
        Me.LastNameTextBox.MaxLength = 100
        Me.LastNameTextBox.Name = "LastNameTextBox"
        Me.LastNameTextBox.Size = New System.Drawing.Size(248, 20)
        Me.LastNameTextBox.TabIndex = 5
        '
        'LastNameLabel
        '
        Me.LastNameLabel.AutoSize = True
        Me.LastNameLabel.Location = New System.Drawing.Point(21, 71)
        Me.LastNameLabel.Name = "LastNameLabel"
        Me.LastNameLabel.Size = New System.Drawing.Size(52, 13)
        Me.LastNameLabel.TabIndex = 4
        Me.LastNameLabel.Text = "Apellidos:"
        '
        'FirstNameTextBox
        '
        Me.FirstNameTextBox.Location = New System.Drawing.Point(142, 27)
        Me.FirstNameTextBox.MaxLength = 100
        Me.FirstNameTextBox.Name = "FirstNameTextBox"
        Me.FirstNameTextBox.Size = New System.Drawing.Size(101, 20)
        Me.FirstNameTextBox.TabIndex = 1
        '
        'FirstNameLabel
        '
        Me.FirstNameLabel.AutoSize = True
        Me.FirstNameLabel.Location = New System.Drawing.Point(21, 30)
        Me.FirstNameLabel.Name = "FirstNameLabel"
        Me.FirstNameLabel.Size = New System.Drawing.Size(47, 13)
        Me.FirstNameLabel.TabIndex = 0
        Me.FirstNameLabel.Text = "Nombre:"
        '
        'MailPanel
        '
        Me.MailPanel.Controls.Add(Me.MailboxStoreComboBox)
        Me.MailPanel.Controls.Add(Me.MailboxStoreLabel)
        Me.MailPanel.Controls.Add(Me.ServerComboBox)
        Me.MailPanel.Controls.Add(Me.ServerLabel)
        Me.MailPanel.Controls.Add(Me.AliasTextBox)
        Me.MailPanel.Controls.Add(Me.AliasLabel)
        Me.MailPanel.Controls.Add(Me.MailBoxCheckBox)
        Me.MailPanel.Location = New System.Drawing.Point(249, 131)
        Me.MailPanel.Name = "MailPanel"
        Me.MailPanel.Size = New System.Drawing.Size(130, 83)
        Me.MailPanel.TabIndex = 8
        '
        'MailboxStoreComboBox
        '
        Me.MailboxStoreComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MailboxStoreComboBox.Enabled = False
        Me.MailboxStoreComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.MailboxStoreComboBox.FormattingEnabled = True
        Me.MailboxStoreComboBox.Location = New System.Drawing.Point(20, 191)
        Me.MailboxStoreComboBox.Name = "MailboxStoreComboBox"
        Me.MailboxStoreComboBox.Size = New System.Drawing.Size(362, 21)
        Me.MailboxStoreComboBox.TabIndex = 6
        '
        'MailboxStoreLabel
        '
        Me.MailboxStoreLabel.AutoSize = True
        Me.MailboxStoreLabel.Location = New System.Drawing.Point(18, 175)
        Me.MailboxStoreLabel.Name = "MailboxStoreLabel"
        Me.MailboxStoreLabel.Size = New System.Drawing.Size(74, 13)
        Me.MailboxStoreLabel.TabIndex = 5
        Me.MailboxStoreLabel.Text = "Mailbox Store:"
        '
        'ServerComboBox
        '
        Me.ServerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ServerComboBox.Enabled = False
        Me.ServerComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ServerComboBox.FormattingEnabled = True
        Me.ServerComboBox.Location = New System.Drawing.Point(20, 134)
        Me.ServerComboBox.Name = "ServerComboBox"
        Me.ServerComboBox.Size = New System.Drawing.Size(362, 21)
        Me.ServerComboBox.TabIndex = 4
        '
        'ServerLabel
        '
        Me.ServerLabel.AutoSize = True
        Me.ServerLabel.Location = New System.Drawing.Point(18, 118)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(41, 13)
        Me.ServerLabel.TabIndex = 3
        Me.ServerLabel.Text = "Server:"
        '
        'AliasTextBox
        '
        Me.AliasTextBox.Enabled = False
        Me.AliasTextBox.Location = New System.Drawing.Point(20, 76)
        Me.AliasTextBox.Name = "AliasTextBox"
        Me.AliasTextBox.Size = New System.Drawing.Size(362, 20)
        Me.AliasTextBox.TabIndex = 2
        '
        'AliasLabel
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Location = New System.Drawing.Point(18, 60)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(32, 13)
        Me.AliasLabel.TabIndex = 1
        Me.AliasLabel.Text = "Alias:"
        '
        'MailBoxCheckBox
        '
        Me.MailBoxCheckBox.AutoSize = True
        Me.MailBoxCheckBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.MailBoxCheckBox.Location = New System.Drawing.Point(17, 17)
        Me.MailBoxCheckBox.Name = "MailBoxCheckBox"
        Me.MailBoxCheckBox.Size = New System.Drawing.Size(140, 17)
        Me.MailBoxCheckBox.TabIndex = 0
        Me.MailBoxCheckBox.Text = "Crear MailBox Exchange"
        Me.MailBoxCheckBox.UseVisualStyleBackColor = True
        '
        'ResumePanel
        '
        Me.ResumePanel.Controls.Add(Me.ResumeTextBox)
        Me.ResumePanel.Controls.Add(Me.FinishLabel)
        Me.ResumePanel.Location = New System.Drawing.Point(12, 111)
        Me.ResumePanel.Name = "ResumePanel"
        Me.ResumePanel.Size = New System.Drawing.Size(148, 107)
        Me.ResumePanel.TabIndex = 8
        '
        'ResumeTextBox
        '
        Me.ResumeTextBox.Location = New System.Drawing.Point(14, 27)
        Me.ResumeTextBox.Multiline = True
        Me.ResumeTextBox.Name = "ResumeTextBox"
        Me.ResumeTextBox.ReadOnly = True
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
        'OULabel
        '
        Me.OULabel.AutoSize = True
        Me.OULabel.Location = New System.Drawing.Point(186, 38)
        Me.OULabel.Name = "OULabel"
        Me.OULabel.Size = New System.Drawing.Size(0, 13)
        Me.OULabel.TabIndex = 5
        '
        'CreateInLabel
        '
        Me.CreateInLabel.AutoSize = True
        Me.CreateInLabel.Location = New System.Drawing.Point(108, 38)
        Me.CreateInLabel.Name = "CreateInLabel"
        Me.CreateInLabel.Size = New System.Drawing.Size(59, 13)
        Me.CreateInLabel.TabIndex = 4
        Me.CreateInLabel.Text = "Creado en:"
        '
        'BackButton
        '
        Me.BackButton.Location = New System.Drawing.Point(154, 381)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(81, 34)
        Me.BackButton.TabIndex = 3
        Me.BackButton.Text = "<Atrás"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(241, 381)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(83, 34)
        Me.NextButton.TabIndex = 2
        Me.NextButton.Text = "Siguiente>"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(370, 381)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(86, 34)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2, Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(485, 451)
        Me.ShapeContainer1.TabIndex = 0
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape2
        '
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 28
        Me.LineShape2.X2 = 455
        Me.LineShape2.Y1 = 356
        Me.LineShape2.Y2 = 356
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 28
        Me.LineShape1.X2 = 455
        Me.LineShape1.Y1 = 98
        Me.LineShape1.Y2 = 98
        '
        'NuevoUsuario
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 451)
        Me.Controls.Add(Me.FondoPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "NuevoUsuario"
        Me.Text = "Nuevo Usuario"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.backPanel.ResumeLayout(False)
        Me.PasswordPanel.ResumeLayout(False)
        Me.PasswordPanel.PerformLayout()
        Me.NamePanel.ResumeLayout(False)
        Me.NamePanel.PerformLayout()
        Me.MailPanel.ResumeLayout(False)
        Me.MailPanel.PerformLayout()
        Me.ResumePanel.ResumeLayout(False)
        Me.ResumePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents NamePanel As System.Windows.Forms.Panel
    Friend WithEvents LogonNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserLogonNameLabel As System.Windows.Forms.Label
    Friend WithEvents FullNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FullNameLabel As System.Windows.Forms.Label
    Friend WithEvents LastNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LastNameLabel As System.Windows.Forms.Label
    Friend WithEvents FirstNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstNameLabel As System.Windows.Forms.Label
    Friend WithEvents OULabel As System.Windows.Forms.Label
    Friend WithEvents CreateInLabel As System.Windows.Forms.Label
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape2 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents PasswordPanel As System.Windows.Forms.Panel
    Friend WithEvents DisabledAccountCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents NeverExpiresPassCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents CannotPassCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PassChangeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ConfirmPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ConfirmPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents PasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents MailPanel As System.Windows.Forms.Panel
    Friend WithEvents ResumePanel As System.Windows.Forms.Panel
    Friend WithEvents ResumeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FinishLabel As System.Windows.Forms.Label
    Friend WithEvents MailboxStoreComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MailboxStoreLabel As System.Windows.Forms.Label
    Friend WithEvents ServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents AliasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents MailBoxCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents backPanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
