<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SeguridadCarpeta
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SeguridadCarpeta))
        Me.FondoPanel = New System.Windows.Forms.Panel
        Me.SecurityPanel = New System.Windows.Forms.Panel
        Me.ApplyButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.AcceptButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.UGNameLabel = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.UsersView = New System.Windows.Forms.ListView
        Me.AddPButton = New System.Windows.Forms.Button
        Me.RemovePButton = New System.Windows.Forms.Button
        Me.UsersListView = New System.Windows.Forms.ListView
        Me.Label21 = New System.Windows.Forms.Label
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape
        Me.HeredadosCheckBox = New System.Windows.Forms.CheckBox
        Me.FondoPanel.SuspendLayout()
        Me.SecurityPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.SecurityPanel)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(329, 448)
        Me.FondoPanel.TabIndex = 0
        '
        'SecurityPanel
        '
        Me.SecurityPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.SecurityPanel.Controls.Add(Me.HeredadosCheckBox)
        Me.SecurityPanel.Controls.Add(Me.ApplyButton)
        Me.SecurityPanel.Controls.Add(Me.Label1)
        Me.SecurityPanel.Controls.Add(Me.AcceptButton)
        Me.SecurityPanel.Controls.Add(Me.CancelButton)
        Me.SecurityPanel.Controls.Add(Me.UGNameLabel)
        Me.SecurityPanel.Controls.Add(Me.Label9)
        Me.SecurityPanel.Controls.Add(Me.UsersView)
        Me.SecurityPanel.Controls.Add(Me.AddPButton)
        Me.SecurityPanel.Controls.Add(Me.RemovePButton)
        Me.SecurityPanel.Controls.Add(Me.UsersListView)
        Me.SecurityPanel.Controls.Add(Me.Label21)
        Me.SecurityPanel.Controls.Add(Me.ShapeContainer1)
        Me.SecurityPanel.Location = New System.Drawing.Point(0, 0)
        Me.SecurityPanel.Name = "SecurityPanel"
        Me.SecurityPanel.Size = New System.Drawing.Size(328, 448)
        Me.SecurityPanel.TabIndex = 22
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(232, 398)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(79, 25)
        Me.ApplyButton.TabIndex = 11
        Me.ApplyButton.Text = "Aplicar"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(91, 222)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 10
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(62, 398)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(79, 25)
        Me.AcceptButton.TabIndex = 9
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(147, 398)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(79, 25)
        Me.CancelButton.TabIndex = 8
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'UGNameLabel
        '
        Me.UGNameLabel.AutoSize = True
        Me.UGNameLabel.Location = New System.Drawing.Point(92, 222)
        Me.UGNameLabel.Name = "UGNameLabel"
        Me.UGNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.UGNameLabel.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 222)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Permisos para"
        '
        'UsersView
        '
        Me.UsersView.FullRowSelect = True
        Me.UsersView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UsersView.Location = New System.Drawing.Point(15, 248)
        Me.UsersView.MultiSelect = False
        Me.UsersView.Name = "UsersView"
        Me.UsersView.Size = New System.Drawing.Size(296, 119)
        Me.UsersView.TabIndex = 4
        Me.UsersView.UseCompatibleStateImageBehavior = False
        Me.UsersView.View = System.Windows.Forms.View.Details
        '
        'AddPButton
        '
        Me.AddPButton.Location = New System.Drawing.Point(155, 153)
        Me.AddPButton.Name = "AddPButton"
        Me.AddPButton.Size = New System.Drawing.Size(75, 23)
        Me.AddPButton.TabIndex = 3
        Me.AddPButton.Text = "Añadir"
        Me.AddPButton.UseVisualStyleBackColor = True
        '
        'RemovePButton
        '
        Me.RemovePButton.Location = New System.Drawing.Point(236, 153)
        Me.RemovePButton.Name = "RemovePButton"
        Me.RemovePButton.Size = New System.Drawing.Size(75, 23)
        Me.RemovePButton.TabIndex = 2
        Me.RemovePButton.Text = "Eliminar"
        Me.RemovePButton.UseVisualStyleBackColor = True
        '
        'UsersListView
        '
        Me.UsersListView.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.UsersListView.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.UsersListView.FullRowSelect = True
        Me.UsersListView.Location = New System.Drawing.Point(15, 25)
        Me.UsersListView.MultiSelect = False
        Me.UsersListView.Name = "UsersListView"
        Me.UsersListView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UsersListView.ShowGroups = False
        Me.UsersListView.Size = New System.Drawing.Size(296, 122)
        Me.UsersListView.TabIndex = 1
        Me.UsersListView.UseCompatibleStateImageBehavior = False
        Me.UsersListView.View = System.Windows.Forms.View.List
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(12, 9)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(153, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Nombres de grupos o usuarios:"
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(328, 448)
        Me.ShapeContainer1.TabIndex = 12
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 19
        Me.LineShape1.X2 = 309
        Me.LineShape1.Y1 = 384
        Me.LineShape1.Y2 = 384
        '
        'HeredadosCheckBox
        '
        Me.HeredadosCheckBox.Location = New System.Drawing.Point(17, 177)
        Me.HeredadosCheckBox.Name = "HeredadosCheckBox"
        Me.HeredadosCheckBox.Size = New System.Drawing.Size(294, 42)
        Me.HeredadosCheckBox.TabIndex = 13
        Me.HeredadosCheckBox.Text = "Heredar del objeto principal las entradas de permisos relativas a los objetos secundarios"
        Me.HeredadosCheckBox.UseVisualStyleBackColor = True
        '
        'SeguridadCarpeta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(328, 446)
        Me.Controls.Add(Me.FondoPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SeguridadCarpeta"
        Me.Text = "Seguridad Carpeta"
        Me.FondoPanel.ResumeLayout(False)
        Me.SecurityPanel.ResumeLayout(False)
        Me.SecurityPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents SecurityPanel As System.Windows.Forms.Panel
    Friend WithEvents UGNameLabel As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents UsersView As System.Windows.Forms.ListView
    Friend WithEvents AddPButton As System.Windows.Forms.Button
    Friend WithEvents RemovePButton As System.Windows.Forms.Button
    Friend WithEvents UsersListView As System.Windows.Forms.ListView
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents HeredadosCheckBox As System.Windows.Forms.CheckBox

End Class
