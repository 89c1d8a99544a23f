Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    Private Sub SecurityStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecurityStripButton.Click
        ' Each failure appends a message here, and hubo_error records that one happened; the text
        ' is written to the log only at the end of the handler.
        Dim error_cadena As String
        Dim hubo_error As Boolean
        hubo_error = False
        ' The load runs only when both sinsec and PrimeraSeguridad are True. sinsec is cleared
        ' after every pass through this block, so later clicks only switch panels.
        If sinsec Then
            If PrimeraSeguridad Then
                'Aqui fijamos el cursor en occupado, ya que la búsqueda de datos lleva su tiempo sobre todo si el objeto tiene muchos permisos
                Me.Cursor = Cursors.WaitCursor
                'obtenemos el DN del usuario para poder sacar los permisos de su security
                Dim DN = GenericClass.GetDN(Equipo)
                'Reinicia todo y prepara el listview de grupos con permisos y ya añadidos para cuando necesite cargarlos
                UsersGroupsListView.ShowItemToolTips = True
                UsersGroupsListView.View = View.Details
                UsersGroupsListView.Clear()
                ' A single unnamed column holds one principal name per row.
                UsersGroupsListView.Columns.Add("", 380, HorizontalAlignment.Left)
                'Obtenemos la lista de objetos que tienen permisos sobre el objeto y la guardamos en la lista nombres, la variable i es la que va a hacer de contador para que vaya añadiendo uno a uno los objetos
                Dim nombres As IList(Of String)
                Dim i As Integer
                'creamos un listview para lso nombres de los objetos
                Try
                    ' If this call throws, the list stays empty, and the permission query further
                    ' down is skipped because it requires at least one row.
                    nombres = MailClass.GetDaclNamesNT(Equipo)
                    For j = 0 To nombres.Count - 1
                        Dim lstvItem As New ListViewItem(nombres(j).ToString)
                        UsersGroupsListView.Items.Add(lstvItem)
                    Next j
                Catch ex As Exception
                    MsgBox("Error al obtener objetos con permisos sobre el equipo " & ex.Message)
                    error_cadena = error_cadena & vbCrLf & "Error al obtener objetos con permisos sobre el equipo " & Equipo & ex.Message
                    hubo_error = True
                    SecurityPanel.Visible = True
                    SecurityPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ObjectPanel.Visible = False
                End Try
                ' Setting Sorting after the rows are added reorders them, so item 0 read below is
                ' the alphabetically first principal, not the first one returned.
                UsersGroupsListView.Sorting = SortOrder.Ascending
                Dim wingdings As New System.Drawing.Font("Wingdings", 12, Drawing.FontStyle.Regular)
                'Aquí añadimos las columnas de la lista de permisos y sus casillas
                PermisListView.Columns.Add("Permiso", 280, HorizontalAlignment.Left)
                PermisListView.Columns.Add("Allow", 40, HorizontalAlignment.Center)
                PermisListView.Columns.Add("Deny", 40, HorizontalAlignment.Center)
                ' The array is declared with upper bound 19, giving 20 labels at indices 0 to 19.
                ' Each label is later sent as the permission argument of
                ' GetAcePermissionComputerNT, so changing its wording changes what is queried.
                Dim permisos(19) As String

                permisos(0) = "Control total"
                permisos(1) = "Lectura"
                permisos(2) = "Escritura"
                permisos(3) = "Crear todos los objetos hijo"
                permisos(4) = "Eliminar todos los objetos hijo"
                permisos(5) = "Permiso de autenticarse"
                permisos(6) = "cambio Password"
                permisos(7) = "Recibir como"
                permisos(8) = "Reset password"
                permisos(9) = "Enviar como"
                permisos(10) = "Escritura validada del DNS Host name"
                permisos(11) = "Escritura validada del nombre del servicio principal"
                permisos(12) = "Lectura de restricciones de la cuenta"
                permisos(13) = "Escritura de restricciones de la cuenta"
                permisos(14) = "Lectura de atributos del DNS Host name"
                permisos(15) = "Escritura de atributos del DNS Host name"
                permisos(16) = "Lectura de información  personal"
                permisos(17) = "Escritura de información  personal"
                permisos(18) = "Lectura de información pública"
                permisos(19) = "Escritura de información pública"


                With PermisListView
                    ' Every row gets an Allow and a Deny cell in Wingdings.
                    ' UseItemStyleForSubItems is False so each cell's own colour and font apply.
                    ' The starting Chr(254) and Chr(168) are overwritten once the query results
                    ' are painted.
                    For n = 0 To 19
                        'Encontrado
                        .Items.Add(permisos(n))
                        .Items(n).UseItemStyleForSubItems = False
                        .Items(n).SubItems.Add(Chr(254))
                        .Items(n).SubItems.Add(Chr(168))
                        .Items(n).SubItems.Item(1).ForeColor = Color.Black
                        .Items(n).SubItems.Item(1).Font = (wingdings)
                        .Items(n).SubItems.Item(2).ForeColor = Color.Black
                        .Items(n).SubItems.Item(2).Font = (wingdings)
                        ' ReDim without Preserve rebuilds bOWCheck on every pass, so after the
                        ' loop it has 20 default-valued elements (indices 0 to 19).
                        ReDim bOWCheck(n)
                    Next
                End With
                'ahora buscamos los permisos que corresponden con cada objeto para poder tildarlos.

                i = 0
                If UsersGroupsListView.Items.Count > 0 Then
                    Dim todos(19) As allowDeny

                    For n = 0 To 19
                        'Machacamos las variables de permisos vistos para el siguiente objeto
                        Try

                            ' As used here, the returned array holds allow, deny, fixed-allow and
                            ' fixed-deny at indices 0 to 3. The query gets the principal name, the
                            ' object's DN and the row's label text.
                            Dim permisosvistos() As Boolean = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(i).Text, DN, PermisListView.Items(n).SubItems(0).Text)
                            ' The fixed flags only affect painting: a set cell whose flag is True
                            ' is drawn dark gray instead of black.
                            todos(n).fijoA = permisosvistos(2)
                            todos(n).fijoD = permisosvistos(3)
                            If permisosvistos(0) Then
                                todos(n).allow = True
                            Else
                                todos(n).allow = False
                            End If
                            If permisosvistos(1) Then
                                todos(n).deny = True
                            Else
                                todos(n).deny = False
                            End If
                            'Pintado
                        Catch ex As Exception
                            MsgBox("Error al asignar el permiso" & PermisListView.Items(n).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items(i).Text & ex.Message)
                            error_cadena = error_cadena & vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(i).Text & ex.Message
                            hubo_error = True
                            SecurityPanel.Visible = True
                            SecurityPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            MemberOfPanel.Visible = False
                            ObjectPanel.Visible = False
                        End Try

                    Next
                    ' Bundles the principal name with its 20 states. modificado starts False
                    ' because the values were just read and not edited.
                    Dim todosme As Permissions

                    todosme.modificado = False
                    todosme.perms = todos
                    todosme.usuario = UsersGroupsListView.Items(i).Text
                    'y lo guardamos en el listado de items
                    TodosPermisos.Add(todosme)
                    'seleccionamos el primero de la lista y escribimos las casillas en el permlistview

                    UGNameLabel.Text = TodosPermisos(0).usuario
                    ' Paints the first stored entry. For example, allow True with fijoA True gives
                    ' Chr(254) in dark gray, while allow False gives Chr(168) in black whatever
                    ' fijoA holds. Deny is painted the same way with fijoD.
                    For j = 0 To 19
                        If TodosPermisos(0).perms(j).allow Then
                            PermisListView.Items(j).SubItems(1).Text = Chr(254)
                            If TodosPermisos(0).perms(j).fijoA Then
                                PermisListView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            PermisListView.Items(j).SubItems(1).Text = Chr(168)
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If
                        If TodosPermisos(0).perms(j).deny Then
                            PermisListView.Items(j).SubItems(2).Text = Chr(254)
                            If TodosPermisos(0).perms(j).fijoD Then
                                PermisListView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                            End If

                        Else
                            PermisListView.Items(j).SubItems(2).Text = Chr(168)
                            PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If
                    Next
                End If
                ' Cleared whether or not the queries succeeded, so a failed load is not retried on
                ' the next click.
                PrimeraSeguridad = False
                Me.Cursor = Cursors.Default
            End If  'If de PrimeraSeg

            sinsec = False
        End If 'If de si no habia seguridad cargada
        If hubo_error Then
            ' The log file goes under the application's directory, in "\Log".
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", error_cadena, False, MessageBoxIcon.Information)

        End If

        ' The same panel switch also runs inside the catch blocks; repeating it here shows the
        ' security page on every path.
        SecurityPanel.Visible = True
        SecurityPanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        OSPanel.Visible = False
        GeneralPanel.Visible = False
        MemberOfPanel.Visible = False
        ObjectPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the OS page and hides the other five panels, in the same pattern as each page button.
    ''' </summary>
    Private Sub OPSToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPSToolStripButton.Click
        OSPanel.Visible = True
        OSPanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        GeneralPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Shows the object page, docked to fill, with the rest hidden.
    ''' </summary>
    Private Sub ObjectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectToolStripButton.Click
        ObjectPanel.Visible = True
        ObjectPanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        OSPanel.Visible = False
        GeneralPanel.Visible = False
        MemberOfPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub


    Private Sub DescriptionTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        ' While primera is True, text changes are not recorded and the buttons stay as they are.
        If primera = False Then
            descriptionchanged = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub
