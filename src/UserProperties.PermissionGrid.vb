Imports System.Management
Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles one allow or deny cell for the trustee named in UGNameLabel and writes the same
    ''' change into that trustee's cached record. Setting a cell clears the opposite cell in the
    ''' same row and in row 0. Setting row 0, 1 or 2 also sets a fixed group of other rows. Clearing
    ''' a cell also clears row 0 in that column.
    ''' </summary>
    Private Sub PermisListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PermisListView.MouseUp
        Dim Cell As MyCell
        Dim Elemento As Integer
        ' The record is looked up by name on every click because the list is reordered below. With
        ' no Exit For the last match wins, and with no match Elemento stays 0.
        For i = 0 To TodosPermisos.Count - 1
            If TodosPermisos(i).usuario = UGNameLabel.Text Then
                Elemento = i
            End If
        Next
        ' Col is 1-based: 1 is the permission name, 2 the allow column (SubItems(1)) and 3 the
        ' deny column (SubItems(2)), so SubItems(Cell.Col - 1) is the clicked cell.
        Cell = WhichCell(PermisListView, e.X, e.Y)
        'Clic en el List
        'Comprobar a qué fila y columna corresponde el clic
        If Cell.Col > 0 AndAlso PermisListView.Items(Cell.Row).SubItems(Cell.Col - 1).ForeColor <> Color.DarkGray Then
            ' The gray test above refuses fixed cells. A click in column 1 also passes it and
            ' reaches the bookkeeping at the end without changing any cell.
            If Cell.Col = 2 Or Cell.Col = 3 Then

                ' When the clicked cell is set, the click clears it instead of setting it.
                If PermisListView.Items(Cell.Row).SubItems(Cell.Col - 1).Text = Chr(254) Then
                    'Cambiar la imagen del subitem
                    PermisListView.Items(Cell.Row).SubItems(Cell.Col - 1).Text = Chr(168)
                    ' Clearing a row also clears row 0 in the same column unless row 0's cell
                    ' there is gray, so row 0 does not stay set after a row under it is cleared.
                    If Cell.Col = 2 Then
                        TodosPermisos(Elemento).perms(Cell.Row).allow = False
                        If PermisListView.Items(0).SubItems(Cell.Col - 1).ForeColor <> Color.DarkGray Then
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(Elemento).perms(0).allow = False
                        End If
                    Else
                        TodosPermisos(Elemento).perms(Cell.Row).deny = False
                        If PermisListView.Items(0).SubItems(Cell.Col - 1).ForeColor <> Color.DarkGray Then
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(Elemento).perms(0).deny = False
                        End If
                    End If

                    ' bOWCheck keeps, per row, whether the last click set (True) or cleared
                    ' (False) that row's cell.
                    bOWCheck(Cell.Row) = False
                Else
                    ' When setting a cell, the cascades below run first, and then the clicked row
                    ' itself is made exclusive.
                    PermisListView.Items(Cell.Row).SubItems(Cell.Col - 1).Text = Chr(254)

                    If Cell.Row = 0 Then
                        ' Row 0 sets the same column in every row from 1 to 27. The opposite
                        ' column is cleared in row 0 and in each row only when row 0's opposite
                        ' cell is not gray, and a row's own opposite cell is skipped when it is
                        ' gray.
                        For ij = 1 To 27
                            PermisListView.Items(ij).SubItems(Cell.Col - 1).Text = Chr(254)
                            If Cell.Col = 2 Then
                                If PermisListView.Items(0).SubItems(2).ForeColor <> Color.DarkGray Then

                                    PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                    TodosPermisos(Elemento).perms(0).deny = False
                                    If PermisListView.Items(ij).SubItems(2).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(ij).SubItems(2).Text = Chr(168)
                                        TodosPermisos(Elemento).perms(ij).deny = False
                                    End If
                                End If
                                TodosPermisos(Elemento).perms(ij).allow = True
                            Else
                                If PermisListView.Items(0).SubItems(1).ForeColor <> Color.DarkGray Then
                                    PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                    TodosPermisos(Elemento).perms(0).allow = False
                                    If PermisListView.Items(ij).SubItems(1).ForeColor <> Color.DarkGray Then
                                        PermisListView.Items(ij).SubItems(1).Text = Chr(168)
                                        TodosPermisos(Elemento).perms(ij).allow = False
                                    End If
                                End If
                                TodosPermisos(Elemento).perms(ij).deny = True
                            End If
                        Next
                    ElseIf Cell.Row = 1 Then
                        ' Row 1 cascades to the even rows 10, 12 and so on up to 26 (2 * i + 10;
                        ' for example, i = 8 gives 26). Each target row gets the clicked column
                        ' set, and its opposite cell is cleared along with row 0's. The clearing
                        ' is skipped when row 0's opposite cell is gray and set, or when the
                        ' target's opposite cell is gray.
                        For i = 0 To 8

                            PermisListView.Items((2 * i) + 10).SubItems(Cell.Col - 1).Text = Chr(254)
                            If Cell.Col = 2 Then
                                ' The empty Then branch is the skip case: the opposite marks stay
                                ' as they are and only the clicked column is stored.
                                If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) OrElse PermisListView.Items((2 * i) + 10).SubItems(2).ForeColor = Color.DarkGray Then

                                Else
                                    PermisListView.Items((2 * i) + 10).SubItems(2).Text = Chr(168)
                                    TodosPermisos(Elemento).perms((2 * i) + 10).deny = False
                                    PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                    TodosPermisos(Elemento).perms(0).deny = False
                                End If
                                TodosPermisos(Elemento).perms((2 * i) + 10).allow = True
                            Else
                                If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) OrElse PermisListView.Items((2 * i) + 10).SubItems(1).ForeColor = Color.DarkGray Then

                                Else
                                    PermisListView.Items((2 * i) + 10).SubItems(1).Text = Chr(168)
                                    TodosPermisos(Elemento).perms((2 * i) + 10).allow = False
                                    PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                    TodosPermisos(Elemento).perms(0).allow = False
                                End If
                                TodosPermisos(Elemento).perms((2 * i) + 10).deny = True
                            End If
                        Next
                    ElseIf Cell.Row = 2 Then
                        ' Row 2 does the same for the odd rows 11, 13 and so on up to 27 (2 * i +
                        ' 11; for example, i = 8 gives 27).
                        For i = 0 To 8
                            PermisListView.Items((2 * i) + 11).SubItems(Cell.Col - 1).Text = Chr(254)
                            If Cell.Col = 2 Then

                                If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) OrElse PermisListView.Items((2 * i) + 11).SubItems(2).ForeColor = Color.DarkGray Then

                                Else
                                    PermisListView.Items((2 * i) + 11).SubItems(2).Text = Chr(168)
                                    TodosPermisos(Elemento).perms((2 * i) + 11).deny = False
                                    PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                    TodosPermisos(Elemento).perms(0).deny = False
                                End If
                                TodosPermisos(Elemento).perms((2 * i) + 11).allow = True
                            Else
                                If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) OrElse PermisListView.Items((2 * i) + 11).SubItems(1).ForeColor = Color.DarkGray Then

                                Else
                                    PermisListView.Items((2 * i) + 11).SubItems(1).Text = Chr(168)
                                    TodosPermisos(Elemento).perms((2 * i) + 11).allow = False
                                    PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                    TodosPermisos(Elemento).perms(0).allow = False
                                End If
                                TodosPermisos(Elemento).perms((2 * i) + 11).deny = True
                            End If
                        Next
                    End If
                    ' The clicked row itself gets the same exclusive rule as the cascaded rows.
                    ' When row 0 is clicked, this block is where its own allow or deny flag is
                    ' stored.
                    If Cell.Col = 2 Then
                        If (PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(2).Text = Chr(254)) OrElse PermisListView.Items(Cell.Row).SubItems(2).ForeColor = Color.DarkGray Then
                        Else
                            PermisListView.Items(Cell.Row).SubItems(2).Text = Chr(168)
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(Elemento).perms(Cell.Row).deny = False
                            TodosPermisos(Elemento).perms(0).deny = False
                        End If
                        TodosPermisos(Elemento).perms(Cell.Row).allow = True
                    Else
                        If (PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items(0).SubItems(1).Text = Chr(254)) OrElse PermisListView.Items(Cell.Row).SubItems(1).ForeColor = Color.DarkGray Then
                        Else
                            PermisListView.Items(Cell.Row).SubItems(1).Text = Chr(168)
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(Elemento).perms(Cell.Row).allow = False
                            TodosPermisos(Elemento).perms(0).allow = False
                        End If
                        TodosPermisos(Elemento).perms(Cell.Row).deny = True
                    End If

                    bOWCheck(Cell.Row) = True
                End If

            End If
            If TodosPermisos(Elemento).modificado = False Then
                Dim x As New Permissions
                x.modificado = True
                x.usuario = TodosPermisos(Elemento).usuario
                x.perms = TodosPermisos(Elemento).perms
                TodosPermisos.RemoveAt(Elemento)
                TodosPermisos.Add(x)
            End If
            ' permisChange and the buttons are set for every click that passed the column and gray
            ' test, including a click on column 1.
            permisChange = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Maps a mouse position on the grid to a 1-based column and a row index. The column comes from
    ''' adding column widths from left to right until X falls inside one. The row comes from the
    ''' focused item, not from Y, so this relies on the click having focused the row under the
    ''' pointer.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        Dim NewCell As MyCell

        'Loop variables
        Dim ColStart As Integer = 0
        Dim ColEnd As Integer = 0
        Dim StartLeft As Integer = 0
        'End loop variables

        For i As Integer = StartLeft To PermisListView.Columns.Count - 1
            ColEnd = ColEnd + PermisListView.Columns(i).Width
            'Search column
            If ColStart <= X And X <= ColEnd Then
                NewCell.Col = i + 1
                Exit For
            End If
            ColStart = ColStart + PermisListView.Columns(i).Width
        Next

        'Set the order of rows. With no focused item, Col is set to 0.
        If PermisListView.FocusedItem Is Nothing Then
            NewCell.Col = 0
            Return NewCell
        End If
        NewCell.Row = PermisListView.FocusedItem.Index

        Return NewCell
    End Function
    ''' <summary>
    ''' Shows the permissions of each selected trustee in the grid. A trustee's entries are queried
    ''' only the first time it is selected and are cached with modificado False. Later selections
    ''' repaint from the cache, so grid edits survive switching between trustees. With several items
    ''' selected, each is handled in turn and the grid ends up showing the last one.
    ''' </summary>
    Private Sub UsersGroupsListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersGroupsListView.Click
        Cursor = Cursors.WaitCursor
        Dim objitem As ListViewItem
        Dim objseleccionado As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        ' The distinguished name of the user being edited is looked up once and passed to every
        ' permission query below.
        Dim dnuser As String = UserClass.GetUserDN(Usuario)


        For Each objitem In objseleccionado
            'Obtiene los permisos solo si no los ha obtenido antes
            seleccionado = objitem.Index
            UGNameLabel.Text = objitem.Text
            Dim yaestaen As Boolean = False
            Dim Posicion As Integer = 0
            ' The cache is searched by trustee name, and the first match decides whether the
            ' entries have to be queried.
            For j = 0 To TodosPermisos.Count - 1
                If TodosPermisos(j).usuario = objitem.Text Then
                    yaestaen = True
                    Posicion = j
                    Exit For
                End If
            Next
            If yaestaen = False Then
                Dim Seleccionado2 As Integer = objitem.Index
                Dim mispermisos(27) As allowDeny

                ' The first-column text of each grid row is the permission name passed to the
                ' query. The returned array is read as allow, deny, fixed allow and fixed deny at
                ' indexes 0 to 3. The fixed flags later paint a set cell gray, and the grid click
                ' handler refuses to change gray cells.
                For i = 0 To 27
                    Try
                        Dim permisosli() As Boolean = MailClass.GetAcePermissionUserNT(UsersGroupsListView.Items(Seleccionado2).Text, dnuser, PermisListView.Items(i).SubItems(0).Text)
                        mispermisos(i).fijoA = permisosli(2)
                        mispermisos(i).fijoD = permisosli(3)
                        If permisosli(0) Then
                            mispermisos(i).allow = True
                        Else
                            mispermisos(i).allow = False
                        End If
                        If permisosli(1) Then
                            mispermisos(i).deny = True
                        Else
                            mispermisos(i).deny = False
                        End If
                    Catch ex As Exception
                        ' A failed query shows a message and switches the form to the security
                        ' panel. The loop then goes on with the next row, and the failed entry
                        ' keeps the values it had when the array was created.
                        MsgBox("Error al obtener el permiso " + PermisListView.Items(i).SubItems(0).Text + "sobre el usuario " + dnuser + " de " + UsersGroupsListView.Items(Seleccionado2).Text + ex.Message)
                        GeneralPanel.Visible = False
                        SecurityPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = True
                    End Try

                Next
                ' The new record joins the cache before painting, so the grid shows the same
                ' record that later clicks will edit.
                Dim mipermiso As Permissions
                mipermiso.perms = mispermisos
                mipermiso.modificado = False
                mipermiso.usuario = UsersGroupsListView.Items(objitem.Index).Text
                TodosPermisos.Add(mipermiso)
                Posicion = TodosPermisos.Count - 1
                'showgric
                UGNameLabel.Text = TodosPermisos(Posicion).usuario
                ' A set cell shows Chr(254) and a cleared one shows Chr(168). A set cell is gray
                ' when its fixed flag is true and black otherwise, and a cleared cell is always
                ' black, so only set fixed entries are locked.
                For i = 0 To 27
                    If TodosPermisos(Posicion).perms(i).allow Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(Posicion).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(Posicion).perms(i).deny Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(Posicion).perms(i).fijoD Then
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
                ' For a cached trustee, the grid is painted the same way from the stored record,
                ' including any grid edits made since it was loaded.
                For i = 0 To 27
                    If TodosPermisos(Posicion).perms(i).allow Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(Posicion).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(Posicion).perms(i).deny Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(Posicion).perms(i).fijoD Then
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
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Stops with a message when the user has no mailbox; else opens the Exchange menu (under Mono a
    ''' click on the split button does not open it).
    ''' </summary>
    Private Sub ExchangeToolStripSplitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeToolStripSplitButton.Click
        If Not tieneMAilbox Then
            MsgBox("EL usuario no tiene buzón de correo")
            Exit Sub
        End If
        ExchangeToolStripSplitButton.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Asks the Añadir dialog for a user or group and adds it as a new trustee with default
    ''' entries: row 1 and the even rows 10 to 26 are allowed and everything else is clear. These
    ''' are the same rows that setting allow on row 1 cascades to. No query is made, so the fixed
    ''' flags are never set to True and every cell stays editable.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPButton.Click

        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        ' Objeto is read after the dialog closes, and an empty value is treated as nothing chosen.
        If Objeto <> "" Then

            Dim Add As Boolean = True
            ' Duplicates are judged by the displayed name, so a trustee already in the list is
            ' reported instead of being added twice.
            For i = 0 To UsersGroupsListView.Items.Count - 1
                If UsersGroupsListView.Items(i).Text = Objeto Then
                    Add = False
                End If
            Next
            If Add Then
                usersadd = True
                Dim x As New ListViewItem(Objeto)
                UsersGroupsListView.Items.Add(x)
                ' Por defecto marca READ y Listo
                Dim p(27) As allowDeny
                For i = 0 To 27
                    p(i).allow = False
                    p(i).deny = False
                Next
                p(1).allow = True
                For i = 0 To 8
                    p((2 * i) + 10).allow = True
                Next
                Dim permis As Permissions
                permis.perms = p
                permis.usuario = Objeto
                TodosPermisos.Add(permis)
                seleccionado = TodosPermisos.Count - 1
                ' The new item is not selected in the list, but the label and grid switch to it,
                ' so grid clicks now edit this record through its name.
                UGNameLabel.Text = Objeto
                ' The grid is reset to clear black cells before the defaults are marked, so no
                ' gray lock from the previously shown trustee carries over.
                For i = 0 To 27
                    PermisListView.Items(i).SubItems(1).Text = Chr(168)
                    PermisListView.Items(i).SubItems(2).Text = Chr(168)
                    PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    PermisListView.Items(i).SubItems(2).ForeColor = Color.Black
                Next
                PermisListView.Items(1).SubItems(1).Text = Chr(254)
                For i = 0 To 8
                    PermisListView.Items((2 * i) + 10).SubItems(1).Text = Chr(254)
                Next
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox(Objeto + " ya tiene permisos")
            End If

        Else
            MsgBox("No se ha seleccionado ningún elemento al que otorgarle permisos")
        End If
    End Sub

    ''' <summary>
    ''' Drops every selected trustee: its name goes to UsersToRemove, its first cached record is
    ''' removed and its list item is deleted. Afterwards the grid is repainted from the first record
    ''' left in the cache. Since edited records move to the end of the cache, that record may not be
    ''' the first trustee in the list.
    ''' </summary>
    Private Sub RemovePButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePButton.Click
        Dim Seleccionados As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems

        If Seleccionados.Count > 0 Then
            usersremove = True
            For Each selec In Seleccionados
                UsersToRemove.Add(selec.text)
                For i = 0 To TodosPermisos.Count - 1
                    If TodosPermisos(i).usuario = selec.text Then
                        ' Exit For is needed because RemoveAt shifts later records down while the
                        ' loop's upper bound was fixed when the loop started.
                        TodosPermisos.RemoveAt(i)
                        Exit For
                    End If
                Next
                selec.remove()
            Next
            seleccionado = 0
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos(0).usuario

                For i = 0 To 27
                    If TodosPermisos(0).perms(i).allow Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(0).perms(i).deny Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoD Then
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
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        Else
            MsgBox("No se ha seleccionado ningún elemento a eliminar")
        End If

    End Sub
    ''' <summary>
    ''' Once primera is False, opening the date picker's drop-down counts as a date change even if
    ''' no new date is picked.
    ''' </summary>
    Private Sub ExDateTimePicker_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExDateTimePicker.DropDown
        If primera = False Then
            datechange = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Edits made while primera is True leave the buttons alone. Unlike the date picker, no
    ''' separate change flag is set for this field.
    ''' </summary>
    Private Sub SimpleDisplayNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleDisplayNameTextBox.TextChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Uses the same primera guard as the display name box.
    ''' </summary>
    Private Sub HideEchCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideEchCheckBox.CheckedChanged
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets each selected Exchange feature row to "Disabled" and swaps which of the enable and
    ''' disable links is active. ExchOpGchange is set on every click, even with nothing selected,
    ''' while the buttons change only when primera is False.
    ''' </summary>
    Private Sub ExchDisableLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles ExchDisableLabel.LinkClicked
        ExchOpGchange = True
        Dim objitem As ListViewItem
        Dim objseleccionado As ListView.SelectedListViewItemCollection = ExchFeaturesListView.SelectedItems
        For Each objitem In objseleccionado
            ' The text must match exactly, leading spaces included. Disabling this feature also
            ' disables row 3, and the enable handler refuses to turn that feature on while row 2
            ' does not read "Enabled".
            If objitem.SubItems(0).Text = "  User Initiated Synchronization" Then
                ExchFeaturesListView.Items(3).SubItems(1).Text = "Disabled"
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                objitem.SubItems(1).Text = "Disabled"
            Else
                ExchDisableLabel.Enabled = False
                EchEnableLabel.Enabled = True
                objitem.SubItems(1).Text = "Disabled"
            End If
        Next
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets each selected feature row to "Enabled" and activates the disable link. "  Up-To-Date
    ''' Notifications" is enabled only when row 2 already reads "Enabled". Otherwise a message is
    ''' shown and the row and links stay as they were, though ExchOpGchange and the buttons are
    ''' still set.
    ''' </summary>
    Private Sub EchEnableLabel_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles EchEnableLabel.LinkClicked
        ExchOpGchange = True
        Dim objitem As ListViewItem
        Dim objseleccionado As ListView.SelectedListViewItemCollection = ExchFeaturesListView.SelectedItems
        For Each objitem In objseleccionado
            If objitem.SubItems(0).Text = "  Up-To-Date Notifications" Then
                If ExchFeaturesListView.Items(2).SubItems(1).Text = "Enabled" Then
                    ExchDisableLabel.Enabled = True
                    EchEnableLabel.Enabled = False
                    objitem.SubItems(1).Text = "Enabled"

                Else
                    MsgBox("Para habilitar Up-To-Date Notifications, User Initiated Synchronization debe estar habilitado")
                End If
            Else
                ExchDisableLabel.Enabled = True
                EchEnableLabel.Enabled = False
                objitem.SubItems(1).Text = "Enabled"
            End If
        Next
        If primera = False Then
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If
    End Sub
End Class
