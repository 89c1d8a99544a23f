<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IExplorer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IExplorer))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PortTextBox = New System.Windows.Forms.TextBox()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.ExceptionsTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ProxyTextBox = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DisabledRadioButton = New System.Windows.Forms.RadioButton()
        Me.EnabledRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.ComputerTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FondoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.AutoSize = True
        Me.FondoPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FondoPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.FondoPanel.Controls.Add(Me.Label5)
        Me.FondoPanel.Controls.Add(Me.PortTextBox)
        Me.FondoPanel.Controls.Add(Me.AcceptButton)
        Me.FondoPanel.Controls.Add(Me.CancelButton)
        Me.FondoPanel.Controls.Add(Me.ExceptionsTextBox)
        Me.FondoPanel.Controls.Add(Me.Label4)
        Me.FondoPanel.Controls.Add(Me.ProxyTextBox)
        Me.FondoPanel.Controls.Add(Me.Label3)
        Me.FondoPanel.Controls.Add(Me.DisabledRadioButton)
        Me.FondoPanel.Controls.Add(Me.EnabledRadioButton)
        Me.FondoPanel.Controls.Add(Me.Label2)
        Me.FondoPanel.Controls.Add(Me.SearchButton)
        Me.FondoPanel.Controls.Add(Me.ComputerTextBox)
        Me.FondoPanel.Controls.Add(Me.Label1)
        Me.FondoPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(360, 343)
        Me.FondoPanel.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(235, 126)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Puerto"
        '
        'PortTextBox
        '
        Me.PortTextBox.Location = New System.Drawing.Point(238, 142)
        Me.PortTextBox.Name = "PortTextBox"
        Me.PortTextBox.Size = New System.Drawing.Size(107, 20)
        Me.PortTextBox.TabIndex = 12
        '
        'AcceptButton
        '
        Me.AcceptButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AcceptButton.Location = New System.Drawing.Point(156, 299)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(93, 32)
        Me.AcceptButton.TabIndex = 11
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CancelButton.Location = New System.Drawing.Point(255, 299)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(93, 32)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'ExceptionsTextBox
        '
        Me.ExceptionsTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ExceptionsTextBox.Location = New System.Drawing.Point(18, 212)
        Me.ExceptionsTextBox.Multiline = True
        Me.ExceptionsTextBox.Name = "ExceptionsTextBox"
        Me.ExceptionsTextBox.Size = New System.Drawing.Size(327, 64)
        Me.ExceptionsTextBox.TabIndex = 10
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 194)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Excepciones:"
        '
        'ProxyTextBox
        '
        Me.ProxyTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProxyTextBox.Location = New System.Drawing.Point(18, 142)
        Me.ProxyTextBox.Name = "ProxyTextBox"
        Me.ProxyTextBox.Size = New System.Drawing.Size(196, 20)
        Me.ProxyTextBox.TabIndex = 8
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 124)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(36, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Proxy:"
        '
        'DisabledRadioButton
        '
        Me.DisabledRadioButton.AutoSize = True
        Me.DisabledRadioButton.Location = New System.Drawing.Point(74, 99)
        Me.DisabledRadioButton.Name = "DisabledRadioButton"
        Me.DisabledRadioButton.Size = New System.Drawing.Size(89, 17)
        Me.DisabledRadioButton.TabIndex = 6
        Me.DisabledRadioButton.TabStop = True
        Me.DisabledRadioButton.Text = "Deshabilitado"
        Me.DisabledRadioButton.UseVisualStyleBackColor = True
        '
        'EnabledRadioButton
        '
        Me.EnabledRadioButton.AutoSize = True
        Me.EnabledRadioButton.Location = New System.Drawing.Point(74, 76)
        Me.EnabledRadioButton.Name = "EnabledRadioButton"
        Me.EnabledRadioButton.Size = New System.Drawing.Size(72, 17)
        Me.EnabledRadioButton.TabIndex = 5
        Me.EnabledRadioButton.TabStop = True
        Me.EnabledRadioButton.Text = "Habilitado"
        Me.EnabledRadioButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Estado:"
        '
        'SearchButton
        '
        Me.SearchButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SearchButton.Location = New System.Drawing.Point(270, 22)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(75, 23)
        Me.SearchButton.TabIndex = 3
        Me.SearchButton.Text = "Cargar"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'ComputerTextBox
        '
        Me.ComputerTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComputerTextBox.Location = New System.Drawing.Point(18, 25)
        Me.ComputerTextBox.Name = "ComputerTextBox"
        Me.ComputerTextBox.Size = New System.Drawing.Size(246, 20)
        Me.ComputerTextBox.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Equipo:"
        '
        'IExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(340, 340)
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(360, 343)
        Me.Controls.Add(Me.FondoPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "IExplorer"
        Me.Text = "IExplorer"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FondoPanel As System.Windows.Forms.Panel
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents ExceptionsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ProxyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DisabledRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EnabledRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents ComputerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PortTextBox As System.Windows.Forms.TextBox
End Class