'Abre la ventana de añadir grupo y si obtiene responde lo añade al listview de grupos
    Private Sub AddMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMemberOfButton.Click
        ' Solo limits the picker to groups. After the modal dialog closes, Objeto holds the chosen
        ' name, or an empty string if none was chosen.
        Añadir.Solo("group")
        Añadir.ShowDialog()

        If Objeto <> "" Then
            ' The flag is set before the duplicate and path checks, so it is True even when no row
            ' is added.
            groupslviewchanged = True
            Dim existe As Boolean = False
            Dim GrupoP As String
            'miramos que no lo tenga ya para no meterlo dos veces
            ' The duplicate check compares against the rows in GroupsListView, which the load
            ' filled from the directory and which a save writes back whole.
            For Each lvItem As ListViewItem In GroupsListView.Items
                If lvItem.SubItems(0).Text = Objeto Then
                    existe = True
                End If
            Next
            ' The path lookup runs even for a duplicate name. An empty result stops the add with a
            ' message.
            GrupoP = groupClass.getGroupadress(Objeto)


            If Objeto = "" Or GrupoP = "" Then
                MsgBox("faltan datos")
            ElseIf existe = True Then
                MsgBox("El usuario ya pertenece a ese grupo")
            ElseIf Objeto <> "" Then

                ' Removes a trailing "/" plus the group name. For example,
                ' "dom/Equipos/Ventas" with Objeto "Ventas" gives "dom/Equipos", which becomes the
                ' second column.
                Dim ruta As String = If(GrupoP.EndsWith("/" & Objeto, StringComparison.Ordinal), GrupoP.Substring(0, GrupoP.Length - Objeto.Length - 1), GrupoP)

                ' The new row has the group name in column 0 and the container path in column 1,
                ' matching the rows loaded for the page.
                Dim nuevoitem(1) As String
                nuevoitem(0) = Objeto
                nuevoitem(1) = ruta
                Dim lstvItem As New ListViewItem(nuevoitem)
                GroupsListView.Items.Add(lstvItem)
                If primera = False Then
                    AcceptButton.Enabled = True
                    CancelButton.Enabled = True
                    ApplyButton.Enabled = True
                End If
            End If
        Else
            MsgBox("No se ha seleccionado ningún grupo al que añadir el equipo como miembro")
        End If
    End Sub
