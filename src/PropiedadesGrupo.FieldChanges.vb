Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    Private Sub AliasTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AliasTextBox.TextChanged
        ' While primera is True, changes to this field leave the flags and buttons untouched; the
        ' same guard opens every field change handler in this class.
        If Not primera Then
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub DisplayNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DisplayNameTextBox.TextChanged
        If Not primera Then
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReciveDefaultRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveDefaultRadioButton.CheckedChanged
        If Not primera Then
            exchgeneralatr = True
            ' Choosing the default option empties and disables the size box, so no number is left
            ' beside it; only ReciveKBRadioButton's handler enables the box again.
            If ReciveDefaultRadioButton.Checked Then
                ReciveKBTextBox.Text = ""
                ReciveKBTextBox.Enabled = False
            End If
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReciveKBRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveKBRadioButton.CheckedChanged
        If Not primera Then
            ' Only enables the box when this option becomes checked; the text already in the box
            ' is left as it was.
            If ReciveKBRadioButton.Checked Then
                ReciveKBTextBox.Enabled = True
            End If
            exchgeneralatr = True

            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReciveKBTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ReciveKBTextBox.KeyPress
        ' Only digits and control keys such as Backspace reach the box; any other key press is
        ' swallowed by setting Handled to True.
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub ReciveKBTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveKBTextBox.TextChanged
        If Not primera Then
            exchgeneralatr = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' The fields from here to DontReportRadioButton set exchAdvance rather than exchgeneralatr,
    ''' marking the second attribute group as changed.
    ''' </summary>
    Private Sub SimpleDisplayNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SimpleDisplayNameTextBox.TextChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub HideEchCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HideEchCheckBox.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub OutOfOfficeCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutOfOfficeCheckBox.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReportOwnerRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportOwnerRadioButton.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ReportOriginatorRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReportOriginatorRadioButton.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub DontReportRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontReportRadioButton.CheckedChanged
        If Not primera Then
            exchAdvance = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub ChangelistCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangelistCheckBox.CheckedChanged
        If Not primera Then
            ' This checkbox has its own flag, managedbychanged, separate from both attribute
            ' flags.
            managedbychanged = True
            ApplyButton.Enabled = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub AddPButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPButton.Click
        Dim add As Boolean
        Dim i, j As Int32

        ' Objeto is read once the modal dialog closes; an empty value means nothing was chosen and
        ' leads to the message at the end of this method.
        Añadir.Solo("vacio")
        Añadir.ShowDialog()
        If Not Objeto = "" Then
            'comprobar si aparece ya en la lista
            add = True
            ' Scans every row, even after a match; an exact text match with a name already in the
            ' list blocks the add.
            For i = 0 To UsersGroupsListView.Items.Count - 1
                If Objeto = UsersGroupsListView.Items(i).Text Then
                    add = False
                End If
            Next

            If add Then
                usersadd = True
                Dim item As ListViewItem
                item = New ListViewItem(Objeto)
                'publish The Name of Group in ListView
                UsersGroupsListView.Items.Add(item)
                'Poner todos los permisos a vacio
                Dim allowdenyarray(10) As allowDeny
                ' Every entry starts with allow and deny cleared, then entries 1 and 8 are
                ' granted, so a new user or group holds exactly those two allowances by default.
                For j = 0 To 9
                    allowdenyarray(j).allow = False
                    allowdenyarray(j).deny = False
                Next
                allowdenyarray(1).allow = True
                allowdenyarray(8).allow = True
                Dim permisos As Permissions
                permisos.perms = allowdenyarray
                permisos.usuario = Objeto

                TodosPermisos.Add(permisos)
                ' The new entry becomes the selected one; with three entries already present it
                ' lands at index 3 and seleccionado becomes 3, matching the label and grid filled
                ' below.
                seleccionado = TodosPermisos.Count - 1


                UGNameLabel.Text = Objeto

                'rellenar la lista de permisos de vacios
                For j = 0 To 9
                    ' Resets all ten grid rows to clear black cells before marking the defaults,
                    ' so values from the entry shown before do not remain.
                    PermisListView.Items(j).SubItems(1).Text = Chr(168)
                    PermisListView.Items(j).SubItems(2).Text = Chr(168)
                    PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                    PermisListView.Items(j).SubItems(2).ForeColor = Color.Black
                Next

                'marcar los permisos concedidos por defecto
                PermisListView.Items(1).SubItems(1).Text = Chr(254)
                ' These two cells mirror allowdenyarray(1) and allowdenyarray(8) above; the grid
                ' and the stored defaults must change together.
                PermisListView.Items(8).SubItems(1).Text = Chr(254)

                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                ' A name that is already listed is refused with a message and no flag or button
                ' changes.
                MsgBox(Objeto + " ya tiene permisos")
            End If
        Else
            MsgBox("No se ha seleccionado ningún elemento a añadir")
        End If
    End Sub

    Private Sub RemovePButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemovePButton.Click
        Dim list = UsersGroupsListView.SelectedItems
        Dim i, j As Int32
        Dim Elemento As Object
        If list.Count > 0 Then
            usersremove = True
            For Each Elemento In list
                UsersToRemove.Add(Elemento.text)
                For i = 0 To TodosPermisos.Count - 1
                    If TodosPermisos.Item(i).usuario = Elemento.text Then
                        TodosPermisos.RemoveAt(i)
                        Elemento.Remove()
                        Exit For
                    End If
                Next

            Next

            ' After removal the selection falls back to index 0; when entries remain the label and
            ' grid are redrawn from the first one, and when none remain they keep what they
            ' showed.
            seleccionado = 0
            If TodosPermisos.Count > 0 Then
                'quitar los permisos del que se esta seleccionando
                UGNameLabel.Text = TodosPermisos.Item(0).usuario
                For j = 0 To 9
                    If TodosPermisos.Item(0).perms(j).allow Then
                        PermisListView.Items(j).SubItems(1).Text = Chr(254)
                        ' Entries flagged fijoA in the Allow column, or fijoD in the Deny column,
                        ' are drawn in dark gray instead of black, setting them apart from the
                        ' other ticks.
                        If TodosPermisos.Item(0).perms(j).fijoA Then
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(j).SubItems(1).Text = Chr(168)
                        PermisListView.Items(j).SubItems(1).ForeColor = Color.Black
                    End If

                    If TodosPermisos.Item(0).perms(j).deny Then
                        PermisListView.Items(j).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(0).perms(j).fijoD Then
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
            ' The buttons are enabled whenever at least one row was selected, even if no matching
            ' entry was found.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún elemento a eliminar")
        End If

    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' Closes the form without resetting the change flags, the permission list or
        ' UsersToRemove.
        Me.Close()
    End Sub
End Class
