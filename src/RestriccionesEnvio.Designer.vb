<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestriccionesEnvio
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestriccionesEnvio))
        Me.BackPanel = New System.Windows.Forms.Panel()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.cancelButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RemoveButton = New System.Windows.Forms.Button()
        Me.AddButton = New System.Windows.Forms.Button()
        Me.UsersListView = New System.Windows.Forms.ListView()
        Me.ExceptfromRadioButton = New System.Windows.Forms.RadioButton()
        Me.OnlyFromRadioButton = New System.Windows.Forms.RadioButton()
        Me.FromEveryoneRadioButton = New System.Windows.Forms.RadioButton()
        Me.AuthentifiedOnlyCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ReciveKBTextBox = New System.Windows.Forms.TextBox()
        Me.ReciveKBRadioButton = New System.Windows.Forms.RadioButton()
        Me.ReciveDefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.senddefect = New System.Windows.Forms.GroupBox()
        Me.sendKBtextbox = New System.Windows.Forms.TextBox()
        Me.sendKBRadioButton = New System.Windows.Forms.RadioButton()
        Me.senddefaultRadioButton = New System.Windows.Forms.RadioButton()
        Me.BackPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.senddefect.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackPanel
        '
        Me.BackPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.BackPanel.Controls.Add(Me.AcceptButton)
        Me.BackPanel.Controls.Add(Me.cancelButton)
        Me.BackPanel.Controls.Add(Me.GroupBox1)
        Me.BackPanel.Controls.Add(Me.GroupBox2)
        Me.BackPanel.Controls.Add(Me.senddefect)
        Me.BackPanel.Location = New System.Drawing.Point(-1, 0)
        Me.BackPanel.Name = "BackPanel"
        Me.BackPanel.Size = New System.Drawing.Size(353, 481)
        Me.BackPanel.TabIndex = 0
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(176, 441)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(82, 25)
        Me.AcceptButton.TabIndex = 4
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'cancelButton
        '
        Me.cancelButton.Location = New System.Drawing.Point(264, 441)
        Me.cancelButton.Name = "cancelButton"
        Me.cancelButton.Size = New System.Drawing.Size(82, 25)
        Me.cancelButton.TabIndex = 3
        Me.cancelButton.Text = "Cancelar"
        Me.cancelButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RemoveButton)
        Me.GroupBox1.Controls.Add(Me.AddButton)
        Me.GroupBox1.Controls.Add(Me.UsersListView)
        Me.GroupBox1.Controls.Add(Me.ExceptfromRadioButton)
        Me.GroupBox1.Controls.Add(Me.OnlyFromRadioButton)
        Me.GroupBox1.Controls.Add(Me.FromEveryoneRadioButton)
        Me.GroupBox1.Controls.Add(Me.AuthentifiedOnlyCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ShapeContainer1)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 126)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(346, 289)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Restricciones del mensaje"
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(256, 231)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(75, 23)
        Me.RemoveButton.TabIndex = 12
        Me.RemoveButton.Text = "Eliminar"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'AddButton
        '
        Me.AddButton.Location = New System.Drawing.Point(256, 191)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(75, 23)
        Me.AddButton.TabIndex = 11
        Me.AddButton.Text = "Añadir"
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'UsersListView
        '
        Me.UsersListView.Location = New System.Drawing.Point(13, 175)
        Me.UsersListView.Name = "UsersListView"
        Me.UsersListView.Size = New System.Drawing.Size(228, 91)
        Me.UsersListView.TabIndex = 10
        Me.UsersListView.UseCompatibleStateImageBehavior = False
        '
        'ExceptfromRadioButton
        '
        Me.ExceptfromRadioButton.AutoSize = True
        Me.ExceptfromRadioButton.Location = New System.Drawing.Point(13, 141)
        Me.ExceptfromRadioButton.Name = "ExceptfromRadioButton"
        Me.ExceptfromRadioButton.Size = New System.Drawing.Size(143, 17)
        Me.ExceptfromRadioButton.TabIndex = 9
        Me.ExceptfromRadioButton.TabStop = True
        Me.ExceptfromRadioButton.Text = "De cualquiera menos de:"
        Me.ExceptfromRadioButton.UseVisualStyleBackColor = True
        '
        'OnlyFromRadioButton
        '
        Me.OnlyFromRadioButton.AutoSize = True
        Me.OnlyFromRadioButton.Location = New System.Drawing.Point(13, 118)
        Me.OnlyFromRadioButton.Name = "OnlyFromRadioButton"
        Me.OnlyFromRadioButton.Size = New System.Drawing.Size(64, 17)
        Me.OnlyFromRadioButton.TabIndex = 8
        Me.OnlyFromRadioButton.TabStop = True
        Me.OnlyFromRadioButton.Text = "Solo de:"
        Me.OnlyFromRadioButton.UseVisualStyleBackColor = True
        '
        'FromEveryoneRadioButton
        '
        Me.FromEveryoneRadioButton.AutoSize = True
        Me.FromEveryoneRadioButton.Location = New System.Drawing.Point(13, 83)
        Me.FromEveryoneRadioButton.Name = "FromEveryoneRadioButton"
        Me.FromEveryoneRadioButton.Size = New System.Drawing.Size(91, 17)
        Me.FromEveryoneRadioButton.TabIndex = 7
        Me.FromEveryoneRadioButton.TabStop = True
        Me.FromEveryoneRadioButton.Text = "De cualquiera"
        Me.FromEveryoneRadioButton.UseVisualStyleBackColor = True
        '
        'AuthentifiedOnlyCheckBox
        '
        Me.AuthentifiedOnlyCheckBox.AutoSize = True
        Me.AuthentifiedOnlyCheckBox.Location = New System.Drawing.Point(13, 60)
        Me.AuthentifiedOnlyCheckBox.Name = "AuthentifiedOnlyCheckBox"
        Me.AuthentifiedOnlyCheckBox.Size = New System.Drawing.Size(168, 17)
        Me.AuthentifiedOnlyCheckBox.TabIndex = 6
        Me.AuthentifiedOnlyCheckBox.Text = "Solo de usuarios autenticados"
        Me.AuthentifiedOnlyCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Mensajes aceptados:"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(3, 16)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(340, 270)
        Me.ShapeContainer1.TabIndex = 13
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 15
        Me.LineShape1.X2 = 316
        Me.LineShape1.Y1 = 93
        Me.LineShape1.Y2 = 93
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ReciveKBTextBox)
        Me.GroupBox2.Controls.Add(Me.ReciveKBRadioButton)
        Me.GroupBox2.Controls.Add(Me.ReciveDefaultRadioButton)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 65)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(346, 55)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Tamaño del mensaje de entrada"
        '
        'ReciveKBTextBox
        '
        Me.ReciveKBTextBox.Location = New System.Drawing.Point(255, 18)
        Me.ReciveKBTextBox.Name = "ReciveKBTextBox"
        Me.ReciveKBTextBox.Size = New System.Drawing.Size(69, 20)
        Me.ReciveKBTextBox.TabIndex = 2
        '
        'ReciveKBRadioButton
        '
        Me.ReciveKBRadioButton.AutoSize = True
        Me.ReciveKBRadioButton.Location = New System.Drawing.Point(144, 19)
        Me.ReciveKBRadioButton.Name = "ReciveKBRadioButton"
        Me.ReciveKBRadioButton.Size = New System.Drawing.Size(96, 17)
        Me.ReciveKBRadioButton.TabIndex = 1
        Me.ReciveKBRadioButton.TabStop = True
        Me.ReciveKBRadioButton.Text = "Máximo en KB:"
        Me.ReciveKBRadioButton.UseVisualStyleBackColor = True
        '
        'ReciveDefaultRadioButton
        '
        Me.ReciveDefaultRadioButton.AutoSize = True
        Me.ReciveDefaultRadioButton.Location = New System.Drawing.Point(21, 19)
        Me.ReciveDefaultRadioButton.Name = "ReciveDefaultRadioButton"
        Me.ReciveDefaultRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.ReciveDefaultRadioButton.TabIndex = 0
        Me.ReciveDefaultRadioButton.TabStop = True
        Me.ReciveDefaultRadioButton.Text = "Limite por defecto"
        Me.ReciveDefaultRadioButton.UseVisualStyleBackColor = True
        '
        'senddefect
        '
        Me.senddefect.Controls.Add(Me.sendKBtextbox)
        Me.senddefect.Controls.Add(Me.sendKBRadioButton)
        Me.senddefect.Controls.Add(Me.senddefaultRadioButton)
        Me.senddefect.Location = New System.Drawing.Point(3, 3)
        Me.senddefect.Name = "senddefect"
        Me.senddefect.Size = New System.Drawing.Size(346, 56)
        Me.senddefect.TabIndex = 0
        Me.senddefect.TabStop = False
        Me.senddefect.Text = "Tamaño del mensaje de salida"
        '
        'sendKBtextbox
        '
        Me.sendKBtextbox.Location = New System.Drawing.Point(255, 19)
        Me.sendKBtextbox.Name = "sendKBtextbox"
        Me.sendKBtextbox.Size = New System.Drawing.Size(69, 20)
        Me.sendKBtextbox.TabIndex = 2
        '
        'sendKBRadioButton
        '
        Me.sendKBRadioButton.AutoSize = True
        Me.sendKBRadioButton.Location = New System.Drawing.Point(144, 20)
        Me.sendKBRadioButton.Name = "sendKBRadioButton"
        Me.sendKBRadioButton.Size = New System.Drawing.Size(96, 17)
        Me.sendKBRadioButton.TabIndex = 1
        Me.sendKBRadioButton.TabStop = True
        Me.sendKBRadioButton.Text = "Máximo en KB:"
        Me.sendKBRadioButton.UseVisualStyleBackColor = True
        '
        'senddefaultRadioButton
        '
        Me.senddefaultRadioButton.AutoSize = True
        Me.senddefaultRadioButton.Location = New System.Drawing.Point(21, 20)
        Me.senddefaultRadioButton.Name = "senddefaultRadioButton"
        Me.senddefaultRadioButton.Size = New System.Drawing.Size(109, 17)
        Me.senddefaultRadioButton.TabIndex = 0
        Me.senddefaultRadioButton.TabStop = True
        Me.senddefaultRadioButton.Text = "Limite por defecto"
        Me.senddefaultRadioButton.UseVisualStyleBackColor = True
        '
        'RestriccionesEnvio
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(352, 478)
        Me.Controls.Add(Me.BackPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RestriccionesEnvio"
        Me.Text = "Restricciones de envío"
        Me.BackPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.senddefect.ResumeLayout(False)
        Me.senddefect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackPanel As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ReciveKBTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ReciveKBRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ReciveDefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents senddefect As System.Windows.Forms.GroupBox
    Friend WithEvents sendKBtextbox As System.Windows.Forms.TextBox
    Friend WithEvents sendKBRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents senddefaultRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents cancelButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents UsersListView As System.Windows.Forms.ListView
    Friend WithEvents ExceptfromRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents OnlyFromRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents FromEveryoneRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AuthentifiedOnlyCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
End Class