'quita los grupos seleccionados en el listview de grupos
    Private Sub RemoveMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMemberOfButton.Click

        ' Rows drawn in MediumTurquoise mark the primary group, which SetPrGroupButton_Click sets.
        ' Those rows stay and are reported. Every other selected row is removed from the list, and
        ' its name is queued in removeGroups.
        Dim selcol As ListView.SelectedListViewItemCollection = GroupsListView.SelectedItems
        If selcol.Count > 0 Then
            groupslviewchanged = True
            Dim i As Integer = 0
            Dim removegroup(selcol.Count - 1) As String
            For Each lsvItem As ListViewItem In selcol
                If lsvItem.ForeColor = Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar el grupo primario")
                Else
                    Me.removeGroups.Add(lsvItem.SubItems(0).Text)
                    lsvItem.Remove()
                End If

            Next
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
            ' groupsToRemove becomes True even if every selected row was the primary group and
            ' nothing was queued.
            groupsToRemove = True
        Else
            MsgBox("No se ha seleccionado ningún grupo")
        End If
    End Sub

    ''' <summary>
    ''' Needs at least one selected row, since SelectedItems(0) throws on an empty selection. Rows
    ''' are compared by name text, so any other row with the same name also keeps the primary
    ''' colour, while all the rest go back to black.
    ''' </summary>
    Private Sub SetPrGroupButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Ponemos el itemseleccionado como principal y si ya habia algun otro con ese color se lo quitamos
        GroupsListView.SelectedItems(0).ForeColor = Color.MediumTurquoise
        Dim nombreitem As String = GroupsListView.SelectedItems(0).SubItems(0).Text
        For i = 0 To GroupsListView.Items.Count - 1
            If GroupsListView.Items(i).SubItems(0).Text <> nombreitem Then

                GroupsListView.Items(i).ForeColor = Color.Black

            End If

        Next
        ' Changing the primary group counts as a change to the group list, like adding or removing
        ' a row.
        groupslviewchanged = True

        If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Abre la ventana de añadirse para buceder un manager para el equipo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub changeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changeButton.Click
        ' The picker is limited to users. The manager is stored as the chosen user's
        ' distinguishedName, which PropertiesButton_Click later turns back into a logon name.
        Añadir.Solo("user")
        Añadir.ShowDialog()
        If Objeto <> "" Then
            ManagerTextBox.Text = UserClass.GetUserProperty(Objeto, "distinguishedName")
            managerchange = True
            ' These buttons are enabled without the primera check used by the description and
            ' group handlers.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            ClearButton.Enabled = True
            PropertiesButton.Enabled = True

        Else
            MsgBox("No se ha seleccionado ningún usuario para establecerlo como administrador del equipo")
        End If
    End Sub
 ''' <summary>
    ''' abre ventana de propiedades para el manager
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PropertiesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesButton.Click
        If ManagerTextBox.Text <> "" Then
            Me.Cursor = Cursors.WaitCursor
            ' Only one UserProperties window may be visible. A second request is refused, and the
            ' wait cursor is reset on both branches.
            If Not UserProperties.Visible Then

                ' ManagerTextBox holds a distinguished name, so it is converted to a logon name
                ' before LoadUser is called.
                UserProperties.LoadUser(UserClass.GetUserlogonN(ManagerTextBox.Text))
                UserProperties.Show()
            Else
                MsgBox("Solo puede haber una ventana de propiedades de usuario abierta")
            End If
            Me.Cursor = Cursors.Default
        Else
            MsgBox("No hay un administrador del que obtener sus propiedades")
        End If
    End Sub

      ''' <summary>
      ''' Clearing counts as a manager change, with empty text as the new value. Properties and
      ''' Clear are disabled because there is no manager left to act on.
      ''' </summary>
      Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If ManagerTextBox.Text <> "" Then
            ManagerTextBox.Text = ""
            managerchange = True
            PropertiesButton.Enabled = False
            ClearButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("No hay un administrador que quitar")
        End If
    End Sub

End Class
