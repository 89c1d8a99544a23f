<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LimitesAlmacenamiento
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LimitesAlmacenamiento))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DeniedSendRecieveLimitTextBox = New System.Windows.Forms.TextBox()
        Me.DeniedSendReciveLimitCheckBox = New System.Windows.Forms.CheckBox()
        Me.DeniedSendLimitTextBox = New System.Windows.Forms.TextBox()
        Me.DeniedSendLimitCheckBox = New System.Windows.Forms.CheckBox()
        Me.WarningIssueTextBox = New System.Windows.Forms.TextBox()
        Me.WarningIssueCheckBox = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DefaultLimitsCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShapeContainer1 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Controls.Add(Me.AcceptButton)
        Me.Panel1.Controls.Add(Me.CancelButton)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.ShapeContainer1)
        Me.Panel1.Location = New System.Drawing.Point(-1, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(314, 285)
        Me.Panel1.TabIndex = 0
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(120, 238)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(92, 34)
        Me.AcceptButton.TabIndex = 3
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(218, 238)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(92, 34)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.DeniedSendRecieveLimitTextBox)
        Me.GroupBox1.Controls.Add(Me.DeniedSendReciveLimitCheckBox)
        Me.GroupBox1.Controls.Add(Me.DeniedSendLimitTextBox)
        Me.GroupBox1.Controls.Add(Me.DeniedSendLimitCheckBox)
        Me.GroupBox1.Controls.Add(Me.WarningIssueTextBox)
        Me.GroupBox1.Controls.Add(Me.WarningIssueCheckBox)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.DefaultLimitsCheckBox)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(306, 209)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Límites de almacenamiento"
        '
        'DeniedSendRecieveLimitTextBox
        '
        Me.DeniedSendRecieveLimitTextBox.Location = New System.Drawing.Point(219, 173)
        Me.DeniedSendRecieveLimitTextBox.Name = "DeniedSendRecieveLimitTextBox"
        Me.DeniedSendRecieveLimitTextBox.Size = New System.Drawing.Size(73, 20)
        Me.DeniedSendRecieveLimitTextBox.TabIndex = 11
        '
        'DeniedSendReciveLimitCheckBox
        '
        Me.DeniedSendReciveLimitCheckBox.AutoSize = True
        Me.DeniedSendReciveLimitCheckBox.Location = New System.Drawing.Point(14, 175)
        Me.DeniedSendReciveLimitCheckBox.Name = "DeniedSendReciveLimitCheckBox"
        Me.DeniedSendReciveLimitCheckBox.Size = New System.Drawing.Size(210, 17)
        Me.DeniedSendReciveLimitCheckBox.TabIndex = 10
        Me.DeniedSendReciveLimitCheckBox.Text = "Prohibido envío y recepción a los (KB):"
        Me.DeniedSendReciveLimitCheckBox.UseVisualStyleBackColor = True
        '
        'DeniedSendLimitTextBox
        '
        Me.DeniedSendLimitTextBox.Location = New System.Drawing.Point(219, 140)
        Me.DeniedSendLimitTextBox.Name = "DeniedSendLimitTextBox"
        Me.DeniedSendLimitTextBox.Size = New System.Drawing.Size(73, 20)
        Me.DeniedSendLimitTextBox.TabIndex = 9
        '
        'DeniedSendLimitCheckBox
        '
        Me.DeniedSendLimitCheckBox.AutoSize = True
        Me.DeniedSendLimitCheckBox.Location = New System.Drawing.Point(14, 142)
        Me.DeniedSendLimitCheckBox.Name = "DeniedSendLimitCheckBox"
        Me.DeniedSendLimitCheckBox.Size = New System.Drawing.Size(163, 17)
        Me.DeniedSendLimitCheckBox.TabIndex = 8
        Me.DeniedSendLimitCheckBox.Text = "Prohibido el envío a los (KB):"
        Me.DeniedSendLimitCheckBox.UseVisualStyleBackColor = True
        '
        'WarningIssueTextBox
        '
        Me.WarningIssueTextBox.Location = New System.Drawing.Point(219, 107)
        Me.WarningIssueTextBox.Name = "WarningIssueTextBox"
        Me.WarningIssueTextBox.Size = New System.Drawing.Size(73, 20)
        Me.WarningIssueTextBox.TabIndex = 7
        '
        'WarningIssueCheckBox
        '
        Me.WarningIssueCheckBox.AutoSize = True
        Me.WarningIssueCheckBox.Location = New System.Drawing.Point(14, 109)
        Me.WarningIssueCheckBox.Name = "WarningIssueCheckBox"
        Me.WarningIssueCheckBox.Size = New System.Drawing.Size(147, 17)
        Me.WarningIssueCheckBox.TabIndex = 6
        Me.WarningIssueCheckBox.Text = "Señal de aviso a los (KB):"
        Me.WarningIssueCheckBox.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(220, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Cuando el buzón exceda el tamaño indicado:"
        '
        'DefaultLimitsCheckBox
        '
        Me.DefaultLimitsCheckBox.AutoSize = True
        Me.DefaultLimitsCheckBox.Location = New System.Drawing.Point(14, 28)
        Me.DefaultLimitsCheckBox.Name = "DefaultLimitsCheckBox"
        Me.DefaultLimitsCheckBox.Size = New System.Drawing.Size(187, 17)
        Me.DefaultLimitsCheckBox.TabIndex = 4
        Me.DefaultLimitsCheckBox.Text = "Usar límites por defecto del buzón"
        Me.DefaultLimitsCheckBox.UseVisualStyleBackColor = True
        '
        'ShapeContainer1
        '
        Me.ShapeContainer1.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer1.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer1.Name = "ShapeContainer1"
        Me.ShapeContainer1.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer1.Size = New System.Drawing.Size(314, 285)
        Me.ShapeContainer1.TabIndex = 1
        Me.ShapeContainer1.TabStop = False
        '
        'LineShape1
        '
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 8
        Me.LineShape1.X2 = 304
        Me.LineShape1.Y1 = 219
        Me.LineShape1.Y2 = 219
        '
        'LimitesAlmacenamiento
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(313, 284)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LimitesAlmacenamiento"
        Me.Text = "Límites de almacenamiento"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DeniedSendRecieveLimitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeniedSendReciveLimitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DeniedSendLimitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeniedSendLimitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents WarningIssueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents WarningIssueCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DefaultLimitsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape

End Class
