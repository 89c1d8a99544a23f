Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies the edited properties of the group when the user confirms. Each section runs only
    ''' when its change flag is set, in this order: name, description and mail, members,
    ''' memberships, mail attributes, sender restrictions, address list, advanced mail options,
    ''' manager, access rights. A failure in one step does not stop later steps. It is shown in a
    ''' message box, added to the log text and marks the apply as failed.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        ' Every step up to the log write runs inside this one Try. Each inner Try reports its own
        ' failure and lets the next step run. An exception raised outside those inner blocks jumps
        ' straight to the final Catch, so every section after the failing line is skipped for that
        ' click. For example, a failed lookup in the memberships section leaves the mail, manager
        ' and security sections unapplied, even though they were edited.
        Try

            ' texto is a plain String that grows by concatenation. Each appended entry begins with
            ' vbNewLine, so each change or error becomes its own line in the log, in the order the
            ' steps ran. Errors therefore sit directly after the change line they belong to.
            Dim texto As String
            ' texto collects one line per change and per error and is written to the Log file near
            ' the end.
            texto = "-------Propiedades Grupo-------" & vbNewLine & "Cambios realizados al hacer click en el botón aceptar"
            ' dn is read before any rename. The distinguished name contains the group's cn, so it
            ' is read again after renaming. The security section at the end addresses the group's
            ' ACEs through dn, not through Grupo.
            Dim dn As String = GenericClass.GetDN(Grupo)
            ' This line logs the name the form opened with. A rename later in this click adds its
            ' own line with the new name, so a renamed group appears under both names in the same
            ' log entry.
            texto = texto & vbNewLine & "Nombre del grupo:" & Grupo
            ' error1 only ever goes from False to True. At the end it decides whether the form
            ' closes.
            Dim error1 As Boolean = False 'Comprobar si se ha producido un error en toda la ejecución del apply
            ' The default cursor is restored only inside the last primera check, before the log
            ' write.
            Me.Cursor = Cursors.WaitCursor
            ' The rename checks run in a fixed order: empty name, then a clash with an existing
            ' group, user or computer, then the format check. Only the first check that fails is
            ' reported, and none of these failure paths writes to the directory. After any of
            ' them, the description section and the later sections still run in the same click.
            If generalchange = True Then
                'estamos intentado cambiar el nombre el grupo
                If NameTextBox.Text = "" Then
                    ' MsgBox is modal, so each reported failure halts the click until the message
                    ' is dismissed. With several failures the user sees one box after another
                    ' before anything is logged or the form closes.
                    MsgBox("El grupo debe tener algún nombre")
                    texto = texto & vbNewLine & "Error: al asignar un nuevo nombre al grupo, el dato Nombre debe tener algún valor"
                    ' Raising error1 here, together with the message and the log line, keeps the
                    ' form open at the end. The name can then be corrected and applied again.
                    error1 = True
                    ' Each failure handler shows the panel where the failing value is edited,
                    ' fills the form with it and hides all other panels.
                    GeneralPanel.Visible = True
                    ' Dock is set before the other panels are hidden. All nine panels are set
                    ' explicitly in this block, so the page shown afterwards does not depend on
                    ' which panel was visible before the click.
                    GeneralPanel.Dock = DockStyle.Fill
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                ElseIf groupClass.GroupExists(NameTextBox.Text) Or UserClass.UserNameExists(NameTextBox.Text) Or GenericClass.ComputerExists(NameTextBox.Text) Then
                    MsgBox("El nombre que se le quiere asignar al grupo ya existe en el dominio")
                    texto = texto & vbNewLine & "Error: al asignar un nuevo nombre al grupo, el nombre ya existe en el dominio"
                    error1 = True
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
                Else
                    ' The format check runs only after the name has passed both the empty test and
                    ' the uniqueness test. Its result chooses between the two rename writes and
                    ' the format error further down.
                    Dim name As Boolean = checkRejexUName(NameTextBox.Text)
                    If name Then
                        ' The new name is logged before either write is tried. A failed rename
                        ' still leaves this line in the log, followed by the error line of the
                        ' call that failed.
                        texto = texto & vbNewLine & "nombre:" & NameTextBox.Text
                        ' The cn rename and the sAMAccountName write run independently; a failure
                        ' of one does not skip the other.
                        Try
                            ' Both writes in this block address the group through Grupo, which
                            ' still holds the old name at this point. Grupo changes only further
                            ' down, after the second write has been tried, so the order of these
                            ' two calls and the reassignment must stay as it is.
                            GenericClass.Rename(Grupo, NameTextBox.Text, "group")
                        Catch ex As Exception
                            MsgBox("Error al asignar el cn al grupo " & ex.Message)
                            texto = texto & vbNewLine & "Error: al asignar el cn al grupo " & ex.Message
                            error1 = True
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
                        End Try

                        ' samCambiado records only the outcome of the sAMAccountName write. A
                        ' failed cn rename above does not stop Grupo from switching to the new
                        ' name when this write succeeds.
                        Dim samCambiado As Boolean = False
                        Try
                            ' The login name is set to exactly the text of the name box, the same
                            ' value passed to the cn rename just above.
                            groupClass.SetGroupProperty(Grupo, "sAMAccountName", NameTextBox.Text)
                            samCambiado = True
                        Catch ex As Exception
                            MsgBox("Error al asignar el nombre de Login al grupo " & ex.Message)
                            texto = texto & vbNewLine & "Error: al asignar el nombre de Login al grupo " & ex.Message
                            error1 = True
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
                        End Try
                        ' Grupo is reassigned only when the sAMAccountName write succeeded. Every
                        ' later call in this method finds the group by this value.
                        If samCambiado Then
                            ' From here on, every call in this method finds the group by the new
                            ' name. That includes the memberships, mail, manager and security
                            ' sections. If the write above failed, those sections keep using the
                            ' old name.
                            Grupo = NameTextBox.Text
                            ' The label in the form header follows Grupo, so it changes only when
                            ' the form itself has switched to the new name.
                            NameLabel.Text = NameTextBox.Text
                        End If
                        ' Read again because renaming changes the CN part of the distinguished
                        ' name: CN=Old,OU=X becomes CN=New,OU=X. The ACE calls at the end of this
                        ' method pass dn.
                        dn = groupClass.GetGroupProperty(Grupo, "distinguishedName")
                    Else
                        ' A name rejected by checkRejexUName ends up here. Nothing is renamed, dn
                        ' keeps the value read at the start, and the description section runs next
                        ' as usual.
                        MsgBox("El nombre no tiene el formato adecuado")
                        texto = texto & vbNewLine & "Error: al asignar un nuevo nombre al grupo, el nombre no tiene el formato adecuado"
                        error1 = True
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
                    End If
                End If
            End If
            ' This section runs whenever descriptionchange is set, even after a failed rename. It
            ' addresses the group through whatever value Grupo holds at this point.
            If descriptionchange = True Then
                ' Description and mail both depend on descriptionchange. An empty box clears the
                ' attribute rather than writing an empty value. Those clear calls are outside a
                ' Try, so a failure there reaches the outer Catch.
                If DescriptionTextBox.Text <> "" Then
                    ' The description is logged before the write is tried, so the line appears
                    ' even if the write then fails.
                    texto = texto & vbNewLine & "descripción:" & DescriptionTextBox.Text
                    Try
                        ' The text is written as it stands in the box, with no trimming. A
                        ' description made only of spaces is not empty, so it is written rather
                        ' than cleared.
                        groupClass.SetGroupProperty(Grupo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar la descripción al grupo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar la descripción al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    groupClass.ClearGroupProperty(Grupo, "description")
                End If
                ' The mail address is handled after the description and apart from it. A failed
                ' description write does not stop the mail write, and either value can be cleared
                ' while the other is set.
                If emailTextBox.Text <> "" Then
                    texto = texto & vbNewLine & "mail:" & emailTextBox.Text
                    Try
                        ' As with the description, the address is written exactly as typed. This
                        ' method does no format check on it before the write.
                        groupClass.SetGroupProperty(Grupo, "mail", emailTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar la dirección mail al grupo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar la dirección mail al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    groupClass.ClearGroupProperty(Grupo, "mail")
                End If
            End If

            ' Members are replaced wholesale. The member attribute is emptied, then every entry of
            ' MembersListView is written back. If emptying fails, the inserts still run on top of
            ' the old members.
            If memberchange = True Then
                ' Only a single header line is logged for the member change. The members written
                ' are not listed one by one, although each failure names the distinguished name
                ' involved.
                texto = texto & vbNewLine & "cambios en los miembros del grupo"
                Try
                    ' The removal runs first so that the inserts below rebuild the attribute from
                    ' the list view alone. It is tried once for the whole attribute, not once per
                    ' member.
                    groupClass.SetGroupPropertyRemove(Grupo, "member")
                Catch ex As Exception
                    MsgBox("Error al eliminar los miembros del grupo para introducir los nuevos " & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar los miembros del grupo para introducir los nuevos " & ex.Message
                    error1 = True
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
                End Try
                ' Members are written one by one in list order. For example, three entries in
                ' MembersListView give three GetDN lookups and three inserts at indices 0, 1 and
                ' 2. A failed insert at index 1 does not stop the insert at index 2.
                For i = 0 To MembersListView.Items.Count - 1
                    Dim dnm As String
                    ' The list view holds names; GetDN turns each into the distinguished name that
                    ' the member attribute stores.
                    dnm = GenericClass.GetDN(MembersListView.Items.Item(i).SubItems(0).Text)
                    Try
                        ' Index i keeps the stored order the same as the list view. An empty list
                        ' view leaves the group with no members.
                        groupClass.SetGroupPropertyInsert(Grupo, "member", dnm, i)
                    Catch ex As Exception When dnm = ""
                        MsgBox("Error al introducir un miembro al grupo, no se puede introducir un dato vacio " & ex.Message)
                        texto = texto & vbNewLine & "Error: al introducir un miembro al grupo, no se puede introducir un dato vacio " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al introducir el miembro " & dnm & " al grupo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al introducir el miembro " & dnm & " al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Next
            End If
            ' Memberships are replaced as a whole. First the group is taken out of every group it
            ' belongs to, except its primary group. Then it is added to each group in
            ' GroupsListView. The primary group is kept because that membership comes from
            ' primaryGroupID, not from a member attribute.
            If memberofchange = True Then
                ' As with members, only a header line is logged for this section. The groups left
                ' and joined are not listed one by one, only the failures.
                texto = texto & vbNewLine & "cambios en los grupos de los que es miembro el grupo"
                ' prim is the primary group's name, derived from primaryGroupID, and is the one
                ' group left out of the removal. These lookups sit outside any Try, so a failure
                ' here goes to the outer Catch.
                Dim primaryGroupID As String = groupClass.GetGroupPropertyRefresh(Grupo, "primaryGroupID")
                ' When primaryGroupID is empty, prim is the empty string and GetPrimaryGroup is
                ' not called. The removal loop then keeps a group only if its listed name is
                ' itself empty.
                Dim prim As String = If(primaryGroupID = "", "", UserClass.GetPrimaryGroup(primaryGroupID, Grupo))

                ' The current memberships are read once, before any removal. The loop below
                ' therefore works on a fixed snapshot rather than on a list that shrinks as groups
                ' are left.
                Dim Groups As List(Of String) = groupClass.GetGroupGroups(Grupo)
                ' All removals share one Try. The first failure stops the remaining removals,
                ' while the additions below still run.
                Try
                    If Groups.Count > 0 Then
                        For i = 0 To Groups.Count - 1
                            ' The primary group is recognised by comparing names. prim and the
                            ' entries returned by GetGroupGroups must use the same form of name
                            ' for that group to be kept.
                            If Groups(i) <> prim Then
                                ' Each removal addresses this group through the current value of
                                ' Grupo, so a successful rename earlier in this click is already
                                ' reflected.
                                groupClass.RemoveMemberOfGroup(Grupo, Groups(i))
                            End If
                        Next
                    End If
                Catch ex As AccessViolationException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As FieldAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As MemberAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As UnauthorizedAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                Catch ex As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" & ex.Message
                    error1 = True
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
                End Try
                ' The additions run for every entry in GroupsListView. That includes entries the
                ' removal pass kept or failed to remove, and they run regardless of any earlier
                ' failure in this section.
                For i = 0 To GroupsListView.Items.Count - 1
                    ' The target group is addressed by the name shown in the list view's first
                    ' column. Both GetGroupMembers and SetGroupPropertyInsert receive that name.
                    Dim newgroup As String = GroupsListView.Items(i).SubItems(0).Text
                    Dim members As New List(Of String)
                    ' GetGroupMembers runs outside the Try; a failure there reaches the outer
                    ' Catch and ends the application.
                    members = groupClass.GetGroupMembers(newgroup)
                    Try
                        ' The group's DN is read again for every target group, so a rename earlier
                        ' in this click is reflected. Passing members.Count appends at the end: a
                        ' target group with 3 members gets the new entry at index 3.
                        groupClass.SetGroupPropertyInsert(newgroup, "member", groupClass.GetGroupPropertyRefresh(Grupo, "distinguishedName"), members.Count)
                    Catch ex As System.AccessViolationException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & newgroup & " " & ex.Message)
                        texto = texto & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & newgroup & " " & ex.Message
                        error1 = True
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
                    Catch ex As FieldAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & newgroup & " " & ex.Message)
                        texto = texto & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & newgroup & " " & ex.Message
                        error1 = True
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
                    Catch ex As MemberAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & newgroup & " " & ex.Message)
                        texto = texto & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & newgroup & " " & ex.Message
                        error1 = True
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
                    Catch ex As UnauthorizedAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" & newgroup & " " & ex.Message)
                        texto = texto & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo" & newgroup & " " & ex.Message
                        error1 = True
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
                    Catch ex As Exception When newgroup = ""
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" & ex.Message)
                        texto = texto & vbNewLine & "Error: al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        ' The failing target group is named in the message and the log. The loop
                        ' then moves on to the next entry in GroupsListView.
                        MsgBox("Error al insertar el grupo " & newgroup & "en la lista de grupos de los que es miembro el grupo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al insertar el grupo " & newgroup & "en la lista de grupos de los que es miembro el grupo " & ex.Message
                        error1 = True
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
                    End Try

                Next
                ' Reset right after the section, so a second click does not replace the
                ' memberships again unless they are edited once more.
                memberofchange = False
            End If

            ' This block covers the alias, the display name and the incoming size limit. Each of
            ' the three is applied on its own, so a reported failure in one does not skip the
            ' others. A failure in an unguarded clear still ends the click.
            If exchgeneralatr = True Then
                'nick_mail
                texto = texto & vbNewLine & "nick para mail" & AliasTextBox.Text
                ' An empty box clears mailNickName instead of writing an empty string. The clear
                ' sits outside a Try, so its failure ends the application through the outer Catch.
                If AliasTextBox.Text <> "" Then
                    ' The alias line was added to the log before the emptiness test. Clearing the
                    ' alias therefore logs the label with no value after it.
                    Try
                        ' mailNickName is written exactly as typed, spaces included. Only a
                        ' completely empty box takes the clear path.
                        groupClass.SetGroupProperty(Grupo, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        MsgBox("No se puede asignar nick para el mail vacío " & ex.Message)
                        texto = texto & vbNewLine & "Error: No se puede asignar nick para el mail vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar un nick para el mail " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar un nick para el mail " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    groupClass.ClearGroupProperty(Grupo, "mailNickName")
                End If

                'displayName
                If DisplayNameTextBox.Text <> "" Then
                    ' Unlike the alias, the display name is logged only when it has a value.
                    ' Clearing it leaves no line in the log.
                    texto = texto & vbNewLine & "displayName" & DisplayNameTextBox.Text
                    Try
                        ' The display name is written as typed and apart from the alias. Either
                        ' one can be set while the other is cleared in the same click.
                        groupClass.SetGroupProperty(Grupo, "displayName", DisplayNameTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        MsgBox("No se puede asignar displayName vacío " & ex.Message)
                        texto = texto & vbNewLine & "Error: No se puede asignar displayName vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar displayName " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar displayName " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' A failure in this clear also reaches the outer Catch, so an error here stops
                    ' the size limit and every later section.
                    groupClass.ClearGroupProperty(Grupo, "displayName")
                End If

                'tamaño de mensaje que se puede recibir
                If ReciveDefaultRadioButton.Checked = True Then
                    ' The default option always wins. When ReciveDefaultRadioButton is checked,
                    ' the KB box is ignored, whatever it contains.
                    texto = texto & vbNewLine & "Tamaño del mensaje que se puede recibir por defecto"
                    Try
                        ' -1 is the value this form sends when the default size option is chosen.
                        MailClass.SetReceptionMessageSizeGroup(Grupo, -1)
                    Catch ex As Exception
                        MsgBox("Error al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " & ex.Message
                        error1 = True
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
                    End Try

                Else
                    ' An empty size box keeps the form open. Unlike the other failures, it
                    ' switches no panel and adds nothing to the log text.
                    If ReciveKBTextBox.Text = "" Then
                        ' This branch is reached when the custom size option is chosen but the box
                        ' is empty. No size is written, so whatever limit the directory held
                        ' before stays in place.
                        MsgBox("Falta el tamaño máximo de mensajes de entrada")
                        error1 = True
                    Else
                        ' The size is logged exactly as typed, before the write is tried.
                        texto = texto & vbNewLine & "Tamaño del mensaje que se puede recibir: " & ReciveKBTextBox.Text
                        Try
                            ' The text is passed exactly as typed; this form does no numeric check
                            ' on it.
                            MailClass.SetReceptionMessageSizeGroup(Grupo, ReciveKBTextBox.Text)
                        Catch ex As Exception When ReciveKBTextBox.Text = ""
                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " & ex.Message)
                            texto = texto & vbNewLine & "Error: al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " & ex.Message
                            error1 = True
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
                        Catch ex As Exception
                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir " & ex.Message)
                            texto = texto & vbNewLine & "Error: al establecer el tamaño del mensaje que puede recibir " & ex.Message
                            error1 = True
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
                        End Try

                    End If
                End If
            End If

            ' This block first writes the authentication requirement, then applies one of the
            ' three sender options chosen by the radio buttons: everyone, only from, or everyone
            ' except. Removals listed in elementsToRemove run before the only-from and except-from
            ' additions.
            If exchgeneralres = True Then
                'ajustes de remtetente
                texto = texto & vbNewLine & "Cambios en los destinatarios a los que está permitido enviarles mensajes" & vbNewLine & "y los emisores de los que está permitido recibir mensajes"
                Try
                    ' The check box value is written as it is, so unticking it writes False rather
                    ' than leaving the attribute untouched.
                    MailClass.SetMailRequireAuthToSendToGroup(Grupo, AuthentifiedOnlyCheckBox.Checked)
                Catch ex As Exception
                    MsgBox("Error al establecer que solo se puedan recibir mensajes de destinatarios autenticados " & ex.Message)
                    texto = texto & vbNewLine & "Error: al establecer que solo se puedan recibir mensajes de destinatarios autenticados " & ex.Message
                    error1 = True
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
                End Try

                ' Because of the ElseIf, only one of the two sender lists is cleared on a click.
                ' When authOrig holds values, unauthOrig is not touched here.
                If FromEveryoneRadioButton.Checked = True Then
                    ' With the everyone option, at most one restriction list is cleared, and only
                    ' if it currently has values. The entries shown in UsersListView are not used
                    ' in this branch.
                    texto = texto & vbNewLine & "Permitir el envío a cualquiera y recibir de cualquiera"
                    'eliminar a todos de la lista permItadoDeu
                    If groupClass.GetGroupPropertyObject(Grupo, "authOrig") IsNot Nothing Then
                        Try
                            groupClass.ClearGroupProperty(Grupo, "authOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message)
                            texto = texto & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message
                            error1 = True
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
                        End Try
                    ElseIf groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") IsNot Nothing Then
                        Try
                            groupClass.ClearGroupProperty(Grupo, "unauthOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message)
                            texto = texto & vbNewLine & "Error: al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & ex.Message
                            error1 = True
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
                        End Try
                    End If
                Else
                    ' When ElToRemove is set, every entry of elementsToRemove is removed before
                    ' the additions further down run. The additions therefore work on the lists as
                    ' they stand after removal.
                    If ElToRemove Then
                        texto = texto & vbNewLine & "permitir recepción de y envío a:"
                        ' Each entry is logged by name under the header written above, before its
                        ' removal is tried.
                        For m = 0 To elementsToRemove.Count - 1
                            texto = texto & vbNewLine & elementsToRemove.Item(m)
                            ' Each listed entry is removed from unauthOrig when that attribute
                            ' returns an object, and from authOrig otherwise. The test is repeated
                            ' for every entry.
                            If groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") IsNot Nothing Then
                                Try
                                    ' The removal is addressed by Grupo and by the entry text
                                    ' exactly as stored in elementsToRemove.
                                    MailClass.RemoveOrigUnauthGroup(Grupo, elementsToRemove.Item(m))
                                Catch ex As Exception When elementsToRemove.Item(m) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    texto = texto & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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
                                Catch ex As Exception
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(m) & ex.Message)
                                    texto = texto & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(m) & ex.Message
                                    error1 = True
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
                                End Try
                            Else
                                Try
                                    ' This path removes the entry from authOrig with the same
                                    ' arguments the unauthOrig path uses.
                                    MailClass.RemoveOrigAuthGroup(Grupo, elementsToRemove.Item(m))
                                Catch ex As Exception When elementsToRemove.Item(m) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    texto = texto & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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
                                Catch ex As Exception
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(m) & ex.Message)
                                    texto = texto & vbNewLine & "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & elementsToRemove.Item(m) & ex.Message
                                    error1 = True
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
                                End Try

                            End If
                        Next
                    End If
                    ' This test sits inside the Else of the everyone option and after the removal
                    ' pass, so it runs only when everyone is not chosen.
                    If OnlyFromRadioButton.Checked = True Then
                        texto = texto & vbNewLine & "permitir mensajes solo de:"
                        ' With an empty list the radio buttons switch to "everyone", but only on
                        ' screen. This branch has already been chosen and runs to its end for this
                        ' click.
                        If UsersListView.Items.Count = 0 Then
                            OnlyFromRadioButton.Checked = False
                            FromEveryoneRadioButton.Checked = True
                            ExceptfromRadioButton.Checked = False
                        End If
                        ' The scan goes through every user without stopping at the first match.
                        ' ChangeOrigAuthGroup is then called at most once, and before any user is
                        ' added.
                        Dim boolExists As Boolean = False
                        ' Each listed user is looked up with its own IsInOrigUnauthGroup call. For
                        ' example, with four users of whom only the second is found there,
                        ' boolExists ends True after all four calls have run.
                        For i = 0 To UsersListView.Items.Count - 1
                            If MailClass.IsInOrigUnauthGroup(Grupo, UsersListView.Items.Item(i).Text) Then
                                boolExists = True
                            End If
                        Next
                        If boolExists Then
                            ' This call takes only the group as its argument. It is made once,
                            ' before any user is added to authOrig.
                            MailClass.ChangeOrigAuthGroup(Grupo)
                        End If
                        ' Users that IsInOrigAuthGroup already reports as present are skipped, so
                        ' applying the same list twice adds nobody a second time.
                        For i = 0 To UsersListView.Items.Count - 1
                            'comprobar si el usuario está e ya permitItado si no a wadirlo a ya permitItado
                            If Not MailClass.IsInOrigAuthGroup(Grupo, UsersListView.Items.Item(i).Text) Then
                                Try
                                    ' The user is added by the text shown in UsersListView. Unlike
                                    ' the except-from branch, this branch does not log the user's
                                    ' name; only a failure names the user.
                                    MailClass.AddOrigAuthGroup(Grupo, UsersListView.Items.Item(i).Text)
                                Catch ex As Exception When UsersListView.Items.Item(i).Text = ""
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                    texto = texto & vbNewLine & "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                    error1 = True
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
                                Catch ex As Exception
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(i).Text & ex.Message)
                                    texto = texto & vbNewLine & "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(i).Text & ex.Message
                                    error1 = True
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
                                End Try

                            End If
                        Next
                    Else
                        ' This branch is reached only when neither everyone nor only-from is
                        ' checked. When none of the three options is checked, no sender list is
                        ' written at all.
                        If ExceptfromRadioButton.Checked = True Then
                            ' This is the same fallback as in the only-from branch. With no users
                            ' listed, the header and the checks below still run for this click,
                            ' over empty loops.
                            If UsersListView.Items.Count = 0 Then
                                OnlyFromRadioButton.Checked = False
                                FromEveryoneRadioButton.Checked = True
                                ExceptfromRadioButton.Checked = False
                            End If
                            ' The header is logged after the empty-list check. With an empty list,
                            ' the header is written and no user names follow it.
                            texto = texto & vbNewLine & "permitir recepción de mensajes de cualquiera excepto de:"
                            Dim boolExists As Boolean = False
                            ' Mirror of the check above: looks for listed users that are already
                            ' in authOrig before they are added to unauthOrig.
                            For i = 0 To UsersListView.Items.Count - 1
                                If MailClass.IsInOrigAuthGroup(Grupo, UsersListView.Items.Item(i).Text) Then
                                    boolExists = True
                                End If
                            Next
                            If boolExists Then
                                MailClass.ChangeOrigAuthGroup(Grupo)
                            End If
                            For i = 0 To UsersListView.Items.Count - 1
                                ' Each listed user is logged before the membership test. A user
                                ' already in unauthOrig is therefore logged even though nothing is
                                ' written for that user.
                                texto = texto & vbNewLine & UsersListView.Items.Item(i).Text
                                'comprobar si el usuario está e ya wos si no va añadido a ya bloqueados
                                If Not MailClass.IsInOrigUnauthGroup(Grupo, UsersListView.Items.Item(i).Text) Then
                                    Try
                                        ' The user is added by the text shown in UsersListView,
                                        ' once IsInOrigUnauthGroup has reported the user as
                                        ' absent.
                                        MailClass.AddOrigUnauthGroup(Grupo, UsersListView.Items.Item(i).Text)
                                    Catch ex As Exception When UsersListView.Items.Item(i).Text = ""
                                        MsgBox("Error al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message)
                                        texto = texto & vbNewLine & "Error: al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " & ex.Message
                                        error1 = True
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
                                    Catch ex As Exception
                                        MsgBox("Error al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(i).Text & ex.Message)
                                        texto = texto & vbNewLine & "Error: al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " & UsersListView.Items.Item(i).Text & ex.Message
                                        error1 = True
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
                                    End Try
                                End If
                            Next
                        End If
                    End If
                End If
            End If

            ' The address list is rebuilt in two passes. First come the non-SMTP values kept from
            ' the directory, then the SMTP addresses from emailListView. contp runs across both
            ' passes, so the second pass continues where the first one stopped.
            If emaillistchange = True Then
                texto = texto & vbNewLine & "Cambios en la lista de direcciones de mail exchange"
                ' contp is the insertion index into proxyAddresses. It advances after every
                ' attempt, successful or not. With no non-SMTP addresses written first, three list
                ' items go to indexes 0, 1 and 2.
                Dim contp As Integer = 0
                ' The old values are copied into this list before the attribute is cleared.
                ' Without that copy, the non-SMTP addresses could not be written back after the
                ' clear.
                Dim proxyAddresses As New List(Of Object)
                Dim valoresProxy As Object = groupClass.GetGroupPropertyObject(Grupo, "proxyAddresses")
                ' A multi-valued attribute comes back as Object() and a single value as a String.
                ' Any other result, such as Nothing, leaves the list empty, so only the list view
                ' addresses are written.
                If TypeOf valoresProxy Is Object() Then
                    proxyAddresses.AddRange(CType(valoresProxy, Object()))
                ElseIf TypeOf valoresProxy Is String Then
                    proxyAddresses.Add(valoresProxy)
                End If
                Try
                    ' The attribute is cleared first and rebuilt from the list below. If the clear
                    ' fails, the inserts are added to the values already there.
                    groupClass.ClearGroupProperty(Grupo, "proxyAddresses")
                Catch ex As Exception
                    MsgBox("Error al eliminar las cuentas de correo del grupo para agregar las nuevas " & ex.Message)
                    texto = texto & vbNewLine & "Error: al eliminar las cuentas de correo del grupo para agregar las nuevas " & ex.Message
                    error1 = True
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
                End Try

                ' Only the copied values are walked here. An SMTP address that was in the
                ' directory but is no longer in emailListView is therefore not written back.
                For i = 0 To proxyAddresses.Count - 1
                    ' The prefix is the text before the first colon. A value with no colon yields
                    ' the whole value as partes(0), so it counts as non-SMTP and is kept.
                    Dim partes() As String = proxyAddresses(i).Split(":")

                    ' Only the exact prefixes smtp and SMTP are dropped, because the SMTP
                    ' addresses are written afresh from emailListView below. For example, a value
                    ' starting with x500: is kept and reinserted, while one starting with smtp: is
                    ' discarded. A mixed-case prefix such as Smtp: is kept.
                    If partes(0) <> "smtp" And partes(0) <> "SMTP" Then
                        Try
                            ' Kept values are written back unchanged, prefix included, at
                            ' consecutive positions starting from the current contp.
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", proxyAddresses(i), contp)
                        Catch ex As Exception When proxyAddresses(i) = ""
                            MsgBox("Error, El mail no smtp de la posición " & i & "es un string vacio" & ex.Message)
                            texto = texto & vbNewLine & "Error: El mail no smtp de la posición " & i & "es un string vacio" & ex.Message
                            error1 = True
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
                        Catch ex As Exception
                            MsgBox("Error al insertar el mail no smtp de la posición " & i & ex.Message)
                            texto = texto & vbNewLine & "Error: al insertar el mail no smtp de la posición " & i & ex.Message
                            error1 = True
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
                        End Try

                        contp = contp + 1
                    End If
                Next
                ' The item colour marks the address type. MediumTurquoise is the primary address
                ' and gets the uppercase "SMTP:" prefix. Every other colour gets the lowercase
                ' "smtp:" prefix. Exchange uses the uppercase prefix to tell the primary address
                ' from secondary ones.
                emailListView.Refresh()
                ' Worked example: two non-SMTP values kept above leave contp at 2. A list view
                ' holding a turquoise item and then a black item gets SMTP: for the first at index
                ' 2 and smtp: for the second at index 3.
                For i = 0 To emailListView.Items.Count - 1
                    ' Color equality in .NET compares more than the ARGB value. A colour built
                    ' with Color.FromArgb does not equal the named MediumTurquoise, even with the
                    ' same components. The primary address must therefore be coloured with the
                    ' named colour to be recognised here.
                    If emailListView.Items.Item(i).ForeColor = Color.MediumTurquoise Then
                        Try
                            ' The prefix is added at this point; the list view items hold the bare
                            ' address.
                            groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "SMTP:" & emailListView.Items.Item(i).Text, contp)
                        Catch ex As Exception When emailListView.Items.Item(i).Text = ""
                            MsgBox("Error, El mail smtp primario de la posición " & i & "es un string vacio" & ex.Message)
                            texto = texto & vbNewLine & "Error: El mail smtp primario de la posición " & i & "es un string vacio" & ex.Message
                            error1 = True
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
                        Catch ex As Exception
                            MsgBox("Error al insertar el mail smtp primario de la posición " & i & ex.Message)
                            texto = texto & vbNewLine & "Error: al insertar el mail smtp primario de la posición " & i & ex.Message
                            error1 = True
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
                        End Try
                        contp = contp + 1
                    Else
                        If emailListView.Items.Item(i).ForeColor = Color.Black Then
                            Try
                                ' A black item is written with the lowercase prefix, at the next
                                ' free position.
                                groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "smtp:" & emailListView.Items.Item(i).Text, contp)
                            Catch ex As Exception When emailListView.Items.Item(i).Text = ""
                                MsgBox("Error, El mail smtp de la posición " & i & "es un string vacio" & ex.Message)
                                texto = texto & vbNewLine & "Error: El mail smtp de la posición " & i & "es un string vacio" & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al insertar el mail smtp de la posición " & i & ex.Message)
                                texto = texto & vbNewLine & "Error: al insertar el mail smtp de la posición " & i & ex.Message
                                error1 = True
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
                            End Try

                            contp = contp + 1
                        Else
                            Try
                                groupClass.SetGroupPropertyInsert(Grupo, "proxyAddresses", "smtp:" & emailListView.Items.Item(i).Text, contp)
                            Catch ex As Exception When emailListView.Items.Item(i).Text = ""
                                MsgBox("Error, El mail smtp de la posición " & i & "es un string vacio" & ex.Message)
                                texto = texto & vbNewLine & "Error: El mail smtp de la posición " & i & "es un string vacio" & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al insertar el mail smtp de la posición " & i & ex.Message)
                                texto = texto & vbNewLine & "Error: al insertar el mail smtp de la posición " & i & ex.Message
                                error1 = True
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
                            End Try

                            contp = contp + 1
                        End If
                    End If
                Next
            End If
            ' This block covers the simple display name, the expansion server, the hide flag, the
            ' out-of-office flag and the two report flags. Each write has its own Try, so a
            ' reported failure in one does not stop the others.
            If exchAdvance = True Then

                'display name del mensaje de la libreta de direcciones
                If SimpleDisplayNameTextBox.Text <> "" Then
                    ' The simple display name is logged only when it has a value. Clearing it adds
                    ' no line to the log.
                    texto = texto & vbNewLine & "displayNamePrintable" & SimpleDisplayNameTextBox.Text
                    Try
                        ' displayNamePrintable receives the box text as typed, apart from the
                        ' displayName written in the general mail block.
                        groupClass.SetGroupProperty(Grupo, "displayNamePrintable", SimpleDisplayNameTextBox.Text)
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al establecer el displayName, no se puede insertar un nombre vacío " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer el displayName, no se puede insertar un nombre vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al establecer el displayName " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer el displayName " & ex.Message
                        error1 = True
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
                    End Try

                Else
                    ' An empty box clears displayNamePrintable. The clear is outside a Try, so its
                    ' failure ends the application through the outer Catch.
                    groupClass.ClearGroupProperty(Grupo, "displayNamePrintable")
                End If

                ' Index 0 in ServerComboBox stands for no expansion server and clears
                ' msExchExpansionServerName. Any other entry is converted by ServidorCN before it
                ' is stored.
                If ServerComboBox.SelectedIndex = 0 Then
                    ' With index 0, the clear is tried on every apply of this section, whether or
                    ' not a server was set before.
                    texto = texto & vbNewLine & "eliminar servidor exchange"
                    Try
                        groupClass.ClearGroupProperty(Grupo, "msExchExpansionServerName")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el servidor Exchange asignado al grupo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al eliminar el servidor Exchange asignado al grupo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    ' ServidorCN is called twice, once for the log line and once for the stored
                    ' value.
                    texto = texto & vbNewLine & "asignar servidor exchange:" & GenericClass.ServidorCN(ServerComboBox.SelectedItem)
                    Try
                        ' The selected item is passed through ServidorCN, and the returned value
                        ' is what gets stored. The log line above shows the same converted value.
                        groupClass.SetGroupProperty(Grupo, "msExchExpansionServerName", GenericClass.ServidorCN(ServerComboBox.SelectedItem))
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " & ex.Message
                        error1 = True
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
                    Catch ex As Exception
                        MsgBox("Error al asignar el servidor Exchange al grupo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al asignar el servidor Exchange al grupo " & ex.Message
                        error1 = True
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
                    End Try

                End If

                'ocultar el grupo y enviar una copia al propietario del grupo

                texto = texto & vbNewLine & "Ocultar la dirección en las listas de correo"
                Try
                    ' Both booleans in this block are written on every apply of this section,
                    ' whether the check boxes changed or not.
                    groupClass.SetGroupPropertyBool(Grupo, "msExchHideFromAddressLists", HideEchCheckBox.Checked)
                Catch ex As Exception
                    MsgBox(" Error al establecer que se oculte la dirección en las listas de correo " & ex.Message)
                    texto = texto & vbNewLine & "Error: al establecer que se oculte la dirección en las listas de correo " & ex.Message
                    error1 = True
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
                End Try

                ' This log line is written on every apply of the section, before the write,
                ' whatever the check box holds.
                texto = texto & vbNewLine & "Cambio en la opción fuera de la oficina"
                Try
                    ' OutOfOfficeCheckBox maps straight to oOFReplyToOriginator: ticked writes
                    ' True, unticked writes False.
                    groupClass.SetGroupPropertyBool(Grupo, "oOFReplyToOriginator", OutOfOfficeCheckBox.Checked)
                Catch ex As Exception
                    MsgBox(" Error al establecer no enviar copia del mensaje al creador del mismo " & ex.Message)
                    texto = texto & vbNewLine & "Error: al establecer no enviar copia del mensaje al creador del mismo " & ex.Message
                    error1 = True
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
                End Try

                ' With DontReportRadioButton checked, reportToOwner and reportToOriginator are
                ' both written False. Otherwise each flag follows its own radio button.
                If DontReportRadioButton.Checked = True Then
                    ' The owner and originator flags are written in separate Try blocks, so a
                    ' failure on the first still lets the second be written.
                    texto = texto & vbNewLine & "No enviar copia del mensaje al dueño y el autor del mismo"
                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOwner", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al dueño del mismo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer no enviar copia del mensaje al dueño del mismo " & ex.Message
                        error1 = True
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
                    End Try

                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOriginator", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al autor del mismo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer no enviar copia del mensaje al autor del mismo " & ex.Message
                        error1 = True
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
                    End Try
                Else
                    texto = texto & vbNewLine & "Cambios en el envío de copia del mensaje al dueño y el autor del mismo"
                    Try
                        ' Each flag takes the state of its own radio button. The two values are
                        ' written one after the other, owner first.
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOwner", ReportOwnerRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al dueño del mismo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer el envío de la copia del mensaje al dueño del mismo " & ex.Message
                        error1 = True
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
                    End Try

                    Try
                        groupClass.SetGroupPropertyBool(Grupo, "reportToOriginator", ReportOriginatorRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al autor del mismo " & ex.Message)
                        texto = texto & vbNewLine & "Error: al establecer el envío de la copia del mensaje al autor del mismo " & ex.Message
                        error1 = True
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
                    End Try
                End If
            End If
            ' The manager and security sections run only when primera is False.
            If Not primera Then
                ' managedbychanged selects between clearing the manager and setting a new one.
                ' Whether the text box is empty decides which of the two runs.
                If managedbychanged = True Then
                    If ManagerTextBox.Text = "" Then
                        ' The current manager is read before the clear, because once managedBy is
                        ' emptied there is no record left of whose rights to revoke. This read
                        ' sits outside the Try, so its failure reaches the outer Catch.
                        Dim anterior As String = groupClass.GetGroupProperty(Grupo, "managedBy")
                        Try
                            groupClass.ClearGroupProperty(Grupo, "managedBy")
                        Catch ex As Exception
                            MsgBox("Error al eliminar el administrador del grupo " & ex.Message)
                            texto = texto & vbNewLine & "Error: al eliminar el administrador del grupo " & ex.Message
                            error1 = True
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
                        End Try
                        ' The removal is logged after the attempt, so its error line, if any,
                        ' comes before this entry in the log.
                        texto = texto & vbNewLine & "Eliminar el administrador del grupo"
                        ' The right to change the member list is revoked from the previous manager
                        ' only when the check box is ticked. With it unticked, nothing is done
                        ' about that right here.
                        If ChangelistCheckBox.Checked = True Then
                            ' dnn is whatever GetUserlogonN returns for the manager the group
                            ' had before. The filtered Catch reports an empty result as a user
                            ' that was not found.
                            Dim dnn As String = UserClass.GetUserlogonN(anterior)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(dnn, Grupo, False)
                            Catch ex As Exception When dnn = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message
                                error1 = True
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
                            End Try
                        End If
                    Else
                        If ManagerTextBox.Text <> "" Then
                            'añadir el administrador si es vacío eliminarlo
                            'tiene un valor establecerlo como administrador del grupo
                            texto = texto & vbNewLine & "Añadir el administrador del grupo:" & ManagerTextBox.Text
                            Try
                                ' managedBy is written with the text exactly as it stands in
                                ' ManagerTextBox.
                                groupClass.SetGroupProperty(Grupo, "managedBy", ManagerTextBox.Text)
                            Catch ex As Exception When ManagerTextBox.Text = ""
                                MsgBox("Error, el administrador del grupo no puede ser un campo vacío " & ex.Message)
                                texto = texto & vbNewLine & "Error: el administrador del grupo no puede ser un campo vacío " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer el administrador del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: al establecer el administrador del grupo " & ex.Message
                                error1 = True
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
                            End Try
                        End If
                        ' The manager's right to change the member list is granted or revoked on
                        ' every apply of this section, following ChangelistCheckBox.
                        If ChangelistCheckBox.Checked = True Then
                            ' This line is logged before the name lookup, so it appears even when
                            ' the user is not found.
                            texto = texto & vbNewLine & "Dar permisos al administrador para cambiar los miembros del grupo"
                            ' The manager is looked up by the text of the box, not by the value
                            ' read back from managedBy. A failed managedBy write above therefore
                            ' does not prevent this call.
                            Dim dnn As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(dnn, Grupo, True)
                            Catch ex As Exception When dnn = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer que el administrador pueda cambiar los miembros del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: al establecer que el administrador pueda cambiar los miembros del grupo " & ex.Message
                                error1 = True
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
                            End Try

                        Else
                            'eliminar la opción si se puede canviar la lista de miembros para el administrador
                            texto = texto & vbNewLine & "Quitar los permisos al administrador para cambiar los miembros del grupo"
                            ' This is the same lookup as in the grant path; only the last argument
                            ' of SetManagerCanChangeMembershipList differs.
                            Dim dnn As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(dnn, Grupo, False)
                            Catch ex As Exception When dnn = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " & ex.Message
                                error1 = True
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
                            Catch ex As Exception
                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message)
                                texto = texto & vbNewLine & "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " & ex.Message
                                error1 = True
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
                            End Try
                        End If

                    End If
                End If
            End If


            ' The log write, the cursor reset and closing the form all sit inside this If. When
            ' primera is True, nothing is logged, the wait cursor stays and the form remains open.
            If Not primera Then
                ' usermodif starts empty. If the usersadd pass gives no user new entries, nobody
                ' is skipped in the permisChange pass below.
                Dim usermodif As String = ""
                ' Users are added in two steps. The DACL is read once, and then each user in
                ' UsersGroupsListView without an entry there gets ACEs from its cached
                ' permissions.
                If usersadd = True Then
                    texto = texto & vbNewLine & "Dar permisos respecto al grupo a:"
                    ' The DACL names are read through Grupo, while the ACEs below are written
                    ' through dn.
                    Dim totalDaclUser As IList(Of String) = MailClass.GetDaclNamesNT(Grupo) 'Obtiene el username de las entradas DACL del grupo
                    For j = 0 To UsersGroupsListView.Items.Count - 1
                        Dim encontrado As Boolean = False
                        ' The whole DACL list is scanned for each user, with no early exit. A
                        ' single exact match is enough to skip that user in this pass.
                        For m = 0 To totalDaclUser.Count - 1
                            If totalDaclUser(m) = UsersGroupsListView.Items(j).Text Then encontrado = True
                        Next
                        ' Only users with no existing entry get ACEs here. Users already in the
                        ' DACL are left to the permisChange pass.
                        If encontrado = False Then
                            For i = 0 To TodosPermisos.Count - 1
                                If TodosPermisos(i).usuario = UsersGroupsListView.Items(j).Text Then
                                    texto = texto & vbNewLine & UsersGroupsListView.Items(j).Text
                                    ' perms and PermisListView are read with the same index k from
                                    ' 0 to 9. PermisListView therefore needs at least ten rows, in
                                    ' the same order as perms. Allow wins over deny: a deny ACE is
                                    ' written only when allow is not set for that permission.
                                    For k = 0 To 9
                                        If TodosPermisos(i).perms(k).allow Then
                                            Try
                                                ' The permission is named by the first-column text
                                                ' of row k of PermisListView, and the ACE type by
                                                ' the string Allow.
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                texto = texto & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                error1 = True
                                                GeneralPanel.Visible = False
                                                SecurityPanel.Dock = DockStyle.Fill
                                                MembersPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ExchGeneralPanel.Visible = False
                                                EchMailPanel.Visible = False
                                                ExchAdvFeaturesPanel.Visible = False
                                                ManagedByPanel.Visible = False
                                                ObjectPanel.Visible = False
                                                SecurityPanel.Visible = True
                                            End Try

                                        ElseIf TodosPermisos(i).perms(k).deny Then
                                            Try
                                                ' The deny ACE uses the same permission name as the
                                                ' allow path, with the type string deny.
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                texto = texto & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                error1 = True
                                                GeneralPanel.Visible = False
                                                SecurityPanel.Dock = DockStyle.Fill
                                                MembersPanel.Visible = False
                                                MemberOfPanel.Visible = False
                                                ExchGeneralPanel.Visible = False
                                                EchMailPanel.Visible = False
                                                ExchAdvFeaturesPanel.Visible = False
                                                ManagedByPanel.Visible = False
                                                ObjectPanel.Visible = False
                                                SecurityPanel.Visible = True
                                            End Try
                                        End If
                                    Next
                                    ' Recorded so the permisChange pass below skips this user.
                                    usermodif = TodosPermisos(i).usuario
                                End If
                            Next
                        End If
                    Next
                End If
                ' Changes for users that already have DACL entries are applied by comparing each
                ' cached flag with what the directory currently holds.
                If permisChange = True Then
                    texto = texto & vbNewLine & "Modificar permisos respecto al grupo a:"
                    ' The DACL is read again after the usersadd pass, so a user given entries
                    ' there now counts as found.
                    Dim totalDaclUser As IList(Of String) = MailClass.GetDaclNamesNT(Grupo) 'Obtiene el username de las entradas DACL del grupo
                    Dim encontrado As Boolean = False
                    ' This two-element array is replaced on every call below. Index 0 is read as
                    ' the existing allow flag and index 1 as the existing deny flag.
                    Dim existPermis(1) As Boolean
                    For j = 0 To UsersGroupsListView.Items.Count - 1
                        encontrado = False
                        For m = 0 To totalDaclUser.Count - 1
                            If totalDaclUser(m) = UsersGroupsListView.Items(j).Text Then encontrado = True
                        Next
                        If encontrado = True Then
                            For i = 0 To TodosPermisos.Count - 1
                                ' usermodif holds only the last user given new ACEs in the
                                ' usersadd pass above. That one user is skipped here, so its
                                ' freshly written entries are not compared again in the same
                                ' click.
                                If usermodif <> UsersGroupsListView.Items(j).Text Then
                                    ' Only cache entries marked modificado are compared. Users
                                    ' whose rights were only viewed cause no directory calls.
                                    If TodosPermisos(i).usuario = UsersGroupsListView.Items(j).Text And TodosPermisos(i).modificado = True Then
                                        For k = 0 To 9
                                            ' There is one lookup per permission row. An edited
                                            ' user costs ten GetAcePermissionNT calls, whether or
                                            ' not any flag differs.
                                            existPermis = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text)
                                            ' Allow and deny are reconciled apart, through four
                                            ' tests. For example, cached allow True with no allow
                                            ' in the directory adds an Allow ACE, and cached deny
                                            ' False with a deny present removes the deny ACE. A
                                            ' row cached with both flags set ends up with both
                                            ' ACEs, unlike the usersadd pass, where allow wins.
                                            If TodosPermisos(i).perms(k).allow = True And existPermis(0) = False Then
                                                texto = texto & vbNewLine & "Añadir permisos respecto al grupo a:" & UsersGroupsListView.Items(j).Text
                                                'The permission isn't stored, insert it
                                                Try
                                                    MailClass.AddAceToDaclNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    texto = texto & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                    error1 = True
                                                    GeneralPanel.Visible = False
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    MembersPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ExchGeneralPanel.Visible = False
                                                    EchMailPanel.Visible = False
                                                    ExchAdvFeaturesPanel.Visible = False
                                                    ManagedByPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                    SecurityPanel.Visible = True
                                                End Try

                                            End If
                                            If TodosPermisos(i).perms(k).allow = False And existPermis(0) = True Then
                                                texto = texto & vbNewLine & "Quitar permisos respecto al grupo a:" & UsersGroupsListView.Items(j).Text
                                                'The permission is stored but not checked, remove it
                                                Try
                                                    MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    texto = texto & vbNewLine & "Error: al quitar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                    error1 = True
                                                    GeneralPanel.Visible = False
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    MembersPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ExchGeneralPanel.Visible = False
                                                    EchMailPanel.Visible = False
                                                    ExchAdvFeaturesPanel.Visible = False
                                                    ManagedByPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                    SecurityPanel.Visible = True
                                                End Try

                                            End If
                                            If TodosPermisos(i).perms(k).deny = True And existPermis(1) = False Then
                                                texto = texto & vbNewLine & "Añadir permisos respecto al grupo a:" & UsersGroupsListView.Items(j).Text
                                                'The permission isn't stored, insert it
                                                Try
                                                    MailClass.AddAceToDaclNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    texto = texto & vbNewLine & "Error: al asignar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                    error1 = True
                                                    GeneralPanel.Visible = False
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    MembersPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ExchGeneralPanel.Visible = False
                                                    EchMailPanel.Visible = False
                                                    ExchAdvFeaturesPanel.Visible = False
                                                    ManagedByPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                    SecurityPanel.Visible = True
                                                End Try

                                            End If
                                            If TodosPermisos(i).perms(k).deny = False And existPermis(1) = True Then
                                                texto = texto & vbNewLine & "Quitar permisos respecto al grupo a:" & UsersGroupsListView.Items(j).Text
                                                'The permission is stored but not checked, remove it
                                                Try
                                                    MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items(j).Text, dn, PermisListView.Items(k).SubItems(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message)
                                                    texto = texto & vbNewLine & "Error: al quitar permisos para el grupo a " & UsersGroupsListView.Items(j).Text & ex.Message
                                                    error1 = True
                                                    GeneralPanel.Visible = False
                                                    SecurityPanel.Dock = DockStyle.Fill
                                                    MembersPanel.Visible = False
                                                    MemberOfPanel.Visible = False
                                                    ExchGeneralPanel.Visible = False
                                                    EchMailPanel.Visible = False
                                                    ExchAdvFeaturesPanel.Visible = False
                                                    ManagedByPanel.Visible = False
                                                    ObjectPanel.Visible = False
                                                    SecurityPanel.Visible = True
                                                End Try

                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
                ' Each user listed in UsersToRemove loses all entries on the group, and the user's
                ' cached permissions are dropped.
                If usersremove = True Then
                    Dim totalDaclUser As IList(Of String) = MailClass.GetDaclNamesNT(Grupo) 'Obtiene el username de las entradas DACL del grupo
                    Dim encontrado As Boolean = False
                    Dim position As Integer = -1
                    texto = texto & vbNewLine & "Quitar todos los permisos respecto al grupo a:"
                    For j = 0 To UsersToRemove.Count - 1
                        ' Reset for every user, so each name in UsersToRemove is matched against
                        ' the DACL on its own.
                        encontrado = False
                        For m = 0 To totalDaclUser.Count - 1
                            ' This test uses Contains, while adding users compares names exactly.
                            ' Any DACL name that includes the text counts as a match: "DOM\ana"
                            ' and "DOM\anabel" both contain "ana".
                            If totalDaclUser(m).Contains(UsersToRemove.Item(j)) Then encontrado = True
                        Next
                        If encontrado = True Then
                            For i = 0 To TodosPermisos.Count - 1
                                ' If the user appears more than once in the cache, position ends
                                ' at the last matching index.
                                If TodosPermisos(i).usuario = UsersToRemove.Item(j) Then position = i

                            Next
                            texto = texto & vbNewLine & UsersToRemove.Item(j)
                            Try
                                ' RemoveAces receives the name from UsersToRemove together with
                                ' Grupo, not dn.
                                MailClass.RemoveAces(UsersToRemove.Item(j), Grupo)
                            Catch ex As Exception
                                MsgBox("Error al quitar todos los permisos para el grupo a " & UsersToRemove.Item(j) & ex.Message)
                                texto = texto & vbNewLine & "Error: al quitar todos los permisos para el grupo a " & UsersToRemove.Item(j) & ex.Message
                                error1 = True
                                GeneralPanel.Visible = False
                                SecurityPanel.Dock = DockStyle.Fill
                                MembersPanel.Visible = False
                                MemberOfPanel.Visible = False
                                ExchGeneralPanel.Visible = False
                                EchMailPanel.Visible = False
                                ExchAdvFeaturesPanel.Visible = False
                                ManagedByPanel.Visible = False
                                ObjectPanel.Visible = False
                                SecurityPanel.Visible = True
                            End Try

                            ' The cache entry is removed after the attempt, even when RemoveAces
                            ' failed.
                            If position >= 0 Then TodosPermisos.RemoveAt(position)
                        End If
                    Next
                End If
                ' Only the security flags are reset here, and memberofchange is reset after its
                ' own section. generalchange, memberchange and the other flags keep their value.
                ' If the form stays open after an error, the next click applies those sections
                ' again.
                permisChange = False
                usersremove = False
                usersadd = False
                Me.Cursor = Cursors.Default
                ' The log is written once per apply, with every change and every error message
                ' gathered in texto, always with the Information icon.
                GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", texto, False, MessageBoxIcon.Information)
                ' On any error the form stays open. Every failure handler rewrites the visibility
                ' of all panels, so the page shown is the one set by the last failure. Earlier
                ' failures appear only in their message boxes and in the log.
                If Not error1 Then
                    ' Close runs only when every step of this click succeeded. By then the
                    ' security flags have already been reset just above.
                    Close()
                End If
            End If
        Catch ex As Exception
            ' Any exception that no inner Try handles ends up here. That includes the lookups and
            ' ClearGroupProperty calls that sit outside a Try. Only the message is logged, not the
            ' texto built so far. End then stops the whole application at once, without running
            ' the form's closing events.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub


End Class
