Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

#Region "Grid Async and Apply Button Actions"

    ''' <summary>
    ''' Applies every page whose change flag is set, in a fixed order: general, members, member of,
    ''' Exchange general, Exchange restrictions, mail addresses, advanced Exchange, manager, then
    ''' permissions. A failing step does not stop the rest. It shows a message, appends an error
    ''' line to the log, usually sets error_en_log and brings its own page to the front, and then
    ''' the method moves on. The order matters because the rename on the general page changes
    ''' Me.Grupo and Dn, and every later step addresses the group through them.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        ' Everything the button does sits inside this outer Try. Each write has its own inner Try,
        ' but several calls do not: the ClearGroupProperty calls for empty boxes, the GetDN call
        ' before each member insert, and the lookups that set up loops or conditions. Those
        ' lookups include GetGroupGroups, GetGroupMembers, GetGroupPropertyObject,
        ' GetAcePermissionNT, GetDaclNamesNT, ServidorCN and GetUserlogonN. An exception from any
        ' of them skips the rest of the method, including the log write and the button updates,
        ' and goes straight to the handler at the end.
        Try
            ' The log is declared inside the handler, so every click starts with an empty log
            ' text. Lines from an earlier click never carry into this one, even when that earlier
            ' click took the primera path and never wrote its text to the file.
            Dim log As String
            ' The log is built up as one string across the whole method and written once at the
            ' end, with one vbNewLine-separated line per change or error.
            log = "-------Propiedades Grupo-------" + vbNewLine + _
                  "Cambios realizados al hacer click en el botón aplicar"
            ' Dn is the same variable that the permission section writes as DN, because Visual
            ' Basic names are not case sensitive. It is taken before any rename. After the rename
            ' branch it is read again from distinguishedName, so the ACE calls at the end always
            ' receive the group's current distinguished name.
            Dim Dn As String = GenericClass.GetDN(Me.Grupo)
            ' The name logged here is the one in effect before any rename.
            log = log + vbNewLine + "Nombre del grupo:" + Me.Grupo
            ' error_en_log starts each click as False. Every failure branch in every section sets
            ' it to True, including the missing receive size, which writes no log line. Because it
            ' is a local, its value lasts only for this call, and the next click starts from False
            ' again.
            Dim error_en_log As Boolean
            error_en_log = False
            ' The wait cursor is put back only in the closing block, which runs when primera is
            ' False.
            Me.Cursor = Cursors.WaitCursor

            '-------------------------------------------------------------
            '                     Apartado general
            '-------------------------------------------------------------

            If generalchange Then
                'Nombre del grupo

                log = log + vbNewLine + "nombre:" + NameTextBox.Text
                ' The empty test runs before the three lookups, so GroupExists, UserNameExists and
                ' ComputerExists are never asked about an empty string. When this branch is taken
                ' nothing is renamed, Me.Grupo keeps its old value and generalchange is not
                ' cleared here. The remaining sections still write to the group under its current
                ' name.
                If NameTextBox.Text = "" Then
                    ' MsgBox is modal and blocks this handler until the user closes it. A click
                    ' that hits several failures therefore shows one box per failure, one after
                    ' another, and the remaining steps wait behind each box.
                    MsgBox("El grupo debe tener algún nombre")
                    ' This error line follows the "nombre:" line logged just above it. The log
                    ' therefore records the name that was attempted and then the reason it was
                    ' refused, without the user having to remember what was typed.
                    log = log + vbNewLine + "Error: al asignar un nuevo nombre al grupo, el dato Nombre debe tener algún valor"
                    error_en_log = True
                    ' Only the General page is left visible, docked to fill the dialog, so the
                    ' user lands on the field that failed. Every error below repeats this block
                    ' with its own page swapped in.
                    GeneralPanel.Visible = True
                    ' DockStyle.Fill stretches the panel over the free area of its parent, so the
                    ' page shown does not depend on the position or size it had before. Each error
                    ' block sets Dock only on the page it brings forward and leaves the other
                    ' panels' Dock values as they were.
                    GeneralPanel.Dock = DockStyle.Fill
                    ' Every other panel is hidden explicitly because an earlier failure in the
                    ' same click may have left another page visible. The last failing step
                    ' therefore decides which page the user sees when the method returns. Example:
                    ' a rename error followed by a member insert error ends with the Members page
                    ' in front, not the General page.
                    MembersPanel.Visible = False
                    MemberOfPanel.Visible = False
                    ExchGeneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ManagedByPanel.Visible = False
                    ObjectPanel.Visible = False
                    SecurityPanel.Visible = False
                ElseIf groupClass.GroupExists(NameTextBox.Text) _
                            Or UserClass.UserNameExists(NameTextBox.Text) _
                            Or GenericClass.ComputerExists(NameTextBox.Text) Then
                    ' The checks run in order: empty, already taken, then format. A name already
                    ' used by any group, user or computer is refused, because the same text also
                    ' becomes the group's sAMAccountName below. The three lookups are joined with
                    ' Or, not OrElse, so all three run even when the first one matches.
                    MsgBox("El nombre que se le quiere asignar al grupo ya existe en el dominio")
                    ' As with the empty name, no directory write happens in this branch. The cn,
                    ' the sAMAccountName and Me.Grupo all stay as they were, and the user is left
                    ' on the General page with the clashing name still in NameTextBox, ready to be
                    ' changed.
                    log = log + vbNewLine + "Error: al asignar un nuevo nombre al grupo, el nombre ya existe en el dominio"
                    error_en_log = True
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
                ElseIf checkRejexUName(NameTextBox.Text) Then
                    ' Reaching this branch means the name is not empty, no group, user or computer
                    ' uses it, and checkRejexUName accepted it. This is the only path in the
                    ' method that changes anything about the group's own name.
                    log = log + vbNewLine + "nombre:" + NameTextBox.Text
                    ' The cn rename and the sAMAccountName write sit in separate Try blocks, so
                    ' the second is still attempted when the first fails. Me.Grupo keeps the old
                    ' name during both calls.
                    Try
                        ' Example: renaming Ventas to Compras calls Rename with "Ventas",
                        ' "Compras" and "group". If Rename throws, the cn error is shown and
                        ' logged, and the code goes on to the sAMAccountName write with Me.Grupo
                        ' still "Ventas".
                        GenericClass.Rename(Me.Grupo, NameTextBox.Text, "group")
                    Catch ex As Exception
                        ' The exception text ends both the dialog and the log line. The
                        ' directory's reason for refusing the cn is therefore kept in the file
                        ' after the message box is closed.
                        MsgBox("Error al asignar el cn al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar el cn al grupo " + ex.Message
                        error_en_log = True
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
                    ' samCambiado is declared inside the branch, so it starts False on every
                    ' rename attempt. The result of the cn rename plays no part in it. If Rename
                    ' failed but the sAMAccountName write below succeeds, the dialog still
                    ' switches Me.Grupo and NameLabel to the new name.
                    Dim samCambiado As Boolean = False
                    Try
                        ' The sAMAccountName takes the same text as the cn, so once both calls
                        ' succeed the two attributes hold equal values. The group is still
                        ' addressed by its old name during this call.
                        groupClass.SetGroupProperty(Me.Grupo, "sAMAccountName", NameTextBox.Text)
                        ' This assignment is reached only when SetGroupProperty returned normally.
                        ' Any exception jumps to the Catch below and leaves samCambiado False,
                        ' which keeps the dialog on the old name.
                        samCambiado = True
                    Catch ex As Exception
                        ' The logon-name failure is reported apart from the cn failure above. When
                        ' both fail, the user sees two boxes and the log gets two error lines,
                        ' with the cn line first.
                        MsgBox("Error al asignar el nombre de Login al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar el nombre de Login al grupo " + ex.Message
                        error_en_log = True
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
                    ' From here on every section addresses the group by the new name. This switch
                    ' happens only when the sAMAccountName write succeeded.
                    If samCambiado Then
                        ' Me.Grupo is a member of the form rather than a local. The new name
                        ' therefore outlasts this click and is the name the next Apply starts
                        ' from.
                        Me.Grupo = NameTextBox.Text
                        ' NameLabel changes together with Me.Grupo, and only on success. When the
                        ' sAMAccountName write fails, the label keeps showing the name the dialog
                        ' still uses to address the group.
                        NameLabel.Text = NameTextBox.Text
                    End If
                    ' Dn is refreshed here because the permission section builds its ACE calls
                    ' against it.
                    Dn = groupClass.GetGroupProperty(Me.Grupo, "distinguishedName")
                    ' generalchange is cleared only on this path of the rename. The empty, taken
                    ' and bad-format branches leave it set. The description block below clears it
                    ' as well, so whenever descriptionchange is also set, generalchange ends this
                    ' click False whatever the rename did.
                    generalchange = False
                Else 'El nombre del grupo tiene caracteres prohibidos
                    ' This Else is reached for a name that is not empty and not in use by any
                    ' group, user or computer, but that checkRejexUName rejects. Nothing is
                    ' written, and the General page is brought forward so the user can correct the
                    ' name.
                    MsgBox("El nombre no tiene el formato adecuado")
                    log = log + vbNewLine + "Error: al asignar un nuevo nombre al grupo, el nombre no tiene el formato adecuado"
                    error_en_log = True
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

            ' descriptionchange controls both the description and the mail attribute, while the
            ' rename above is controlled by generalchange. Either block can run without the other,
            ' and this one runs even when the rename just failed, in which case it writes to the
            ' group under its old name.
            If descriptionchange Then
                'Descripción: puede estar vacio

                If DescriptionTextBox.Text <> "" Then
                    ' The new description is logged before the write. It therefore appears in the
                    ' log even when the write fails, with the error line following it.
                    log = log + vbNewLine + "descripción:" + DescriptionTextBox.Text
                    Try
                        ' The text is written exactly as typed. A description made only of spaces
                        ' is not equal to "", so it is stored as spaces instead of being cleared.
                        groupClass.SetGroupProperty(Me.Grupo, "description", DescriptionTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la descripción al grupo, el dato descripción debe tener algún valor " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar la descripción al grupo, el dato descripción debe tener algún valor " + ex.Message
                        error_en_log = True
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
                        ' Any failure of the description write ends in this clause, with the
                        ' exception text appended so the directory's reason reaches both the
                        ' message box and the log. The mail step below still runs afterwards.
                        MsgBox("Error al asignar la descripción al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar la descripción al grupo " + ex.Message
                        error_en_log = True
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
                    ' An empty box removes the attribute instead of writing an empty string. This
                    ' call is outside any Try, so a failure here goes to the handler at the end of
                    ' the method.
                    groupClass.ClearGroupProperty(Me.Grupo, "description")
                End If

                ' The mail step does not depend on how the description went. A failed description
                ' write is still followed by the mail write, and an empty mail box clears mail
                ' even when a description was just stored.
                If emailTextBox.Text <> "" Then
                    log = log + vbNewLine + "mail:" + emailTextBox.Text
                    Try
                        ' No format check of the address happens in this method before the write.
                        ' Whatever the box holds is passed to the mail attribute as it stands.
                        groupClass.SetGroupProperty(Me.Grupo, "mail", emailTextBox.Text)
                    Catch ex As Exception When DescriptionTextBox.Text = ""
                        MsgBox("Error al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar la dirección mail al grupo, el dato descripción debe tener algún valor " + ex.Message
                        error_en_log = True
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
                        MsgBox("Error al asignar la dirección mail al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar la dirección mail al grupo " + ex.Message
                        error_en_log = True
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
                    ' As with the description, an empty mail box clears the attribute rather than
                    ' storing an empty value.
                    groupClass.ClearGroupProperty(Me.Grupo, "mail")
                End If
                ' Clearing generalchange at the end of this block means a rename refused earlier
                ' in this click is not tried again on the next Apply unless generalchange is set
                ' again first.
                generalchange = False
            End If

            '-------------------------------------------------------------------------------
            '                    Apartado Miembros
            '-------------------------------------------------------------------------------

            If memberchange Then 'El panel de miembros se ha modificado
                ' The member attribute is rebuilt rather than diffed. All current members are
                ' removed, then every row of MembersListView is inserted again. The inserts run
                ' even when the removal fails.
                log = log + vbNewLine + "cambios en los miembros del grupo"
                ' Catch clauses are matched in order, so the permission-related exception types
                ' must stay ahead of the general Exception clause. Every clause brings the Members
                ' page to the front; they differ only in the message shown.
                Try
                    ' SetGroupPropertyRemove is given only the attribute name, with no value.
                    ' Whatever happens here, the rows of MembersListView are still inserted
                    ' afterwards, so after a failed removal the inserts are made alongside the
                    ' members that were already present.
                    groupClass.SetGroupPropertyRemove(Me.Grupo, "member")
                Catch ex As System.AccessViolationException
                    MsgBox("No tienes permisos para eliminar los miembros del grupo " + ex.Message)
                    ' The logged text names the removal step but not which exception type was
                    ' caught. The four permission cases look the same in the log, and only
                    ' ex.Message tells them apart.
                    log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                    ex.Message
                    error_en_log = True
                    ' Failures in this section bring the Members page to the front.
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
                Catch ex As System.FieldAccessException
                    MsgBox("No tienes permisos para eliminar los miembros del grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                    ex.Message
                    error_en_log = True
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
                Catch ex As System.MemberAccessException
                    MsgBox("No tienes permisos para eliminar los miembros del grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                    ex.Message
                    error_en_log = True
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
                Catch ex As System.UnauthorizedAccessException
                    MsgBox("No tienes permisos para eliminar los miembros del grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                    ex.Message
                    error_en_log = True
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
                    MsgBox("Error al eliminar los miembros del grupo para introducir los nuevos " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                    ex.Message
                    error_en_log = True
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

                ' For reads its upper bound once, from the row count at entry. With zero rows no
                ' insert runs, so after a successful removal the group is left with no members.
                ' Example: three rows give i = 0, 1 and 2 and three separate insert attempts.
                For i = 0 To MembersListView.Items.Count - 1
                    ' Rows hold names, and each one is turned into a distinguished name before it
                    ' is written, because the member attribute stores distinguished names. The row
                    ' index is passed as the position, so list order decides insertion order. When
                    ' miembro comes back empty, the When filter below picks the empty-value
                    ' message, provided none of the typed clauses caught the exception first.
                    Dim miembro As String = GenericClass.GetDN(MembersListView.Items.Item(i).SubItems(0).Text)
                    Try
                        ' Each row has its own Try, so a failure on one row is reported and the
                        ' next row is still tried. The position is the row index, not a count of
                        ' successful inserts. Example: after a failure on row 1, row 2 is still
                        ' inserted at position 2.
                        groupClass.SetGroupPropertyInsert(Me.Grupo, "member", miembro, i)
                    Catch ex As System.AccessViolationException
                        ' The dialog text includes miembro, the distinguished name built from the
                        ' row, so the user can tell which object was refused.
                        MsgBox("No tienes permisos para añadir el objeto " + miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As System.FieldAccessException
                        MsgBox("No tienes permisos para añadir el objeto " + miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As System.MemberAccessException
                        MsgBox("No tienes permisos para añadir el objeto " + miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As System.UnauthorizedAccessException
                        MsgBox("No tienes permisos para añadir el objeto " + miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al eliminar los miembros del grupo para introducir los nuevos " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As Exception When miembro = ""
                        MsgBox("Error al introducir un miembro al grupo, no se puede introducir un dato vacio " + ex.Message)
                        log = log + vbNewLine + "Error: al introducir un miembro al grupo, no se puede introducir un dato vacio " + ex.Message
                        error_en_log = True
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
                        ' This general clause puts the member's distinguished name in both the
                        ' dialog and the log line. A failed row can therefore be traced back to
                        ' its entry in MembersListView.
                        MsgBox("Error al introducir el miembro " + miembro + " al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al introducir el miembro " + miembro + " al grupo " + _
                        ex.Message
                        error_en_log = True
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
                ' The flag is cleared even when some steps failed. Pressing Apply again therefore
                ' does not retry this page unless it is edited again, and the other page flags
                ' follow the same rule.
                memberchange = False
            End If

            '-------------------------------------------------------------------------------------
            '                     Grupos de los que es miembro
            '------------------------------------------------------------------------------------

            If memberofchange Then
                ' The section first takes this group out of every parent group except the primary
                ' one, and then adds it to each group listed in GroupsListView. When every call
                ' succeeds, the membership ends up matching the list plus the primary group.
                log = log + vbNewLine + "cambios en los grupos de los que es miembro el grupo"
                ' The primary group is looked up from primaryGroupID and kept. Membership in it is
                ' held through primaryGroupID rather than in that group's member attribute, so it
                ' is never passed to RemoveMemberOfGroup.
                Dim PrimaryGid As String = groupClass.GetGroupPropertyRefresh(Me.Grupo, "primaryGroupID")
                ' If() evaluates only the branch it picks, so GetPrimaryGroup is not called when
                ' primaryGroupID reads back empty. user_group is then "", and the comparison below
                ' spares no parent group unless one of them is itself an empty string.
                Dim user_group As String = If(PrimaryGid = "", "", UserClass.GetPrimaryGroup(PrimaryGid, Me.Grupo))
                ' GetGroupGroups returns the parent names as strings, and they are compared with
                ' user_group as plain text. The primary group is spared only when both calls
                ' produce its name in the same form.
                Dim gruposPadre As List(Of String) = groupClass.GetGroupGroups(Me.Grupo)
                ' This Try wraps the whole loop, so the first failed removal skips all the
                ' remaining removals. The insert loop below runs in any case.
                Try
                    If gruposPadre.Count > 0 Then
                        ' Example: parents A, B and P with user_group equal to P give two
                        ' RemoveMemberOfGroup calls, first for A and then for B, and P is left in
                        ' place.
                        For i = 0 To gruposPadre.Count - 1
                            If gruposPadre.Item(i) <> user_group Then
                                ' RemoveMemberOfGroup receives this group's current Me.Grupo and
                                ' the parent's name exactly as GetGroupGroups returned it.
                                groupClass.RemoveMemberOfGroup(Me.Grupo, gruposPadre.Item(i))
                            End If
                        Next
                    End If
                Catch ex As System.AccessViolationException
                    ' The four permission clauses and the general clause all log the same removal
                    ' text. Only the dialog wording differs between the typed clauses and the
                    ' general one.
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" + _
                    ex.Message
                    error_en_log = True
                    ' Failures in this section bring the Member Of page to the front.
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
                Catch ex As System.FieldAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" + _
                    ex.Message
                    error_en_log = True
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
                Catch ex As System.MemberAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" + _
                    ex.Message
                    error_en_log = True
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
                Catch ex As System.UnauthorizedAccessException
                    MsgBox("No tienes permisos para eliminar los grupos de los que es miembro el grupo " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" + _
                    ex.Message
                    error_en_log = True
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
                    MsgBox("Error al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar los grupos de los que es miembro el grupo para posteriormente insertar los nuevos" + _
                    ex.Message
                    error_en_log = True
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
                ' Each row of GroupsListView names a group that this group must belong to. The
                ' write therefore goes into that other group's member attribute, with this group's
                ' distinguished name as the value.
                For i = 0 To GroupsListView.Items.Count - 1
                    ' The row text is used as given for the target group. GetGroupMembers,
                    ' SetGroupPropertyInsert and the error messages all receive this same string,
                    ' with no conversion to a distinguished name.
                    Dim grupo_miembro As String = GroupsListView.Items.Item(i).SubItems(0).Text
                    ' The new empty list is replaced on the next statement by the one
                    ' GetGroupMembers returns. Only the Count of the returned list is used.
                    Dim List_Miembros As New List(Of String)
                    ' The target group's current member count is used as the insertion position,
                    ' so this group is appended after the existing members. Example: a target
                    ' group with 4 members receives this group's DN at position 4.
                    List_Miembros = groupClass.GetGroupMembers(grupo_miembro)
                    ' GetGroupMembers runs before this Try. A failure to read a target group's
                    ' members is therefore not handled by these clauses, and it goes to the outer
                    ' handler instead.
                    Try
                        ' The DN is read again for every target group, so it reflects a rename
                        ' made earlier in this same call.
                        groupClass.SetGroupPropertyInsert(grupo_miembro, "member", groupClass.GetGroupPropertyRefresh(Me.Grupo, "distinguishedName"), List_Miembros.Count)
                    Catch ex As System.AccessViolationException
                        ' The four permission clauses share this text, which names the target
                        ' group so the user can see which membership was refused.
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" + grupo_miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al inertar en la lista de los grupos a los que pertenece el grupo" + grupo_miembro + " " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As System.FieldAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" + grupo_miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al inertar en la lista de los grupos a los que pertenece el grupo" + grupo_miembro + " " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As System.MemberAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" + grupo_miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al inertar en la lista de los grupos a los que pertenece el grupo" + grupo_miembro + " " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As System.UnauthorizedAccessException
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo, no tienes permisos para insertar" + grupo_miembro + " " + ex.Message)
                        log = log + vbNewLine + "Error: al inertar en la lista de los grupos a los que pertenece el grupo" + grupo_miembro + " " + _
                        ex.Message
                        error_en_log = True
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
                    Catch ex As Exception When grupo_miembro = ""
                        MsgBox("Error al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" + ex.Message)
                        log = log + vbNewLine + "Error: al inertar en la lista de los grupos a los que pertenece el grupo un grupo vacio" + _
                        ex.Message
                        error_en_log = True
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
                        ' Other failures name the target group in both the dialog and the log, and
                        ' the loop continues with the next row of GroupsListView.
                        MsgBox("Error al insertar el grupo " + grupo_miembro + "en la lista de grupos de los que es miembro el grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al insertar el grupo " + grupo_miembro + "en la lista de grupos de los que es miembro el grupo " + _
                        ex.Message
                        error_en_log = True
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
                memberofchange = False
            End If

            '-----------------------------------------------------------------
            '                        Exchange general 
            '-----------------------------------------------------------------

            If exchgeneralatr Then
                'Direcciones
                log = log + vbNewLine + "nick para mail" + AliasTextBox.Text
                ' An empty alias clears mailNickName instead of writing an empty string. The alias
                ' line has already been logged, so it appears in the log even when the attribute
                ' ends up cleared.
                If AliasTextBox.Text <> "" Then
                    Try
                        ' mailNickName is the Exchange alias of the group. The box content is
                        ' written as typed, and this method runs no check on its characters first.
                        groupClass.SetGroupProperty(Me.Grupo, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        MsgBox("No se puede asignar nick para el mail vacío " + ex.Message)
                        log = log + vbNewLine + "Error: No se puede asignar nick para el mail vacío " + ex.Message
                        error_en_log = True
                        ' Failures in this section and the restrictions section bring the Exchange
                        ' general page to the front.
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
                        ' Any failure of the alias write lands here. The display name and message
                        ' size steps of this section still run afterwards.
                        MsgBox("Error al asignar un nick para el mail " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar un nick para el mail " + ex.Message
                        error_en_log = True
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
                    ' This clear is outside any Try. A failure to remove mailNickName therefore
                    ' goes to the outer handler rather than bringing the Exchange general page
                    ' forward.
                    groupClass.ClearGroupProperty(Me.Grupo, "mailNickName")
                End If

                'Display Name
                If DisplayNameTextBox.Text <> "" Then
                    ' Unlike the alias, displayName is logged only when the box has text. A
                    ' cleared display name therefore leaves no line in the log.
                    log = log + vbNewLine + "displayName" + DisplayNameTextBox.Text
                    Try
                        ' displayName is written from its own box and is separate from the cn and
                        ' sAMAccountName that the General page sets.
                        groupClass.SetGroupProperty(Me.Grupo, "displayName", DisplayNameTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        MsgBox("No se puede asignar displayName vacío " + ex.Message)
                        log = log + vbNewLine + "Error: No se puede asignar displayName vacío " + ex.Message
                        error_en_log = True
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
                        MsgBox("Error al asignar displayName " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar displayName " + ex.Message
                        error_en_log = True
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
                    ' As with the alias, this clear runs outside any Try.
                    groupClass.ClearGroupProperty(Me.Grupo, "displayName")
                End If
                'límite de recepción de mensajes
                If ReciveDefaultRadioButton.Checked Then
                    ' -1 is the value this dialog passes to SetReceptionMessageSizeGroup for the
                    ' default size. Any other choice passes the text box content as typed, with no
                    ' numeric check at this point.
                    log = log + vbNewLine + "Tamaño del mensaje que se puede recibir por defecto"
                    Try
                        ' The line for the default option is logged before this call. The log
                        ' therefore records the choice even when the call fails and an error line
                        ' follows it.
                        MailClass.SetReceptionMessageSizeGroup(Me.Grupo, -1)
                    Catch ex As Exception
                        ' A failure to set the default size is reported here. The restrictions
                        ' section below still runs in the same click.
                        MsgBox("Error al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer como tamaño de mensaje que puede recibir el grupo como tamaño por defecto " + ex.Message
                        error_en_log = True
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
                    ' An empty size box only shows a message and sets error_en_log. No attribute
                    ' is written, nothing is logged and no page is switched.
                    If ReciveKBTextBox.Text = "" Then
                        ' This test keeps an empty string from reaching
                        ' SetReceptionMessageSizeGroup. The user has to fill the box or pick the
                        ' default option before any size is written.
                        MsgBox("Falta el tamaño máximo de mensajes de entrada")
                        error_en_log = True
                    Else
                        ' The size is logged as typed, before the call. Text that is not a number
                        ' still produces this line, and if the call throws, an error line follows
                        ' it.
                        log = log + vbNewLine + "Tamaño del mensaje que se puede recibir: " + ReciveKBTextBox.Text
                        Try
                            ' Example: typing 2048 passes the string "2048" to this call, while
                            ' the default option passes the integer -1 to the same method.
                            MailClass.SetReceptionMessageSizeGroup(Me.Grupo, ReciveKBTextBox.Text)
                        Catch ex As Exception When ReciveKBTextBox.Text = ""
                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " + ex.Message)
                            log = log + vbNewLine + "Error: al establecer el tamaño del mensaje que puede recibir, no se puede asignar vacío " + ex.Message
                            error_en_log = True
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
                            MsgBox("Error al establecer el tamaño del mensaje que puede recibir " + ex.Message)
                            log = log + vbNewLine + "Error: al establecer el tamaño del mensaje que puede recibir " + ex.Message
                            error_en_log = True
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
                ' The flag is cleared even on the path where the size box was empty. That size is
                ' not asked for again on the next Apply unless exchgeneralatr is set once more.
                exchgeneralatr = False
            End If
            '----------------------------------------------------------------------------------------------
            '                     Exchange general seguridad
            '---------------------------------------------------------------------------------------------
            If exchgeneralres Then
                'límites de envío de mesnajes
                log = log + vbNewLine + "Cambios en los destinatarios a los que está permitido enviarles mensajes" + vbNewLine + _
                                        "y los emisores de los que está permitido recibir mensajes"
                ' This Try covers only the authentication setting. A failure here does not stop
                ' the sender restrictions that follow in the same section.
                Try
                    ' This is written from the check box state on every apply of this page,
                    ' whether or not the box changed.
                    MailClass.SetMailRequireAuthToSendToGroup(Me.Grupo, AuthentifiedOnlyCheckBox.Checked)
                Catch ex As Exception
                    MsgBox("Error al establecer que solo se puedan recibir mensajes de destinatarios autenticados " + ex.Message)
                    log = log + vbNewLine + "Error: al establecer que solo se puedan recibir mensajes de destinatarios autenticados " + ex.Message
                    error_en_log = True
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
                'límites de recepción de mensajes
                If FromEveryoneRadioButton.Checked Then 'permitir enviar/recibir de cualquiera
                    ' authOrig is checked first, and unauthOrig is cleared only when authOrig has
                    ' no value. One apply therefore clears at most one of the two lists.
                    log = log + vbNewLine + "Permitir el envío a cualquiera y recibir de cualquiera"
                    'Revisamos el atributo de authOrig, para comprobar si hay alguien, y se quita
                    If groupClass.GetGroupPropertyObject(Me.Grupo, "authOrig") IsNot Nothing Then
                        ' Only the clear is guarded. The GetGroupPropertyObject reads in the If
                        ' and ElseIf conditions sit outside any inner Try, so a failed read goes
                        ' to the outer handler.
                        Try
                            groupClass.ClearGroupProperty(Me.Grupo, "authOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message)
                            log = log + vbNewLine + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message
                            error_en_log = True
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
                    'Revisamos el atributo de unauthOrig, para comprobar si hay alguien, y se quita
                    ElseIf groupClass.GetGroupPropertyObject(Me.Grupo, "unauthOrig") IsNot Nothing Then
                        Try
                            groupClass.ClearGroupProperty(Me.Grupo, "unauthOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message)
                            log = log + vbNewLine + "Error: al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message
                            error_en_log = True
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
                    ' For each entry to remove, the list it is taken from depends on whether
                    ' unauthOrig currently has any value. That check is repeated for every entry,
                    ' so it sees removals made earlier in the same loop.
                    If ElToRemove Then
                        ' The header is logged once, and then each entry is logged before its
                        ' removal is tried. Every entry therefore appears in the log whether or
                        ' not it was removed.
                        log = log + vbNewLine + "permitir recepción de y envío a:"
                        ' Each entry is processed on its own. A failure on one entry is reported
                        ' and the loop moves on to the next.
                        For i = 0 To elementsToRemove.Count - 1
                            log = log + vbNewLine + elementsToRemove(i)
                            ' Example: unauthOrig holds only X and the entries are X then Y. On
                            ' the first pass unauthOrig is set, so X is removed from it. If that
                            ' leaves the attribute empty, the check for Y reads Nothing and Y is
                            ' passed to RemoveOrigAuthGroup instead.
                            If groupClass.GetGroupPropertyObject(Me.Grupo, "unauthOrig") IsNot Nothing Then
                                Try
                                    MailClass.RemoveOrigUnauthGroup(Me.Grupo, elementsToRemove.Item(i))
                                Catch ex As Exception When elementsToRemove(i) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    log = log + vbNewLine + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    error_en_log = True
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
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + elementsToRemove.Item(i) + ex.Message)
                                    log = log + vbNewLine + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + elementsToRemove.Item(i) + ex.Message
                                    error_en_log = True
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
                                    ' This branch is taken whenever unauthOrig reads back as
                                    ' Nothing. It does not first check that the entry is present
                                    ' in authOrig, so how an absent entry is handled rests with
                                    ' RemoveOrigAuthGroup.
                                    MailClass.RemoveOrigAuthGroup(Me.Grupo, elementsToRemove.Item(i))
                                Catch ex As Exception When elementsToRemove(i) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    log = log + vbNewLine + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    error_en_log = True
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
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + elementsToRemove.Item(i) + ex.Message)
                                    log = log + vbNewLine + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + elementsToRemove.Item(i) + ex.Message
                                    error_en_log = True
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
                    ' These choices are tested inside the Else of FromEveryoneRadioButton, so they
                    ' run only when the everyone option was not selected at the start of this
                    ' block. The removals above have already been attempted by this point.
                    If OnlyFromRadioButton.Checked Then 'Permitir solo de
                        log = log + vbNewLine + "permitir mensajes solo de:"
                        If UsersListView.Items.Count = 0 Then
                            ' An empty list only switches the radio buttons back to "everyone".
                            ' The loops below then run zero times, and no attribute is changed in
                            ' this apply.
                            OnlyFromRadioButton.Checked = False
                            ' In Windows Forms, setting Checked from code raises the radio
                            ' button's CheckedChanged event. Any handlers attached to these
                            ' buttons therefore run here, in the middle of this method.
                            FromEveryoneRadioButton.Checked = True
                            ExceptfromRadioButton.Checked = False
                        End If
                        ' ChangeOrigAuthGroup is called at most once. It runs only when at least
                        ' one listed user is already found in unauthOrig, the opposite list.
                        Dim boolExists As Boolean = False
                        ' This first pass only reads. It asks IsInOrigUnauthGroup about every
                        ' listed user, and one match is enough. Example: users A, B and C with
                        ' only B in unauthOrig give three lookups and leave boolExists True.
                        For i = 0 To UsersListView.Items.Count - 1
                            If MailClass.IsInOrigUnauthGroup(Me.Grupo, UsersListView.Items.Item(i).Text) Then
                                boolExists = True
                            End If
                        Next
                        If boolExists Then
                            ' ChangeOrigAuthGroup receives only the group, not the users that
                            ' matched. Whatever it changes is decided inside that method from the
                            ' group's current attributes.
                            MailClass.ChangeOrigAuthGroup(Me.Grupo)
                        End If
                        ' The add pass runs after the possible ChangeOrigAuthGroup call, so the
                        ' IsInOrigAuthGroup checks below see its effect.
                        For i = 0 To UsersListView.Items.Count - 1
                            ' The empty Then branch skips users already in authOrig, so repeated
                            ' applies add no duplicates.
                            If MailClass.IsInOrigAuthGroup(Me.Grupo, UsersListView.Items.Item(i).Text) Then
                            Else
                                Try
                                    ' AddOrigAuthGroup receives the row text exactly as shown in
                                    ' UsersListView. No distinguished-name lookup happens here,
                                    ' unlike the Members page, which passes each row through
                                    ' GetDN.
                                    MailClass.AddOrigAuthGroup(Me.Grupo, UsersListView.Items.Item(i).Text)
                                Catch ex As Exception When UsersListView.Items.Item(i).Text = ""
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    log = log + vbNewLine + "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    error_en_log = True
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
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + UsersListView.Items.Item(i).Text + ex.Message)
                                    log = log + vbNewLine + "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + UsersListView.Items.Item(i).Text + ex.Message
                                    error_en_log = True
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
                    ElseIf ExceptfromRadioButton.Checked Then
                        ' As in the only-from branch, an empty list turns the radio buttons back
                        ' to everyone. The loops below iterate over the same empty list and do
                        ' nothing.
                        If UsersListView.Items.Count = 0 Then
                            OnlyFromRadioButton.Checked = False
                            FromEveryoneRadioButton.Checked = True
                            ExceptfromRadioButton.Checked = False
                        End If

                        log = log + vbNewLine + "permitir recepción de mensajes de cualquiera excepto de:"
                        ' This mirrors the "only from" case. A listed user already found in
                        ' authOrig triggers a single ChangeOrigAuthGroup call before the entries
                        ' are added to unauthOrig.
                        Dim boolExists As Boolean = False
                        For i = 0 To UsersListView.Items.Count - 1
                            If MailClass.IsInOrigAuthGroup(Me.Grupo, UsersListView.Items.Item(i).Text) Then
                                boolExists = True
                            End If
                        Next
                        If boolExists Then
                            ' The same ChangeOrigAuthGroup serves both directions, and here too it
                            ' receives only the group.
                            MailClass.ChangeOrigAuthGroup(Me.Grupo)
                        End If
                        For i = 0 To UsersListView.Items.Count - 1
                            ' Unlike the only-from loop, this one logs every listed user,
                            ' including those skipped because they are already in unauthOrig.
                            log = log + vbNewLine + UsersListView.Items.Item(i).Text
                            ' The empty Then branch skips users already in unauthOrig.
                            If MailClass.IsInOrigUnauthGroup(Me.Grupo, UsersListView.Items.Item(i).Text) Then
                            Else
                                Try
                                    ' AddOrigUnauthGroup receives the raw row text, just as
                                    ' AddOrigAuthGroup does in the only-from branch.
                                    MailClass.AddOrigUnauthGroup(Me.Grupo, UsersListView.Items.Item(i).Text)
                                Catch ex As Exception When UsersListView.Items.Item(i).Text = ""
                                    MsgBox("Error al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    log = log + vbNewLine + "Error: al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    error_en_log = True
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
                                    MsgBox("Error al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + UsersListView.Items.Item(i).Text + ex.Message)
                                    log = log + vbNewLine + "Error: al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + UsersListView.Items.Item(i).Text + ex.Message
                                    error_en_log = True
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
                ' exchgeneralres is cleared here and again near the end of the method, inside the
                ' block that runs when primera is False.
                exchgeneralres = False

            End If

            '-----------------------------------------------------------------
            '                  Exchange Direcciones de mail
            '-----------------------------------------------------------------

            If emaillistchange Then
                ' Only this header is logged for the page. The addresses themselves are not
                ' written to the log.
                log = log + vbNewLine + "Cambios en la lista de direcciones de mail exchange"
                ' j is the position passed to every proxyAddresses insert. It is shared by all the
                ' loops of this page and grows by one after every insert attempt, failed ones
                ' included.
                Dim j As Integer = 0
                ' smtpList holds the proxyAddresses values read before the clear below, because
                ' the non-SMTP entries are restored from it. The list view only supplies the
                ' addresses written with an smtp prefix.
                Dim smtpList As New List(Of Object)
                ' The read can return an array when there are several values, or a single String
                ' when there is one. The two TypeOf tests put either form into smtpList. Any other
                ' result, Nothing included, leaves the list empty, and then no non-SMTP value is
                ' restored.
                Dim valoresProxy As Object = groupClass.GetGroupPropertyObject(Me.Grupo, "proxyAddresses")
                If TypeOf valoresProxy Is Object() Then
                    ' Example: an array of three addresses adds three elements, and a single
                    ' string adds one.
                    smtpList.AddRange(CType(valoresProxy, Object()))
                ElseIf TypeOf valoresProxy Is String Then
                    smtpList.Add(valoresProxy)
                End If

                'Eliminación de la lista de direcciones de mail
                Try
                    ' proxyAddresses is emptied and then rebuilt from the list view, not changed
                    ' entry by entry. If the clear fails, the inserts below still run and add to
                    ' whatever the attribute already held.
                    groupClass.ClearGroupProperty(Me.Grupo, "proxyAddresses")
                Catch ex As Exception
                    MsgBox("Error al eliminar las cuentas de correo del grupo para agregar las nuevas " + ex.Message)
                    log = log + vbNewLine + "Error: al eliminar las cuentas de correo del grupo para agregar las nuevas " + ex.Message
                    error_en_log = True
                    ' Failures while rebuilding the address list bring the mail addresses page to
                    ' the front.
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

                'Insertamos los mail smtp no primary para restaurar la información
                For i = 0 To smtpList.Count - 1
                    ' Each saved value is split on ":" and only element 0, the prefix, is tested.
                    ' Example: "smtp:a@x" gives "smtp" and is skipped, while "sip:b@x" gives "sip"
                    ' and is inserted again. A value with no colon yields the whole text as
                    ' element 0.
                    Dim smtp() As String = smtpList(i).Split(":")
                    ' Entries that match are dropped here because the list view supplies the SMTP
                    ' addresses below. Restoring them from smtpList as well would write those
                    ' addresses twice.
                    If smtp(0) = "smtp" Or smtp(0) = "SMTP" Then

                    Else
                        Try
                            ' Non-SMTP values go in first, at positions 0, 1, 2 and onward, so
                            ' they come before the SMTP addresses written from the list view.
                            groupClass.SetGroupPropertyInsert(Me.Grupo, "proxyAddresses", smtpList(i), j)
                        Catch ex As Exception When smtpList(i) = ""
                            MsgBox("Error, El mail no smtp de la posición " + CStr(i) + "es un string vacio" + ex.Message)
                            log = log + vbNewLine + "Error: El mail no smtp de la posición " + CStr(i) + "es un string vacio" + ex.Message
                            error_en_log = True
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
                            ' The position reported is i, the index in smtpList, not the insert
                            ' position j.
                            MsgBox("Error al insertar el mail no smtp de la posición " + CStr(i) + ex.Message)
                            log = log + vbNewLine + "Error: al insertar el mail no smtp de la posición " + CStr(i) + ex.Message
                            error_en_log = True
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
                        ' j grows only in this Else, so skipped SMTP entries use up no position.
                        ' Example: saved values smtp:a, sip:b and SMTP:c give one insert, sip:b at
                        ' position 0, and leave j at 1.
                        j = j + 1
                    End If
                Next

                'Insertamos los mail primary smtp o los únicos que son smtp
                'Y los demás que son SMTP, cambiamos a smtp, dado que hemos limpiado el atributo,
                'nos obliga a dejar solo uno SMTP en mayuscula

                'Por el alias display name se introduce en los mail del usuario el smtp en mayuscula
                emailListView.Refresh()
                ' Refresh only repaints the control and does not change its items. The row count
                ' read here is the same one the user sees.
                For i = 0 To emailListView.Items.Count - 1
                    ' The ForeColor of each row is the only thing that marks its role, so it has
                    ' to stay in step with the code that paints the list. MediumTurquoise marks
                    ' the primary address, which is written with the upper-case "SMTP:" prefix
                    ' that Exchange reads as the primary reply address. Every other colour is
                    ' written with the lower-case "smtp:" prefix. Example: rows a@x in
                    ' MediumTurquoise and b@x in black, with nothing inserted before them, become
                    ' "SMTP:a@x" at position 0 and "smtp:b@x" at position 1. If two rows carry the
                    ' turquoise colour, both get the upper-case prefix.
                    If emailListView.Items.Item(i).ForeColor = Color.MediumTurquoise Then 'Primary smtp o el unico smtp
                        Try
                            ' Inserting at j continues the numbering from the non-SMTP loop.
                            ' Example: with one non-SMTP value restored, the first list row goes
                            ' in at position 1.
                            groupClass.SetGroupPropertyInsert(Me.Grupo, "proxyAddresses", "SMTP:" + emailListView.Items.Item(i).Text, j)
                        Catch ex As Exception When emailListView.Items.Item(i).Text = ""
                            MsgBox("Error, El mail smtp primario de la posición " + CStr(i) + "es un string vacio" + ex.Message)

                            log = log + vbNewLine + "Error: El mail smtp primario de la posición " + CStr(i) + "es un string vacio" + ex.Message
                            error_en_log = True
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
                            MsgBox("Error al insertar el mail smtp primario de la posición " + CStr(i) + ex.Message)
                            ' As in the loop above, the reported position is the row index i, not
                            ' j.
                            log = log + vbNewLine + "Error: al insertar el mail smtp primario de la posición " + CStr(i) + ex.Message
                            error_en_log = True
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
                        j = j + 1
                    ElseIf emailListView.Items.Item(i).ForeColor = Color.Black Then 'Mail smtp a modificar el User y no primary
                        Try
                            groupClass.SetGroupPropertyInsert(Me.Grupo, "proxyAddresses", "smtp:" + emailListView.Items.Item(i).Text, j)
                        Catch ex As Exception When emailListView.Items.Item(i).Text = ""
                            MsgBox("Error, El mail smtp de la posición " + CStr(i) + "es un string vacio" + ex.Message)
                            log = log + vbNewLine + "Error: El mail smtp de la posición " + CStr(i) + "es un string vacio" + ex.Message
                            error_en_log = True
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
                            MsgBox("Error al insertar el mail smtp de la posición " + CStr(i) + ex.Message)
                            log = log + vbNewLine + "Error: al insertar el mail smtp de la posición " + CStr(i) + ex.Message
                            error_en_log = True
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
                        j = j + 1
                    Else 'Los demás que entran a smtp minisculas y son un alias
                        Try
                            ' Every colour not matched above ends up here. A row with an
                            ' unexpected colour is therefore still written, as a secondary
                            ' address.
                            groupClass.SetGroupPropertyInsert(Me.Grupo, "proxyAddresses", "smtp:" + emailListView.Items.Item(i).Text, j)
                        Catch ex As Exception When emailListView.Items.Item(i).Text = ""
                            MsgBox("Error, El mail smtp de la posición " + CStr(i) + "es un string vacio" + ex.Message)
                            log = log + vbNewLine + "Error: El mail smtp de la posición " + CStr(i) + "es un string vacio" + ex.Message
                            error_en_log = True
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
                            MsgBox("Error al insertar el mail smtp de la posición " + CStr(i) + ex.Message)
                            log = log + vbNewLine + "Error: al insertar el mail smtp de la posición " + CStr(i) + ex.Message
                            error_en_log = True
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
                        j = j + 1
                    End If
                Next
                emaillistchange = False
            End If

            '-----------------------------------------------------------------
            '                Exchange funciones avanzadas
            '-----------------------------------------------------------------

            If exchAdvance Then
                'Display name simple

                If SimpleDisplayNameTextBox.Text <> "" Then
                    ' displayNamePrintable is the simple display name. It is set from its own box
                    ' and is independent of the displayName written on the Exchange general page.
                    log = log + vbNewLine + "displayNamePrintable" + SimpleDisplayNameTextBox.Text
                    Try
                        groupClass.SetGroupProperty(Me.Grupo, "displayNamePrintable", SimpleDisplayNameTextBox.Text)
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al establecer el displayName, no se puede insertar un nombre vacío " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer el displayName, no se puede insertar un nombre vacío " + ex.Message
                        error_en_log = True
                        ' Failures in this section bring the advanced Exchange page to the front.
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
                        MsgBox("Error al establecer el displayName " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer el displayName " + ex.Message
                        error_en_log = True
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
                    ' Like the other clears for empty boxes, this one is outside a Try, so a
                    ' failure here goes to the outer handler.
                    groupClass.ClearGroupProperty(Me.Grupo, "displayNamePrintable")
                End If

                'using exchange
                If ServerComboBox.SelectedIndex = 0 Then
                    ' Index 0 of the server list stands for "no server". Choosing it removes
                    ' msExchExpansionServerName.
                    log = log + vbNewLine + "eliminar servidor exchange"
                    ' The removal line has already been logged, so a failed clear shows the intent
                    ' followed by the error.
                    Try
                        groupClass.ClearGroupProperty(Me.Grupo, "msExchExpansionServerName")
                    Catch ex As Exception
                        MsgBox("Error al eliminar el servidor Exchange asignado al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al eliminar el servidor Exchange asignado al grupo " + ex.Message
                        error_en_log = True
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
                    ' ServidorCN is called twice, once for this line and once for the write, both
                    ' times with the same selected item. A SelectedIndex of -1, meaning no
                    ' selection, is not 0 and also leads here, with SelectedItem then being
                    ' Nothing.
                    log = log + vbNewLine + "asignar servidor exchange:" + GenericClass.ServidorCN(ServerComboBox.SelectedItem)
                    Try
                        ' The attribute receives the value GenericClass.ServidorCN returns for the
                        ' selected item, not the item text itself.
                        groupClass.SetGroupProperty(Me.Grupo, "msExchExpansionServerName", GenericClass.ServidorCN(ServerComboBox.SelectedItem))
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("Error al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar el servidor Exchange al grupo, no se puede insertar un servidor vacío " + ex.Message
                        error_en_log = True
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
                        ' Any failure while assigning the server lands here. The hide and report
                        ' settings below still run.
                        MsgBox("Error al asignar el servidor Exchange al grupo " + ex.Message)
                        log = log + vbNewLine + "Error: al asignar el servidor Exchange al grupo " + ex.Message
                        error_en_log = True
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

                'ocultar de la lista de direcciones
                log = log + vbNewLine + "Ocultar la dirección en las listas de correo"
                ' Both check boxes on this page are written on every apply of the page, not only
                ' when they changed.
                Try
                    ' The check box state goes straight to SetGroupPropertyBool. An unchecked box
                    ' therefore writes False rather than leaving the attribute as it was.
                    groupClass.SetGroupPropertyBool(Me.Grupo, "msExchHideFromAddressLists", HideEchCheckBox.Checked)
                Catch ex As Exception
                    MsgBox(" Error al establecer que se oculte la dirección en las listas de correo " + ex.Message)
                    log = log + vbNewLine + "Error: al establecer que se oculte la dirección en las listas de correo " + ex.Message
                    error_en_log = True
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

                'Fuera de la oficina
                log = log + vbNewLine + "Cambio en la opción fuera de la oficina"
                Try
                    ' oOFReplyToOriginator follows OutOfOfficeCheckBox in the same way. A failure
                    ' here does not stop the report settings below.
                    groupClass.SetGroupPropertyBool(Me.Grupo, "oOFReplyToOriginator", OutOfOfficeCheckBox.Checked)
                Catch ex As Exception
                    MsgBox(" Error al establecer no enviar copia del mensaje al creador del mismo " + ex.Message)
                    log = log + vbNewLine + "Error: al establecer no enviar copia del mensaje al creador del mismo " + ex.Message
                    error_en_log = True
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

                ' With the "don't report" option both flags are forced to False. Otherwise each
                ' flag follows its own radio button.
                If DontReportRadioButton.Checked Then 'Ambos cambiados a falso
                    ' Each report flag has its own Try, so a failure on reportToOwner still lets
                    ' reportToOriginator be written.
                    log = log + vbNewLine + "No enviar copia del mensaje al dueño y el autor del mismo"
                    Try
                        groupClass.SetGroupPropertyBool(Me.Grupo, "reportToOwner", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al dueño del mismo " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer no enviar copia del mensaje al dueño del mismo " + ex.Message
                        error_en_log = True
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
                        groupClass.SetGroupPropertyBool(Me.Grupo, "reportToOriginator", False)
                    Catch ex As Exception
                        MsgBox(" Error al establecer no enviar copia del mensaje al autor del mismo " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer no enviar copia del mensaje al autor del mismo " + ex.Message
                        error_en_log = True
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
                    log = log + vbNewLine + "Cambios en el envío de copia del mensaje al dueño y el autor del mismo"
                    Try
                        ' The two radio buttons are read as separate booleans. Example: with the
                        ' owner option checked and the originator option unchecked, reportToOwner
                        ' gets True and reportToOriginator gets False.
                        groupClass.SetGroupPropertyBool(Me.Grupo, "reportToOwner", ReportOwnerRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al dueño del mismo " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer el envío de la copia del mensaje al dueño del mismo " + ex.Message
                        error_en_log = True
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
                        groupClass.SetGroupPropertyBool(Me.Grupo, "reportToOriginator", ReportOriginatorRadioButton.Checked)
                    Catch ex As Exception
                        MsgBox(" Error al establecer el envío de la copia del mensaje al autor del mismo " + ex.Message)
                        log = log + vbNewLine + "Error: al establecer el envío de la copia del mensaje al autor del mismo " + ex.Message
                        error_en_log = True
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
                exchAdvance = False
            End If

            '-----------------------------------------------------------
            '          Informacion de Administrador del Grupo
            '------------------------------------------------------------

            If primera = False Then
                ' The manager is changed only when its flag is set. An empty box clears managedBy.
                If managedbychanged Then
                    ' An empty box means the manager is being removed. The current managedBy value
                    ' is read first because the membership right has to be withdrawn from that
                    ' earlier manager, and once the clear succeeds the group no longer holds that
                    ' value.
                    If ManagerTextBox.Text = "" Then
                        ' The read is outside the Try. If it fails, the outer handler takes over
                        ' and nothing more in this section runs.
                        Dim anterior As String = groupClass.GetGroupProperty(Me.Grupo, "managedBy")
                        Try
                            groupClass.ClearGroupProperty(Me.Grupo, "managedBy")
                        Catch ex As Exception
                            ' If the clear fails, managedBy still names the old manager. The
                            ' withdrawal below is still attempted when the box is checked.
                            MsgBox("Error al eliminar el administrador del grupo " + ex.Message)
                            log = log + vbNewLine + "Error: al eliminar el administrador del grupo " + ex.Message
                            error_en_log = True
                            ' Failures in this section bring the Managed By page to the front.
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
                        ' This line is logged after the attempt, so it follows any error line the
                        ' attempt produced.
                        log = log + vbNewLine + "Eliminar el administrador del grupo"
                        ' With the box still checked, the right held by the old manager is
                        ' withdrawn. When the box is unchecked, this branch makes no call at all.
                        If ChangelistCheckBox.Checked Then
                            ' GetUserlogonN is called outside the Try, so a failure inside it goes
                            ' to the outer handler. An empty result is only recognised through the
                            ' When user = "" filter, and that filter applies only if the call
                            ' below then throws.
                            Dim user As String = UserClass.GetUserlogonN(anterior)
                            Try
                                ' False withdraws the right. The group is addressed by the current
                                ' Me.Grupo.
                                MailClass.SetManagerCanChangeMembershipList(user, Me.Grupo, False)
                            Catch Ex As Exception When user = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " + Ex.Message)
                                log = log + vbNewLine + "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " + Ex.Message
                                error_en_log = True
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
                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " + ex.Message)
                                log = log + vbNewLine + "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " + ex.Message
                                error_en_log = True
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
                            ' The intended manager is logged before the write. It therefore
                            ' appears in the log even when the write fails and an error line
                            ' follows it.
                            log = log + vbNewLine + "Añadir el administrador del grupo:" + ManagerTextBox.Text
                            Try
                                ' The text box content is written unchanged. managedBy is a
                                ' distinguished-name attribute in Active Directory, so the box has
                                ' to hold a DN. The same text is passed to GetUserlogonN for the
                                ' membership right below.
                                groupClass.SetGroupProperty(Me.Grupo, "managedBy", ManagerTextBox.Text)
                            Catch Ex As Exception When ManagerTextBox.Text = ""
                                MsgBox("Error, el administrador del grupo no puede ser un campo vacío " + Ex.Message)
                                log = log + vbNewLine + "Error: el administrador del grupo no puede ser un campo vacío " + Ex.Message
                                error_en_log = True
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
                                MsgBox("Error al establecer el administrador del grupo " + ex.Message)
                                log = log + vbNewLine + "Error: al establecer el administrador del grupo " + ex.Message
                                error_en_log = True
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
                        ' On every apply of this page, the check box decides whether the manager
                        ' gains or loses the right to change the member list. Unchecking it
                        ' revokes a right granted earlier.
                        If ChangelistCheckBox.Checked Then
                            log = log + vbNewLine + "Dar permisos al administrador para cambiar los miembros del grupo"
                            ' Example: if GetUserlogonN returns "" and the grant then throws, the
                            ' user sees the not-found message. If it returns a name and the call
                            ' fails, the generic message is shown instead.
                            Dim user As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                ' The third argument alone decides between granting and
                                ' withdrawing: True here, and False in the Else branch and in the
                                ' empty-box branch above.
                                MailClass.SetManagerCanChangeMembershipList(user, Me.Grupo, True)
                            Catch Ex As Exception When user = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " + Ex.Message)
                                log = log + vbNewLine + "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " + Ex.Message
                                error_en_log = True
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
                                MsgBox("Error al establecer que el administrador pueda cambiar los miembros del grupo " + ex.Message)
                                log = log + vbNewLine + "Error: al establecer que el administrador pueda cambiar los miembros del grupo " + ex.Message
                                error_en_log = True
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
                            ' The current right is not checked first, so an unchecked box always
                            ' leads to a call with False.
                            log = log + vbNewLine + "Quitar los permisos al administrador para cambiar los miembros del grupo"
                            Dim user As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                            Try
                                MailClass.SetManagerCanChangeMembershipList(user, Me.Grupo, False)
                            Catch Ex As Exception When user = ""
                                MsgBox("Error, no se ha encontrado el usuario introducido en el campo administrador del grupo " + Ex.Message)
                                log = log + vbNewLine + "Error: no se ha encontrado el usuario introducido en el campo administrador del grupo " + Ex.Message
                                error_en_log = True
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
                                MsgBox("Error al establecer que el administrador no pueda cambiar los miembros del grupo " + ex.Message)
                                log = log + vbNewLine + "Error: al establecer que el administrador no pueda cambiar los miembros del grupo " + ex.Message
                                error_en_log = True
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
                    ' The flag is cleared only inside this primera = False block. While primera is
                    ' True, the whole manager section is skipped and managedbychanged keeps its
                    ' value.
                    managedbychanged = False
                End If
            End If

            '------------------------------------------------------------
            '                   Permisos
            '------------------------------------------------------------

            If primera = False Then

                ' This holds a single name. The add pass stores the last user it granted ACEs to,
                ' and the modify pass skips that user. That way the ACEs just written are not
                ' compared and written a second time in the same call. When several new users are
                ' added in one apply, only the last of them is skipped.
                Dim usermodif As String = ""

                ' The three permission passes run in a fixed order: add, then modify, then remove.
                ' Add has to come first because it sets usermodif, which the modify pass reads.
                If usersadd Then 'Si añadimos grupos o usuarios a la hora de actualizar le damos permisos
                    log = log + vbNewLine + "Dar permisos respecto al grupo a:"
                    ' A user counts as new when its text in UsersGroupsListView matches no name in
                    ' the group's DACL exactly. Users already present in the DACL are left to the
                    ' modify pass.
                    Dim byname_list As IList(Of String) = MailClass.GetDaclNamesNT(Me.Grupo)
                    ' Every row of UsersGroupsListView is examined, not only rows added since the
                    ' last apply. The DACL comparison is what separates new users from existing
                    ' ones.
                    For i = 0 To UsersGroupsListView.Items.Count - 1
                        ' exists is reset for each row here, so a match found for one row does not
                        ' carry over to the next.
                        Dim exists As Boolean = False
                        ' Example: DACL names Admins and Ventas with rows Admins and Compras.
                        ' Admins matches and is skipped, while Compras matches nothing and goes on
                        ' to the grant loop.
                        For j = 0 To byname_list.Count - 1
                            If byname_list(j) = UsersGroupsListView.Items(i).Text Then
                                exists = True
                            End If
                        Next
                        If exists = False Then
                            For j = 0 To TodosPermisos.Count - 1
                                If TodosPermisos(j).usuario = UsersGroupsListView.Items(i).Text Then
                                    log = log + vbNewLine + UsersGroupsListView.Items(i).Text
                                    ' k runs from 0 to 9, covering ten permissions. Each k indexes
                                    ' both perms and the row of PermisListView whose first column
                                    ' gives the permission name passed to AddAceToDaclNT. perms
                                    ' and the list rows must stay in the same order for the
                                    ' intended permission to be written.
                                    For k = 0 To 9
                                        ' Allow is tested before deny with ElseIf, so a permission
                                        ' marked both ways gets only an Allow ACE in this pass.
                                        ' Example: allow True and deny True at k = 3 produce one
                                        ' call with "Allow" and none with "deny".
                                        If TodosPermisos(j).perms(k).allow Then
                                            Try
                                                ' The ACE is built against DN, the distinguished
                                                ' name refreshed after any rename, while
                                                ' GetDaclNamesNT above was given Me.Grupo.
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items(k).SubItems.Item(0).Text, "Allow")
                                            Catch ex As Exception
                                                ' The error names the user but not the permission,
                                                ' so several failed ACEs for the same user produce
                                                ' identical lines.
                                                MsgBox("Error al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message)
                                                log = log + vbNewLine + "Error: al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message
                                                error_en_log = True
                                                ' Failures in any of the permission passes bring the
                                                ' Security page to the front.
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
                                        ElseIf TodosPermisos(j).perms(k).deny Then
                                            Try
                                                ' The access type is "deny" in lower case here and
                                                ' "Allow" with a capital above. AddAceToDaclNT
                                                ' receives both strings exactly as written.
                                                MailClass.AddAceToDaclNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message)
                                                log = log + vbNewLine + "Error: al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message
                                                error_en_log = True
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
                                    ' The name is remembered so the modify pass below can skip
                                    ' this user.
                                    usermodif = TodosPermisos(j).usuario
                                End If
                            Next
                        End If
                    Next
                End If

                ' This pass compares the grid with what the DACL holds and writes only the ACEs
                ' that differ, and only for users the DACL already names.
                If permisChange Then
                    log = log + vbNewLine + "Modificar permisos respecto al grupo a:"
                    ' The DACL names are read again here, so users that the add pass just granted
                    ' ACEs to are now found in the DACL. usermodif keeps the last
                    ' of them out of this pass.
                    Dim byname_list As IList(Of String) = MailClass.GetDaclNamesNT(Me.Grupo)
                    Dim exists As Boolean = False
                    ' New Boolean(1) creates two elements, indices 0 and 1. The array is replaced
                    ' by each GetAcePermissionNT call.
                    Dim array_permisos() As Boolean = New Boolean(1) {} 'Array de permisos existentes para el usuario
                    For i = 0 To UsersGroupsListView.Items.Count - 1
                        For j = 0 To byname_list.Count - 1
                            If byname_list(j) = UsersGroupsListView.Items(i).Text Then
                                exists = True
                            End If
                        Next
                        ' Rows not found in the DACL are left to the add pass. This pass only
                        ' touches users that the DACL already lists.
                        If exists Then
                            For j = 0 To TodosPermisos.Count - 1
                                ' The usermodif test comes before the entry is matched, so the
                                ' last user granted in the add pass is passed over for every j.
                                If usermodif <> UsersGroupsListView.Items(i).Text Then 'No actualizamos permisos al borrado todo.
                                    ' And evaluates both operands. The name match and modificado
                                    ' True are both needed for the comparison to run.
                                    If TodosPermisos(j).usuario = UsersGroupsListView.Items(i).Text And TodosPermisos(j).modificado = True Then
                                        ' Only entries flagged modificado are compared against the
                                        ' DACL. Each one costs ten GetAcePermissionNT calls and up
                                        ' to four ACE writes per permission.
                                        For k = 0 To 9
                                            ' array_permisos(0) tells whether the DACL already
                                            ' holds an Allow ACE for this user and permission, and
                                            ' array_permisos(1) whether it holds a Deny ACE. Allow
                                            ' and deny are reconciled independently. An ACE is
                                            ' added when the grid wants it and it is missing, and
                                            ' removed when the grid does not want it and it
                                            ' exists. Example: the grid has allow = False and deny
                                            ' = True, and the DACL has an Allow ACE but no Deny
                                            ' ACE. The result is one RemoveAceFromDaclNT with
                                            ' "Allow" and one AddAceToDaclNT with "deny".
                                            array_permisos = MailClass.GetAcePermissionNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items(k).SubItems.Item(0).Text)
                                            ' The four If blocks are separate rather than chained
                                            ' with ElseIf, so a single k can produce both an Allow
                                            ' change and a deny change. AndAlso skips the DACL
                                            ' side when the grid side is already False.
                                            If TodosPermisos(j).perms(k).allow = True AndAlso array_permisos(0) = False Then
                                                ' The log line is written before the call, so a
                                                ' failed add still shows the attempt, followed by
                                                ' its error.
                                                log = log + vbNewLine + "Añadir permisos respecto al grupo a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.AddAceToDaclNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message)
                                                    log = log + vbNewLine + "Error: al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message
                                                    error_en_log = True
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
                                            If TodosPermisos(j).perms(k).allow = False AndAlso array_permisos(0) = True Then
                                                log = log + vbNewLine + "Quitar permisos respecto al grupo a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    ' Removal passes the same four kinds of argument as
                                                    ' adding: the user text, DN, the permission name
                                                    ' from PermisListView and the access type string.
                                                    MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "Allow")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message)
                                                    log = log + vbNewLine + "Error: al quitar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message
                                                    error_en_log = True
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
                                            If TodosPermisos(j).perms(k).deny = True AndAlso array_permisos(1) = False Then
                                                log = log + vbNewLine + "Añadir permisos respecto al grupo a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.AddAceToDaclNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message)
                                                    log = log + vbNewLine + "Error: al asignar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message
                                                    error_en_log = True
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
                                            If TodosPermisos(j).perms(k).deny = False AndAlso array_permisos(1) = True Then
                                                log = log + vbNewLine + "Quitar permisos respecto al grupo a:" + UsersGroupsListView.Items(i).Text
                                                Try
                                                    MailClass.RemoveAceFromDaclNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "deny")
                                                Catch ex As Exception
                                                    MsgBox("Error al quitar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message)
                                                    log = log + vbNewLine + "Error: al quitar permisos para el grupo a " + UsersGroupsListView.Items(i).Text + ex.Message
                                                    error_en_log = True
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
                                        ' Once all ten permissions are compared, the entry is
                                        ' rebuilt with the same usuario and the old entry's perms,
                                        ' but with modificado False. It is then not compared again
                                        ' until something marks it modified.
                                        Dim nuevoPermiso As New Permissions
                                        nuevoPermiso.usuario = TodosPermisos(j).usuario
                                        nuevoPermiso.modificado = False
                                        nuevoPermiso.perms = TodosPermisos(j).perms
                                        TodosPermisos.RemoveAt(j)
                                        TodosPermisos.Add(nuevoPermiso)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If

                ' The remove pass takes its names from UsersToRemove rather than from the list
                ' view, and it empties that list when it ends.
                If usersremove Then 'Si eliminamos a alguien en el momento de actualizar eliminamos sus permisos
                    Dim byname_list As IList(Of String) = MailClass.GetDaclNamesNT(Me.Grupo)
                    Dim exists As Boolean = False
                    ' posicion starts at -1, and the RemoveAt below runs only once a search has
                    ' set it to an index of 0 or more.
                    Dim posicion As Integer = -1
                    log = log + vbNewLine + "Quitar todos los permisos respecto al grupo a:"
                    For i = 0 To UsersToRemove.Count - 1
                        ' exists is reset for each name, so every entry of UsersToRemove is judged
                        ' on its own DACL match.
                        exists = False
                        ' Example: the name Ana matches a DACL entry such as DOM\Ana through
                        ' Contains. It would also match DOM\Anabel, since only containment is
                        ' tested.
                        For j = 0 To byname_list.Count - 1
                            ' Here a DACL name counts as a match when it contains the user name
                            ' anywhere. The add and modify passes require exact equality instead.
                            If byname_list(j).Contains(UsersToRemove(i)) Then
                                exists = True
                            End If
                        Next
                        If exists Then
                            For j = 0 To TodosPermisos.Count - 1
                                If TodosPermisos(j).usuario = UsersToRemove(i) Then
                                    posicion = j
                                End If
                            Next
                            log = log + vbNewLine + UsersToRemove(i)
                            Try
                                ' RemoveAces takes the user name and Me.Grupo rather than DN,
                                ' addressing the group the same way GetDaclNamesNT does.
                                MailClass.RemoveAces(UsersToRemove.Item(i), Me.Grupo)
                            Catch ex As Exception
                                ' A failed removal names the user in both the dialog and the log,
                                ' and the loop carries on with the next name.
                                MsgBox("Error al quitar todos los permisos para el grupo a " + UsersToRemove(i) + ex.Message)
                                log = log + vbNewLine + "Error: al quitar todos los permisos para el grupo a " + UsersToRemove(i) + ex.Message
                                error_en_log = True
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
                            If posicion >= 0 Then TodosPermisos.RemoveAt(posicion)
                        End If
                    Next
                    ' The list is emptied after the loop whatever the outcome. Names whose removal
                    ' failed are not kept for another attempt.
                    UsersToRemove.Clear()
                End If
                ' Everything from here down runs only when primera is False. That covers the
                ' cursor reset, the single write of the accumulated log, the permission flag reset
                ' and the button states.
                Me.Cursor = Cursors.Default
                ' The text gathered through the whole method is written in one call, to the Log
                ' path under the application directory. Error lines appear between the lines of
                ' the steps around them, in the order the steps ran.
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", log, False, MessageBoxIcon.Information)

                ' Clearing these flags makes a second Apply skip the ACE passes until the Security
                ' page changes again.
                permisChange = False
                usersremove = False
                usersadd = False
                exchgeneralres = False
                ' The buttons are set regardless of any failure above. Apply stays disabled until
                ' another edit, while Accept and Cancel become available.
                AcceptButton.Enabled = True
                ApplyButton.Enabled = False
                CancelButton.Enabled = True
                ' Arbol.PropertiesClosed is the last step, after the log write and the flag
                ' resets. Like them, it runs only when primera is False.
                Arbol.PropertiesClosed()
            End If
        Catch ex As Exception
            ' Anything that no section catches ends here. The message is written to the log file,
            ' and then the End statement stops the whole application at once, without closing the
            ' forms through their normal events.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

#End Region

End Class
