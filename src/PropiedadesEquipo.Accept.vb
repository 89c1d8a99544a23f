'Ordenar ListView

Imports System.DirectoryServices

Imports System.Security

Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the edits made on the computer properties form to the directory object named by
    ''' Equipo when Accept is clicked. Each block runs only when its change flag is set, in a fixed
    ''' order: name, description, groups, manager, granted users, changed permissions, removed
    ''' users. The rename runs first because it replaces Equipo and ComputerDN, which every later
    ''' block uses to find the object. A failure is shown in a message box, added to msg, marks
    ''' resulterror and brings the matching panel forward, and the remaining steps still run. At the
    ''' end msg is logged and the form closes only if no step failed; an exception that escapes the
    ''' blocks is logged and ends the application.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Dim r As Integer = -1
        Try
            ' The DN is read under the name held before any rename. If the name changes, the DN is
            ' read again after the rename so that the permission blocks target the renamed object.
            Dim ComputerDN As String = GenericClass.GetDN(Equipo)
            ' msg collects a text record of every change tried and every error met. It is written
            ' to the log once, at the end, whether or not anything failed.
            Dim msg As String = "-------Propiedades Grupo-------" & vbNewLine & "Cambios realizados al hacer click en el botón aceptar"
            msg += vbNewLine & "Nombre del equipo:" & Equipo
            ' Every failure handler sets resulterror, and its value decides at the end whether the
            ' form closes. A single failed step keeps the form open.
            Dim resulterror As Boolean = False

            ' The wait cursor stays until just before the form decides whether to close. It is
            ' reset only on the normal path, because the outer handler ends the application.
            Me.Cursor = Cursors.WaitCursor

            'Compruebaun cambio del nombre
            If Namechanged = True Then

                'comprueba que el campo nombre del equipo no esté vacío
                If NameTextBox.Text <> "" Then

                    'comprueba que no exista el nombre
                    If Not (UserClass.UserNameExists(NameTextBox.Text) Or GenericClass.ComputerExists(NameTextBox.Text) Or groupClass.GroupExists(NameTextBox.Text)) Then
                        ' checkRejexCName decides whether the new name has an acceptable format.
                        ' Only a name unused as a user, computer or group name reaches this test;
                        ' all three lookups run, since Or does not short-circuit. A name that
                        ' fails here is recorded as an error and nothing is written to the
                        ' directory.
                        If checkRejexCName(NameTextBox.Text) Then

                            'Si todos los campos son válidos
                            msg += vbNewLine & "nombre:" & NameTextBox.Text

                            ' The rename and the login name update are tried separately. A failure
                            ' in one still lets the other run, and each failure is logged on its
                            ' own line.
                            Try
                                GenericClass.Rename(Equipo, NameTextBox.Text, "computer")
                            Catch ex As Exception
                                ' Every handler in this method follows the same pattern: show the
                                ' error, append it to msg, set resulterror, and make the panel
                                ' holding the failing field fill the form with all other panels
                                ' hidden. Here that is the General panel. When several steps fail,
                                ' the panel from the last failure is the one left showing.
                                MsgBox("Error al asignar el nombre al equipo" & ex.Message)
                                msg &= vbCrLf & "Error: al asignar el nombre al equipo" & ex.Message
                                resulterror = True
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try

                            ' samCambiado records whether the login name write succeeded. Equipo
                            ' switches to the new name only in that case, because later lookups go
                            ' by the login name.
                            Dim samCambiado As Boolean = False
                            Try
                                ' The login name is the new name with "$" appended, so "PC01" is
                                ' stored as "PC01$".
                                GenericClass.SetComputerProperty(Equipo, "sAMAccountName", NameTextBox.Text & "$")
                                samCambiado = True
                            Catch ex As Exception
                                MsgBox("Error al asignar el nombre de Login al equipo" & ex.Message)
                                msg &= vbCrLf & "Error: al asignar el nombre de Login al equipo " & ex.Message
                                resulterror = True
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try

                            ' The flag and the label are updated once both writes have been
                            ' attempted, even if one of them failed.
                            Namechanged = False
                            NameLabel.Text = NameTextBox.Text
                            ' Later steps address the account by its new sAMAccountName, so
                            ' Equipo takes the new name plus "$" once it was written. Renaming to
                            ' "PC01" gives "PC01$". The DN is read again because the rename
                            ' changes it, and the permission calls below use ComputerDN.
                            If samCambiado Then Equipo = NameTextBox.Text & "$"
                            ' If the login name write failed, Equipo still holds the old login
                            ' name, so the DN is looked up under that old name.
                            ComputerDN = GenericClass.GetComputerProperty(Equipo, "distinguishedName")
                        Else
                            'Alguno de los valores introducidos no tiene el patrón adecuado
                            MsgBox("El nombre no tiene el formato adecuado")
                            ' Only the format failed, so nothing was written to the directory and
                            ' the old name and DN stay in use.
                            msg &= vbCrLf & "Error: al asignar el nombre al equipo, El nombre no tiene el formato adecuado"
                            resulterror = True
                            GeneralPanel.Visible = True
                            GeneralPanel.Dock = DockStyle.Fill
                            MemberOfPanel.Visible = False
                            OSPanel.Visible = False
                            ManagedByPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End If
                    Else
                        ' The name is refused when a user, computer or group with that name
                        ' already exists. No directory write is attempted.
                        MsgBox("Error al asignar el nombre al equipo, El nombre ya existe en el dominio")
                        msg &= vbCrLf & "Error: al asignar el nombre al equipo, El nombre ya existe en el dominio"
                        resulterror = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End If
                Else
                    ' An empty name is refused before any existence lookup or directory write.
                    MsgBox("El equipo debe tener algún nombre")
                    msg &= vbCrLf & "Error: al asignar el nombre al equipo, El equipo debe tener algún nombre"
                    resulterror = True

                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    MemberOfPanel.Visible = False
                    OSPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False

                End If


                ' The flag is cleared whatever the outcome. The next click on Accept skips the
                ' name block unless the flag is set again.
                Namechanged = False
            End If

            If descriptionchanged = True Then
                ' A non-empty description is written as typed. An empty one clears the attribute
                ' instead of storing an empty string.
                If DescriptionTextBox.Text <> "" Then
                    msg &= vbCrLf & "descripción:" & DescriptionTextBox.Text
                    Try
                        ' Equipo here already reflects a successful rename, so the description
                        ' lands on the renamed object.
                        GenericClass.SetComputerProperty(Equipo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        msg &= vbCrLf & "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        resulterror = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                        msg &= vbCrLf & "Error: al asignar la descripción al grupo " & ex.Message
                        resulterror = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ' ClearProperty has no inner Try. An exception here goes to the outer handler,
                    ' which logs it and ends the application without running the later blocks.
                    GenericClass.ClearProperty(Equipo, "description")
                End If
            End If

            ' Membership is rebuilt rather than compared. The computer is first taken out of every
            ' group it belongs to, then added to each group listed in GroupsListView.
            If groupslviewchanged = True Then
                msg = msg + vbNewLine + "cambios en los grupos de los que es miembro el grupo"
                'Quitamos al Equipo de todos los grupos de los que es miembro, menos con el que tiene grupo principal
                Dim primarygroup As String = GenericClass.GetComputerPropertyRefresh(Equipo, "primaryGroupID")
                Dim primarygroupName As String = UserClass.GetPrimaryGroup(primarygroup, Equipo)
                Dim groups As List(Of String)
                ' The current groups are read under Equipo as it stands after the name block.
                groups = GenericClass.GetComputerGroups(Equipo)
                Dim x As Integer
                Dim c As Integer
                ' All removals share one Try, so the first failing removal stops the remaining
                ' ones, while the adding loop below still runs. The four access-related handlers
                ' and the general one differ only in message text.
                Try
                    If groups.Count > 0 Then
                        For x = 0 To groups.Count - 1 'Por cada grupo del listview quita el equipo de los grupos de los que es miembro
                            If groups(x) <> primarygroupName Then        'Comprueba que el nuevo grupo no sea el que actualmente está como grupo principal, si es así empieza una nueva iteración
                                ' Groups are compared with the primary group name by plain string
                                ' equality, so a name written differently is still removed.
                                groupClass.RemoveMemberOfGroup(Equipo, groups(x))
                            End If
                        Next
                    End If
                Catch ex As AccessViolationException
                    ' The MemberOf panel is brought forward, since that is where the group list is
                    ' edited.
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    msg &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    resulterror = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As FieldAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    msg &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    resulterror = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As MemberAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    msg &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    resulterror = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As UnauthorizedAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    msg &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    resulterror = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message)
                    msg &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    resulterror = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                'Añadir los nuevos grupos del Listview
                For c = 0 To GroupsListView.Items.Count - 1
                    ' Comparing with primarygroupName skips the primary group. For a ListViewItem,
                    ' SubItems(0).Text is the item's own Text, so group holds the same value that
                    ' was compared.
                    If GroupsListView.Items(c).Text <> primarygroupName Then   'Comprueba que el nuevo grupo no sea el que actualmente está como grupo principal, si es así empieza una nueva iteración
                        'Inserta los miembros en el grupo
                        Dim group As String = GroupsListView.Items(c).SubItems(0).Text
                        'obtiene los miembros del grupo
                        Dim arraygroupmembers As New List(Of String)
                        ' The group's current member list is fetched here only so that its count
                        ' can be passed, as text, to the insert call.
                        arraygroupmembers = groupClass.GetGroupMembers(group)

                        Try
                            ' GetDN is called again for each group, so the insert uses the DN of
                            ' the object under its current name. Each group has its own Try, so
                            ' one failing group does not stop the others.
                            groupClass.SetGroupPropertyInsert(group, "member", GenericClass.GetDN(Equipo), CStr(arraygroupmembers.Count))
                        Catch ex As AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            msg &= vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(c).SubItems(0).Text & ex.Message
                            resulterror = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            msg &= vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(c).SubItems(0).Text & ex.Message
                            resulterror = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As MemberAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            msg &= vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(c).SubItems(0).Text & ex.Message
                            resulterror = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & group)
                            msg &= vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(c).SubItems(0).Text & ex.Message
                            resulterror = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception When group = ""
                            ' This filtered handler catches any exception when the listed group
                            ' name is empty and gives a specific message. Any other exception
                            ' falls through to the general handler below.
                            MsgBox("Error el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message)
                            msg &= vbCrLf & "Error: el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message
                            resulterror = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al añadir el equipo al grupo " & group)
                            msg &= vbCrLf & "Error: al añadir el equipo al grupo " & GroupsListView.Items(c).SubItems(0).Text & ex.Message
                            resulterror = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try

                    End If
                Next

                ' The flag is cleared even if removals or additions failed, so a repeated click
                ' does not rebuild the membership again unless the list is changed.
                groupslviewchanged = False
            End If

            If managerchange = True Then
                ' A non-empty text is written to managedBy exactly as typed. An empty text clears
                ' the attribute instead.
                If ManagerTextBox.Text <> "" Then
                    msg = msg + vbNewLine + "establecer el administrador del equipo:" + ManagerTextBox.Text
                    Try
                        GenericClass.SetComputerProperty(Equipo, "managedBy", ManagerTextBox.Text)
                    Catch ex As Exception When ManagerTextBox.Text = ""
                        MsgBox("Error al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message)
                        msg &= vbCrLf & "Error: al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message
                        resulterror = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message)
                        msg &= vbCrLf & "Error: al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message
                        resulterror = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ' This clear has its own handler, unlike the description clear above, so a
                    ' failure here is reported and processing continues.
                    msg = msg + vbNewLine + "eliminar el administrador del equipo:"
                    Try
                        GenericClass.ClearProperty(Equipo, "managedBy")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el administrador del equipo " & ex.Message)
                        msg &= vbCrLf & "Error: al eliminar el administrador del equipo " & ex.Message
                        resulterror = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
            End If

            ' usermodif keeps the last user whose ACEs were written by the granting block. The
            ' modify block skips that user, so freshly added ACEs are not compared again right
            ' away.
            Dim usermodif As String = ""
            ' Granting covers users shown in UsersGroupsListView that have no entry yet in the
            ' computer's DACL.
            If usersadd = True Then

                msg = msg + vbNewLine + "Conceder permisos a:"

                ' The DACL names are read once, before the loop. ACEs added inside the loop do not
                ' change this list.
                Dim equipousers As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)
                For j = 0 To UsersGroupsListView.Items.Count - 1
                    Dim yaEnDacl As Boolean = False
                    ' Plain string equality decides whether the user already has an entry. A user
                    ' found here is left to the modify block.
                    For k = 0 To equipousers.Count - 1
                        If equipousers(k) = UsersGroupsListView.Items(j).Text Then
                            yaEnDacl = True
                        End If
                    Next
                    If yaEnDacl = False Then


                        For x = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(x).usuario = UsersGroupsListView.Items(j).Text Then
                                msg = msg + vbNewLine + UsersGroupsListView.Items(j).Text
                                ' Indexes 0 to 19 cover twenty rights. Position i in perms matches
                                ' item i in PermisListView, whose first column holds the right's
                                ' name passed to the ACE call, so PermisListView must hold at
                                ' least twenty items.
                                For i = 0 To 19
                                    ' Allow is checked first and deny only in the ElseIf, so a
                                    ' right marked both allow and deny gets only an Allow ACE. For
                                    ' example, perms(3) with allow True and deny True writes one
                                    ' "Allow" ACE for the fourth right.
                                    If TodosPermisos(x).perms(i).allow = True Then

                                        Try
                                            ' ACEs are written against ComputerDN, which was
                                            ' refreshed after any rename. Each right has its own
                                            ' Try, so one failure does not stop the others.
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                            msg &= vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                            resulterror = True
                                            SecurityPanel.Visible = True
                                            SecurityPanel.Dock = DockStyle.Fill
                                            ManagedByPanel.Visible = False
                                            OSPanel.Visible = False
                                            GeneralPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            ObjectPanel.Visible = False
                                        End Try
                                    ElseIf TodosPermisos(x).perms(i).deny = True Then

                                        Try
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                            msg &= vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                            resulterror = True
                                            SecurityPanel.Visible = True
                                            SecurityPanel.Dock = DockStyle.Fill
                                            ManagedByPanel.Visible = False
                                            OSPanel.Visible = False
                                            GeneralPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            ObjectPanel.Visible = False
                                        End Try
                                    End If

                                Next
                                ' Recorded after all twenty rights of this entry were attempted,
                                ' whether or not any call failed.
                                usermodif = TodosPermisos(x).usuario

                            End If

                        Next

                    End If

                Next
            End If

            'permisos
            If permisChange = True Then

                'Permisos
                msg = msg + vbNewLine + "Modificar permisos de:"
                ' The DACL is read again after the granting block, so names granted above now
                ' count as present. usermodif keeps only the last of those users out of the
                ' comparison.
                Dim equipousers As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)
                Dim yaEnDacl As Boolean = False
                ' permisos is replaced on each call by the array that GetAcePermissionComputerNT
                ' returns. Index 0 is read as the current Allow state and index 1 as the current
                ' Deny state.
                Dim permisos(1) As Boolean
                'Quitar permisos al Grupo
                For j = 0 To UsersGroupsListView.Items.Count - 1
                    'Verificaqeu el usuario ya tenga alguna ACE en el servidor
                    For k = 0 To equipousers.Count - 1
                        ' A match sets the flag to True, and from then on the flag gates the
                        ' comparison below.
                        If equipousers(k) = UsersGroupsListView.Items(j).Text Then
                            yaEnDacl = True
                        End If
                    Next

                    'el equipo tiene ace en el servidor, por tanto acocede al if
                    If yaEnDacl = True Then
                        'Busca las tablas de permisos del usuario
                        For x = 0 To TodosPermisos.Count - 1
                            'Comprueba que el nombre del usuario no sea el administrador 
                            If usermodif <> UsersGroupsListView.Items(j).Text Then
                                'Encuentra la tabla de permisos del usuario
                                If TodosPermisos(x).usuario = UsersGroupsListView.Items(j).Text And TodosPermisos(x).modificado = True Then
                                    ' Only entries with modificado set reach this loop, so
                                    ' unchanged users cost no directory reads. For each of the
                                    ' twenty rights, the desired state in perms is compared with
                                    ' the state read from the directory, and only differences are
                                    ' written; allow and deny are handled independently. For
                                    ' example, allow False with permisos(0) True removes the Allow
                                    ' ACE, and deny True with permisos(1) False adds a deny ACE.
                                    For i = 0 To 19
                                        'Comprueba los permisos del usuario en el servidor
                                        permisos = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text)
                                        'si tiene que tener permisos Allow en el servidor, pero no los tiene
                                        If TodosPermisos(x).perms(i).allow = True AndAlso permisos(0) = False Then
                                            ' Every difference adds its own line to msg, so one
                                            ' user can appear several times in the log.
                                            msg = msg + vbNewLine + "Añadir permisos a:" + UsersGroupsListView.Items(j).Text
                                            Try
                                                MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                msg &= vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                resulterror = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If
                                        'Si no tiene que tener permisos Allow en el servidor, pero sí que los tiene
                                        If TodosPermisos(x).perms(i).allow = False AndAlso permisos(0) = True Then
                                            msg = msg + vbNewLine + "Quitar permisos a:" + UsersGroupsListView.Items(j).Text
                                            Try
                                                ' The removal passes the same right name and "Allow"
                                                ' type that the add call uses, so it targets the ACE
                                                ' that an add would create.
                                                MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                msg &= vbCrLf & "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                resulterror = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If
                                        'Si tiene que tener permisos Deny en el servidor, pero no los tiene
                                        If TodosPermisos(x).perms(i).deny = True AndAlso permisos(1) = False Then
                                            msg = msg + vbNewLine + "Añadir permisos a:" + UsersGroupsListView.Items(j).Text
                                            Try
                                                ' The deny case mirrors the allow case, using the
                                                ' lower-case "deny" type string as the granting
                                                ' block does.
                                                MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                msg &= vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                resulterror = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If
                                        'Si no tiene que tener permisos Deny en el servidor, pero sí que los tiene
                                        If TodosPermisos(x).perms(i).deny = False AndAlso permisos(1) = True Then
                                            msg = msg + vbNewLine + "Quitar permisos a:" + UsersGroupsListView.Items(j).Text
                                            Try
                                                MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(j).Text, ComputerDN, PermisListView.Items(i).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                msg &= vbCrLf & "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                resulterror = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If


                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            'permisos
            If usersremove = True Then
                ' Removal covers the names collected in UsersToRemove, independent of what
                ' UsersGroupsListView currently shows.
                msg = msg + vbNewLine + "Quitar todos los permisos a:"
                ' The DACL names are read once and are not refreshed as ACEs are removed.
                Dim ListPermisos As IList(Of String) = MailClass.GetDaclNamesNT(Equipo)
                For j = 0 To UsersToRemove.Count - 1
                    Dim yaEnDacl As Boolean = False
                    For k = 0 To ListPermisos.Count - 1
                        ' Contains is a substring test, unlike the equality used in the granting
                        ' and modifying blocks. A DACL name that merely includes the text of
                        ' UsersToRemove(j) therefore counts as a match.
                        If ListPermisos(k).Contains(UsersToRemove(j)) Then
                            yaEnDacl = True
                        End If
                    Next
                    If yaEnDacl = True Then
                        Dim x As Integer
                        ' If several entries share the user name, r ends on the last one, since
                        ' the loop does not stop at the first match.
                        For x = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(x).usuario = UsersToRemove(j) Then
                                r = x
                            End If
                        Next
                        msg = msg + vbNewLine + UsersToRemove(j)
                        Try
                            ' RemoveAces receives Equipo, not ComputerDN, and removes the user's
                            ' ACEs in a single call.
                            MailClass.RemoveAces(UsersToRemove(j), Equipo)
                        Catch ex As Exception
                            MsgBox("Error al quitar todos los permisos para el equipo a " & UsersToRemove(j) & ex.Message)
                            msg &= vbCrLf & "Error: al quitar todos los permisos para el equipo a " & UsersToRemove(j) & ex.Message
                            resulterror = True
                            SecurityPanel.Visible = True
                            SecurityPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            MemberOfPanel.Visible = False
                            ObjectPanel.Visible = False
                        End Try
                        If r >= 0 Then TodosPermisos.RemoveAt(r)
                    End If
                Next
            End If

            ' The record goes to the Log path under the application folder every time the blocks
            ' finish, including runs where some steps failed.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", msg, False, MessageBoxIcon.Information)
            Me.Cursor = Cursors.Default
            ' On failure the form stays open on the panel of the last error. Blocks whose flags
            ' were cleared above, such as the name and groups blocks, do not run again on the next
            ' click.
            If resulterror = False Then
                Me.Close()
            End If
        Catch ex As Exception

            ' Any exception not caught by an inner handler lands here. Its message is logged, and
            ' the End statement that follows stops the whole application at once, without
            ' restoring the cursor or closing the form normally.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

End Class
