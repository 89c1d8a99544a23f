Partial Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropiedadesEquipo))
        Me.FondoPanel = New System.Windows.Forms.Panel()
        Me.ManagedByPanel = New System.Windows.Forms.Panel()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.PropertiesButton = New System.Windows.Forms.Button()
        Me.changeButton = New System.Windows.Forms.Button()
        Me.ManagerTextBox = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GeneralPanel = New System.Windows.Forms.Panel()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DNSTextBox = New System.Windows.Forms.TextBox()
        Me.RoleTextBox = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.ShapeContainer3 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.LineShape2 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.SecurityPanel = New System.Windows.Forms.Panel()
        Me.UGNameLabel = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.PermisListView = New System.Windows.Forms.ListView()
        Me.AddPButton = New System.Windows.Forms.Button()
        Me.RemovePButton = New System.Windows.Forms.Button()
        Me.UsersGroupsListView = New System.Windows.Forms.ListView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.MemberOfPanel = New System.Windows.Forms.Panel()
        Me.GroupsListView = New System.Windows.Forms.ListView()
        Me.PrimaryGroupMemberOfLabel = New System.Windows.Forms.Label()
        Me.RemoveMemberOfButton = New System.Windows.Forms.Button()
        Me.AddMemberOfButton = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.OSPanel = New System.Windows.Forms.Panel()
        Me.ServicePackTextBox = New System.Windows.Forms.TextBox()
        Me.VersionTextBox = New System.Windows.Forms.TextBox()
        Me.OSTextBox = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ObjectPanel = New System.Windows.Forms.Panel()
        Me.uSNCreatedLabel = New System.Windows.Forms.Label()
        Me.uSNChangedLabel = New System.Windows.Forms.Label()
        Me.WhenChangedLabel = New System.Windows.Forms.Label()
        Me.WhenCreatedLabel = New System.Windows.Forms.Label()
        Me.ObjUSNOriginalLabel = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ObjUSNActualLabel = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.ObjModifiedLabel = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.ObjCrateLabel = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ObjClassLabel = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.canonicoTextBox = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.GeneralStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OPSToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.MemberOfToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ManagedByToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ObjectToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SecurityStripButton = New System.Windows.Forms.ToolStripButton()
        Me.LineShape1 = New Microsoft.VisualBasic.PowerPacks.LineShape()
        Me.ShapeContainer2 = New Microsoft.VisualBasic.PowerPacks.ShapeContainer()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.AcceptButton = New System.Windows.Forms.Button()
        Me.FondoPanel.SuspendLayout()
        Me.ManagedByPanel.SuspendLayout()
        Me.GeneralPanel.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SecurityPanel.SuspendLayout()
        Me.MemberOfPanel.SuspendLayout()
        Me.OSPanel.SuspendLayout()
        Me.ObjectPanel.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FondoPanel
        '
        Me.FondoPanel.Controls.Add(Me.ManagedByPanel)
        Me.FondoPanel.Controls.Add(Me.GeneralPanel)
        Me.FondoPanel.Controls.Add(Me.SecurityPanel)
        Me.FondoPanel.Controls.Add(Me.MemberOfPanel)
        Me.FondoPanel.Controls.Add(Me.OSPanel)
        Me.FondoPanel.Controls.Add(Me.ObjectPanel)
        Me.FondoPanel.Controls.Add(Me.ToolStrip1)
        Me.FondoPanel.Location = New System.Drawing.Point(0, 0)
        Me.FondoPanel.Name = "FondoPanel"
        Me.FondoPanel.Size = New System.Drawing.Size(521, 363)
        Me.FondoPanel.TabIndex = 1
        '
        'ManagedByPanel
        '
        Me.ManagedByPanel.Controls.Add(Me.ClearButton)
        Me.ManagedByPanel.Controls.Add(Me.PropertiesButton)
        Me.ManagedByPanel.Controls.Add(Me.changeButton)
        Me.ManagedByPanel.Controls.Add(Me.ManagerTextBox)
        Me.ManagedByPanel.Controls.Add(Me.Label13)
        Me.ManagedByPanel.Location = New System.Drawing.Point(148, 138)
        Me.ManagedByPanel.Name = "ManagedByPanel"
        Me.ManagedByPanel.Size = New System.Drawing.Size(105, 86)
        Me.ManagedByPanel.TabIndex = 17
        '
        'ClearButton
        '
        Me.ClearButton.Location = New System.Drawing.Point(306, 76)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(80, 23)
        Me.ClearButton.TabIndex = 4
        Me.ClearButton.Text = "Quitar"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'PropertiesButton
        '
        Me.PropertiesButton.Location = New System.Drawing.Point(210, 76)
        Me.PropertiesButton.Name = "PropertiesButton"
        Me.PropertiesButton.Size = New System.Drawing.Size(80, 23)
        Me.PropertiesButton.TabIndex = 3
        Me.PropertiesButton.Text = "Propiedades"
        Me.PropertiesButton.UseVisualStyleBackColor = True
        '
        'changeButton
        '
        Me.changeButton.Location = New System.Drawing.Point(110, 76)
        Me.changeButton.Name = "changeButton"
        Me.changeButton.Size = New System.Drawing.Size(80, 23)
        Me.changeButton.TabIndex = 2
        Me.changeButton.Text = "Cambio"
        Me.changeButton.UseVisualStyleBackColor = True
        '
        'ManagerTextBox
        '
        Me.ManagerTextBox.Location = New System.Drawing.Point(99, 34)
        Me.ManagerTextBox.Name = "ManagerTextBox"
        Me.ManagerTextBox.ReadOnly = True
        Me.ManagerTextBox.Size = New System.Drawing.Size(287, 20)
        Me.ManagerTextBox.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(16, 37)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(54, 13)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Nombre:"
        '
        'GeneralPanel
        '
        Me.GeneralPanel.Controls.Add(Me.NameTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label7)
        Me.GeneralPanel.Controls.Add(Me.PictureBox1)
        Me.GeneralPanel.Controls.Add(Me.Label3)
        Me.GeneralPanel.Controls.Add(Me.DNSTextBox)
        Me.GeneralPanel.Controls.Add(Me.RoleTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label2)
        Me.GeneralPanel.Controls.Add(Me.DescriptionTextBox)
        Me.GeneralPanel.Controls.Add(Me.Label1)
        Me.GeneralPanel.Controls.Add(Me.NameLabel)
        Me.GeneralPanel.Controls.Add(Me.ShapeContainer3)
        Me.GeneralPanel.Location = New System.Drawing.Point(131, 18)
        Me.GeneralPanel.Name = "GeneralPanel"
        Me.GeneralPanel.Size = New System.Drawing.Size(124, 96)
        Me.GeneralPanel.TabIndex = 9
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(102, 101)
        Me.NameTextBox.MaxLength = 20
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(298, 20)
        Me.NameTextBox.TabIndex = 18
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(13, 104)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(47, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Nombre:"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(24, 19)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(38, 39)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(13, 215)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Descripción:"
        '
        'DNSTextBox
        '
        Me.DNSTextBox.Location = New System.Drawing.Point(102, 141)
        Me.DNSTextBox.Name = "DNSTextBox"
        Me.DNSTextBox.ReadOnly = True
        Me.DNSTextBox.Size = New System.Drawing.Size(298, 20)
        Me.DNSTextBox.TabIndex = 14
        '
        'RoleTextBox
        '
        Me.RoleTextBox.Location = New System.Drawing.Point(102, 179)
        Me.RoleTextBox.Name = "RoleTextBox"
        Me.RoleTextBox.ReadOnly = True
        Me.RoleTextBox.Size = New System.Drawing.Size(298, 20)
        Me.RoleTextBox.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 182)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Rol:"
        '
        'DescriptionTextBox
        '
        Me.DescriptionTextBox.Location = New System.Drawing.Point(102, 212)
        Me.DescriptionTextBox.Name = "DescriptionTextBox"
        Me.DescriptionTextBox.Size = New System.Drawing.Size(298, 20)
        Me.DescriptionTextBox.TabIndex = 11
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Nombre DNS:"
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(101, 36)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(89, 13)
        Me.NameLabel.TabIndex = 9
        Me.NameLabel.Text = "NombreEquipo"
        '
        'ShapeContainer3
        '
        Me.ShapeContainer3.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer3.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer3.Name = "ShapeContainer3"
        Me.ShapeContainer3.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape2})
        Me.ShapeContainer3.Size = New System.Drawing.Size(124, 96)
        Me.ShapeContainer3.TabIndex = 0
        Me.ShapeContainer3.TabStop = False
        '
        'LineShape2
        '
        Me.LineShape2.BorderColor = System.Drawing.SystemColors.ControlLightLight
        Me.LineShape2.Name = "LineShape2"
        Me.LineShape2.X1 = 16
        Me.LineShape2.X2 = 399
        Me.LineShape2.Y1 = 79
        Me.LineShape2.Y2 = 79
        '
        'SecurityPanel
        '
        Me.SecurityPanel.BackColor = System.Drawing.Color.Gainsboro
        Me.SecurityPanel.Controls.Add(Me.UGNameLabel)
        Me.SecurityPanel.Controls.Add(Me.Label9)
        Me.SecurityPanel.Controls.Add(Me.PermisListView)
        Me.SecurityPanel.Controls.Add(Me.AddPButton)
        Me.SecurityPanel.Controls.Add(Me.RemovePButton)
        Me.SecurityPanel.Controls.Add(Me.UsersGroupsListView)
        Me.SecurityPanel.Controls.Add(Me.Label21)
        Me.SecurityPanel.Location = New System.Drawing.Point(351, 245)
        Me.SecurityPanel.Name = "SecurityPanel"
        Me.SecurityPanel.Size = New System.Drawing.Size(98, 98)
        Me.SecurityPanel.TabIndex = 21
        '
        'UGNameLabel
        '
        Me.UGNameLabel.AutoSize = True
        Me.UGNameLabel.Location = New System.Drawing.Point(89, 180)
        Me.UGNameLabel.Name = "UGNameLabel"
        Me.UGNameLabel.Size = New System.Drawing.Size(0, 13)
        Me.UGNameLabel.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(10, 180)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(73, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Permisos para"
        '
        'PermisListView
        '
        Me.PermisListView.FullRowSelect = True
        Me.PermisListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.PermisListView.Location = New System.Drawing.Point(14, 196)
        Me.PermisListView.MultiSelect = False
        Me.PermisListView.Name = "PermisListView"
        Me.PermisListView.Size = New System.Drawing.Size(386, 148)
        Me.PermisListView.TabIndex = 4
        Me.PermisListView.UseCompatibleStateImageBehavior = False
        Me.PermisListView.View = System.Windows.Forms.View.Details
        '
        'AddPButton
        '
        Me.AddPButton.Location = New System.Drawing.Point(247, 153)
        Me.AddPButton.Name = "AddPButton"
        Me.AddPButton.Size = New System.Drawing.Size(75, 23)
        Me.AddPButton.TabIndex = 3
        Me.AddPButton.Text = "Añadir"
        Me.AddPButton.UseVisualStyleBackColor = True
        '
        'RemovePButton
        '
        Me.RemovePButton.Location = New System.Drawing.Point(327, 153)
        Me.RemovePButton.Name = "RemovePButton"
        Me.RemovePButton.Size = New System.Drawing.Size(75, 23)
        Me.RemovePButton.TabIndex = 2
        Me.RemovePButton.Text = "Eliminar"
        Me.RemovePButton.UseVisualStyleBackColor = True
        '
        'UsersGroupsListView
        '
        Me.UsersGroupsListView.Alignment = System.Windows.Forms.ListViewAlignment.Left
        Me.UsersGroupsListView.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.UsersGroupsListView.FullRowSelect = True
        Me.UsersGroupsListView.Location = New System.Drawing.Point(-140, 25)
        Me.UsersGroupsListView.MultiSelect = False
        Me.UsersGroupsListView.Name = "UsersGroupsListView"
        Me.UsersGroupsListView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UsersGroupsListView.ShowGroups = False
        Me.UsersGroupsListView.Size = New System.Drawing.Size(387, 122)
        Me.UsersGroupsListView.TabIndex = 1
        Me.UsersGroupsListView.UseCompatibleStateImageBehavior = False
        Me.UsersGroupsListView.View = System.Windows.Forms.View.List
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
        'MemberOfPanel
        '
        Me.MemberOfPanel.Controls.Add(Me.GroupsListView)
        Me.MemberOfPanel.Controls.Add(Me.PrimaryGroupMemberOfLabel)
        Me.MemberOfPanel.Controls.Add(Me.RemoveMemberOfButton)
        Me.MemberOfPanel.Controls.Add(Me.AddMemberOfButton)
        Me.MemberOfPanel.Controls.Add(Me.Label12)
        Me.MemberOfPanel.Location = New System.Drawing.Point(340, 9)
        Me.MemberOfPanel.Name = "MemberOfPanel"
        Me.MemberOfPanel.Size = New System.Drawing.Size(140, 105)
        Me.MemberOfPanel.TabIndex = 15
        '
        'GroupsListView
        '
        Me.GroupsListView.Location = New System.Drawing.Point(12, 42)
        Me.GroupsListView.Name = "GroupsListView"
        Me.GroupsListView.Size = New System.Drawing.Size(388, 215)
        Me.GroupsListView.TabIndex = 9
        Me.GroupsListView.UseCompatibleStateImageBehavior = False
        '
        'PrimaryGroupMemberOfLabel
        '
        Me.PrimaryGroupMemberOfLabel.AutoSize = True
        Me.PrimaryGroupMemberOfLabel.Location = New System.Drawing.Point(139, 286)
        Me.PrimaryGroupMemberOfLabel.Name = "PrimaryGroupMemberOfLabel"
        Me.PrimaryGroupMemberOfLabel.Size = New System.Drawing.Size(0, 13)
        Me.PrimaryGroupMemberOfLabel.TabIndex = 6
        '
        'RemoveMemberOfButton
        '
        Me.RemoveMemberOfButton.Location = New System.Drawing.Point(98, 271)
        Me.RemoveMemberOfButton.Name = "RemoveMemberOfButton"
        Me.RemoveMemberOfButton.Size = New System.Drawing.Size(75, 27)
        Me.RemoveMemberOfButton.TabIndex = 3
        Me.RemoveMemberOfButton.Text = "Eliminar"
        Me.RemoveMemberOfButton.UseVisualStyleBackColor = True
        '
        'AddMemberOfButton
        '
        Me.AddMemberOfButton.Location = New System.Drawing.Point(12, 271)
        Me.AddMemberOfButton.Name = "AddMemberOfButton"
        Me.AddMemberOfButton.Size = New System.Drawing.Size(75, 27)
        Me.AddMemberOfButton.TabIndex = 2
        Me.AddMemberOfButton.Text = "Añadir"
        Me.AddMemberOfButton.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Miembro de:"
        '
        'OSPanel
        '
        Me.OSPanel.Controls.Add(Me.ServicePackTextBox)
        Me.OSPanel.Controls.Add(Me.VersionTextBox)
        Me.OSPanel.Controls.Add(Me.OSTextBox)
        Me.OSPanel.Controls.Add(Me.Label6)
        Me.OSPanel.Controls.Add(Me.Label5)
        Me.OSPanel.Controls.Add(Me.Label4)
        Me.OSPanel.Location = New System.Drawing.Point(316, 128)
        Me.OSPanel.Name = "OSPanel"
        Me.OSPanel.Size = New System.Drawing.Size(117, 106)
        Me.OSPanel.TabIndex = 16
        '
        'ServicePackTextBox
        '
        Me.ServicePackTextBox.Location = New System.Drawing.Point(117, 77)
        Me.ServicePackTextBox.Name = "ServicePackTextBox"
        Me.ServicePackTextBox.ReadOnly = True
        Me.ServicePackTextBox.Size = New System.Drawing.Size(274, 20)
        Me.ServicePackTextBox.TabIndex = 5
        '
        'VersionTextBox
        '
        Me.VersionTextBox.Location = New System.Drawing.Point(117, 46)
        Me.VersionTextBox.Name = "VersionTextBox"
        Me.VersionTextBox.ReadOnly = True
        Me.VersionTextBox.Size = New System.Drawing.Size(274, 20)
        Me.VersionTextBox.TabIndex = 4
        '
        'OSTextBox
        '
        Me.OSTextBox.Location = New System.Drawing.Point(117, 17)
        Me.OSTextBox.Name = "OSTextBox"
        Me.OSTextBox.ReadOnly = True
        Me.OSTextBox.Size = New System.Drawing.Size(274, 20)
        Me.OSTextBox.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(17, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(74, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Service Pack:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(17, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Versión:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(17, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Nombre:"
        '
        'ObjectPanel
        '
        Me.ObjectPanel.Controls.Add(Me.uSNCreatedLabel)
        Me.ObjectPanel.Controls.Add(Me.uSNChangedLabel)
        Me.ObjectPanel.Controls.Add(Me.WhenChangedLabel)
        Me.ObjectPanel.Controls.Add(Me.WhenCreatedLabel)
        Me.ObjectPanel.Controls.Add(Me.ObjUSNOriginalLabel)
        Me.ObjectPanel.Controls.Add(Me.Label22)
        Me.ObjectPanel.Controls.Add(Me.ObjUSNActualLabel)
        Me.ObjectPanel.Controls.Add(Me.Label20)
        Me.ObjectPanel.Controls.Add(Me.Label18)
        Me.ObjectPanel.Controls.Add(Me.ObjModifiedLabel)
        Me.ObjectPanel.Controls.Add(Me.Label19)
        Me.ObjectPanel.Controls.Add(Me.ObjCrateLabel)
        Me.ObjectPanel.Controls.Add(Me.Label17)
        Me.ObjectPanel.Controls.Add(Me.ObjClassLabel)
        Me.ObjectPanel.Controls.Add(Me.Label16)
        Me.ObjectPanel.Controls.Add(Me.canonicoTextBox)
        Me.ObjectPanel.Controls.Add(Me.Label15)
        Me.ObjectPanel.Location = New System.Drawing.Point(131, 245)
        Me.ObjectPanel.Name = "ObjectPanel"
        Me.ObjectPanel.Size = New System.Drawing.Size(132, 108)
        Me.ObjectPanel.TabIndex = 20
        '
        'uSNCreatedLabel
        '
        Me.uSNCreatedLabel.AutoSize = True
        Me.uSNCreatedLabel.Location = New System.Drawing.Point(164, 240)
        Me.uSNCreatedLabel.Name = "uSNCreatedLabel"
        Me.uSNCreatedLabel.Size = New System.Drawing.Size(0, 13)
        Me.uSNCreatedLabel.TabIndex = 16
        '
        'uSNChangedLabel
        '
        Me.uSNChangedLabel.AutoSize = True
        Me.uSNChangedLabel.Location = New System.Drawing.Point(164, 209)
        Me.uSNChangedLabel.Name = "uSNChangedLabel"
        Me.uSNChangedLabel.Size = New System.Drawing.Size(0, 13)
        Me.uSNChangedLabel.TabIndex = 15
        '
        'WhenChangedLabel
        '
        Me.WhenChangedLabel.AutoSize = True
        Me.WhenChangedLabel.Location = New System.Drawing.Point(155, 137)
        Me.WhenChangedLabel.Name = "WhenChangedLabel"
        Me.WhenChangedLabel.Size = New System.Drawing.Size(0, 13)
        Me.WhenChangedLabel.TabIndex = 14
        '
        'WhenCreatedLabel
        '
        Me.WhenCreatedLabel.AutoSize = True
        Me.WhenCreatedLabel.Location = New System.Drawing.Point(155, 106)
        Me.WhenCreatedLabel.Name = "WhenCreatedLabel"
        Me.WhenCreatedLabel.Size = New System.Drawing.Size(0, 13)
        Me.WhenCreatedLabel.TabIndex = 13
        '
        'ObjUSNOriginalLabel
        '
        Me.ObjUSNOriginalLabel.AutoSize = True
        Me.ObjUSNOriginalLabel.Location = New System.Drawing.Point(108, 238)
        Me.ObjUSNOriginalLabel.Name = "ObjUSNOriginalLabel"
        Me.ObjUSNOriginalLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjUSNOriginalLabel.TabIndex = 12
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(31, 238)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(45, 13)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "Original:"
        '
        'ObjUSNActualLabel
        '
        Me.ObjUSNActualLabel.AutoSize = True
        Me.ObjUSNActualLabel.Location = New System.Drawing.Point(108, 209)
        Me.ObjUSNActualLabel.Name = "ObjUSNActualLabel"
        Me.ObjUSNActualLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjUSNActualLabel.TabIndex = 10
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(31, 209)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(40, 13)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "Actual:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(14, 176)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(179, 13)
        Me.Label18.TabIndex = 8
        Me.Label18.Text = "Update Sequence Numbers (USNs):"
        '
        'ObjModifiedLabel
        '
        Me.ObjModifiedLabel.AutoSize = True
        Me.ObjModifiedLabel.Location = New System.Drawing.Point(179, 137)
        Me.ObjModifiedLabel.Name = "ObjModifiedLabel"
        Me.ObjModifiedLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjModifiedLabel.TabIndex = 7
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(14, 137)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(62, 13)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "Modificado:"
        '
        'ObjCrateLabel
        '
        Me.ObjCrateLabel.AutoSize = True
        Me.ObjCrateLabel.Location = New System.Drawing.Point(179, 106)
        Me.ObjCrateLabel.Name = "ObjCrateLabel"
        Me.ObjCrateLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjCrateLabel.TabIndex = 5
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(14, 106)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(44, 13)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Creado:"
        '
        'ObjClassLabel
        '
        Me.ObjClassLabel.AutoSize = True
        Me.ObjClassLabel.Location = New System.Drawing.Point(179, 73)
        Me.ObjClassLabel.Name = "ObjClassLabel"
        Me.ObjClassLabel.Size = New System.Drawing.Size(0, 13)
        Me.ObjClassLabel.TabIndex = 3
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(14, 73)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(85, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Clase del objeto:"
        '
        'canonicoTextBox
        '
        Me.canonicoTextBox.Location = New System.Drawing.Point(17, 35)
        Me.canonicoTextBox.Name = "canonicoTextBox"
        Me.canonicoTextBox.ReadOnly = True
        Me.canonicoTextBox.Size = New System.Drawing.Size(373, 20)
        Me.canonicoTextBox.TabIndex = 1
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(14, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(143, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Nombre canónico del objeto:"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GeneralStripButton, Me.OPSToolStripButton, Me.MemberOfToolStripButton, Me.ManagedByToolStripButton, Me.ObjectToolStripButton, Me.SecurityStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(110, 363)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'GeneralStripButton
        '
        Me.GeneralStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.GeneralStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GeneralStripButton.Image = CType(resources.GetObject("GeneralStripButton.Image"), System.Drawing.Image)
        Me.GeneralStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GeneralStripButton.Name = "GeneralStripButton"
        Me.GeneralStripButton.Size = New System.Drawing.Size(107, 17)
        Me.GeneralStripButton.Text = "General"
        '
        'OPSToolStripButton
        '
        Me.OPSToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.OPSToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OPSToolStripButton.Image = CType(resources.GetObject("OPSToolStripButton.Image"), System.Drawing.Image)
        Me.OPSToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OPSToolStripButton.Name = "OPSToolStripButton"
        Me.OPSToolStripButton.Size = New System.Drawing.Size(107, 17)
        Me.OPSToolStripButton.Text = "Operating Sistem"
        '
        'MemberOfToolStripButton
        '
        Me.MemberOfToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.MemberOfToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MemberOfToolStripButton.Image = CType(resources.GetObject("MemberOfToolStripButton.Image"), System.Drawing.Image)
        Me.MemberOfToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MemberOfToolStripButton.Name = "MemberOfToolStripButton"
        Me.MemberOfToolStripButton.Size = New System.Drawing.Size(107, 17)
        Me.MemberOfToolStripButton.Text = "Member of"
        '
        'ManagedByToolStripButton
        '
        Me.ManagedByToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ManagedByToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ManagedByToolStripButton.Image = CType(resources.GetObject("ManagedByToolStripButton.Image"), System.Drawing.Image)
        Me.ManagedByToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ManagedByToolStripButton.Name = "ManagedByToolStripButton"
        Me.ManagedByToolStripButton.Size = New System.Drawing.Size(107, 17)
        Me.ManagedByToolStripButton.Text = "Managed By"
        '
        'ObjectToolStripButton
        '
        Me.ObjectToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ObjectToolStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ObjectToolStripButton.Image = CType(resources.GetObject("ObjectToolStripButton.Image"), System.Drawing.Image)
        Me.ObjectToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ObjectToolStripButton.Name = "ObjectToolStripButton"
        Me.ObjectToolStripButton.Size = New System.Drawing.Size(107, 17)
        Me.ObjectToolStripButton.Text = "Object"
        '
        'SecurityStripButton
        '
        Me.SecurityStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SecurityStripButton.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SecurityStripButton.Image = CType(resources.GetObject("SecurityStripButton.Image"), System.Drawing.Image)
        Me.SecurityStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SecurityStripButton.Name = "SecurityStripButton"
        Me.SecurityStripButton.Size = New System.Drawing.Size(107, 17)
        Me.SecurityStripButton.Text = "Security"
        '
        'LineShape1
        '
        Me.LineShape1.BorderColor = System.Drawing.SystemColors.ControlLightLight
        Me.LineShape1.Name = "LineShape1"
        Me.LineShape1.X1 = 21
        Me.LineShape1.X2 = 501
        Me.LineShape1.Y1 = 375
        Me.LineShape1.Y2 = 376
        '
        'ShapeContainer2
        '
        Me.ShapeContainer2.Location = New System.Drawing.Point(0, 0)
        Me.ShapeContainer2.Margin = New System.Windows.Forms.Padding(0)
        Me.ShapeContainer2.Name = "ShapeContainer2"
        Me.ShapeContainer2.Shapes.AddRange(New Microsoft.VisualBasic.PowerPacks.Shape() {Me.LineShape1})
        Me.ShapeContainer2.Size = New System.Drawing.Size(521, 442)
        Me.ShapeContainer2.TabIndex = 2
        Me.ShapeContainer2.TabStop = False
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(406, 395)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(96, 29)
        Me.ApplyButton.TabIndex = 3
        Me.ApplyButton.Text = "Aplicar"
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(304, 395)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(96, 29)
        Me.CancelButton.TabIndex = 4
        Me.CancelButton.Text = "Cancelar"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'AcceptButton
        '
        Me.AcceptButton.Location = New System.Drawing.Point(202, 395)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(96, 29)
        Me.AcceptButton.TabIndex = 5
        Me.AcceptButton.Text = "Aceptar"
        Me.AcceptButton.UseVisualStyleBackColor = True
        '
        'PropiedadesEquipo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(521, 442)
        Me.Controls.Add(Me.FondoPanel)
        Me.Controls.Add(Me.AcceptButton)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.ApplyButton)
        Me.Controls.Add(Me.ShapeContainer2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PropiedadesEquipo"
        Me.Text = "Propiedades Equipo"
        Me.FondoPanel.ResumeLayout(False)
        Me.FondoPanel.PerformLayout()
        Me.ManagedByPanel.ResumeLayout(False)
        Me.ManagedByPanel.PerformLayout()
        Me.GeneralPanel.ResumeLayout(False)
        Me.GeneralPanel.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SecurityPanel.ResumeLayout(False)
        Me.SecurityPanel.PerformLayout()
        Me.MemberOfPanel.ResumeLayout(False)
        Me.MemberOfPanel.PerformLayout()
        Me.OSPanel.ResumeLayout(False)
        Me.OSPanel.PerformLayout()
        Me.ObjectPanel.ResumeLayout(False)
        Me.ObjectPanel.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
