' Partial form class behind the group properties dialog; each handler edits one page of that
' dialog without writing anything to the directory itself. Toolbar buttons and menu items pick the
' visible page by hiding all ten panels except the target and docking that one to fill the form.
' The three Exchange pages only open when tieneMAilbox is True. The add handlers first configure
' the shared Añadir picker with Solo (and Padre) before ShowDialog, then read its choice from the
' shared Objeto field; the e-mail handlers read NType and Nmail after the email dialog closes the
' same way. Edits go into the list views, removed names are queued in ToRemove, removeGroups and
' elementsToRemove, and per-page flags such as memberchange or emaillistchange are set while
' Accept, Apply and Cancel are enabled.
Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Sección del panel de miembros

    'Cuando se selecciona ver miembros

    Private Sub MembersToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MembersToolStripButton.Click
        ' Shows the members page: only MembersPanel stays visible, and docking it to Fill makes it
        ' take the whole client area vacated by the other nine panels.
        GeneralPanel.Visible = False
        MembersPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = True
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' Solo must run before ShowDialog so the picker is limited to the "usergroup" kind; after
        ' the modal dialog closes, Objeto holds the chosen name, and a blank value means nothing
        ' was picked.
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        If Objeto <> "" Then
            Dim conf As Boolean = True
            Dim x As Integer

            ' Duplicate scan against the names already shown; a match only clears conf and warns,
            ' so the later checks still run, but nothing is added.
            For x = 0 To MembersListView.Items.Count - 1 Step 1
                If MembersListView.Items(x).Text = Objeto Then
                    conf = False
                    MsgBox("El elemento seleccionado ya pertenece a la lista")
                End If
            Next

            ' A group whose systemFlags property reads as this fixed string is refused as a
            ' member, even if it is not yet listed.
            If groupClass.GetGroupProperty(Objeto, "systemFlags") = "-1946157056" Then
                MsgBox("El grupo seleccionado, no puede ser miembro de otros grupos")
                conf = False
            End If

            If conf = True Then
                ' Adding the group to its own member list is refused before any directory lookup
                ' happens.
                If Objeto = Grupo Then
                    MsgBox("El grupo no se puede añadir a sí mismo como miembro")
                Else
                    ' Deciding between user and group: a non-empty canonical name from the user
                    ' lookup sends the object down the user branch, while an empty one falls
                    ' through to the group lookup in the Else branch.
                    Dim canonicalObjeto As String = UserClass.GetUserPropertyRefresh(Objeto, "canonicalName")
                    If canonicalObjeto <> "" Then
                        Dim tipoGrupo As String = groupClass.GetGroupProperty(Grupo, "groupType")
                        Dim canonicalGrupo As String = groupClass.GetGroupPropertyRefresh(Grupo, "canonicalName")
                        ' Canonical names are split on "/" so their first segment can be compared;
                        ' for "dom/Usuarios/Ana" and "dom/Grupos/Ventas" both give "dom".
                        Dim rutaObjeto() As String = canonicalObjeto.Split("/"c)
                        Dim rutaGrupo() As String = canonicalGrupo.Split("/"c)
                        ' For a global or security-global target group, the member must share that
                        ' first segment; "otro/Usuarios/Ana" joining "dom/Grupos/Ventas" is
                        ' refused because "otro" differs from "dom".
                        If (CDbl(tipoGrupo) = SecurityGlobalgroup Or CDbl(tipoGrupo) = Globalgroup) AndAlso rutaGrupo(0) <> rutaObjeto(0) Then
                            MsgBox(Objeto & "no puede ser miembro de" & Grupo)
                            conf = False
                        End If
                        Dim i As Integer
                        ' Second duplicate pass on the first column; it only clears conf, with no
                        ' message, so the earlier scan's warning is the one the user sees.
                        For i = 0 To MembersListView.Items.Count - 1 Step 1
                            If MembersListView.Items(i).SubItems(0).Text = Objeto Then
                                conf = False
                                Exit For
                            End If
                        Next
                        If conf = True Then
                            Dim upn As String = UserClass.GetUserProperty(Objeto, "userPrincipalName")
                            ' Four slots give the row a name column and a canonical-name column;
                            ' the last two stay Nothing.
                            Dim Items(3) As String
                            Items(0) = Objeto
                            Items(1) = canonicalObjeto
                            Dim itm As ListViewItem
                            itm = New ListViewItem(Items)
                            MembersListView.Items.Add(itm)
                        End If
                    Else
                        ' Reached when the object is not found as a user, so it is looked up as a
                        ' group; an empty canonical name here means neither lookup matched, and
                        ' nothing is added.
                        canonicalObjeto = groupClass.GetGroupPropertyRefresh(Objeto, "canonicalName")
                        If canonicalObjeto <> "" Then
                            Dim tipoGrupo As String = groupClass.GetGroupProperty(Grupo, "groupType")
                            Dim tipoObjeto As String = groupClass.GetGroupProperty(Objeto, "groupType")
                            ' Nesting rules by group type: a universal target refuses local and
                            ' domain-local members; a global target takes only global or
                            ' security-global members; a security-global target refuses every
                            ' group; a security-local target refuses local and domain-local
                            ' members.
                            If CDbl(tipoGrupo) = SecurityUniversalgroup Or CDbl(tipoGrupo) = Universalgroup Then
                                If CDbl(tipoObjeto) = SecurityLocalgroup Or CDbl(tipoObjeto) = Domainlocalgroup Then
                                    conf = False
                                    MsgBox(Objeto & "no puede ser miembro de" & Grupo)
                                End If
                            ElseIf CDbl(tipoGrupo) = Globalgroup Then
                                If CDbl(tipoObjeto) = Globalgroup Or CDbl(tipoObjeto) = SecurityGlobalgroup Then
                                    ' Explicitly resetting conf to True here can undo nothing
                                    ' earlier, since conf is still True on every path that reaches
                                    ' this branch.
                                    conf = True
                                Else
                                    conf = False
                                    MsgBox(Objeto & " no puede ser miembro de " & Grupo)
                                End If
                            ElseIf CDbl(tipoGrupo) = SecurityGlobalgroup Then
                                conf = False
                                MsgBox(Objeto & " no puede ser miembro de " & Grupo)
                            ElseIf CDbl(tipoGrupo) = SecurityLocalgroup AndAlso (CDbl(tipoObjeto) = SecurityLocalgroup Or CDbl(tipoObjeto) = Domainlocalgroup) Then
                                conf = False
                                MsgBox(Objeto & " no puede ser miembro de " & Grupo)
                            End If
                            Dim z As Integer
                            ' Same silent first-column duplicate check as the user branch, run
                            ' after the type rules.
                            For z = 0 To MembersListView.Items.Count - 1 Step 1
                                If MembersListView.Items(z).SubItems(0).Text = Objeto Then
                                    conf = False
                                    Exit For
                                End If
                            Next
                            If conf = True Then
                                Dim Items(3) As String
                                Items(0) = Objeto
                                Items(1) = canonicalObjeto
                                Dim itm As ListViewItem
                                itm = New ListViewItem(Items)
                                MembersListView.Items.Add(itm)
                            End If
                        End If
                    End If
                    ' Runs for every object that is not the group itself, even when the rules or
                    ' the duplicate checks refused it, so the buttons are enabled after any
                    ' attempted add.
                    memberchange = True
                    ApplyButton.Enabled = True
                    CancelButton.Enabled = True
                    AcceptButton.Enabled = True
                End If
            End If
        Else
            MsgBox("No se ha seleccionado ningún objeto para añadirlo como miembro")
        End If
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        ' Every selected row is taken together, so several members can be removed in one click.
        Dim selecc As System.Windows.Forms.ListView.SelectedListViewItemCollection = MembersListView.SelectedItems
        Dim itemp As Object
        If selecc.Count > 0 Then
            For Each itemp In selecc
                ' The name is queued in ToRemove before the row disappears, so the directory
                ' change can still be made later from that list.
                ToRemove.Add(itemp.text)
                itemp.Remove()
            Next
            ' The remove path sets the same flag and buttons as the add path, so pending additions
            ' and removals are applied together.
            memberchange = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            AcceptButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún objeto para eliminarlo como miembro")
        End If
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Sección del panel Miembro de

    'Cuando se desea ver a cuales grupos pertenecer este grupo

    Private Sub AddMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMemberOfButton.Click
        ' Padre and Solo both configure Añadir before it opens: the caller tag "Pgrupo" and the
        ' "group" filter; the chosen group comes back in Objeto.
        Añadir.Padre("Pgrupo")
        Añadir.Solo("group")
        Añadir.ShowDialog()
        If Objeto <> "" Then
            Dim conf As Boolean = True
            ' A group cannot join itself; this is checked before the type rules, and the change
            ' flags are not set on this path.
            If Objeto = Grupo Then
                MsgBox("El grupo no puede ser miembro de sí mismo")
            Else
                Dim tipoObjeto As String = groupClass.GetGroupProperty(Objeto, "groupType")
                Dim tipoGrupo As String = groupClass.GetGroupProperty(Grupo, "groupType")
                ' Which parent types this group may join: a universal group only joins
                ' security-local, universal or domain-local groups; a global or security-global
                ' group is refused only a security-global parent; a domain-local or security-local
                ' group only joins a domain-local parent. Any other type combination leaves conf
                ' True.
                If CDbl(tipoGrupo) = SecurityUniversalgroup Or CDbl(tipoGrupo) = Universalgroup Then
                    If CDbl(tipoObjeto) = SecurityLocalgroup Or CDbl(tipoObjeto) = Universalgroup Or CDbl(tipoObjeto) = Domainlocalgroup Then
                        conf = True
                    Else
                        conf = False
                        MsgBox(Objeto & "no puede ser miembro de" & Grupo)
                    End If
                ElseIf CDbl(tipoGrupo) = Globalgroup Then
                    If CDbl(tipoObjeto) = SecurityGlobalgroup Then
                        conf = False
                        MsgBox(Objeto & " no puede ser miembro de " & Grupo)
                    End If
                ElseIf CDbl(tipoGrupo) = SecurityGlobalgroup Then
                    If CDbl(tipoObjeto) = SecurityGlobalgroup Then
                        conf = False
                        MsgBox(Objeto & " no puede ser miembro de " & Grupo)
                    End If
                ElseIf (CDbl(tipoGrupo) = Domainlocalgroup Or CDbl(tipoGrupo) = SecurityLocalgroup) AndAlso CDbl(tipoObjeto) <> Domainlocalgroup Then
                    conf = False
                    MsgBox(Objeto & " no puede ser miembro de " & Grupo)
                End If
                If conf = True Then
                    Dim existe As Boolean = False
                    Dim grupos As New List(Of String)
                    ' Reads the group's current parent groups so that an existing membership is
                    ' caught, not only names already in the list view.
                    grupos = groupClass.GetGroupGroups(Grupo)
                    existe = False
                    Dim x As Integer
                    If grupos.Count > 0 Then
                        ' The loop runs to the end with no early exit; one match is enough to set
                        ' existe.
                        For x = 0 To grupos.Count - 1 Step 1
                            If grupos(x) = Objeto Then
                                existe = True
                            End If
                        Next
                    End If
                    If Objeto = "" Then
                        MsgBox("faltan datos")
                    ElseIf existe = True Then
                        MsgBox("El usuario ya pertenece a ese grupo")
                    ElseIf Objeto <> "" Then
                        Dim direccion As String = groupClass.getGroupadress(Objeto)
                        ' This keeps the container path by cutting the trailing "/name" off the
                        ' address, e.g. "dom/Grupos/Ventas" gives "dom/Grupos".
                        Dim ruta As String = If(direccion.EndsWith("/" & Objeto, StringComparison.Ordinal), direccion.Substring(0, direccion.Length - Objeto.Length - 1), direccion)
                        ' Two columns: the parent's name and its container path worked out above.
                        Dim Items(1) As String
                        Items(0) = Objeto
                        Items(1) = ruta
                        Dim itm As ListViewItem
                        itm = New ListViewItem(Items)
                        GroupsListView.Items.Add(itm)
                    End If
                End If
                ' As with members, these flags are set for every attempt past the self-check,
                ' including refused ones.
                memberofchange = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
                AcceptButton.Enabled = True
            End If
        Else
            MsgBox("No se ha seleccionado ningún grupo al que añadir el grupo como miembro")
        End If
    End Sub

    Private Sub RemoveMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMemberOfButton.Click
        Dim selecc As System.Windows.Forms.ListView.SelectedListViewItemCollection = GroupsListView.SelectedItems
        Dim count As Integer
        If selecc.Count > 0 Then
            count = 0
            ' Each selected parent's first-column name is queued in removeGroups before its row is
            ' removed.
            For Each itemp As ListViewItem In selecc
                removeGroups.Add(itemp.SubItems(0).Text)
                itemp.Remove()
            Next
            ' groupsToRemove marks that removeGroups now holds entries, separately from
            ' memberofchange, which also covers additions.
            groupsToRemove = True
            memberofchange = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            AcceptButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún grupo")
        End If
    End Sub

    Private Sub MemberOfToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemberOfToolStripButton.Click
        ' Shows the "member of" page by the same hide-all-dock-one pattern.
        GeneralPanel.Visible = False
        MemberOfPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = True
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    'Panel general
    Private Sub GeneralStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneralStripButton.Click
        ' Shows the general page; unlike the other switches, this one sets Visible before Dock.
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

