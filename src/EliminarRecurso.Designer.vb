<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EliminarRecurso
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
        Me.FondoPanel = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.ElementsComboBox = New System.Windows.Forms.ComboBox
        Me.DeleteButton = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.SharedElementsComboBox = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ServerComboBox = New System.Windows.Forms.ComboBox
        Me.FondoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.Label3)
        Me.FondoPanel.Controls.Add(Me.ElementsComboBox)
        Me.FondoPanel.Controls.Add(Me.DeleteButton)
        Me.FondoPanel.Controls.Add(Me.Label2)
        Me.FondoPanel.Controls.Add(Me.SharedElementsComboBox)
        Me.FondoPanel.Controls.Add(Me.Label1)
        Me.FondoPanel.Controls.Add(Me.ServerComboBox)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(447, 275)
        Me.FondoPanel.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(42, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(169, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Elementos del recurso compartido:"
        '
        'ElementsComboBox
        '
        Me.ElementsComboBox.FormattingEnabled = True
        Me.ElementsComboBox.Location = New System.Drawing.Point(45, 164)
        Me.ElementsComboBox.Name = "ElementsComboBox"
        Me.ElementsComboBox.Size = New System.Drawing.Size(368, 21)
        Me.ElementsComboBox.TabIndex = 6
        '
        'DeleteButton
        '
        Me.DeleteButton.Location = New System.Drawing.Point(173, 217)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(97, 34)
        Me.DeleteButton.TabIndex = 5
        Me.DeleteButton.Text = "Eliminar"
        Me.DeleteButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(42, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(239, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Recursos Compartidos del servidor seleccionado:"
        '
        'SharedElementsComboBox
        '
        Me.SharedElementsComboBox.FormattingEnabled = True
        Me.SharedElementsComboBox.Location = New System.Drawing.Point(45, 112)
        Me.SharedElementsComboBox.Name = "SharedElementsComboBox"
        Me.SharedElementsComboBox.Size = New System.Drawing.Size(368, 21)
        Me.SharedElementsComboBox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(42, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Servidor:"
        '
        'ServerComboBox
        '
        Me.ServerComboBox.FormattingEnabled = True
        Me.ServerComboBox.Location = New System.Drawing.Point(119, 38)
        Me.ServerComboBox.Name = "ServerComboBox"
        Me.ServerComboBox.Size = New System.Drawing.Size(294, 21)
        Me.ServerComboBox.TabIndex = 0
        '
        'EliminarRecurso
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 275)
        Me.Controls.Add(Me.FondoPanel)
        Me.Name = "EliminarRecurso"
        Me.Text = "Eliminar Recurso Compartido"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents DeleteButton As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SharedElementsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ServerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ElementsComboBox As System.Windows.Forms.ComboBox
End Class
