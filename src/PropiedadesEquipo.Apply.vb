' Applies the pending edits from a computer account's property dialog to the directory when Apply
' is clicked. It works in a fixed order: name, description, group membership and manager, then
' permission grants for new users, permission edits for existing users, and full permission
' removals. Each section runs only when its change flag is set and clears that flag afterwards, so
' a second click with no new edits writes nothing. A failure shows a message, adds a line to a
' running log text and brings the failing section's panel to the front, while the later sections
' still run. The collected text is written to the application's log folder at the end, and the
' dialog buttons are reset.
Imports System.Management

Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

#Region "Eventos"
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Try

            ' path is the account's distinguished name and is passed to the permission calls
            ' below, while the other calls take Equipo. Both must keep pointing at the same object
            ' after a rename, which is why path is reloaded inside the rename branch.
            Dim path As String = GenericClass.GetDN(Equipo)
            ' consol gathers every change and error as CR-LF separated lines. It is written to the
            ' log only once, after all sections have run, so a run that ends in the outer handler
            ' loses these lines.
            Dim consol As String = "-------Propiedades Grupo-------" & vbCrLf & "Cambios realizados al hacer click en el botón aplicar"
            consol += vbCrLf & "Nombre del equipo:" & Equipo

            ' Every failure branch below sets errorAlguno to True, whichever section it belongs
            ' to.
            Dim errorAlguno As Boolean = False
            ' The wait cursor is restored only on the normal path at the end. The outer error path
            ' ends the program instead.
            Me.Cursor = Cursors.WaitCursor

            'cambios generales
            If Namechanged = True Then
                ' The new name is checked in this order: it must be non-empty, must not be used by
                ' any user, computer or group, and must pass checkRejexCName. Each rejection has
                ' its own message and leaves the directory untouched.
                If Not NameTextBox.Text = "" Then
                    ' Or, unlike OrElse, runs all three lookups even after the first one finds a
                    ' match. A name taken by any kind of object blocks the rename.
                    If Not (UserClass.UserNameExists(NameTextBox.Text) Or GenericClass.ComputerExists(NameTextBox.Text) Or groupClass.GroupExists(NameTextBox.Text)) Then
                        If checkRejexCName(NameTextBox.Text) Then
                            consol += vbCrLf & "nombre:" & NameTextBox.Text
                            Try
                                ' The object rename and the logon name write each have their own
                                ' Try. If the rename fails, the logon name is still attempted, and
                                ' the reverse also holds, so the two can end up out of step.
                                GenericClass.Rename(Equipo, NameTextBox.Text, "computer")
                            Catch ex As Exception
                                MsgBox("Error al asignar el nombre al equipo" & ex.Message)
                                consol += vbCrLf & "Error: al asignar el nombre al equipo" & ex.Message
                                errorAlguno = True
                                ' A failure in the general section docks GeneralPanel to fill the
                                ' form and hides the other five panels, so the user lands on the
                                ' tab that failed. Every section below repeats this pattern with
                                ' its own panel.
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            Dim samCambiado As Boolean = False
                            Try
                                ' The logon name is the typed name with a trailing "$". For
                                ' example, "PC01" becomes sAMAccountName "PC01$".
                                GenericClass.SetComputerProperty(Equipo, "sAMAccountName", NameTextBox.Text & "$")
                                ' samCambiado turns True only when the logon name write returned
                                ' without an exception. It alone decides whether Equipo switches
                                ' to the new name below.
                                samCambiado = True
                            Catch ex As Exception
                                MsgBox("Error al asignar el nombre de Login al equipo" & ex.Message)
                                consol += vbCrLf & "Error: al asignar el nombre de Login al equipo " & ex.Message
                                errorAlguno = True
                                GeneralPanel.Visible = True
                                GeneralPanel.Dock = DockStyle.Fill
                                MemberOfPanel.Visible = False
                                OSPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = False
                            End Try
                            Namechanged = False
                            ' The label shows the typed name even when one or both of the
                            ' directory writes failed.
                            NameLabel.Text = NameTextBox.Text
                            ' From here on Equipo holds the new logon name, with its "$", and the
                            ' later sections look the account up by it. It must be set after the
                            ' two directory writes above, only when the logon name was written,
                            ' and before those sections run.
                            If samCambiado Then Equipo = NameTextBox.Text & "$"
                            ' Renaming changes the distinguished name, so path is read again from
                            ' the object. If the logon name write failed, Equipo still holds the
                            ' old name and the lookup uses that.
                            path = GenericClass.GetComputerProperty(Equipo, "distinguishedName")
                        Else
                            MsgBox("El nombre no tiene el formato adecuado")
                            consol += vbCrLf & "Error: al asignar el nombre al equipo, El nombre no tiene el formato adecuado"
                            errorAlguno = True
                            GeneralPanel.Visible = True
                            GeneralPanel.Dock = DockStyle.Fill
                            MemberOfPanel.Visible = False
                            OSPanel.Visible = False
                            ManagedByPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        End If
                    Else
                        MsgBox("Error al asignar el nombre al equipo, El nombre ya existe en el dominio")
                        consol += vbCrLf & "Error: al asignar el nombre al equipo, El nombre ya existe en el dominio"
                        errorAlguno = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End If

                Else
                    MsgBox("El equipo debe tener algún nombre")
                    consol += vbCrLf & "Error: al asignar el nombre al equipo, El equipo debe tener algún nombre"
                    errorAlguno = True
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    MemberOfPanel.Visible = False
                    OSPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End If
                ' The flag is cleared on every outcome, validation failures included. The same
                ' name is not retried on the next click unless the flag is set again.
                Namechanged = False
            End If
            If descriptionchanged = True Then
                ' Empty text removes the description attribute instead of writing an empty value.
                If Not DescriptionTextBox.Text = "" Then
                    consol += vbCrLf & "descripción:" & DescriptionTextBox.Text
                    Try
                        GenericClass.SetComputerProperty(Equipo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        consol += vbCrLf & "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        errorAlguno = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                        consol += vbCrLf & "Error: al asignar la descripción al grupo " & ex.Message
                        errorAlguno = True
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        ManagedByPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ' ClearProperty has no local Try. A failure here goes to the outer handler,
                    ' which logs it and ends the program.
                    GenericClass.ClearProperty(Equipo, "description")
                End If
                descriptionchanged = False
            End If

            'cambios en member of
            If groupslviewchanged = True Then
                ' Membership is rewritten as a full removal followed by a full re-add from
                ' GroupsListView, not by comparing the two lists.
                consol += vbCrLf & "cambios en los grupos de los que es miembro el grupo"
                Dim n As Integer
                Dim primGroupID As String
                ' The primaryGroupID is read with the refresh variant, and
                ' UserClass.GetPrimaryGroup turns it into a group name. That group is skipped both
                ' when removing and when adding, since primary group membership comes from
                ' primaryGroupID rather than from the group's member list.
                primGroupID = GenericClass.GetComputerPropertyRefresh(Equipo, "primaryGroupID")
                Dim primaryGroupName As String = UserClass.GetPrimaryGroup(primGroupID, Equipo)
                ' These are the groups the account belongs to now. Every one of them except the
                ' primary group is removed below.
                Dim gruposPertenece As List(Of String) = GenericClass.GetComputerGroups(Equipo)
                ' The whole removal loop shares one Try. The first failure stops removal from the
                ' remaining groups, but the add loop after it still runs.
                Try
                    If gruposPertenece.Count > 0 Then
                        For n = 0 To gruposPertenece.Count - 1
                            If Not gruposPertenece(n) = primaryGroupName Then
                                groupClass.RemoveMemberOfGroup(Equipo, gruposPertenece(n))
                            End If
                        Next
                    End If
                Catch ex As System.AccessViolationException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    consol += vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    errorAlguno = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As System.FieldAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    consol += vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    errorAlguno = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As System.MemberAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    consol += vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    errorAlguno = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As System.UnauthorizedAccessException
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no tiens permisos para hacerlo" & ex.Message)
                    consol += vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos, no se tenían permisos para hacerlo" & ex.Message
                    errorAlguno = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message)
                    consol += vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    errorAlguno = True
                    MemberOfPanel.Visible = True
                    MemberOfPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = False
                    OSPanel.Visible = False
                    GeneralPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                Dim grupo As String
                Dim ListaUsuarios As New List(Of String)
                Dim m As Integer
                ' Each list row is added in its own Try, so one failing group does not stop the
                ' others. A row whose Text equals the primary group name is skipped.
                For m = 0 To GroupsListView.Items.Count - 1
                    If Not GroupsListView.Items(m).Text = primaryGroupName Then
                        ' For a ListViewItem, SubItems(0) is the item itself, so grupo holds the
                        ' same text as Items(m).Text.
                        grupo = GroupsListView.Items(m).SubItems(0).Text
                        ListaUsuarios = New List(Of String)
                        ' The group's current member list is fetched here only so its Count can be
                        ' passed to the insert call.
                        ListaUsuarios = groupClass.GetGroupMembers(grupo)
                        Try
                            ' GetDN(Equipo) is evaluated after any rename in this click, so the
                            ' new distinguished name is what goes into the group's member
                            ' attribute.
                            groupClass.SetGroupPropertyInsert(grupo, "member", GenericClass.GetDN(Equipo), ListaUsuarios.Count)
                        Catch ex As System.AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            consol += vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(m).SubItems(0).Text & ex.Message
                            errorAlguno = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            consol += vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(m).SubItems(0).Text & ex.Message
                            errorAlguno = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As MemberAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            consol += vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(m).SubItems(0).Text & ex.Message
                            errorAlguno = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al añadir el equipo al grupo " & grupo)
                            consol += vbCrLf & "Error por falta de permisos: al añadir el equipo al grupo " & GroupsListView.Items(m).SubItems(0).Text & ex.Message
                            errorAlguno = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception When grupo = ""
                            MsgBox("Error el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message)
                            consol += vbCrLf & "Error: el Grupo al que se quiere añadir el equipo no pude ser vacío " & ex.Message
                            errorAlguno = True
                            MemberOfPanel.Visible = True
                            MemberOfPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            ObjectPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al añadir el equipo al grupo " & grupo)
                            consol += vbCrLf & "Error: al añadir el equipo al grupo " & GroupsListView.Items(m).SubItems(0).Text & ex.Message
                            errorAlguno = True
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
                ' The flag is cleared even if some removals or additions failed, so the list is
                ' not reapplied until it changes again.
                groupslviewchanged = False
            End If

            'cambios en managed by
            If managerchange = True Then

                ' Non-empty text is stored in managedBy exactly as typed. Empty text removes the
                ' attribute instead.
                If Not ManagerTextBox.Text = "" Then
                    consol += vbCrLf & "establecer el administrador del equipo:" & ManagerTextBox.Text

                    Try
                        GenericClass.SetComputerProperty(Equipo, "managedBy", ManagerTextBox.Text)
                    Catch ex As Exception When ManagerTextBox.Text = ""
                        MsgBox("Error al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message)
                        consol += vbCrLf & "Error: al asignar el administrador del equipo, el administrador no puede ser vacío " & ex.Message
                        errorAlguno = True
                        ' A manager failure brings ManagedByPanel to the front and hides the other
                        ' panels.
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message)
                        consol += vbCrLf & "Error: al asignar " & ManagerTextBox.Text & " como administrador del equipo " & ex.Message
                        errorAlguno = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    consol += vbCrLf & "eliminar el administrador del equipo:"

                    Try
                        ' This clear has its own Try, unlike the description clear above, so a
                        ' failure here is reported in this section and the later sections still
                        ' run.
                        GenericClass.ClearProperty(Equipo, "managedBy")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el administrador del equipo " & ex.Message)
                        consol += vbCrLf & "Error: al eliminar el administrador del equipo " & ex.Message
                        errorAlguno = True
                        ManagedByPanel.Visible = True
                        ManagedByPanel.Dock = DockStyle.Fill
                        MemberOfPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        ObjectPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
                ' Cleared whatever the outcome, like the other section flags.
                managerchange = False
            End If

            'cambio en los permisos de usuarios y añadir nuevos usuarios con permisos
            Dim usermodif As String = ""
            If usersadd = True Then
                consol += vbCrLf & "Conceder permisos a:"
                ' These are the account names currently on the object's DACL. A list view user
                ' counts as new only when its text equals none of them exactly.
                Dim currentusers As List(Of String) = MailClass.GetDaclNamesNT(Equipo)
                Dim user As String
                Dim igual As Boolean
                Dim n As Integer
                Dim perm As Integer
                For n = 0 To UsersGroupsListView.Items.Count - 1
                    igual = False
                    For perm = 0 To currentusers.Count - 1
                        If currentusers(perm) = UsersGroupsListView.Items(n).Text Then
                            igual = True
                        End If
                    Next
                    If igual = False Then
                        For u = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(u).usuario = UsersGroupsListView.Items(n).Text Then
                                consol += vbCrLf & UsersGroupsListView.Items(n).Text
                                ' Rows 0 to 19 of perms line up with rows 0 to 19 of
                                ' PermisListView, whose first column gives the right name passed
                                ' to MailClass. Both must therefore have at least 20 rows in the
                                ' same order.
                                For per = 0 To 19
                                    ' Allow wins over Deny here. If row 3 has both allow and deny
                                    ' set, only one Allow ACE for row 3's right is added, because
                                    ' of the ElseIf.
                                    If TodosPermisos(u).perms(per).allow = True Then
                                        Try
                                            ' Each ACE add has its own Try, so one failing right
                                            ' does not stop the remaining rows. Failures bring
                                            ' SecurityPanel to the front.
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(n).Text, path, PermisListView.Items(per).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(n).Text & ex.Message)
                                            consol += vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(n).Text & ex.Message
                                            errorAlguno = True
                                            SecurityPanel.Visible = True
                                            SecurityPanel.Dock = DockStyle.Fill
                                            ManagedByPanel.Visible = False
                                            OSPanel.Visible = False
                                            GeneralPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            ObjectPanel.Visible = False
                                        End Try
                                    ElseIf TodosPermisos(u).perms(per).deny = True Then
                                        Try
                                            MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(n).Text, path, PermisListView.Items(per).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(n).Text & ex.Message)
                                            consol += vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(n).Text & ex.Message
                                            errorAlguno = True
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
                                ' This runs after all 20 rows, whether or not any ACE call failed.
                                usermodif = TodosPermisos(u).usuario
                            End If
                        Next
                    End If
                Next
                ' Cleared after every listed user has been checked against the DACL.
                usersadd = False

            End If

            'cambio de permisos
            If permisChange = True Then
                consol += vbCrLf & "Modificar permisos de:"
                Dim currentusers As List(Of String) = MailClass.GetDaclNamesNT(Equipo)
                Dim user As String
                Dim igual As Boolean = False
                Dim existenPermis(1) As Boolean
                Dim g As Integer
                Dim userc As Integer
                For g = 0 To UsersGroupsListView.Items.Count - 1
                    For userc = 0 To currentusers.Count - 1
                        If currentusers(userc) = UsersGroupsListView.Items(g).Text Then
                            igual = True
                        End If
                    Next
                    If igual = True Then
                        For u = 0 To TodosPermisos.Count - 1
                            If Not usermodif = UsersGroupsListView.Items(g).Text Then
                                If TodosPermisos(u).usuario = UsersGroupsListView.Items(g).Text And TodosPermisos(u).modificado = True Then
                                    For per = 0 To 19
                                        ' existenPermis(0) says whether an Allow entry for this
                                        ' right exists for the user, and existenPermis(1) whether
                                        ' a Deny entry does. It is fetched again for each row.
                                        existenPermis = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(g).Text, path, PermisListView.Items(per).SubItems(0).Text)
                                        ' Four independent checks bring the object in line with
                                        ' the stored flags. Allow is added when wanted and
                                        ' missing, and removed when present and unwanted; Deny is
                                        ' handled the same way. For example, with stored allow
                                        ' True and deny False, and an object holding only Deny,
                                        ' existenPermis is (False, True), so an Allow entry is
                                        ' added and the Deny entry is removed.
                                        If TodosPermisos(u).perms(per).allow = True And existenPermis(0) = False Then
                                            consol += vbCrLf & "Añadir permisos a:" & UsersGroupsListView.Items(g).Text
                                            Try
                                                MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(g).Text, path, PermisListView.Items(per).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message)
                                                consol += vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message
                                                errorAlguno = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If
                                        ' This removes an Allow entry that exists on the object
                                        ' but is no longer set in the stored flags.
                                        If TodosPermisos(u).perms(per).allow = False And existenPermis(0) = True Then
                                            consol += vbCrLf & "Quitar permisos a:" & UsersGroupsListView.Items(g).Text
                                            Try
                                                MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(g).Text, path, PermisListView.Items(per).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message)
                                                consol += vbCrLf & "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message
                                                errorAlguno = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If
                                        ' This adds a Deny entry when the flag is set and the
                                        ' object has none. Unlike the grant section, both Allow
                                        ' and Deny can be added for the same right here.
                                        If TodosPermisos(u).perms(per).deny = True And existenPermis(1) = False Then
                                            consol += vbCrLf & "Añadir permisos a:" & UsersGroupsListView.Items(g).Text
                                            Try
                                                MailClass.AddAceToDaclComputerNT(UsersGroupsListView.Items(g).Text, path, PermisListView.Items(per).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message)
                                                consol += vbCrLf & "Error: al asignar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message
                                                errorAlguno = True
                                                SecurityPanel.Visible = True
                                                SecurityPanel.Dock = DockStyle.Fill
                                                ManagedByPanel.Visible = False
                                                OSPanel.Visible = False
                                                GeneralPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ObjectPanel.Visible = False
                                            End Try
                                        End If
                                        ' This removes a Deny entry that exists on the object but
                                        ' is no longer set in the stored flags.
                                        If TodosPermisos(u).perms(per).deny = False And existenPermis(1) = True Then
                                            consol += vbCrLf & "Quitar permisos a:" & UsersGroupsListView.Items(g).Text
                                            Try
                                                MailClass.RemoveAceFromDaclComputerNT(UsersGroupsListView.Items(g).Text, path, PermisListView.Items(per).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message)
                                                consol += vbCrLf & "Error: al quitar permisos para el equipo a " & UsersGroupsListView.Items(g).Text & ex.Message
                                                errorAlguno = True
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
                                    ' After reconciling, the entry is replaced by a copy with
                                    ' modificado False, so the next click does not reconcile it
                                    ' again. perms is assigned from the old entry, not rebuilt.
                                    Dim permi As New Permissions
                                    permi.usuario = TodosPermisos(u).usuario
                                    permi.modificado = False
                                    permi.perms = TodosPermisos(u).perms
                                    ' RemoveAt followed by Add keeps Count unchanged, so the loop
                                    ' bound fixed at the start still fits. The moved entry lands
                                    ' at the end, and if the loop reaches it again it is skipped
                                    ' because modificado is now False.
                                    TodosPermisos.RemoveAt(u)
                                    TodosPermisos.Add(permi)
                                End If
                            End If
                        Next
                    End If
                Next
                ' Cleared once every list view user has been processed.
                permisChange = False
            End If

            'quitar todos los permisos de un usuario
            If usersremove = True Then
                ' Every user in UsersToRemove who still appears on the DACL loses all their ACEs
                ' on the object, and their stored entry is dropped.
                consol += vbCrLf & "Quitar todos los permisos a:"
                Dim currentusers As List(Of String) = MailClass.GetDaclNamesNT(Equipo)
                Dim index As Integer = -1
                Dim user As String
                Dim igual As Boolean
                Dim n As Integer
                Dim perm As Integer
                For n = 0 To UsersToRemove.Count - 1
                    igual = False
                    For perm = 0 To currentusers.Count - 1
                        ' Contains is a substring test. A DACL name such as "DOM\ventas" therefore
                        ' matches an entry "ventas" in UsersToRemove.
                        If currentusers(perm).Contains(UsersToRemove(n)) Then
                            igual = True
                        End If
                    Next
                    If igual = True Then
                        For u = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(u).usuario = UsersToRemove(n) Then
                                index = u
                            End If
                        Next
                        consol += vbCrLf & UsersToRemove(n)
                        Try
                            ' RemoveAces is given the lookup name Equipo, whereas the ACE add and
                            ' remove calls above are given path.
                            MailClass.RemoveAces(UsersToRemove(n), Equipo)
                        Catch ex As Exception
                            MsgBox("Error al quitar todos los permisos para el equipo a " & UsersToRemove(n) & ex.Message)
                            consol += vbCrLf & "Error: al quitar todos los permisos para el equipo a " & UsersToRemove(n) & ex.Message
                            errorAlguno = True
                            SecurityPanel.Visible = True
                            SecurityPanel.Dock = DockStyle.Fill
                            ManagedByPanel.Visible = False
                            OSPanel.Visible = False
                            GeneralPanel.Visible = False
                            MemberOfPanel.Visible = False
                            ObjectPanel.Visible = False
                        End Try
                        ' The stored entry is dropped after the directory call, whether or not
                        ' that call succeeded, so the form stops showing those permissions.
                        If index >= 0 Then TodosPermisos.RemoveAt(index)
                    End If
                Next
                ' Emptying the list and clearing the flag keeps these names from being processed
                ' on the next click.
                UsersToRemove.Clear()
                usersremove = False
            End If

            Me.Cursor = Cursors.Default

            ' consol is written to the Log folder under the executable's directory. Only this
            ' normal path writes the collected lines.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", consol, False, MessageBoxIcon.Asterisk)
            ' After an apply that reaches this point, Accept and Cancel are enabled and Apply is
            ' disabled until another edit enables it.
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = False
            Arbol.PropertiesClosed()
        Catch ex As Exception
            ' Only the exception message is logged. End then stops the whole program at once,
            ' without running the remaining sections, restoring the cursor or writing the lines in
            ' consol.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub

#End Region


End Class
