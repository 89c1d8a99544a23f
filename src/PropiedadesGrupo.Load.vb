Imports WindowsApplication1.GenericClass
Imports WindowsApplication1.UserClass
Imports WindowsApplication1.MailClass
Imports WindowsApplication1.GroupClass
Imports System.DirectoryServices
Imports System.IO

Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every tab of the group properties form for the group named in Grupo. Each read sits in
    ''' its own Try, so one failing lookup leaves only its own control as it was and the rest still
    ''' load. A failure shows a message box, appends a line to LogCadena and brings its tab to the
    ''' front. The field-change handlers ignore events while primera is True, so the control
    ''' assignments made here do not count as edits, and the closing lines put the buttons back in
    ''' the unchanged state.
    ''' </summary>
    Private Sub PropiedadesGrupo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Collects one line per failure during Load. It reaches the log file only through the call
        ' at the end of the method, and only when err is True.
        Dim LogCadena As String
        Dim grupoDN As String
        ' Receives the principal names from GetDaclNamesNT. They fill UsersGroupsListView, and the
        ' first of them after sorting is the principal whose permissions are read into the grid.
        Dim adsisusers As IList(Of String)
        ' The DN is used only for the permission lookup. Every property read uses the plain group
        ' name in Grupo.
        grupoDN = GetDN(Grupo)
        ' The form opens on the General tab: that panel is docked to fill and shown, and every
        ' other panel is hidden. A failing section later brings its own panel forward with the
        ' same pattern.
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
        ' primera is True while the controls are filled and is cleared only at the end of Load.
        primera = True
        ' Set by most catch blocks below. The catches of the alias, display name, size limit,
        ' authenticated-only and sender list reads do not set it, so their messages reach the log
        ' file only when some other section also fails.
        Dim err As Boolean = False
        ' This is an exact string match on the systemFlags value. Any other value, including an
        ' empty one, leaves the member-of buttons enabled and the name editable.
        If GetGroupProperty(Grupo, "systemFlags") = "-1946157056" Then
            ' For a group whose systemFlags match this value, the buttons that change the groups
            ' this group belongs to are disabled and the name box becomes read-only.
            AddMemberOfButton.Enabled = False
            RemoveMemberOfButton.Enabled = False
            NameTextBox.ReadOnly = True
        End If
        ' The caption and the editable name both start as the plain group name passed in through
        ' Grupo.
        NameLabel.Text = Grupo
        NameTextBox.Text = Grupo
        ' VB identifiers ignore case, so the lower-case i used by the member, member-of, sender,
        ' address and server loops below is this same I. Each of those loops sets it again from
        ' its own start value.
        Dim I, J As Integer
        Dim F As System.Drawing.Font
        ' Permisos holds the row labels of the permission grid. DACE holds the ten allow and deny
        ' entries read for one principal, one per grid row, and ends up as PERM.perms.
        Dim Permisos(10) As String
        Dim DACE(9) As allowDeny
        ' A ListViewItem built from a String array takes the first element as its text and the
        ' rest as subitems in order, which is how the row arrays below fill their columns.
        Dim lsvItem As ListViewItem
        Dim PERM As Permissions
        Try
            ' A failure here leaves the description box unchanged and, like the other General
            ' reads, points the form back to the General tab.
            DescriptionTextBox.Text = GetGroupProperty(Grupo, "description")
        Catch ex As Exception
            ' Every catch in this handler re-applies the full set of panel visibilities, so
            ' exactly one panel is docked and visible. Sections run in order and each failure
            ' overrides the last, so the tab of the last failing section is the one left on
            ' screen.
            MsgBox("Error al obtener la descripción del grupo " + ex.Message)
            ' LogCadena starts as Nothing, which VB string concatenation treats as empty. Every
            ' entry, including the first, begins with a line break.
            LogCadena = LogCadena + vbCrLf + "Error al obtener la descripción del grupo " + Grupo + ex.Message
            err = True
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
        Try
            ' Fills the General tab's e-mail box. The mail attribute is read again in the Exchange
            ' section, where it decides whether the address list is filled.
            emailTextBox.Text = GetGroupProperty(Grupo, "mail")
        Catch ex As Exception
            MsgBox("Error al obtener el email del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la descripción del grupo " + Grupo + ex.Message
            err = True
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
        Try
            Dim groupType As String
            ' The value comes back as text and is tested by both If statements below, first for
            ' the type and then for the scope.
            groupType = GetGroupProperty(Grupo, "groupType")
            ' groupType is a String compared with numeric literals, so VB converts it to a number.
            ' A non-numeric or empty value throws and lands in the catch below. Or evaluates every
            ' comparison. Any value other than these three is shown as distribution. The other
            ' radio button is disabled, so the type cannot be switched here.
            If groupType = SecurityLocalgroup Or groupType = SecurityGlobalgroup Or groupType = SecurityUniversalgroup Then
                SecurityRadioButton.Checked = True
                DistributionRadioButton.Enabled = False
            Else
                SecurityRadioButton.Enabled = False
                DistributionRadioButton.Checked = True
            End If
            ' Only -2147483644 and 4 count as domain local, and only -2147483646 and 2 as global.
            ' Every other value, including unlisted combinations, falls to universal. The two
            ' unchecked scope buttons are disabled.
            If groupType = SecurityLocalgroup Or groupType = Domainlocalgroup Then
                DomLocalRadioButton.Checked = True
                DomGlobalRadioButton.Enabled = False
                DomUniversalRadioButton.Enabled = False
            ElseIf groupType = SecurityGlobalgroup Or groupType = Globalgroup Then
                DomLocalRadioButton.Enabled = False
                DomGlobalRadioButton.Checked = True
                DomUniversalRadioButton.Enabled = False
            Else
                DomLocalRadioButton.Enabled = False
                DomGlobalRadioButton.Enabled = False
                DomUniversalRadioButton.Checked = True
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el tipo y dominio del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la descripción del grupo " + Grupo + ex.Message
            err = True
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
        ' Two columns, matching the first two entries of each member row array: the logon name and
        ' then the canonical name.
        MembersListView.ShowItemToolTips = True
        MembersListView.View = View.Details
        MembersListView.Columns.Clear()
        MembersListView.Columns.Add("Nombre", 150, HorizontalAlignment.Left)
        MembersListView.Columns.Add("Dirección", 250, HorizontalAlignment.Center)
        ' Columns were cleared and re-added just above, so this only removes rows left from an
        ' earlier fill.
        MembersListView.Items.Clear()
        Try
            ' Nothing means the group has no member attribute, and the members list stays empty
            ' with no message.
            If GetGroupPropertyObject(Grupo, "member") IsNot Nothing Then
                ' GetGroupPropertyObject returns a String when the attribute holds one value and
                ' an Object array when it holds several. Each shape has its own branch.
                If GetGroupPropertyObject(Grupo, "member").GetType IsNot GetType(String) Then
                    ' Each element is one member DN and is turned into text with ToString before
                    ' each use.
                    Dim miembrosGrupo As Object() = GetGroupPropertyObject(Grupo, "member")
                    For i = 0 To miembrosGrupo.Count - 1
                        Dim c As String = miembrosGrupo(i).ToString
                        Dim strArray As String() = c.Split(",")
                        ' This takes the first comma-separated part and drops its first three
                        ' characters, so "CN=Ventas,OU=Grupos,DC=example,DC=com" gives "Ventas".
                        ' It runs outside the per-member Try, so a first part shorter than three
                        ' characters throws to the outer catch and ends the listing of the
                        ' remaining members.
                        Dim commonname As String = strArray(0).Substring(3)
                        Dim UserGroupName As String
                        Try
                            ' Each member DN is tried as a user first, then as a group, then as a
                            ' computer. "No hay Datos" is the value that moves the lookup on to
                            ' the next kind. The computer branch adds the row whatever name it
                            ' gets back.
                            UserGroupName = UserClass.GetUserlogonN(miembrosGrupo(i).ToString)
                            ' GetUserlogonN returned a real name, so the member is treated as a
                            ' user.
                            If UserGroupName <> "No hay Datos" Then
                                ' The array has four slots, but only the name and the canonical
                                ' name are filled, matching the two columns of MembersListView.
                                Dim x As String() = New String(3) {}
                                x(0) = UserGroupName
                                Try
                                    ' The canonical name is looked up by the logon name just
                                    ' found, not by the DN. If that fails, no row is added for
                                    ' this member, but the loop goes on with the next one because
                                    ' this Try sits inside the loop.
                                    x(1) = UserClass.GetUserPropertyRefresh(UserGroupName, "canonicalName")
                                    Dim y As New ListViewItem(x)
                                    MembersListView.Items.Add(y)
                                Catch ex As Exception
                                    MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son usuarios " + ex.Message)
                                    LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre canónico de los miembros del grupo que son usuarios " + Grupo + ex.Message
                                    err = True
                                    ' Any failure while listing members brings the Members tab to
                                    ' the front.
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
                            Else
                                ' Second attempt: the same DN looked up as a group, again
                                ' recognised by a result other than "No hay Datos".
                                UserGroupName = groupClass.GetGrouplogonN(miembrosGrupo(i).ToString)
                                If UserGroupName <> "No hay Datos" Then
                                    Dim x As String() = New String(3) {}
                                    x(0) = UserGroupName
                                    Try
                                        x(1) = groupClass.GetGroupPropertyRefresh(UserGroupName, "canonicalName")
                                        Dim y As New ListViewItem(x)
                                        MembersListView.Items.Add(y)
                                    Catch ex As Exception
                                        MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son grupos " + ex.Message)
                                        LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre canónico de los miembros del grupo que son grupos " + Grupo + ex.Message
                                        err = True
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
                                Else
                                    ' Last attempt: the DN as a computer. Whatever this returns,
                                    ' including "No hay Datos", becomes the row's name, and only a
                                    ' failure of the canonical lookup below keeps the row out.
                                    UserGroupName = GetComputerlogonN(miembrosGrupo(i).ToString)
                                    Dim x As String() = New String(3) {}
                                    x(0) = UserGroupName
                                    Try
                                        x(1) = GetComputerPropertyRefresh(UserGroupName, "canonicalName")
                                        Dim y As New ListViewItem(x)
                                        MembersListView.Items.Add(y)
                                    Catch ex As Exception
                                        MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son equipos " + ex.Message)
                                        LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre canónico de los miembros del grupo que son equipos " + Grupo + ex.Message
                                        err = True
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
                                End If
                            End If

                        Catch ex As Exception
                            ' Catches exceptions from the user, group and computer name lookups of
                            ' one member. That member is skipped and the loop continues with the
                            ' next DN.
                            MsgBox("Error al obtener el nombre de login y canónico de los miembros del grupo " + ex.Message)
                            LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre de login y canónico de los miembros del grupo " + Grupo + ex.Message
                            err = True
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
                Else
                    ' Single-member case: the attribute is one String, so there is no loop and
                    ' each lookup below is made on that one DN.
                    Dim miembroGrupo As String = GetGroupPropertyObject(Grupo, "member").ToString
                    Dim strArray As String() = miembroGrupo.Split(",")
                    Dim commonname As String = strArray(0).Substring(3)
                    Dim UserGroupName As String
                    ' This lookup has no Try of its own, so an exception goes straight to the
                    ' outer members catch and neither the group nor the computer attempt is made.
                    UserGroupName = UserClass.GetUserlogonN(GetGroupPropertyObject(Grupo, "member").ToString)
                    If UserGroupName <> "No hay Datos" Then
                        Dim x As String() = New String(3) {}
                        x(0) = UserGroupName
                        ' Unlike the multi-value branch, this call has no Try of its own. A
                        ' failure goes to the outer members catch, and no row is added.
                        x(1) = UserClass.GetUserPropertyRefresh(UserGroupName, "canonicalName")
                        Dim y As New ListViewItem(x)
                        MembersListView.Items.Add(y)
                    Else
                        Try
                            UserGroupName = groupClass.GetGrouplogonN(GetGroupPropertyObject(Grupo, "member").ToString)
                        Catch ex As Exception
                            MsgBox("Error al obtener el nombre de login de los miembros del grupo que son usuarios " + ex.Message)
                            LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre de login de los miembros del grupo que son usuarios " + Grupo + ex.Message
                            err = True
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
                        ' If GetGrouplogonN threw, UserGroupName still holds "No hay Datos" from
                        ' the user lookup. This test then fails and the member is retried as a
                        ' computer.
                        If UserGroupName <> "No hay Datos" Then
                            Dim x As String() = New String(3) {}
                            x(0) = UserGroupName
                            Try
                                ' If this fails, x(1) stays Nothing and the row is still added
                                ' below with an empty second column, unlike the multi-member
                                ' branch, which leaves the row out.
                                x(1) = groupClass.GetGroupPropertyRefresh(UserGroupName, "canonicalName")
                            Catch ex As Exception
                                MsgBox("Error al obtener el nombre canónico de los miembros que son grupos del usuarios " + ex.Message)
                                LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre canónico de los miembros que son grupos del usuarios " + Grupo + ex.Message
                                err = True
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
                            Dim y As New ListViewItem(x)
                            MembersListView.Items.Add(y)
                        Else
                            Try
                                ' Third attempt for the single member, the computer lookup, now
                                ' inside its own Try.
                                UserGroupName = GenericClass.GetComputerlogonN(GetGroupPropertyObject(Grupo, "member").ToString)
                            Catch ex As Exception
                                MsgBox("Error al obtener el nombre de login de los miembros del grupo que son equipos " + ex.Message)
                                LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre de login de los miembros del grupo que son equipos " + Grupo + ex.Message
                                err = True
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
                            ' If GetComputerlogonN threw, UserGroupName still holds "No hay
                            ' Datos", and that text becomes the row name and is passed to the
                            ' canonical-name lookup.
                            Dim x As String() = New String(3) {}
                            x(0) = UserGroupName
                            Try
                                x(1) = GenericClass.GetComputerPropertyRefresh(UserGroupName, "canonicalName")
                                Dim y As New ListViewItem(x)
                                MembersListView.Items.Add(y)
                            Catch ex As Exception
                                MsgBox("Error al obtener el nombre canónico de los miembros del grupo que son equipos " + ex.Message)
                                LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre canónico de los miembros del grupo que son equipos " + Grupo + ex.Message
                                err = True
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
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Reached by failures outside the inner Trys: reading the member attribute, the DN
            ' split and Substring, the single-member user lookup and the conversion of the value
            ' to Object().
            MsgBox("Error al obtener los miembros del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener los miembros del grupo " + Grupo + ex.Message
            err = True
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
        lsvItem = New System.Windows.Forms.ListViewItem
        GroupsListView.ShowItemToolTips = True
        GroupsListView.View = View.Details
        ' Clear removes the columns as well as the items, so the columns are re-added each time
        ' Load runs.
        GroupsListView.Clear()
        ' Columns added with only a width use the default left alignment.
        GroupsListView.Columns.Add("Name", 150)
        GroupsListView.Columns.Add("Active Directory Folder", 250)
        GroupsListView.Items.Clear()
        Try
            Dim Groups As New List(Of String)
            ' GetGroupGroups supplies the names of the groups this group belongs to. The new list
            ' made above is replaced by this result, and a Nothing result makes Groups.Count throw
            ' into the catch below.
            Groups = GetGroupGroups(Grupo)
            If Groups.Count > 0 Then
                For i = 0 To Groups.Count - 1 Step +1
                    Dim TempGroup As String() = New String(1) {}
                    TempGroup(0) = Groups.Item(i)
                    ' The ordinal test in the next step is case-sensitive, so an address ending in
                    ' "/ventas" for a group named "Ventas" is shown whole, name included.
                    Dim Adress As String = groupClass.getGroupadress(Groups.Item(i))
                    ' This removes the trailing "/" plus the group's name from its address to
                    ' leave the containing folder, so "example.com/Grupos/Ventas" gives
                    ' "example.com/Grupos".
                    TempGroup(1) = If(Adress.EndsWith("/" + Groups.Item(i), StringComparison.Ordinal), Adress.Substring(0, Adress.Length - Groups.Item(i).Length - 1), Adress)
                    lsvItem = New System.Windows.Forms.ListViewItem(TempGroup)
                    GroupsListView.Items.Add(lsvItem)
                Next i
            End If
        Catch ex As Exception
            MsgBox("Error al obtener los grupos de los que el grupo es miembro " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener los grupos de los que el grupo es miembro " + ex.Message
            err = True
            GeneralPanel.Visible = False
            ' A failure while listing the groups this one belongs to brings the Member Of tab to
            ' the front.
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
        Try
            ' If this read itself throws, control goes to the catch at the end of the mail
            ' section, no Exchange control is filled, and the Exchange general tab comes forward.
            If GetGroupProperty(Grupo, "legacyExchangeDN") <> "" Then
                ' A non-empty legacyExchangeDN is the only test for a mail-enabled group. When it
                ' is empty, tieneMAilbox is not set here and none of the Exchange fields below are
                ' filled.
                tieneMAilbox = True
                Try
                    ' Assigning Text raises AliasTextBox_TextChanged, but primera is still True,
                    ' so exchgeneralatr is not set and the buttons keep their state. The same
                    ' holds for every control assignment in Load that has a change handler.
                    AliasTextBox.Text = groupClass.GetGroupProperty(Grupo, "mailNickName")
                Catch ex As Exception
                    MsgBox("Error al obtener el alias del mail del grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el alias del mail del grupo " + ex.Message
                    ' Failures in the alias, display name, size limit, authenticated-only and
                    ' sender list reads bring the Exchange general tab to the front.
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
                Try
                    DisplayNameTextBox.Text = groupClass.GetGroupProperty(Grupo, "displayName")
                Catch ex As Exception
                    MsgBox("Error al obtener el nombre Display del grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre Display del grupo " + ex.Message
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
                Try
                    Dim limit As Integer = groupClass.GetGroupPropertyInteger(Grupo, "delivContLength")
                    ' A delivContLength of 0 is shown as the default size limit. Any other value
                    ' is shown in the KB box, so 2048 shows "2048".
                    If limit = 0 Then
                        ' Checking the radio button raises its CheckedChanged, which does nothing
                        ' while primera is True, so the text box has to be disabled here rather
                        ' than by the handler.
                        ReciveDefaultRadioButton.Checked = True
                        ReciveKBTextBox.Enabled = False
                    Else
                        ReciveKBRadioButton.Checked = True
                        ReciveKBTextBox.Enabled = True
                        ' The number is written through Text, which does not go through the
                        ' KeyPress digit filter. ToString gives plain digits, with a leading minus
                        ' sign for a negative value.
                        ReciveKBTextBox.Text = limit.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener el límite de peso del mensaje que puede recibir el grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el límite de peso del mensaje que puede recibir el grupo " + ex.Message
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
                Try
                    AuthentifiedOnlyCheckBox.Checked = groupClass.GetGroupPropertyBool(Grupo, "msExchRequireAuthToSendTo")
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece que solo puede recibir mensajes de usuarios autenticados el grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el dato que establece que solo puede recibir mensajes de usuarios autenticados el grupo " + ex.Message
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
                ' Clear removes both rows and columns, so the single Name column is added back on
                ' each fill.
                UsersListView.ShowItemToolTips = True
                UsersListView.View = View.Details
                UsersListView.Clear()
                UsersListView.Columns.Add("Name", 150)
                Try
                    ' With And, both lookups always run. When neither authOrig nor unauthOrig is
                    ' set, mail is accepted from everyone and the sender list buttons stay
                    ' disabled.
                    If GetGroupPropertyObject(Grupo, "authOrig") Is Nothing And groupClass.GetGroupPropertyObject(Grupo, "unauthOrig") Is Nothing Then
                        FromEveryoneRadioButton.Checked = True
                        AddExGenButton.Enabled = False
                        RemoveExGenButton.Enabled = False
                    ElseIf GetGroupPropertyObject(Grupo, "authOrig") IsNot Nothing Then
                        If GetGroupPropertyObject(Grupo, "authOrig").GetType Is GetType(String) Then
                            ' Single allowed sender: the one DN is turned into a logon name and
                            ' listed, Only from is selected, and Remove starts disabled.
                            Dim adress As String = GenericClass.GetlogonN(groupClass.GetGroupPropertyObject(Grupo, "authOrig").ToString)
                            TempNode = New System.Windows.Forms.ListViewItem(adress)
                            UsersListView.Items.Add(TempNode)
                            ExceptfromRadioButton.Checked = False
                            OnlyFromRadioButton.Checked = True
                            AddExGenButton.Enabled = True
                            RemoveExGenButton.Enabled = False
                        Else
                            ' Several allowed senders: each DN is listed in turn, and the radio
                            ' button and the two buttons are set once after the loop.
                            Dim authOrig As Object() = GetGroupPropertyObject(Grupo, "authOrig")
                            If authOrig IsNot Nothing Then
                                For i = 0 To (authOrig.Length - 1) Step 1
                                    ' The array element is an Object and is passed as it is to
                                    ' GetlogonN.
                                    Dim adress As String = GenericClass.GetlogonN(authOrig(i))
                                    TempNode = New System.Windows.Forms.ListViewItem(adress)
                                    UsersListView.Items.Add(TempNode)
                                Next i
                                OnlyFromRadioButton.Checked = True
                                AddExGenButton.Enabled = True
                                RemoveExGenButton.Enabled = False
                            End If
                        End If
                    Else
                        ' This branch is reached only when authOrig is Nothing and unauthOrig is
                        ' not, so the array cast below receives a non-null value.
                        If GetGroupPropertyObject(Grupo, "unauthOrig") IsNot Nothing Then
                            ' Blocked senders select Except from, with the same single-value and
                            ' multi-value split as authOrig.
                            If GetGroupPropertyObject(Grupo, "unauthOrig").GetType Is GetType(String) Then
                                Dim adress As String = GenericClass.GetlogonN(GetGroupPropertyObject(Grupo, "unauthOrig").ToString)
                                TempNode = New System.Windows.Forms.ListViewItem(adress)
                                UsersListView.Items.Add(TempNode)
                                ExceptfromRadioButton.Checked = True
                                OnlyFromRadioButton.Checked = False
                                AddExGenButton.Enabled = True
                                RemoveExGenButton.Enabled = False
                            Else
                                Dim unauthOrig As Object() = groupClass.GetGroupPropertyObject(Grupo, "unauthOrig")
                                For i = 0 To (unauthOrig.Length - 1) Step 1
                                    Dim adress As String = GenericClass.GetlogonN(unauthOrig(i))
                                    TempNode = New System.Windows.Forms.ListViewItem(adress)
                                    UsersListView.Items.Add(TempNode)
                                Next i
                                ExceptfromRadioButton.Checked = True
                                AddExGenButton.Enabled = True
                                RemoveExGenButton.Enabled = False
                            End If
                        End If
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener los usuarios de los que puede recibir mensajes el grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener los usuarios de los que puede recibir mensajes el grupo " + ex.Message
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
                Try
                    Dim proxies As Object = groupClass.GetGroupPropertyObject(Grupo, "proxyAddresses")
                    ' A single String is wrapped in a one-element array so the loop below treats
                    ' both shapes the same. Nothing fails the TypeOf test and stays Nothing.
                    Dim proxy As Object() = If(TypeOf proxies Is String, New Object() {proxies}, proxies)
                    ' The mail attribute read here decides, below, whether any address is listed
                    ' at all.
                    Dim MailAdress As String = groupClass.GetGroupProperty(Grupo, "mail")
                    emailListView.ShowItemToolTips = True
                    emailListView.View = View.Details
                    emailListView.Columns.Clear()
                    emailListView.Columns.Add("dirección", 300)
                    emailListView.Items.Clear()
                    ' Addresses are listed only when mail is non-empty. If proxyAddresses is
                    ' Nothing, the Length call throws and the catch switches to the mail tab.
                    If MailAdress <> "" Then
                        For i = 0 To (proxy.Length - 1) Step 1
                            Dim adress As String() = proxy(i).split(":")
                            If adress(0) = "smtp" Then
                                adress(0) = adress(0) + ":"
                                TempNode = New System.Windows.Forms.ListViewItem(adress)
                                ' Secondary addresses are added as plain text rows in the default
                                ' color.
                                emailListView.Items.Add(adress(1))
                            End If
                            ' An upper-case SMTP prefix marks the primary address in
                            ' proxyAddresses, which is why only those rows are drawn in
                            ' MediumTurquoise.
                            If adress(0) = "SMTP" Then
                                ' The primary address row holds only the text after the colon. Its
                                ' place in the list follows the order of proxyAddresses, so it can
                                ' appear between secondary rows.
                                adress(0) = adress(0) + ":"
                                TempNode = New System.Windows.Forms.ListViewItem(adress(1))
                                TempNode.ForeColor = Color.MediumTurquoise
                                emailListView.Items.Add(TempNode)
                            End If
                        Next i
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener las direcciones de correo del grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener las direcciones de correo del grupo " + ex.Message
                    err = True
                    GeneralPanel.Visible = False
                    ' A failure here brings the E-mail addresses tab to the front and, unlike the
                    ' Exchange general reads, sets err.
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
                Dim TempSimpleDN As String
                Try
                    ' A later edit of this box sets exchAdvance through
                    ' SimpleDisplayNameTextBox_TextChanged; this assignment does not, because
                    ' primera is True.
                    SimpleDisplayNameTextBox.Text = groupClass.GetGroupProperty(Grupo, "displayNamePrintable")
                    TempSimpleDN = SimpleDisplayNameTextBox.Text
                Catch ex As Exception
                    MsgBox("Error al obtener el displayName del grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el displayName del grupo " + ex.Message
                    err = True
                    GeneralPanel.Visible = False
                    ' Failures in the simple display name, server list, current server, flag and
                    ' administrative group reads bring the Exchange advanced tab to the front.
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
                    Dim servers As New List(Of String)
                    ' If CargarServidoresGeneral returns Nothing, the all-servers entry is still
                    ' added before servers.Count throws into the catch.
                    servers = GenericClass.CargarServidoresGeneral()
                    ' Index 0 is always this entry, and the selection code below relies on that
                    ' position. Items are added without clearing, so every run of Load appends
                    ' another copy.
                    ServerComboBox.Items.Add("Todos los servidores del sistema")
                    If servers.Count > 0 Then
                        For i = 0 To (servers.Count - 1) Step 1
                            ServerComboBox.Items.Add(servers.Item(i))
                        Next i
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener los servidores del dominio para el grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener los servidores del dominio para el grupo " + ex.Message
                    err = True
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
                    ' The stored expansion server value is matched against the combo box entries
                    ' added just above, so it depends on that list having loaded.
                    Dim serverActual As String = groupClass.GetGroupProperty(Grupo, "msExchExpansionServerName")
                    ' An empty msExchExpansionServerName selects the first entry. Otherwise a
                    ' server is selected when its name appears anywhere in the stored value, and
                    ' the last matching index wins. If nothing matches, the selection is left
                    ' unchanged.
                    If serverActual = "" Then
                        ' Index 0 is the all-servers entry. Setting SelectedIndex raises
                        ' ServerComboBox_SelectedIndexChanged, which primera keeps from setting
                        ' exchAdvance.
                        ServerComboBox.SelectedIndex = 0
                    Else
                        For i = 0 To (ServerComboBox.Items.Count - 1)
                            ' Items(i) is an Object and is converted to String for Contains. A
                            ' value ending in "cn=MAIL1" with "MAIL1" at index 2 selects index 2.
                            ' The all-servers entry is tested too and is picked only if its own
                            ' text appears in the value.
                            If serverActual.Contains(ServerComboBox.Items(i)) Then
                                ServerComboBox.SelectedIndex = i
                            End If
                        Next i
                    End If
                Catch ex As Exception
                    MsgBox("Error al obtener el servidor de correo actual del grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el servidor de correo actual del grupo " + ex.Message
                    err = True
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
                Dim TempHideEch As Boolean
                Try
                    ' The hide, out-of-office and report-to-owner reads copy each stored Boolean
                    ' straight into its control; their change handlers set exchAdvance only after
                    ' Load.
                    HideEchCheckBox.Checked = groupClass.GetGroupPropertyBool(Grupo, "msExchHideFromAddressLists")
                    TempHideEch = HideEchCheckBox.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si el correo no aparece en las listas de direcciones de correo adjuntas " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el dato que establece si el correo no aparece en las listas de direcciones de correo adjuntas " + ex.Message
                    err = True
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
                Dim TempOutOfOffice As Boolean
                Try
                    OutOfOfficeCheckBox.Checked = groupClass.GetGroupPropertyBool(Grupo, "oOFReplyToOriginator")
                    TempOutOfOffice = OutOfOfficeCheckBox.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si el correo está en modo fuera-de-la-oficina " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el dato que establece si el correo está en modo fuera-de-la-oficina " + ex.Message
                    err = True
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
                Dim TempReportOwner As Boolean
                Try
                    ' The owner radio button follows reportToOwner directly; the reply-to-no-one
                    ' button is settled after the originator value below.
                    ReportOwnerRadioButton.Checked = groupClass.GetGroupPropertyBool(Grupo, "reportToOwner")
                    TempReportOwner = ReportOwnerRadioButton.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si la recepción de correo genera avisos para el dueño de la dirección de correo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el dato que establece si la recepción de correo genera avisos para el dueño de la dirección de correo " + ex.Message
                    err = True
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
                Dim TempReportOriginator, TempDontReport As Boolean
                Try
                    ReportOriginatorRadioButton.Checked = groupClass.GetGroupPropertyBool(Grupo, "reportToOriginator")
                    TempReportOriginator = ReportOriginatorRadioButton.Checked
                    ' Reply to no one is checked only when both stored flags are false. It runs
                    ' after the owner and originator values have been applied, so it sees both.
                    If ReportOwnerRadioButton.Checked = False And ReportOriginatorRadioButton.Checked = False Then
                        DontReportRadioButton.Checked = True
                    Else
                        DontReportRadioButton.Checked = False
                    End If
                    TempDontReport = DontReportRadioButton.Checked
                Catch ex As Exception
                    MsgBox("Error al obtener el dato que establece si la recepción de correo genera avisos para el emisor del mensaje " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el dato que establece si la recepción de correo genera avisos para el emisor del mensaje " + ex.Message
                    err = True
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
                    ' legacyExchangeDN is read again here, this time to find the administrative
                    ' group name for its label.
                    Dim TempADMInfoFolder As String = groupClass.GetGroupProperty(Grupo, "legacyExchangeDN")
                    ' The DN is split on "/" and the third part is taken with "ou=" removed.
                    ' "/o=Org/ou=Admin Group/cn=Recipients/cn=ventas" splits into "", "o=Org",
                    ' "ou=Admin Group", and so on, which gives "Admin Group". Fewer than three
                    ' parts throws into the catch.
                    Dim strArray As String() = TempADMInfoFolder.Split("/")
                    ' String.Replace is ordinal and case-sensitive, so an upper-case "OU=" prefix
                    ' stays in the label, and every "ou=" in the part is removed, not only the
                    ' leading one.
                    Dim TempAdminFolder As String = strArray(2).Replace("ou=", "")
                    AdministrativeGroupLabel.Text = TempAdminFolder
                Catch ex As Exception
                    MsgBox("Error al obtener el grupo administrativo del correo del grupo " + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el grupo administrativo del correo del grupo " + ex.Message
                    err = True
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

        Catch ex As Exception
            ' err is not set here either, so a failure in the mail check alone is not written to
            ' the log file.
            MsgBox("Error al obtener el dato que establece si el grupo tiene cuenta de correo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener el dato que establece si el grupo tiene cuenta de correo " + ex.Message
            GeneralPanel.Visible = False
            ' When the mail check throws, none of the Exchange controls are filled, and the
            ' Exchange general tab comes forward.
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
        Try
            ' With no manager, only the button that picks one stays enabled; the checkbox,
            ' Properties and Clear act on an existing manager.
            If GetGroupProperty(Grupo, "managedBy") = "" Then
                ChangelistCheckBox.Enabled = False
                changeButton.Enabled = True
                PropertiesButton.Enabled = False
                ClearButton.Enabled = False
            Else
                ' The manager's logon name comes from the managedBy value. That logon name,
                ' together with the group name, decides the "manager can change the member list"
                ' checkbox.
                ManagerTextBox.Text = groupClass.GetGroupProperty(Grupo, "managedBy")
                ' With a manager set, all four manager controls are enabled before the permission
                ' check, so they stay enabled even if that check throws.
                ChangelistCheckBox.Enabled = True
                changeButton.Enabled = True
                PropertiesButton.Enabled = True
                ClearButton.Enabled = True
                Dim ManagerNTadress As String = UserClass.GetUserlogonN(ManagerTextBox.Text)
                ' Setting Checked raises ChangelistCheckBox_CheckedChanged, which primera keeps
                ' from setting managedbychanged.
                ChangelistCheckBox.Checked = mailClass.managerCanChangeMembershipList(ManagerNTadress, Grupo)
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el administrador del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener el administrador del grupo " + ex.Message
            err = True
            GeneralPanel.Visible = False
            ' A failure in the manager section brings the Managed By tab to the front. If it came
            ' from the permission check, the manager name already shown stays in the box.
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
        Try
            ' Canonical name, object class, dates and USN values all belong to the Object tab, and
            ' each failure there brings that tab forward.
            canonicoTextBox.Text = GetGroupPropertyRefresh(Grupo, "canonicalName")
        Catch ex As Exception
            MsgBox("Error al obtener el nombre canónico del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener el nombre canónico del grupo " + ex.Message
            err = True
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
        End Try
        Try
            ObjClassLabel.Text = GetGroupPropertyOIdentifier(Grupo, "objectClass")
        Catch ex As Exception
            MsgBox("Error al obtener la clase de objeto del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la clase de objeto del grupo " + ex.Message
            err = True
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
        End Try
        Try
            Dim dtfecha As DateTime
            dtfecha = GenericClass.GetDateProperty(Grupo, "WhenCreated")
            ' CurrentTimeZone is the machine's zone when this runs, so the same stored time can
            ' show differently on machines in other zones.
            Dim zone As System.TimeZone = System.TimeZone.CurrentTimeZone
            ' The stored UTC time is converted to the machine's local time, with its daylight
            ' saving offset for that date.
            dtfecha = zone.ToLocalTime(DateTime.SpecifyKind(dtfecha, DateTimeKind.Utc))
            ' Assigning a DateTime to Text converts it with the current culture's general date and
            ' time format.
            WhenCreatedLabel.Text = dtfecha
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la fecha de creación del grupo " + ex.Message
            err = True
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
        End Try
        Try
            Dim dtfecha As DateTime
            dtfecha = GenericClass.GetDateProperty(Grupo, "WhenChanged")
            Dim zone As System.TimeZone = System.TimeZone.CurrentTimeZone
            ' The same conversion to local time as for the creation date.
            dtfecha = zone.ToLocalTime(DateTime.SpecifyKind(dtfecha, DateTimeKind.Utc))
            WhenChangedLabel.Text = dtfecha
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la fecha de modificación del grupo " + ex.Message
            err = True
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
        End Try
        Try
            ' The USN is shown as the text returned by GetGroupPropertyLargeInterval, with no
            ' further formatting.
            uSNChangedLabel.Text = GetGroupPropertyLargeInterval(Grupo, "uSNChanged")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de creación USN del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la fecha de creación USN del grupo " + ex.Message
            err = True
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
        End Try
        Try
            uSNCreatedLabel.Text = GetGroupPropertyLargeInterval(Grupo, "usNCreated")
        Catch ex As Exception
            MsgBox("Error al obtener la fecha de modificación USN del grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener la fecha de modificación USN del grupo " + ex.Message
            err = True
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
        End Try
        UsersGroupsListView.ShowItemToolTips = True
        UsersGroupsListView.View = View.Details
        ' Clear drops the old rows and columns; the one unnamed wide column makes the list read as
        ' a single column of names.
        UsersGroupsListView.Clear()
        UsersGroupsListView.Columns.Add("", 380, HorizontalAlignment.Left)
        Try
            ' Each name returned by GetDaclNamesNT becomes one row. A Nothing result makes Count
            ' throw into the catch, and the Security tab opens.
            adsisusers = GetDaclNamesNT(Grupo)
            For i = 0 To adsisusers.Count - 1
                Dim PermItem As New ListViewItem(adsisusers.Item(i).ToString)
                UsersGroupsListView.Items.Add(PermItem)
            Next i
        Catch ex As Exception
            MsgBox("Error al obtener los objetos con permisos sobre el grupo " + ex.Message)
            LogCadena = LogCadena + vbCrLf + "Error al obtener los objetos con permisos sobre el grupo " + Grupo + ex.Message
            err = True
            GeneralPanel.Visible = False
            ' A failure while listing the principals brings the Security tab to the front, and
            ' with no rows the permission read below is skipped.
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
        ' Setting the sort reorders the items already loaded, which changes which entry index 0
        ' refers to below.
        UsersGroupsListView.Sorting = SortOrder.Ascending
        ' 254 marks a set permission and 168 an unset one. Both are drawn in this Wingdings font.
        F = New System.Drawing.Font("Wingdings", 12!, System.Drawing.FontStyle.Regular)
        ' The three columns are added without clearing first, so a second Load on the same form
        ' instance would add columns and rows again.
        PermisListView.Columns.Add("Permiso", 300, HorizontalAlignment.Left)
        PermisListView.Columns.Add("Allow", 40, HorizontalAlignment.Center)
        PermisListView.Columns.Add("Deny", 40, HorizontalAlignment.Center)
        ' The order of these labels fixes each index everywhere: entry 1 and entry 8 are the two
        ' that AddPButton_Click grants by default, and DACE and every perms array use the same
        ' positions.
        Permisos(0) = "Control total"
        Permisos(1) = "Lectura"
        Permisos(2) = "Escritura"
        Permisos(3) = "Crear todos los objetos hijo"
        Permisos(4) = "Eliminar todos los objetos hijo"
        Permisos(5) = "Añadirse/Eliminarse a sí mismo como miembro"
        Permisos(6) = "Enviar como"
        Permisos(7) = "Enviar a"
        Permisos(8) = "Leer opciones de teléfono y correo"
        Permisos(9) = "Escribir opciones de teléfono y correo"
        With PermisListView
            ' This assumes PermisListView was empty, so that Items(I) is the row just added for
            ' Permisos(I). Rows 0 to 9 match DACE(0) to DACE(9) by position. Permisos has 11
            ' slots, and only the first 10 are used.
            For I = 0 To 9
                .Items.Add(Permisos(I))
                ' Without this, subitems would take the row's style, and the Wingdings font and
                ' colors set on each cell below would not show.
                .Items(I).UseItemStyleForSubItems = False
                ' Each row starts with Allow marked and Deny clear. These marks stay on screen
                ' when UsersGroupsListView is empty, since only a loaded principal redraws them.
                .Items(I).SubItems.Add(Chr(254))
                .Items(I).SubItems.Add(Chr(168))
                .Items(I).SubItems(1).ForeColor = Color.Black
                .Items(I).SubItems(1).Font = F
                .Items(I).SubItems(2).ForeColor = Color.Black
                .Items(I).SubItems(2).Font = F
                ' ReDim without Preserve reallocates the array on every pass. After the loop,
                ' bOWCheck has 10 elements, all at their default value.
                ReDim bOWCheck(I)
            Next I
        End With
        If UsersGroupsListView.Items.Count > 0 Then
            ' J stays 0, so only the first entry of UsersGroupsListView is read. Because of the
            ' ascending sort set earlier, that is the alphabetically first principal name, not the
            ' first one GetDaclNamesNT returned.
            J = 0
            ' fallo records whether any of the ten permission reads failed, and is stored with the
            ' entry as fallido.
            Dim fallo As Boolean = False
            For I = 0 To 9
                Try
                    Dim temp As Boolean()
                    ' The row's display text from Permisos is passed as the permission argument.
                    ' Renaming or reordering an entry in Permisos changes what is requested for that
                    ' row. temp(0) to temp(3) are read as allow, deny, fijoA and fijoD.
                    temp = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(J).Text, grupoDN, PermisListView.Items(I).SubItems(0).Text)
                    ' temp(2) and temp(3) are copied first. If the call returns fewer than four
                    ' values, the exception lands in the catch and DACE(I) keeps its defaults plus
                    ' any flag copied before the failing index.
                    DACE(I).fijoA = temp(2)
                    DACE(I).fijoD = temp(3)
                    ' Allow and deny simply copy temp(0) and temp(1).
                    If temp(0) Then
                        DACE(I).allow = True
                    Else
                        DACE(I).allow = False
                    End If
                    If temp(1) Then
                        DACE(I).deny = True
                    Else
                        DACE(I).deny = False
                    End If
                Catch ex As Exception
                    ' A failed row is still stored below with whatever DACE(I) held, which is all
                    ' False unless set before the exception. The loop carries on with the next
                    ' permission.
                    fallo = True
                    MsgBox("Error al obtener el permiso " + PermisListView.Items(I).SubItems(0).Text + "sobre el grupo" + grupoDN + "concedido a " + UsersGroupsListView.Items(J).Text + ex.Message)
                    LogCadena = LogCadena + vbCrLf + "Error al obtener el permiso " + PermisListView.Items(I).SubItems(0).Text + "sobre el grupo" + grupoDN + "concedido a " + UsersGroupsListView.Items(J).Text + ex.Message
                    err = True
                    GeneralPanel.Visible = False
                    ' A failing permission read also brings the Security tab forward.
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
            Next I
            ' perms refers to the DACE array itself, because assigning an array copies the
            ' reference, not the elements.
            PERM.perms = DACE
            PERM.modificado = False
            PERM.fallido = fallo
            ' Only the principal at index J = 0 is evaluated. With no entries in
            ' UsersGroupsListView, none of this runs.
            PERM.usuario = UsersGroupsListView.Items(J).Text
            TodosPermisos.Add(PERM)
            UGNameLabel.Text = TodosPermisos(0).usuario
            ' Redraws the ten rows from the stored entry with the same marks and colors that
            ' RemovePButton_Click uses after a removal.
            For I = 0 To 9
                If TodosPermisos(0).perms(I).allow = True Then
                    With PermisListView
                        .Items(I).SubItems(1).Text = Chr(254)
                        ' A set flag is drawn in DarkGray when fijoA is true and in black otherwise.
                        ' Unset marks are always black.
                        If TodosPermisos(0).perms(I).fijoA Then
                            .Items(I).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            .Items(I).SubItems(1).ForeColor = Color.Black
                        End If
                    End With
                Else
                    With PermisListView
                        .Items(I).SubItems(1).Text = Chr(168)
                        .Items(I).SubItems(1).ForeColor = Color.Black
                    End With
                End If
                If TodosPermisos(0).perms(I).deny = True Then
                    With PermisListView
                        .Items(I).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(I).fijoD Then
                            .Items(I).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            .Items(I).SubItems(2).ForeColor = Color.Black
                        End If
                    End With
                Else
                    With PermisListView
                        .Items(I).SubItems(2).Text = Chr(168)
                        .Items(I).SubItems(2).ForeColor = Color.Black
                    End With
                End If
            Next I
        End If
        If err Then
            ' The accumulated text is written to the "Log" path under the application folder only
            ' when err was set.
            Log(My.Application.Info.DirectoryPath & "\Log", LogCadena, False, MessageBoxIcon.Asterisk)
        End If
        ' From here on, the field-change handlers record edits in exchgeneralatr, exchAdvance and
        ' managedbychanged and enable the buttons.
        primera = False
        ' Accept and Apply are disabled after filling, so the loaded values count as unchanged
        ' until the user edits something.
        AcceptButton.Enabled = False
        ' Cancel stays enabled so the form can always be closed; CancelButton_Click only closes
        ' it.
        CancelButton.Enabled = True
        ApplyButton.Enabled = False
    End Sub

End Class