#Region "ExchGeneralPanel"
    '-------------------------------------------------------------------------------------------
    'Panel exchange general
    '-------------------------------------------------------------------------------------------


    Private Sub AddExGenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddExGenButton.Click
        ' Same picker pattern, filtered to "userGroupExch"; Objeto holds the pick once the dialog
        ' closes.
        Añadir.Solo("userGroupExch")
        Añadir.ShowDialog()
        Dim conf As Boolean = True
        Dim x As Integer

        If Objeto <> "" Then
            ' Any row in UsersGroupsListView whose text equals the chosen name blocks the add and
            ' shows the "already listed" message.
            For x = 0 To UsersGroupsListView.Items.Count - 1 Step 1
                If UsersGroupsListView.Items(x).Text = Objeto Then
                    conf = False
                End If
            Next

            If conf = True Then
                ' A single-column row holding just the chosen name is added to UsersListView.
                Dim itemp As New ListViewItem(Objeto)
                UsersListView.Items.Add(itemp)
                exchgeneralres = True
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox("Ese usuario ya pertenece a la lista")
            End If
        Else
            MsgBox("No se ha seleccionado un usuario que añadir")
        End If

    End Sub

    Private Sub RemoveExGenButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveExGenButton.Click
        Dim item As ListViewItem
        Dim count As Integer
        If UsersListView.SelectedItems.Count <> 0 Then
            Dim lvic As System.Windows.Forms.ListView.SelectedListViewItemCollection = UsersListView.SelectedItems
            count = 0
            ' Removal names are queued one by one in elementsToRemove before each row is removed
            ' from the list.
            Dim array(lvic.Count - 1) As String
            For Each item In lvic
                elementsToRemove.Add(item.SubItems(0).Text)
                item.Remove()
            Next
            ' With no users left in the list, the delivery restriction falls back to the
            ' from-everyone option and the other two choices are cleared.
            If UsersListView.Items.Count = 0 Then
                FromEveryoneRadioButton.Checked = True
                ExceptfromRadioButton.Checked = False
                OnlyFromRadioButton.Checked = False
            End If
            ' ElToRemove marks that elementsToRemove has entries; exchgeneralres marks the
            ' Exchange general page as edited.
            ElToRemove = True
            exchgeneralres = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("selecciona algún usuario")
        End If

    End Sub
