Imports System.Xml, System.Collections.Generic, System.DirectoryServices, System.Security.Principal
Imports System.Runtime.InteropServices

Partial Public Class PropiedadesGrupo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles one allow or deny cell for the user named in UGNameLabel and mirrors each change
    ''' into that user's perms array, whose index matches the grid row. Column 2 is allow
    ''' (SubItems(1)) and column 3 is deny (SubItems(2)). Chr(254) marks a set cell and Chr(168) a
    ''' clear one, the same marks UsersGroupsListView_Click draws from allow and deny. The code
    ''' expects exactly ten grid rows and ten perms entries.
    ''' </summary>
    Private Sub PermisListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PermisListView.MouseUp
        Dim i As Integer = 0
        Dim GotTheCell As MyCell
        Dim indiceUsuario As Integer
        ' indiceUsuario ends up as the last entry whose usuario matches the label, or 0 if none matches.
        ' The search is by name because entries change position when they are re-added below.
        For i = 0 To TodosPermisos.Count - 1
            If TodosPermisos.Item(i).usuario = UGNameLabel.Text Then
                indiceUsuario = i
            End If
        Next
        ' Col comes from the mouse X, but Row is the focused item, so the row is only as right as
        ' the list's focus at mouse-up.
        GotTheCell = WhichCell(PermisListView, e.X, e.Y)
        ' Inherited entries are drawn in DarkGray, so a click on a grey cell changes nothing. Only
        ' a permission that is both set and inherited is greyed, so an unset inherited one can
        ' still be toggled. A click outside every column (Col 0) changes nothing either.
        If GotTheCell.Col = 0 OrElse PermisListView.Items(GotTheCell.Row).SubItems(GotTheCell.Col - 1).ForeColor = Color.DarkGray Then
            'no se realiza ningun cambio
            Exit Sub
        End If

        ' A click on the first column is not greyed and not 2 or 3, so nothing toggles, but it
        ' still reaches the code below that flags the entry as modified and enables the buttons.
        If GotTheCell.Col = 2 Or GotTheCell.Col = 3 Then
            ' When the clicked cell is set, the click clears it instead of setting it.
            If PermisListView.Items(GotTheCell.Row).SubItems(GotTheCell.Col - 1).Text = Chr(254) Then
                PermisListView.Items(GotTheCell.Row).SubItems(GotTheCell.Col - 1).Text = Chr(168)
                ' Clearing any row also clears row 0 in the same column and its perms(0) flag,
                ' because a set row 0 stands for all rows being set in that column.
                If GotTheCell.Col = 2 Then
                    PermisListView.Items(0).SubItems(1).Text = Chr(168)
                    TodosPermisos(indiceUsuario).perms(0).allow = False
                    TodosPermisos(indiceUsuario).perms(GotTheCell.Row).allow = False
                Else
                    PermisListView.Items(0).SubItems(2).Text = Chr(168)
                    TodosPermisos(indiceUsuario).perms(0).deny = False
                    TodosPermisos(indiceUsuario).perms(GotTheCell.Row).deny = False
                End If
                ' bOWCheck mirrors the row's last action: False after a clear, True after a set.
                bOWCheck(GotTheCell.Row) = False
            Else
                PermisListView.Items(GotTheCell.Row).SubItems(GotTheCell.Col - 1).Text = Chr(254)
                ' Setting row 0 sets the same column on rows 1 to 9, skipping each row whose cell
                ' there is grey, and records each in perms(k).
                If GotTheCell.Row = 0 Then
                    For k = 1 To 9

                        If PermisListView.Items(k).SubItems(GotTheCell.Col - 1).ForeColor = Color.DarkGray Then
                            Continue For
                        End If
                        PermisListView.Items(k).SubItems(GotTheCell.Col - 1).Text = Chr(254)

                        If GotTheCell.Col = 2 Then

                            ' The opposite cell of row k is cleared only when row 0's opposite
                            ' cell is not grey; when row 0's opposite cell is grey, row k can keep
                            ' both marks.
                            If PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(0).SubItems(2).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(0).deny = False
                                If PermisListView.Items(k).SubItems(2).ForeColor = Color.DarkGray Then
                                    'nada
                                Else
                                    PermisListView.Items(k).SubItems(2).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(k).deny = False
                                End If

                            End If

                            ' The integer 1 is stored here; any nonzero value counts as set when
                            ' UsersGroupsListView_Click tests the field.
                            TodosPermisos(indiceUsuario).perms(k).allow = 1
                        Else

                            If PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(0).SubItems(1).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(0).allow = False
                                If PermisListView.Items(k).SubItems(1).ForeColor = Color.DarkGray Then
                                    'nada
                                Else
                                    PermisListView.Items(k).SubItems(1).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(k).allow = False
                                End If

                            End If


                            TodosPermisos(indiceUsuario).perms(k).deny = 1
                        End If
                    Next

                ElseIf GotTheCell.Row = 1 Then

                    ' Setting row 1 also sets row 8 in the same column, with the same clearing of
                    ' the opposite side. Unlike the row 0 loop, this does not check whether row
                    ' 8's cell is grey.
                    PermisListView.Items(8).SubItems(GotTheCell.Col - 1).Text = Chr(254)
                    If GotTheCell.Col = 2 Then

                        If PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).deny = False
                            If PermisListView.Items(8).SubItems(2).ForeColor = Color.DarkGray Then
                                'nada
                            Else : PermisListView.Items(8).SubItems(2).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(8).deny = False
                            End If

                        End If

                        TodosPermisos(indiceUsuario).perms(8).allow = 1
                    Else

                        If PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).allow = False
                            If PermisListView.Items(8).SubItems(1).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(8).SubItems(1).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(8).allow = False
                            End If

                        End If

                        TodosPermisos(indiceUsuario).perms(8).deny = 1
                    End If

                ElseIf GotTheCell.Row = 2 Then

                    ' Setting row 2 also sets rows 9 and 5. Example: allow clicked on row 2 with
                    ' nothing grey marks allow on rows 9, 5 and 2, clears deny on rows 0, 9, 5 and
                    ' 2, and sets perms(9), perms(5) and perms(2).allow.
                    PermisListView.Items(9).SubItems(GotTheCell.Col - 1).Text = Chr(254)


                    If GotTheCell.Col = 2 Then

                        If PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).deny = False
                            If PermisListView.Items(9).SubItems(2).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(9).SubItems(2).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(9).deny = False
                            End If

                        End If

                        TodosPermisos(indiceUsuario).perms(9).allow = 1
                    Else

                        If PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).allow = False
                            If PermisListView.Items(9).SubItems(1).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(9).SubItems(1).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(9).allow = False
                            End If

                        End If

                        TodosPermisos(indiceUsuario).perms(9).deny = 1
                    End If
                    PermisListView.Items(5).SubItems(GotTheCell.Col - 1).Text = Chr(254)

                    If GotTheCell.Col = 2 Then

                        If PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).deny = False
                            If PermisListView.Items(5).SubItems(2).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(5).SubItems(2).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(5).deny = False
                            End If

                        End If

                        TodosPermisos(indiceUsuario).perms(5).allow = 1
                    Else

                        If PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).allow = False
                            If PermisListView.Items(5).SubItems(1).ForeColor = Color.DarkGray Then
                                'nada
                            Else
                                PermisListView.Items(5).SubItems(1).Text = Chr(168)
                                TodosPermisos(indiceUsuario).perms(5).allow = False
                            End If

                        End If

                        TodosPermisos(indiceUsuario).perms(5).deny = 1
                    End If

                End If
                ' Whatever row was clicked, including row 0, the clicked row itself gets the same
                ' rule last: its opposite side is cleared, subject to the grey checks, and its own
                ' flag is set.
                If GotTheCell.Col = 2 Then

                    If PermisListView.Items(0).SubItems(2).ForeColor = Color.DarkGray Then
                        'nada
                    Else
                        PermisListView.Items(0).SubItems(2).Text = Chr(168)
                        TodosPermisos(indiceUsuario).perms(0).deny = False
                        If PermisListView.Items(GotTheCell.Row).SubItems(2).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(GotTheCell.Row).SubItems(2).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(GotTheCell.Row).deny = False
                        End If

                    End If

                    TodosPermisos(indiceUsuario).perms(GotTheCell.Row).allow = 1
                Else


                    If PermisListView.Items(0).SubItems(1).ForeColor = Color.DarkGray Then
                        'nada
                    Else
                        PermisListView.Items(0).SubItems(1).Text = Chr(168)
                        TodosPermisos(indiceUsuario).perms(0).allow = False
                        If PermisListView.Items(GotTheCell.Row).SubItems(1).ForeColor = Color.DarkGray Then
                            'nada
                        Else
                            PermisListView.Items(GotTheCell.Row).SubItems(1).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(GotTheCell.Row).allow = False
                        End If

                    End If

                    TodosPermisos(indiceUsuario).perms(GotTheCell.Row).deny = 1
                End If

                ' Records that this row was last set.
                bOWCheck(GotTheCell.Row) = True
            End If
        End If
        ' The entry is rebuilt and appended rather than edited in place. perms is the same array
        ' that was edited above, so the changes carry over. fallido is not set, so the new entry
        ' keeps its default. The entry moves to the end of the list, which is why the lookup at
        ' the top searches by name.
        Dim permisoModificado As Permissions
        If Not TodosPermisos(indiceUsuario).modificado Then
            permisoModificado.usuario = TodosPermisos.Item(indiceUsuario).usuario
            permisoModificado.modificado = True
            permisoModificado.perms = TodosPermisos.Item(indiceUsuario).perms
            ' Only the first edit moves the entry; once modificado is True, later clicks edit it
            ' where it is.
            TodosPermisos.RemoveAt(indiceUsuario)
            TodosPermisos.Add(permisoModificado)
        End If
        ' permisChange is the flag that records grid edits, separate from descriptionchange.
        permisChange = True
        AcceptButton.Enabled = True
        CancelButton.Enabled = True
        ApplyButton.Enabled = True

    End Sub

    ''' <summary>
    ''' Returns a 1-based column index and the focused row. Example: with column widths 100, 60 and
    ''' 60, X = 130 fails the first span 0 to 100 and matches 100 to 160, so Col = 2, the allow
    ''' column. An X past the last column leaves Col at its default 0.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        Dim ColStart As Integer = 0

        Dim ColEnd As Integer = 0
        For i = 0 To PermisListView.Columns.Count - 1
            ColEnd = ColEnd + PermisListView.Columns(i).Width
            ' Both ends are inclusive, so an X exactly on a border, such as 100, matches the left
            ' column because it is tested first.
            If (ColStart <= X And X <= ColEnd) Then
                WhichCell.Col = i + 1
                Exit For
            End If
            ColStart = ColStart + PermisListView.Columns(i).Width

        Next
        ' Row is the focused item's index, not worked out from Y. With no focused item, Col is
        ' set to 0.
        If PermisListView.FocusedItem Is Nothing Then
            WhichCell.Col = 0
            Exit Function
        End If
        WhichCell.Row = PermisListView.FocusedItem.Index
    End Function

    ''' <summary>
    ''' Shows the permissions of each selected entry in the grid. When several entries are selected,
    ''' the grid ends up showing the last one, and each is fetched and cached on the way.
    ''' </summary>
    Private Sub UsersGroupsListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersGroupsListView.Click
        Cursor = Cursors.WaitCursor

        Dim selCol As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim ListaObjetos As String
        ' The group's DN is looked up once per click and used for every permission query below.
        ListaObjetos = GenericClass.GetDN(Grupo)

        For Each li As ListViewItem In selCol
            seleccionado = li.Index
            UGNameLabel.Text = li.Text

            Dim contain As Boolean = False
            Dim indiceUsuario As Integer = 0

            ' A cached entry that failed to load and was never edited is dropped, so contain stays
            ' False and the permissions are queried again. Any other match is reused as it stands.
            For user = 0 To TodosPermisos.Count - 1
                If TodosPermisos.Item(user).usuario = li.Text Then
                    If TodosPermisos.Item(user).fallido AndAlso TodosPermisos.Item(user).modificado = False Then
                        ' The loop exits straight after RemoveAt, so the shifted indexes are never
                        ' read.
                        TodosPermisos.RemoveAt(user)
                        Exit For
                    End If
                    contain = True
                    indiceUsuario = user
                    Exit For
                End If
            Next

            If contain = False Then
                Dim userOnList As Integer = li.Index

                Dim allowDeny(9) As allowDeny
                Dim fallo As Boolean = False
                Dim est() As Boolean
                ' One query per grid row, using the permission name in that row's first column, so
                ' grid rows and perms entries share the same order.
                For i = 0 To 9
                    Try
                        est = MailClass.GetAcePermissionNT(UsersGroupsListView.Items(userOnList).Text, ListaObjetos, PermisListView.Items(i).SubItems(0).Text)
                        ' est(0) and est(1) give allow and deny. est(2) and est(3) go to fijoA and
                        ' fijoD, which make a set cell grey and so lock it against clicks.
                        allowDeny(i).fijoA = est(2)
                        allowDeny(i).fijoD = est(3)
                        If est(0) Then
                            allowDeny(i).allow = True
                        Else
                            allowDeny(i).allow = False

                        End If
                        If est(1) Then
                            allowDeny(i).deny = True
                        Else
                            allowDeny(i).deny = False
                        End If
                    Catch ex As Exception
                        fallo = True
                        ' On a failed lookup the row stays at its default values. It is cached
                        ' with the rest as failed, so selecting the user again repeats the lookup
                        ' unless the entry was edited.
                        ' The security panel is brought to the front the same way as from the
                        ' toolbar button.
                        MsgBox("Error al obtener el permiso " & PermisListView.Items(i).SubItems(0).Text & "sobre el grupo" & ListaObjetos & "concedido a " & UsersGroupsListView.Items(userOnList).Text & ex.Message)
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
                ' The new entry is appended, so its index is Count - 1. It is cached even if some
                ' queries failed, with fallido recording the failure.
                Dim user As Permissions
                user.perms = allowDeny
                user.modificado = False
                user.fallido = fallo

                user.usuario = UsersGroupsListView.Items(userOnList).Text
                TodosPermisos.Add(user)
                indiceUsuario = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(indiceUsuario).usuario

                ' All ten rows are redrawn, text and colour, so no mark or grey from the
                ' previously shown user is left. A cell is grey only when it is both set and
                ' fixed.
                For i = 0 To 9
                    If TodosPermisos.Item(indiceUsuario).perms(i).allow Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indiceUsuario).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indiceUsuario).perms(i).deny Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indiceUsuario).perms(i).fijoD Then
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
                'No se vuelve a preguntar ya estan cargados los permisos
                For i = 0 To 9
                    ' Same drawing as in the branch above, taken from the cached entry with no
                    ' directory query.
                    If TodosPermisos.Item(indiceUsuario).perms(i).allow Then
                        PermisListView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos.Item(indiceUsuario).perms(i).fijoA Then
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If

                    Else
                        PermisListView.Items(i).SubItems(1).Text = Chr(168)
                        PermisListView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(indiceUsuario).perms(i).deny Then
                        PermisListView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos.Item(indiceUsuario).perms(i).fijoD Then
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
        ' Restores the cursor set at the start, after every selected entry has been handled.
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Leaves only the security panel visible and fills the form with it. The error path in
    ''' UsersGroupsListView_Click repeats these steps.
    ''' </summary>
    Private Sub SecurityToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SecurityToolStripButton.Click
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
    End Sub


    Private Sub DescriptionTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DescriptionTextBox.TextChanged
        ' Text set while primera is True is not counted as a user change, so no flag is set and
        ' the buttons stay as they are.
        If primera = False Then
            descriptionchange = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

    Private Sub emailTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles emailTextBox.TextChanged
        If primera = False Then
            ' Uses the same descriptionchange flag as the description box, so an e-mail edit and a
            ' description edit cannot be told apart by that flag.
            descriptionchange = True
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub

End Class
