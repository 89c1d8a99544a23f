<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Añadir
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Añadir))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToSearchTextBox = New System.Windows.Forms.TextBox()
        Me.SearchButton = New System.Windows.Forms.Button()
        Me.ResultsListView = New System.Windows.Forms.ListView()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Elemento:"
        '
        'ToSearchTextBox
        '
        Me.ToSearchTextBox.Location = New System.Drawing.Point(12, 25)
        Me.ToSearchTextBox.Name = "ToSearchTextBox"
        Me.ToSearchTextBox.Size = New System.Drawing.Size(117, 20)
        Me.ToSearchTextBox.TabIndex = 1
        '
        'SearchButton
        '
        Me.SearchButton.Location = New System.Drawing.Point(165, 23)
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(75, 23)
        Me.SearchButton.TabIndex = 2
        Me.SearchButton.Text = "Buscar"
        Me.SearchButton.UseVisualStyleBackColor = True
        '
        'ResultsListView
        '
        Me.ResultsListView.Location = New System.Drawing.Point(12, 66)
        Me.ResultsListView.MultiSelect = False
        Me.ResultsListView.Name = "ResultsListView"
        Me.ResultsListView.Size = New System.Drawing.Size(228, 113)
        Me.ResultsListView.TabIndex = 3
        Me.ResultsListView.UseCompatibleStateImageBehavior = False
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(89, 201)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(75, 23)
        Me.AcceptButton.TabIndex = 4
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'Añadir
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(253, 245)
        Me.Controls.Add(Me.AcceptButton)
        Me.Controls.Add(Me.ResultsListView)
        Me.Controls.Add(Me.SearchButton)
        Me.Controls.Add(Me.ToSearchTextBox)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Añadir"
        Me.Text = "Añadir"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToSearchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SearchButton As System.Windows.Forms.Button
    Friend WithEvents ResultsListView As System.Windows.Forms.ListView
    Friend WithEvents AcceptButton As System.Windows.Forms.Button
End Class