#End Region

    Private Sub OpcionesGeneralesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpcionesGeneralesToolStripMenuItem.Click
        ' The Exchange general page opens only for a group with a mailbox; otherwise the click
        ' does nothing and the current page stays.
        If tieneMAilbox = True Then
            GeneralPanel.Visible = False
            ExchGeneralPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = True
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End If
    End Sub


    ' -----------------------------------------------------------------------------------------------------------
    'Direcciones de correo electrónico
    ' -----------------------------------------------------------------------------------------------------------

    Private Sub NewmailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewmailButton.Click
        Dim existe As Boolean
        ' The email dialog is modal; after it closes, NType holds the address type and Nmail the
        ' address, and either being empty stops the add.
        email.ShowDialog()
        If NType = "" Or Nmail = "" Then
            MsgBox("faltan datos")
        Else
            If MailClass.EmailAddressCheck(Nmail) = True Then
                ' proxyAddresses may come back as one String, an array, or Nothing; the next line
                ' turns all three into an array, wrapping a lone string and mapping Nothing to an
                ' empty array.
                Dim proxies As Object = groupClass.GetGroupPropertyObject(Grupo, "proxyAddresses")
                Dim emailArray() As Object = If(TypeOf proxies Is String, New Object() {proxies}, If(proxies, New Object() {}))
                existe = emailArray.Contains(NType & ":" & Nmail)
                If existe = True Then
                    MsgBox("El email ya pertenece al usuario")
                Else
                    Dim c As Integer = emailArray.Length
                    Dim mailunit As String
                    mailunit = NType & ":" & Nmail
                    Dim Items(1) As String
                    Items(0) = NType & ":"
                    Items(1) = Nmail
                    Dim itm As ListViewItem
                    ' The row shows only the address in Items(1); the "type:" prefix in Items(0)
                    ' is built but not placed in the row.
                    itm = New ListViewItem(Items(1))
                    emailListView.Items.Add(itm)
                    emailListView.Refresh()
                    emaillistchange = True
                    AcceptButton.Enabled = True
                    ApplyButton.Enabled = True
                    CancelButton.Enabled = True
                End If
            Else
                MsgBox("El formato del mail no es el adecuado")
            End If
        End If

    End Sub

    Private Sub EditmailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditmailButton.Click
        ' Edits the first selected row; a row must be selected before the dialog is opened,
        ' because selecc(0) is read without a count check.
        email.ShowDialog()
        If NType = "" Or Nmail = "" Then
            MsgBox("faltan datos")
        Else
            If MailClass.EmailAddressCheck(Nmail) = True Then
                ' Here proxyAddresses is read as one string, and the new value is tested with a
                ' substring search rather than matching whole entries.
                Dim proxyAddresses As String = groupClass.GetGroupProperty(Grupo, "proxyAddresses")
                If proxyAddresses.Contains(NType & Nmail) = True Then
                    MsgBox("El email ya pertenece al usuario")
                Else
                    Dim selecc As System.Windows.Forms.ListView.SelectedListViewItemCollection = emailListView.SelectedItems
                    ' Only the address text is replaced; the row's colour, and so its primary
                    ' marking, stays as it was.
                    selecc(0).Text = Nmail
                    emailListView.Refresh()
                    emaillistchange = True
                    AcceptButton.Enabled = True
                    ApplyButton.Enabled = True
                    CancelButton.Enabled = True
                End If
            Else
                MsgBox("El formato del mail no es el adecuado")
            End If
        End If

    End Sub

    Private Sub RemovemailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovemailButton.Click
        Dim selecc As System.Windows.Forms.ListView.SelectedListViewItemCollection = emailListView.SelectedItems
        If selecc.Count > 0 Then
            For Each itemp As ListViewItem In selecc
                ' The primary address is recognised only by its MediumTurquoise text colour, so
                ' that row is skipped with a message while the other selected rows are removed.
                If itemp.ForeColor = Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar la dirección de correo primaria")
                Else
                    itemp.Remove()
                End If
            Next
            ' The flags are set even when the only selected row was the primary, so the buttons
            ' become enabled with no row removed.
            emaillistchange = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún email para su eliminación")
        End If
    End Sub

    Private Sub OPrimarymailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPrimarymailButton.Click
        If emailListView.SelectedItems.Count <> 0 Then
            ' Marks the first selected row as primary by colour; with several rows selected, only
            ' the first counts.
            emailListView.SelectedItems(0).ForeColor = Color.MediumTurquoise
            Dim nprimaria As String = emailListView.SelectedItems(0).SubItems(0).Text
            Dim x As Integer
            For x = 0 To emailListView.Items.Count - 1 Step 1
                If emailListView.Items(x).SubItems(0).Text <> nprimaria Then
                    emailListView.Items(x).ForeColor = Color.Black
                End If
            Next
            emaillistchange = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub DireccionesDeCorreoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DireccionesDeCorreoToolStripMenuItem.Click
        ' The e-mail address page opens only when tieneMAilbox is True, like the other Exchange
        ' pages.
        If tieneMAilbox = True Then
            GeneralPanel.Visible = False
            EchMailPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = True
            ExchAdvFeaturesPanel.Visible = False
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End If
    End Sub

    Private Sub OpcionesAvanzadasToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpcionesAvanzadasToolStripMenuItem.Click
        ' Same mailbox condition for the advanced Exchange page.
        If tieneMAilbox = True Then
            GeneralPanel.Visible = False
            ExchAdvFeaturesPanel.Dock = DockStyle.Fill
            MembersPanel.Visible = False
            MemberOfPanel.Visible = False
            ExchGeneralPanel.Visible = False
            EchMailPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = True
            ManagedByPanel.Visible = False
            ObjectPanel.Visible = False
            SecurityPanel.Visible = False
        End If
    End Sub


    ' -----------------------------------------------------------------------------------------------------------
    '  Managed by
    ' -----------------------------------------------------------------------------------------------------------

    Private Sub changeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles changeButton.Click
        ' The picker is limited to "user", and the chosen user becomes the manager.
        Añadir.Solo("user")
        Añadir.ShowDialog()
        If Objeto = "" Then
            MsgBox("No se ha seleccionado ningún usuario para establecerlo como administrador del grupo")
        Else
            ' The text box holds the user's distinguished name, not the picked name; the
            ' properties button later turns it back into a logon name.
            ManagerTextBox.Text = UserClass.GetUserProperty(Objeto, "distinguishedName")
            ' Enables the manager actions that ClearButton disables, so they work again after a
            ' clear.
            changeButton.Enabled = True
            PropertiesButton.Enabled = True
            ClearButton.Enabled = True
            ChangelistCheckBox.Enabled = True
            managedbychanged = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If

    End Sub

    Private Sub PropertiesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesButton.Click
        If ManagerTextBox.Text <> "" Then
            ' Converts the distinguished name in the text box to the logon name that
            ' UserProperties.LoadUser expects.
            Dim miname As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
            ' The wait cursor is set before the visibility check and restored after both branches,
            ' so it never stays on after the refusal message.
            Cursor = Cursors.WaitCursor
            ' UserProperties is one shared form instance, so while it is visible a second user
            ' cannot be loaded into it; the user is asked to close it first.
            If UserProperties.Visible = False Then
                UserProperties.LoadUser(miname)
                UserProperties.Show()
            Else
                MsgBox("Solo puede haber una ventana de propiedades de usuario abierta")
            End If
            Cursor = Cursors.Default
        Else
            MsgBox("No hay un administrador del que obtener sus propiedades")
        End If
    End Sub

    Private Sub ClearButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearButton.Click
        If ManagerTextBox.Text <> "" Then
            ' Clearing the text box is how "no manager" is represented; managedbychanged is still
            ' set so the removal counts as a change.
            ManagerTextBox.Text = ""
            ' Properties and the list check box need a manager, so they are disabled; changeButton
            ' stays enabled to pick a new one.
            PropertiesButton.Enabled = False
            ChangelistCheckBox.Enabled = False
            managedbychanged = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        Else
            MsgBox("No hay un administrador que quitar")
        End If
    End Sub

    Private Sub ManagedByToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagedByToolStripButton.Click
        ' Shows the managed-by page by the same hide-all-dock-one pattern; this page is not tied
        ' to the mailbox flag.
        GeneralPanel.Visible = False
        ManagedByPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = True
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Sección del panel Objeto

    Private Sub ObjectToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ObjectToolStripButton.Click
        ' Shows the object page by the same hide-all-dock-one pattern, with no mailbox condition.
        GeneralPanel.Visible = False
        ObjectPanel.Dock = DockStyle.Fill
        MembersPanel.Visible = False
        MemberOfPanel.Visible = False
        ExchGeneralPanel.Visible = False
        EchMailPanel.Visible = False
        ExchAdvFeaturesPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = True
        SecurityPanel.Visible = False
    End Sub


End Class
