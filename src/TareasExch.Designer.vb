<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TareasExch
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TareasExch))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.BackButton = New System.Windows.Forms.Button()
        Me.NextButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.PartePanel = New System.Windows.Forms.Panel()
        Me.DeleteGroupMailPanel = New System.Windows.Forms.Panel()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.MailPanel = New System.Windows.Forms.Panel()
        Me.AdminGroupComboBox = New System.Windows.Forms.ComboBox()
        Me.TextLabel = New System.Windows.Forms.Label()
        Me.AdminGroupLabel = New System.Windows.Forms.Label()
        Me.AliasSinBuzonTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GeneralPanel = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TareasListView = New System.Windows.Forms.ListView()
        Me.MoverPanel = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MailboxMComboBox = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ServerMComboBox = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ActualMailboxTextBox = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NuevoBuzónPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MailboxStoreComboBox = New System.Windows.Forms.ComboBox()
        Me.MailboxStoreLabel = New System.Windows.Forms.Label()
        Me.ServerComboBox = New System.Windows.Forms.ComboBox()
        Me.ServerLabel = New System.Windows.Forms.Label()
        Me.AliasTextBox = New System.Windows.Forms.TextBox()
        Me.AliasLabel = New System.Windows.Forms.Label()
        Me.MovingPanel = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.EndPanel = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DeletePanel = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.FondoPanel.SuspendLayout()
        Me.PartePanel.SuspendLayout()
        Me.DeleteGroupMailPanel.SuspendLayout()
        Me.MailPanel.SuspendLayout()
        Me.GeneralPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MoverPanel.SuspendLayout()
        Me.NuevoBuzónPanel.SuspendLayout()
        Me.MovingPanel.SuspendLayout()
        Me.EndPanel.SuspendLayout()
        Me.DeletePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.BackButton)
        Me.FondoPanel.Controls.Add(Me.NextButton)
        Me.FondoPanel.Controls.Add(Me.CancelButton)
        Me.FondoPanel.Controls.Add(Me.PartePanel)
        Me.FondoPanel.Controls.Add(Me.ShapeContainer2)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(422, 397)
        Me.FondoPanel.TabIndex = 1
        '
        'BackButton
        '
        Me.BackButton.Location = New System.Drawing.Point(130, 341)
        Me.BackButton.Name = "BackButton"
        Me.BackButton.Size = New System.Drawing.Size(74, 30)
        Me.BackButton.TabIndex = 6
        Me.BackButton.Text = "<Atrás"
        Me.BackButton.UseVisualStyleBackColor = True
        '
        'NextButton
        '
        Me.NextButton.Location = New System.Drawing.Point(210, 341)
        Me.NextButton.Name = "NextButton"
        Me.NextButton.Size = New System.Drawing.Size(74, 30)
        Me.NextButton.TabIndex = 5
        Me.NextButton.Text = "Siguiente>"
        Me.NextButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(318, 341)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(74, 30)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'PartePanel
        '
        Me.PartePanel.Controls.Add(Me.DeleteGroupMailPanel)
        Me.PartePanel.Controls.Add(Me.MailPanel)
        Me.PartePanel.Controls.Add(Me.GeneralPanel)
        Me.PartePanel.Controls.Add(Me.MoverPanel)
        Me.PartePanel.Controls.Add(Me.NuevoBuzónPanel)
        Me.PartePanel.Controls.Add(Me.MovingPanel)
        Me.PartePanel.Controls.Add(Me.EndPanel)
        Me.PartePanel.Controls.Add(Me.DeletePanel)
        Me.PartePanel.Location = New System.Drawing.Point(0, 0)
        Me.PartePanel.Name = "PartePanel"
        Me.PartePanel.Size = New System.Drawing.Size(422, 309)
        Me.PartePanel.TabIndex = 2
        '
        'DeleteGroupMailPanel
        '
        Me.DeleteGroupMailPanel.Controls.Add(Me.Label15)
        Me.DeleteGroupMailPanel.Location = New System.Drawing.Point(306, 213)
        Me.DeleteGroupMailPanel.Name = "DeleteGroupMailPanel"
        Me.DeleteGroupMailPanel.Size = New System.Drawing.Size(90, 66)
        Me.DeleteGroupMailPanel.TabIndex = 15
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(22, 37)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(366, 39)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Si realmente desea eliminar la dirección de correo del grupo, haga clic en Siguie" & _
            "nte."
        '
        'MailPanel
        '
        Me.MailPanel.Controls.Add(Me.AdminGroupComboBox)
        Me.MailPanel.Controls.Add(Me.TextLabel)
        Me.MailPanel.Controls.Add(Me.AdminGroupLabel)
        Me.MailPanel.Controls.Add(Me.AliasSinBuzonTextBox)
        Me.MailPanel.Controls.Add(Me.Label6)
        Me.MailPanel.Location = New System.Drawing.Point(167, 107)
        Me.MailPanel.Name = "MailPanel"
        Me.MailPanel.Size = New System.Drawing.Size(104, 79)
        Me.MailPanel.TabIndex = 14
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
        'AliasSinBuzonTextBox
        '
        Me.AliasSinBuzonTextBox.Location = New System.Drawing.Point(24, 75)
        Me.AliasSinBuzonTextBox.Name = "AliasSinBuzonTextBox"
        Me.AliasSinBuzonTextBox.Size = New System.Drawing.Size(367, 20)
        Me.AliasSinBuzonTextBox.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(21, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Alias:"
        '
        'GeneralPanel
        '
        Me.GeneralPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.GeneralPanel.Controls.Add(Me.Label2)
        Me.GeneralPanel.Controls.Add(Me.GroupBox1)
        Me.GeneralPanel.Controls.Add(Me.TareasListView)
        Me.GeneralPanel.Location = New System.Drawing.Point(12, 12)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(96, 75)
        Me.GeneralPanel.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(146, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Selecciona la tarea a realizar:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 201)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(371, 79)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Descripción"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(19, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(257, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Selecciona una de las tareas para ver su descripción"
        '
        'TareasListView
        '
        Me.TareasListView.Location = New System.Drawing.Point(21, 62)
        Me.TareasListView.MultiSelect = False
        Me.TareasListView.Name = "TareasListView"
        Me.TareasListView.Size = New System.Drawing.Size(371, 112)
        Me.TareasListView.TabIndex = 0
        Me.TareasListView.UseCompatibleStateImageBehavior = False
        '
        'MoverPanel
        '
        Me.MoverPanel.Controls.Add(Me.Label11)
        Me.MoverPanel.Controls.Add(Me.Label7)
        Me.MoverPanel.Controls.Add(Me.MailboxMComboBox)
        Me.MoverPanel.Controls.Add(Me.Label8)
        Me.MoverPanel.Controls.Add(Me.ServerMComboBox)
        Me.MoverPanel.Controls.Add(Me.Label9)
        Me.MoverPanel.Controls.Add(Me.ActualMailboxTextBox)
        Me.MoverPanel.Controls.Add(Me.Label10)
        Me.MoverPanel.Location = New System.Drawing.Point(286, 15)
        Me.MoverPanel.Name = "MoverPanel"
        Me.MoverPanel.Size = New System.Drawing.Size(110, 80)
        Me.MoverPanel.TabIndex = 11
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(17, 58)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(365, 33)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Especifique la base de datos de destiono seleccionando el servidor y el almacén d" & _
            "el buzón. Haga click en siguiente para comenzar."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(17, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(365, 33)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Se transferirá el contenido del buzón seleccionado, por lo que la duración de est" & _
            "a tarea depende del tamaño del mismo."
        '
        'MailboxMComboBox
        '
        Me.MailboxMComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MailboxMComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.MailboxMComboBox.FormattingEnabled = True
        Me.MailboxMComboBox.Location = New System.Drawing.Point(20, 251)
        Me.MailboxMComboBox.Name = "MailboxMComboBox"
        Me.MailboxMComboBox.Size = New System.Drawing.Size(362, 21)
        Me.MailboxMComboBox.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(18, 235)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(51, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Almacén:"
        '
        'ServerMComboBox
        '
        Me.ServerMComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ServerMComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ServerMComboBox.FormattingEnabled = True
        Me.ServerMComboBox.Location = New System.Drawing.Point(20, 194)
        Me.ServerMComboBox.Name = "ServerMComboBox"
        Me.ServerMComboBox.Size = New System.Drawing.Size(362, 21)
        Me.ServerMComboBox.TabIndex = 4
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(18, 178)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Servidor:"
        '
        'ActualMailboxTextBox
        '
        Me.ActualMailboxTextBox.Enabled = False
        Me.ActualMailboxTextBox.Location = New System.Drawing.Point(20, 136)
        Me.ActualMailboxTextBox.Name = "ActualMailboxTextBox"
        Me.ActualMailboxTextBox.Size = New System.Drawing.Size(362, 20)
        Me.ActualMailboxTextBox.TabIndex = 2
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(18, 120)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(132, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Almacen del buzón actual:"
        '
        'NuevoBuzónPanel
        '
        Me.NuevoBuzónPanel.Controls.Add(Me.Label3)
        Me.NuevoBuzónPanel.Controls.Add(Me.MailboxStoreComboBox)
        Me.NuevoBuzónPanel.Controls.Add(Me.MailboxStoreLabel)
        Me.NuevoBuzónPanel.Controls.Add(Me.ServerComboBox)
        Me.NuevoBuzónPanel.Controls.Add(Me.ServerLabel)
        Me.NuevoBuzónPanel.Controls.Add(Me.AliasTextBox)
        Me.NuevoBuzónPanel.Controls.Add(Me.AliasLabel)
        Me.NuevoBuzónPanel.Location = New System.Drawing.Point(147, 15)
        Me.NuevoBuzónPanel.Name = "NuevoBuzónPanel"
        Me.NuevoBuzónPanel.Size = New System.Drawing.Size(96, 72)
        Me.NuevoBuzónPanel.TabIndex = 9
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(17, 35)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(324, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Escriba un alias para el usuario y seleccione la ubicación del buzón"
        '
        'MailboxStoreComboBox
        '
        Me.MailboxStoreComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MailboxStoreComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.MailboxStoreComboBox.FormattingEnabled = True
        Me.MailboxStoreComboBox.Location = New System.Drawing.Point(20, 223)
        Me.MailboxStoreComboBox.Name = "MailboxStoreComboBox"
        Me.MailboxStoreComboBox.Size = New System.Drawing.Size(362, 21)
        Me.MailboxStoreComboBox.TabIndex = 6
        '
        'MailboxStoreLabel
        '
        Me.MailboxStoreLabel.AutoSize = True
        Me.MailboxStoreLabel.Location = New System.Drawing.Point(18, 207)
        Me.MailboxStoreLabel.Name = "MailboxStoreLabel"
        Me.MailboxStoreLabel.Size = New System.Drawing.Size(51, 13)
        Me.MailboxStoreLabel.TabIndex = 5
        Me.MailboxStoreLabel.Text = "Almacén:"
        '
        'ServerComboBox
        '
        Me.ServerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ServerComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.ServerComboBox.FormattingEnabled = True
        Me.ServerComboBox.Location = New System.Drawing.Point(20, 166)
        Me.ServerComboBox.Name = "ServerComboBox"
        Me.ServerComboBox.Size = New System.Drawing.Size(362, 21)
        Me.ServerComboBox.TabIndex = 4
        '
        'ServerLabel
        '
        Me.ServerLabel.AutoSize = True
        Me.ServerLabel.Location = New System.Drawing.Point(18, 150)
        Me.ServerLabel.Name = "ServerLabel"
        Me.ServerLabel.Size = New System.Drawing.Size(49, 13)
        Me.ServerLabel.TabIndex = 3
        Me.ServerLabel.Text = "Servidor:"
        '
        'AliasTextBox
        '
        Me.AliasTextBox.Location = New System.Drawing.Point(20, 108)
        Me.AliasTextBox.Name = "AliasTextBox"
        Me.AliasTextBox.Size = New System.Drawing.Size(362, 20)
        Me.AliasTextBox.TabIndex = 2
        '
        'AliasLabel
        '
        Me.AliasLabel.AutoSize = True
        Me.AliasLabel.Location = New System.Drawing.Point(18, 92)
        Me.AliasLabel.Name = "AliasLabel"
        Me.AliasLabel.Size = New System.Drawing.Size(32, 13)
        Me.AliasLabel.TabIndex = 1
        Me.AliasLabel.Text = "Alias:"
        '
        'MovingPanel
        '
        Me.MovingPanel.Controls.Add(Me.Label5)
        Me.MovingPanel.Location = New System.Drawing.Point(12, 193)
        Me.MovingPanel.Name = "MovingPanel"
        Me.MovingPanel.Size = New System.Drawing.Size(116, 99)
        Me.MovingPanel.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(144, 59)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Buzón Movido"
        '
        'EndPanel
        '
        Me.EndPanel.Controls.Add(Me.Label14)
        Me.EndPanel.Location = New System.Drawing.Point(308, 123)
        Me.EndPanel.Name = "EndPanel"
        Me.EndPanel.Size = New System.Drawing.Size(84, 58)
        Me.EndPanel.TabIndex = 13
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(93, 104)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(225, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "La tarea ha concluido de manera satisfactoria."
        '
        'DeletePanel
        '
        Me.DeletePanel.Controls.Add(Me.Label13)
        Me.DeletePanel.Controls.Add(Me.Label12)
        Me.DeletePanel.Location = New System.Drawing.Point(168, 222)
        Me.DeletePanel.Name = "DeletePanel"
        Me.DeletePanel.Size = New System.Drawing.Size(103, 65)
        Me.DeletePanel.TabIndex = 12
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(26, 261)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(366, 17)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Si realmente desea eliminar el buzón, haga clic en Siguiente."
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(26, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(366, 40)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Si elimina el buzón se eliminarán permanentemente todos los mensajes que contiene" & _
            "."
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(422, 397)
        Me.ShapeContainer2.TabIndex = 3
        Me.ShapeContainer2.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 4
        Me.LineShape1.X2 = 411
        Me.LineShape1.Y1 = 317
        Me.LineShape1.Y2 = 317
        '
        'TareasExch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(422, 397)
        Me.Controls.Add(Me.FondoPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "TareasExch"
        Me.Text = "Tareas Exchange"
        Me.FondoPanel.ResumeLayout(False)
        Me.PartePanel.ResumeLayout(False)
        Me.DeleteGroupMailPanel.ResumeLayout(False)
        Me.MailPanel.ResumeLayout(False)
        Me.MailPanel.PerformLayout()
        Me.GeneralPanel.ResumeLayout(False)
        Me.GeneralPanel.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MoverPanel.ResumeLayout(False)
        Me.MoverPanel.PerformLayout()
        Me.NuevoBuzónPanel.ResumeLayout(False)
        Me.NuevoBuzónPanel.PerformLayout()
        Me.MovingPanel.ResumeLayout(False)
        Me.MovingPanel.PerformLayout()
        Me.EndPanel.ResumeLayout(False)
        Me.EndPanel.PerformLayout()
        Me.DeletePanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents BackButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents PartePanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteGroupMailPanel As System.Windows.Forms.Panel
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents MailPanel As System.Windows.Forms.Panel
    Friend WithEvents AdminGroupComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TextLabel As System.Windows.Forms.Label
    Friend WithEvents AdminGroupLabel As System.Windows.Forms.Label
    Friend WithEvents AliasSinBuzonTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GeneralPanel As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TareasListView As System.Windows.Forms.ListView
    Friend WithEvents MoverPanel As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MailboxMComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ServerMComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ActualMailboxTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents NuevoBuzónPanel As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MailboxStoreComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents MailboxStoreLabel As System.Windows.Forms.Label
    Friend WithEvents ServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ServerLabel As System.Windows.Forms.Label
    Friend WithEvents AliasTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AliasLabel As System.Windows.Forms.Label
    Friend WithEvents MovingPanel As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents EndPanel As System.Windows.Forms.Panel
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents DeletePanel As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer2 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape

End Class
