' Tracks pending edits on the user-properties form. Once primera is False, most handlers enable
' AcceptButton, CancelButton and ApplyButton, and some also raise a per-area flag recording which
' part changed: emaillistchange, groupslviewchanged, ExchOpGchange, perfilpath, scriptpath,
' Hlocpath or HConnectPath. The email and group lists are edited in their ListViews, with the
' primary entry marked by the MediumTurquoise fore color, and removed groups are queued in
' removeGroups under groupsToRemove. Other buttons open modal dialogs (Añadir, email) whose
' results are read afterwards from Objeto, Nmail and NType, or hand Usuario to a mail-settings
' form through LoadUser before showing it.
Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Like most handlers here, it does nothing while primera is True, so filling controls while
    ''' that flag is set doesn't mark the form as changed; once it is False, any edit makes Accept,
    ''' Cancel and Apply clickable.
    ''' </summary>
    Private Sub AliasTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AliasTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub ALtaPX400CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ALtaPX400CheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LockedCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LockedCheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub canonicoTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles canonicoTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    Private Sub EchPropertiesLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    Private Sub emailTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles emailTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    Private Sub FirstNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
            ' The full name is rebuilt only for edits made while primera is False; while it is
            ' True, FullNameTextBox keeps whatever text it was given.
            ActualizarFullNameTextBox()
        End If
    End Sub

    Private Sub LastNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
            ActualizarFullNameTextBox()
        End If
    End Sub


    Private Sub FullNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If

    End Sub
    Private Sub ActualizarFullNameTextBox()
        ' "Ana" and "Ruiz" give "Ana Ruiz". An empty last name gives "Ana" with no trailing space,
        ' while an empty first name gives "Ruiz" with no leading space. Setting the text raises
        ' FullNameTextBox_TextChanged, and a manual edit of the full name is overwritten on the
        ' next first- or last-name change.
        If FirstNameTextBox.Text <> "" AndAlso LastNameTextBox.Text <> "" Then
            FullNameTextBox.Text = FirstNameTextBox.Text & " " & LastNameTextBox.Text
        Else
            FullNameTextBox.Text = FirstNameTextBox.Text & LastNameTextBox.Text
        End If
    End Sub

    Private Sub DisplayNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonNTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Makes the selected address the primary one.
    ''' </summary>
    Private Sub OPrimarymailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OPrimarymailButton.Click
        ' Set even when nothing is selected, so any click marks the email list as changed.
        emaillistchange = True
        If emailListView.SelectedItems.Count <> 0 Then
            ' The MediumTurquoise fore color is what marks the primary address, and
            ' RemovemailButton_Click checks it to refuse removal.
            emailListView.SelectedItems(0).ForeColor = Color.MediumTurquoise
            ' Copying the address into emailTextBox also raises emailTextBox_TextChanged.
            emailTextBox.Text = emailListView.SelectedItems(0).Text
            Dim correo As String
            correo = emailListView.SelectedItems(0).SubItems(0).Text
            ' Every other row goes back to black, so only one distinct address stays marked, and
            ' rows whose text equals the chosen one keep their color. With rows a and b, b
            ' turquoise and a selected, a turns turquoise and b turns black.
            For a = 0 To emailListView.Items.Count - 1
                If emailListView.Items(a).SubItems(0).Text <> correo Then
                    emailListView.Items(a).ForeColor = Color.Black
                End If
            Next
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If
    End Sub

    Private Sub AcExEofRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcExEofRadioButton.Click
        ' Only a checked radio button enables the expiry date picker, and
        ' AcExNeverRadioButton_Click disables it again.
        If AcExEofRadioButton.Checked = True Then
            ExDateTimePicker.Enabled = True
            If primera = False Then

                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If


    End Sub

    Private Sub DirpefilTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirpefilTextBox.TextChanged
        If primera = False Then
            ' perfilpath, like scriptpath and Hlocpath below, is raised only for edits made while
            ' primera is False, and records which path field changed.
            perfilpath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub scriptdirTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles scriptdirTextBox.TextChanged
        If primera = False Then
            scriptpath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub HlocPathTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HlocPathTextBox.TextChanged
        If primera = False Then
            Hlocpath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    Private Sub AddMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMemberOfButton.Click
        ' Set before the dialog opens, so the group list counts as changed even if nothing is
        ' added.
        groupslviewchanged = True
        ' Añadir is limited to groups and shown modally, and the chosen name is read afterwards
        ' from Objeto.
        Añadir.Solo("group")
        Añadir.ShowDialog()

        Dim existe As Boolean = False
        Dim userGroups() As String
        ' Groups the user already belongs to in the directory also count, unless they were removed
        ' from the list in this window and are queued for removal.
        userGroups = UserClass.GetUserGroups(Usuario)

        existe = False

        ' Example: with directory groups A and B and removeGroups holding B, choosing B again is
        ' allowed while choosing A is rejected.
        For a = 0 To userGroups.Length - 1

            If userGroups(a) = Objeto AndAlso Not (groupsToRemove = True AndAlso Array.IndexOf(removeGroups, Objeto) >= 0) Then
                existe = True
            End If
        Next

        For a = 0 To GroupsListView.Items.Count - 1
            ' A whole-name match: "Ventas" finds the row "Ventas" but not "Ventas2".
            If GroupsListView.Items(a).SubItems(0).Text = Objeto Then

                existe = True

            End If
        Next

        ' Checks run in order, empty choice first and then membership, so an empty Objeto never
        ' reaches the directory lookup.
        If Objeto = "" Then
            MsgBox("No se ha elegido ningún grupo a insertar")
        ElseIf existe = True Then
            MsgBox("El usuario ya pertenece a ese grupo")
        ElseIf Objeto IsNot Nothing Then

            Dim pathCanonico As String
            ' The new row holds the group name in column 0 and its canonicalName from the
            ' directory in column 1, matching the SubItems(0) name that the membership check and
            ' the remove handler read.
            pathCanonico = groupClass.GetGroupPropertyRefresh(Objeto, "canonicalName")
            Dim identifyitems(1) As String
            identifyitems(0) = Objeto
            identifyitems(1) = pathCanonico
            Dim lvitem As New ListViewItem(identifyitems)
            GroupsListView.Items.Add(lvitem)
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If

    End Sub

    Private Sub RemoveMemberOfButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveMemberOfButton.Click
        Dim listSelect As System.Windows.Forms.ListView.SelectedListViewItemCollection = GroupsListView.SelectedItems
        If listSelect.Count > 0 Then
            groupslviewchanged = True
            Dim contador As Integer
            contador = 0
            ' grupos is sized to the whole selection. A skipped primary group leaves its slot at
            ' the end as Nothing, and those slots are carried into removeGroups too.
            Dim grupos(listSelect.Count - 1) As String

            For Each item As ListViewItem In listSelect
                ' The primary group is marked by the MediumTurquoise fore color and is never
                ' removed from the list.
                If item.ForeColor = Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar el grupo primario")
                Else
                    grupos(contador) = item.SubItems(0).Text
                    contador = contador + 1
                    item.Remove()
                End If
            Next

            ' Earlier removals are kept. With removeGroups holding 2 names and 3 newly removed,
            ' contador is 2, the array is resized to indexes 0..4, and the new names fill 2..4.
            If groupsToRemove = True Then
                contador = removeGroups.Length
                ReDim Preserve removeGroups(contador + grupos.Length - 1)
                For a = 0 To grupos.Length - 1
                    removeGroups(contador + a) = grupos(a)
                Next
            Else
                ' On the first removal, removeGroups simply takes grupos.
                removeGroups = grupos
            End If


            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
            ' Set last, so the first removal replaces removeGroups and every later one appends to
            ' it.
            groupsToRemove = True

        Else
            MsgBox("No se ha seleccionado el grupo a eliminar")
        End If

    End Sub


    ''' <summary>
    ''' Enables each selected Exchange feature row by writing "Enabled" into column 1, and swaps
    ''' which of the two labels is clickable. Rows are matched on their exact text, including the
    ''' two leading spaces. ExchOpGchange is set even with no row selected.
    ''' </summary>
    Private Sub EchEnableLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExchOpGchange = True
        Dim lsvi As ListViewItem
        Dim listSelect As System.Windows.Forms.ListView.SelectedListViewItemCollection = ExchFeaturesListView.SelectedItems

        For Each lsvi In listSelect

            ' Up-To-Date Notifications can be enabled only while the row at index 2 already reads
            ' "Enabled"; otherwise that row and the labels stay as they are.
            If lsvi.SubItems(0).Text = "  Up-To-Date Notifications" Then
                If ExchFeaturesListView.Items(2).SubItems(1).Text = "Enabled" Then
                    ExchDisableLabel.Enabled = True
                    EchEnableLabel.Enabled = False
                    lsvi.SubItems(1).Text = "Enabled"
                End If
            Else
                ExchDisableLabel.Enabled = True
                EchEnableLabel.Enabled = False
                lsvi.SubItems(1).Text = "Enabled"
            End If

        Next
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of EchEnableLabel_Click: each selected row gets "Disabled" in column 1, and the
    ''' enable label becomes the clickable one.
    ''' </summary>
    Private Sub ExchDisableLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ExchOpGchange = True
        Dim lsvi As ListViewItem
        Dim listSelect As System.Windows.Forms.ListView.SelectedListViewItemCollection = ExchFeaturesListView.SelectedItems

        For Each lsvi In listSelect

            ' Disabling User Initiated Synchronization also writes "Disabled" into the row at
            ' index 3.
            If lsvi.SubItems(0).Text = "  User Initiated Synchronization" Then
                ExchFeaturesListView.Items(3).SubItems(1).Text = "Disabled"
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                lsvi.SubItems(1).Text = "Disabled"
            Else
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                lsvi.SubItems(1).Text = "Disabled"
            End If

        Next
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If

    End Sub

    Private Sub NewmailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewmailButton.Click
        emaillistchange = True
        ' After the modal email dialog, the new address is read from Nmail and its type from
        ' NType. An empty Nmail is reported before the format check in MailClass.EmailAddressCheck
        ' runs.
        email.ShowDialog()
        If Nmail = "" Then

            MsgBox("No se ha escrito ninguna dirección de correo")
        ElseIf MailClass.EmailAddressCheck(Nmail) = True Then

            Dim proxylist() As Object
            Dim proxies As Object = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")
            ' proxyAddresses can come back as a single String, and wrapping it in an array lets
            ' proxylist be handled as an array in both cases.
            proxylist = If(TypeOf proxies Is String, New Object() {proxies}, proxies)
            Dim existe As Boolean = False
            ' A duplicate is an exact match on the text of an existing row, so an address equal to
            ' the primary one is rejected too.
            If emailListView.Items.Count > 0 Then
                For i = 0 To emailListView.Items.Count - 1
                    If emailListView.Items(i).Text = Nmail Then
                        existe = True
                    End If
                Next
            End If

            If existe = True Then
                MsgBox("El email ya pertenece al usuario")

            Else
                Dim contador As Integer
                contador = proxylist.Length
                Dim valor As String = NType & ":" & Nmail
                Dim identifyitems(1) As String
                identifyitems(0) = NType & ":"
                identifyitems(1) = Nmail
                ' The row is built from the bare address alone, without the NType prefix.
                Dim lvitem As New ListViewItem(identifyitems(1))

                emailListView.Items.Add(lvitem)

                emailListView.Refresh()
                If primera = False Then
                    AcceptButton.Enabled = True
                    CancelButton.Enabled = True
                    ApplyButton.Enabled = True
                End If
            End If


        Else
            MsgBox("El formato del mail no es el adecuado")
        End If
    End Sub

    Private Sub EditmailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditmailButton.Click
        ' Same validation as NewmailButton_Click, after which the first selected row is renamed.
        ' With no row selected nothing changes, although emaillistchange is already set.
        ' Re-entering the selected row's own address counts as a duplicate.
        emaillistchange = True
        email.ShowDialog()
        If Nmail = "" Then

            MsgBox("No se ha escrito ninguna dirección de correo")
        ElseIf MailClass.EmailAddressCheck(Nmail) = True Then
            Dim existe As Boolean = False
            If emailListView.Items.Count > 0 Then
                For i = 0 To emailListView.Items.Count - 1
                    If emailListView.Items(i).Text = Nmail Then
                        existe = True
                    End If
                Next
            End If
            If existe = True Then
                MsgBox("El email ya pertenece al usuario")
            Else
                Dim listSelect As System.Windows.Forms.ListView.SelectedListViewItemCollection = emailListView.SelectedItems
                If listSelect.Count > 0 Then
                    listSelect(0).Text = Nmail

                    emailListView.Refresh()
                    If primera = False Then
                        AcceptButton.Enabled = True
                        CancelButton.Enabled = True
                        ApplyButton.Enabled = True
                    End If
                End If
            End If
        Else

            MsgBox("El formato del mail no es el adecuado")
        End If
    End Sub

    Private Sub RemovemailButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovemailButton.Click
        Dim listSelect As System.Windows.Forms.ListView.SelectedListViewItemCollection = emailListView.SelectedItems
        If listSelect.Count > 0 Then
            ' The flag is set only when something is selected. The primary (MediumTurquoise) row
            ' is reported and kept, while the other selected rows are removed.
            emaillistchange = True
            For Each item As ListViewItem In listSelect
                If item.ForeColor = Color.MediumTurquoise Then
                    MsgBox("No se puede eliminar la dirección de correo primaria")
                Else
                    item.Remove()
                End If
            Next
            ' The buttons are enabled even when the only selected row was the primary one and
            ' nothing was removed.
            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        Else
            MsgBox("No se ha seleccionado ningún email para su eliminación")
        End If
    End Sub

    Private Sub HConnComboBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HConnComboBox1.SelectedValueChanged
        If primera = False Then
            ' HConnectPath is raised only for changes made while primera is False.
            HConnectPath = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged also fires when the button is unchecked, so the Accept/Cancel/Apply step sits
    ''' outside the Checked test and runs in both cases.
    ''' </summary>
    Private Sub HConnectRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HConnectRadioButton.CheckedChanged
        If primera = False Then
            If HConnectRadioButton.Checked = True Then
                HConnectPath = True
                HConnComboBox1.Enabled = True
                TextBox3.Enabled = True
                ' Clearing HlocPathTextBox raises HlocPathTextBox_TextChanged, which sets Hlocpath
                ' to True. The reset to False must come after the clear, or the cleared local path
                ' would still be flagged as changed.
                HlocPathTextBox.Text = ""
                Hlocpath = False
                HlocPathTextBox.Enabled = False
            End If
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub


    Private Sub LogonDomainTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogonDomainTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonDomTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub LogonNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogonNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' A change in the radio button's Enabled state alone also counts as an edit, as with
    ''' AcExNeverRadioButton below.
    ''' </summary>
    Private Sub AcExEofRadioButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcExEofRadioButton.EnabledChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub AcExNeverRadioButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcExNeverRadioButton.Click
        If AcExNeverRadioButton.Checked = True Then
            ' Choosing Never turns the date picker off and clears its text, undoing what
            ' AcExEofRadioButton_Click enabled.
            ExDateTimePicker.Enabled = False
            ExDateTimePicker.Text = ""

            If primera = False Then
                AcceptButton.Enabled = True
                CancelButton.Enabled = True
                ApplyButton.Enabled = True
            End If
        End If
    End Sub
    Private Sub AcExNeverRadioButton_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AcExNeverRadioButton.EnabledChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub



    ''' <summary>
    ''' Keeps three rows of the options list consistent whenever the selected row changes, using
    ''' their check states at that moment. Rows 0 and 2 exclude each other and row 2 wins either
    ''' way; rows 0 and 1 exclude each other and row 0 wins either way.
    ''' </summary>
    Private Sub OptionsCheckedListBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsCheckedListBox.SelectedIndexChanged
        If Not primera Then

            ' Example: with row 2 checked, selecting row 0 shows the note and unchecks row 0,
            ' leaving row 1 untouched. With row 1 checked instead, row 1 is unchecked.
            If OptionsCheckedListBox.SelectedIndex = 0 Then ' Checb. cambio de pass
                If OptionsCheckedListBox.GetItemChecked(2) Then ' El password nunca expira
                    Dim nota As String
                    nota = "Has establecido que el password nunca expira." & vbCrLf & _
                        "El usuario no deberá cambiar el password al acceder la siguiente vez."
                    MsgBox(nota, MsgBoxStyle.OkOnly, "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(0, False)
                Else
                    'Pass changeable o no changeable 
                    If OptionsCheckedListBox.GetItemChecked(1) Then
                        Dim nota As String
                        nota = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
                        MsgBox(nota, MsgBoxStyle.OkOnly, "Directorio Activo")
                        OptionsCheckedListBox.SetItemChecked(1, False)
                    End If
                End If
            End If

            ' Selecting row 1 while row 0 is checked unchecks row 1, so row 0 keeps priority.
            If OptionsCheckedListBox.SelectedIndex = 1 Then ' Pass changemods
                If OptionsCheckedListBox.GetItemChecked(0) Then
                    Dim nota As String
                    nota = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
                    MsgBox(nota, MsgBoxStyle.OkOnly, "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(1, False)
                End If
            End If
            ' Selecting row 2 while row 0 is checked unchecks row 0, so row 2 keeps priority.
            If OptionsCheckedListBox.SelectedIndex = 2 Then
                If OptionsCheckedListBox.GetItemChecked(0) Then
                    Dim nota As String
                    nota = "Si se establece que la contraseña del usuario no expira nunca." & vbCrLf & _
                        "El usuario no podrá cambiar el password en el siguiente acceso."
                    MsgBox(nota, MsgBoxStyle.OkOnly, "Directorio Activo")
                    OptionsCheckedListBox.SetItemChecked(0, False)
                End If
            End If

            ' Reached on every selection change after primera is cleared, including one that only
            ' moved the selection.
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    Private Sub DeliveryRestrictionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeliveryRestrictionsButton.Click
        ' The wait cursor covers both LoadUser and the modal dialog, and returns to default only
        ' after RestriccionesEnvio closes. These dialog buttons don't enable Accept, Cancel or
        ' Apply.
        Me.Cursor = Cursors.WaitCursor
        RestriccionesEnvio.LoadUser(Usuario)
        RestriccionesEnvio.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DeliveryOptionsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeliveryOptionsButton.Click
        Me.Cursor = Cursors.WaitCursor
        OpcionesEnvio.LoadUser(Usuario)
        OpcionesEnvio.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub StorageLimitsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StorageLimitsButton.Click
        Me.Cursor = Cursors.WaitCursor
        LimitesAlmacenamiento.LoadUser(Usuario)
        LimitesAlmacenamiento.ShowDialog()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub MailboxRightsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailboxRightsButton.Click
        Me.Cursor = Cursors.WaitCursor
        PermisosBuzon.LoadUser(Usuario)
        ' PermisosBuzon is opened modelessly with Show, so the cursor returns to default as soon
        ' as the form appears rather than when it closes.
        PermisosBuzon.Show()
        Me.Cursor = Cursors.Default
    End Sub

End Class
