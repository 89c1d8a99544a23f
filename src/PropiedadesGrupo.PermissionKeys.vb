Imports System.Text.RegularExpressions

Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form


    Private Structure MyCell
        Dim Row As Integer
        Dim Col As Integer
    End Structure


    ''' <summary>
    ''' State of one permission row. allow and deny come from indexes 0 and 1 of the query result,
    ''' and fijoA and fijoD from indexes 2 and 3. A fixed flag only changes the mark's colour to
    ''' DarkGray, and only while its matching allow or deny is True.
    ''' </summary>
    Private Structure allowDeny
        Dim allow As Boolean
        Dim deny As Boolean
        Dim fijoA As Boolean
        Dim fijoD As Boolean


    End Structure

    ''' <summary>
    ''' Cache entry for one principal, keyed by usuario, the list item text. perms lines up index by
    ''' index with the first ten PermisListView rows. An entry is dropped and queried again only
    ''' when fallido is True and modificado is False, so an edited entry is kept even if its query
    ''' failed.
    ''' </summary>
    Private Structure Permissions
        Dim perms() As allowDeny
        Dim usuario As String
        Dim modificado As Boolean
        Dim fallido As Boolean
    End Structure

#Region "General"

    Private Sub ExchangeToolStripSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeToolStripSplitButton.Click
        ' The drop-down opens only when tieneMAilbox is True; otherwise the user gets a message
        ' and nothing opens.
        If tieneMAilbox = False Then
            MsgBox("EL grupo no tiene correo")
        Else
            ExchangeToolStripSplitButton.ShowDropDown() ' under Mono a click on the split button does not open it
        End If
    End Sub


#End Region

#Region "Seguridad"

    ''' <summary>
    ''' KeyDown and KeyUp run the same body, so one key press can run it twice. The second run finds
    ''' the cached entry and only redraws the grid, unless a query for that entry failed.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyDown
        Me.Cursor = Cursors.WaitCursor
        Dim grupoDN As String
        Dim lvrSelectedItem As ListViewItem
        ' Every selected item is handled in turn, so with several selected the label, seleccionado
        ' and the grid end up showing the last one.
        Dim seleccionadoslv As System.Windows.Forms.ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        ' The group DN is looked up once and reused for all ten queries of every selected
        ' principal.
        grupoDN = GenericClass.GetDN(Grupo)
        For Each lvrSelectedItem In seleccionadoslv
            seleccionado = lvrSelectedItem.Index
            UGNameLabel.Text = lvrSelectedItem.Text
            Dim yaexiste As Boolean = False
            Dim index As Integer = 0
            Dim contador As Integer = 0
            ' Linear search by item text; the first entry whose usuario matches wins.
            For contador = 0 To TodosPermisos.Count - 1 Step 1
                If TodosPermisos.Item(contador).usuario = lvrSelectedItem.Text Then
                    ' RemoveAt shifts the later entries, so the loop must exit at once. yaexiste
                    ' stays False, so the principal is queried again below and its new entry goes
                    ' to the end of the list.
                    If TodosPermisos.Item(contador).fallido AndAlso TodosPermisos.Item(contador).modificado = False Then
                        TodosPermisos.RemoveAt(contador)
                        Exit For
                    End If
                    yaexiste = True
                    index = contador
                    Exit For
                End If
            Next

            If yaexiste = False Then 'No estaba en la lista tengo que ver si tiene permisos sobre el grupo
                Dim pos As Integer = lvrSelectedItem.Index
                ' perm(9) holds ten elements, indexes 0 to 9, so the loop expects PermisListView
                ' to have at least ten rows.
                Dim perm(9) As allowDeny
                Dim fallo As Boolean = False

                For i As Integer = 0 To 9

                    Try
                        ' Arguments are the principal's name, the group DN and the permission name
                        ' from column 0 of row i. If the result has fewer than four elements, the
                        ' index throws inside this Try and is handled like a failed query.
                        Dim arraypermisos As Boolean() = MailClass.GetAcePermissionNT(UsersGroupsListView.Items.Item(pos).Text, grupoDN, PermisListView.Items.Item(i).SubItems(0).Text)

                        perm(i).fijoA = arraypermisos(2)
                        perm(i).fijoD = arraypermisos(3)

                        If arraypermisos(0) = True Then
                            perm(i).allow = True
                        Else
                            perm(i).allow = False
                        End If
                        If arraypermisos(1) = True Then
                            perm(i).deny = True
                        Else
                            perm(i).deny = False
                        End If


                    Catch ex As Exception
                        fallo = True
                        ' One message box can appear for each failing permission, up to ten per
                        ' principal. The failed perm(i) keeps its default of all False and the
                        ' entry is cached below as failed, so it shows as unset and is queried
                        ' again the next time this principal is selected, unless it was edited.
                        MsgBox("Error al obtener el permiso " & PermisListView.Items.Item(i).SubItems(0).Text & "sobre el grupo" & grupoDN & "concedido a " & UsersGroupsListView.Items.Item(pos).Text & ex.Message)
                        ' The panels are switched so that only SecurityPanel is visible and fills
                        ' the form, keeping the grid in view after the message. This runs again
                        ' for each failure.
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

                Next
                Dim nuevo As Permissions

                ' The entry is cached even when some queries failed, so the grid still draws.
                ' fallido lets the next selection retry it.
                nuevo.perms = perm
                nuevo.modificado = False
                nuevo.fallido = fallo
                nuevo.usuario = UsersGroupsListView.Items.Item(pos).Text

                TodosPermisos.Add(nuevo)

                ' The new entry is always the last one, so its index is Count - 1.
                index = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(index).usuario
                ' Column 1 shows allow and column 2 shows deny: Chr(254) when set and Chr(168)
                ' when not. Example: allow True with fijoA True gives Chr(254) in DarkGray. allow
                ' False with fijoA True gives Chr(168) in Black, because the fixed flag is ignored
                ' when the permission is not set.
                For i As Integer = 0 To 9 Step 1
                    If TodosPermisos.Item(index).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoA = True Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(index).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoD = True Then
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' Same drawing as above, but from the cached entry, with no query. Values held in
                ' the entry, including any marked modificado, are shown instead of being read
                ' again.
                For i As Integer = 0 To 9 Step 1
                    If TodosPermisos.Item(index).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoA = True Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(index).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoD = True Then
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next


            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Mirrors the KeyDown body step for step, so a change to either handler must be copied to the
    ''' other or the two key events will disagree.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyUp
        Me.Cursor = Cursors.WaitCursor
        Dim grupoDN As String
        Dim lvrSelectedItem As ListViewItem
        Dim seleccionadoslv As System.Windows.Forms.ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        grupoDN = GenericClass.GetDN(Grupo)
        For Each lvrSelectedItem In seleccionadoslv
            seleccionado = lvrSelectedItem.Index
            UGNameLabel.Text = lvrSelectedItem.Text
            Dim yaexiste As Boolean = False
            Dim index As Integer = 0
            Dim contador As Integer = 0
            For contador = 0 To TodosPermisos.Count - 1 Step 1
                If TodosPermisos.Item(contador).usuario = lvrSelectedItem.Text Then
                    ' Same retry rule as in KeyDown: an unedited failed entry is removed so that
                    ' it falls through to a fresh query.
                    If TodosPermisos.Item(contador).fallido AndAlso TodosPermisos.Item(contador).modificado = False Then
                        TodosPermisos.RemoveAt(contador)
                        Exit For
                    End If
                    yaexiste = True
                    index = contador
                    Exit For
                End If
            Next

            If yaexiste = False Then 'No estaba en la lista tengo que ver si tiene permisos sobre el grupo
                Dim pos As Integer = lvrSelectedItem.Index
                Dim perm(9) As allowDeny
                Dim fallo As Boolean = False

                For i As Integer = 0 To 9

                    Try
                        Dim arraypermisos As Boolean() = MailClass.GetAcePermissionNT(UsersGroupsListView.Items.Item(pos).Text, grupoDN, PermisListView.Items.Item(i).SubItems(0).Text)

                        perm(i).fijoA = arraypermisos(2)
                        perm(i).fijoD = arraypermisos(3)


                        If arraypermisos(0) = True Then
                            perm(i).allow = True
                        Else
                            perm(i).allow = False
                        End If
                        If arraypermisos(1) = True Then
                            perm(i).deny = True
                        Else
                            perm(i).deny = False
                        End If


                    Catch ex As Exception
                        fallo = True

                        ' Each failing permission raises its own message. The failed perm(i) stays
                        ' all False and shows as unset.
                        MsgBox("Error al obtener el permiso " & PermisListView.Items.Item(i).SubItems(0).Text & "sobre el grupo" & grupoDN & "concedido a " & UsersGroupsListView.Items.Item(pos).Text & ex.Message)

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

                Next
                Dim nuevo As Permissions

                nuevo.perms = perm
                nuevo.usuario = UsersGroupsListView.Items.Item(pos).Text
                nuevo.modificado = False
                nuevo.fallido = fallo


                TodosPermisos.Add(nuevo)

                index = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(index).usuario
                For i As Integer = 0 To 9 Step 1
                    If TodosPermisos.Item(index).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(index).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoD Then
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                For i As Integer = 0 To 9 Step 1
                    If TodosPermisos.Item(index).perms(i).allow = True Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(index).perms(i).deny = True Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoD Then
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(2).Text = Chr(168)
                        PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Next


            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#Region "Exchange General"


    ''' <summary>
    ''' Choosing this option clears UsersListView and disables both list buttons, since the list
    ''' does not apply here. While primera is True, none of this runs and the page is not marked
    ''' changed.
    ''' </summary>
    Private Sub FromEveryoneRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FromEveryoneRadioButton.CheckedChanged
        If primera = False Then
            UsersListView.Items.Clear()
            AddExGenButton.Enabled = False
            RemoveExGenButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' Adding becomes possible, but removing stays off until UsersListView_SelectedIndexChanged
    ''' sees a selection.
    ''' </summary>
    Private Sub ExceptfromRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExceptfromRadioButton.CheckedChanged
        If primera = False Then
            AddExGenButton.Enabled = True
            RemoveExGenButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' Only marks the page changed; the check state itself is read elsewhere when the change is
    ''' saved.
    ''' </summary>
    Private Sub AuthentifiedOnlyCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AuthentifiedOnlyCheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    ''' <summary>
    ''' Same button state as the except option: Add is enabled, and Remove waits for a selection.
    ''' </summary>
    Private Sub OnlyFromRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OnlyFromRadioButton.CheckedChanged
        If primera = False Then
            AddExGenButton.Enabled = True
            RemoveExGenButton.Enabled = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
            exchgeneralres = True
        End If
    End Sub

    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged

        ' Remove is enabled exactly when at least one list item is selected, so it turns off again
        ' as soon as the selection is cleared.
        If UsersListView.SelectedItems.Count = 0 Then
            RemoveExGenButton.Enabled = False
        Else
            RemoveExGenButton.Enabled = True
        End If

    End Sub

#End Region

#Region "objeto"
    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        If primera = False Then
            ' Raises generalchange instead of exchgeneralres, so a rename is tracked apart from
            ' the list settings.
            generalchange = True
            ApplyButton.Enabled = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean


        ' Matches one or more characters, none of which may be \ / [ ] : ; | = , + * ? < or the
        ' double quote, which is written doubled inside the VB string. An empty string returns
        ' False because of the +. For example, "Ventas_Norte" returns True and "Ventas,Norte"
        ' returns False. The > character is not excluded.
        Dim er As New Regex("^([^\\/\[\]:;\|=,\+\*\?<""])+$")
        If er.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Miembros"


    Private Sub CopyMembersButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyMembersButton.Click
        ' An empty member list puts nothing on the clipboard and only shows a message.
        If MembersListView.Items.Count = 0 Then
            MsgBox("No se ha copiado nada porque el grupo carece de miembros")
        Else
            ' Item texts are joined with ";" and no trailing separator. Three members A, B and C
            ' give "A;B;C", and a single member gives just its own text.
            Dim texto As String = MembersListView.Items(0).Text
            If MembersListView.Items.Count > 1 Then
                For i As Integer = 1 To MembersListView.Items.Count - 1 Step 1
                    texto = texto & ";" & MembersListView.Items(i).Text
                Next

            End If
            Clipboard.SetText(texto)
        End If
    End Sub


#End Region


End Class
