Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles the allow or deny mark under the mouse and mirrors it into perms of the entry named
    ''' by UGNameLabel.Text. Setting a right clears the opposite column for that row and for row 0,
    ''' except in DarkGray cells, and setting row 0, 1 or 2 also sets the rows that depend on it.
    ''' Clearing a right touches only that row and row 0 in the same column.
    ''' </summary>
    Private Sub PermisListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PermisListView.MouseUp
        'Necesito sacar que numero tiene la persona que está seleccionada.
        Dim numPers As Integer
        ' The last entry whose usuario equals the label wins; with no match numPers stays at its
        ' default of 0.
        For i As Integer = 0 To TodosPermisos.Count - 1 Step 1
            If TodosPermisos(i).usuario = UGNameLabel.Text Then
                numPers = i
            End If
        Next
        ' WhichCell numbers columns from 1, so Col 2 is the allow column SubItems(1) and Col 3 the
        ' deny column SubItems(2); that is why every access below uses CurLoc.Col - 1.
        Dim CurLoc As MyCell = WhichCell(PermisListView, e.X, e.Y)

        ' DarkGray cells hold rights flagged fijoA/fijoD when they were read, so a click on one
        ' changes nothing and leaves the buttons as they were. So does a click outside every
        ' column (Col 0).
        If CurLoc.Col > 0 AndAlso PermisListView.Items.Item(CurLoc.Row).SubItems(CurLoc.Col - 1).ForeColor <> Color.DarkGray Then
            ' A click in Col 1, the right's name, changes no mark but still reaches the
            ' bookkeeping after this block, so the entry is flagged modified and the buttons are
            ' enabled.
            If CurLoc.Col = 2 Or CurLoc.Col = 3 Then
                ' Clicking a set mark clears it. Clearing does not cascade: unchecking row 1
                ' leaves rows 12 to 18 as they were. Only row 0's mark in the same column goes
                ' with it, so row 0 never shows set while a right below it is off.
                If PermisListView.Items.Item(CurLoc.Row).SubItems(CurLoc.Col - 1).Text = Chr(254) Then
                    PermisListView.Items.Item(CurLoc.Row).SubItems(CurLoc.Col - 1).Text = Chr(168)
                    ' The cleared flag is written for both the clicked row and row 0; the opposite
                    ' column keeps its mark and flag.
                    If CurLoc.Col = 2 Then
                        PermisListView.Items.Item(0).SubItems(1).Text = Chr(168)
                        TodosPermisos.Item(numPers).perms(0).allow = False
                        TodosPermisos.Item(numPers).perms(CurLoc.Row).allow = False

                    Else
                        PermisListView.Items.Item(0).SubItems(2).Text = Chr(168)
                        TodosPermisos.Item(numPers).perms(0).deny = False
                        TodosPermisos.Item(numPers).perms(CurLoc.Row).deny = False

                    End If

                    ' bOWCheck keeps, per row, whether the last action on it set a mark (True) or
                    ' cleared one (False).
                    bOWCheck(CurLoc.Row) = False
                Else
                    ' Setting a mark: the branches below first spread it to dependent rows, then
                    ' the block after them makes allow and deny exclusive on the clicked row
                    ' itself.
                    PermisListView.Items.Item(CurLoc.Row).SubItems(CurLoc.Col - 1).Text = Chr(254)
                    'Si es la cabecera la primera, osea, control total no hago un de marcarlo en la primera columna
                    If CurLoc.Row = 0 Then
                        ' Row 0 spreads to all 19 other rows. Example: a click on row 0's allow
                        ' cell marks allow on rows 1 to 19, sets each perms(i).allow True and
                        ' clears each deny that is not DarkGray. A DarkGray deny keeps its mark
                        ' and flag, so that row ends with both allow and deny set.
                        For i As Integer = 1 To 19 Step 1
                            PermisListView.Items.Item(i).SubItems(CurLoc.Col - 1).Text = Chr(254)
                            If CurLoc.Col = 2 Then
                                PermisListView.Items.Item(0).SubItems(2).Text = Chr(168)
                                TodosPermisos.Item(numPers).perms(0).deny = False
                                If Not PermisListView.Items.Item(i).SubItems(2).ForeColor = Color.DarkGray Then
                                    PermisListView.Items.Item(i).SubItems(2).Text = Chr(168)
                                    TodosPermisos.Item(numPers).perms(i).deny = False
                                End If
                                TodosPermisos.Item(numPers).perms(i).allow = True
                            Else
                                PermisListView.Items.Item(0).SubItems(1).Text = Chr(168)
                                TodosPermisos.Item(numPers).perms(0).allow = False
                                If Not PermisListView.Items.Item(i).SubItems(1).ForeColor = Color.DarkGray Then
                                    PermisListView.Items.Item(i).SubItems(1).Text = Chr(168)
                                    TodosPermisos.Item(numPers).perms(i).allow = False
                                End If
                                TodosPermisos.Item(numPers).perms(i).deny = True
                            End If
                        Next

                        ' Aqui miro en cual esta, si es en uno que contenga una subcabecera, hago que lo marque
                    ElseIf CurLoc.Row = 1 Then
                        'Marco todos los que dependen de listar el contenido de la carpeta
                        For i As Integer = 1 To 4 Step 1
                            ' Row 1 controls rows 2*i+10 for i = 1 to 4, that is rows 12, 14, 16
                            ' and 18; AddPButton_Click grants this same set by default.
                            PermisListView.Items.Item(2 * i + 10).SubItems(CurLoc.Col - 1).Text = Chr(254)



                            If CurLoc.Col = 2 Then
                                ' When row 0's opposite cell is a DarkGray set mark, nothing in
                                ' the opposite column is cleared, neither row 0 nor the dependent
                                ' row. The new right is still written to perms below, so such a
                                ' row may hold both flags.
                                If Not (PermisListView.Items.Item(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(2).Text = Chr(254)) Then
                                    If Not PermisListView.Items.Item(2 * i + 10).SubItems(2).ForeColor = Color.DarkGray Then
                                        PermisListView.Items.Item(0).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(0).deny = False
                                        PermisListView.Items.Item(2 * i + 10).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(2 * i + 10).deny = False
                                    End If
                                End If
                                TodosPermisos.Item(numPers).perms(2 * i + 10).allow = True
                            Else
                                If Not (PermisListView.Items.Item(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(1).Text = Chr(254)) Then
                                    If Not PermisListView.Items.Item(2 * i + 10).SubItems(1).ForeColor = Color.DarkGray Then
                                        PermisListView.Items.Item(0).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(0).allow = False
                                        PermisListView.Items.Item(2 * i + 10).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(2 * i + 10).allow = False

                                    End If
                                End If
                                TodosPermisos.Item(numPers).perms(2 * i + 10).deny = True
                            End If

                        Next
                    ElseIf CurLoc.Row = 2 Then
                        ' Row 2 controls row 10 and, in the loop further down, rows 2*i+11 for i =
                        ' 0 to 4, that is 11, 13, 15, 17 and 19: six rows in all.
                        PermisListView.Items.Item(10).SubItems(CurLoc.Col - 1).Text = Chr(254)
                        If CurLoc.Col = 2 Then

                            If Not (PermisListView.Items.Item(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(2).Text = Chr(254)) Then
                                If Not PermisListView.Items.Item(10).SubItems(2).ForeColor = Color.DarkGray Then
                                    PermisListView.Items.Item(0).SubItems(2).Text = Chr(168)
                                    TodosPermisos.Item(numPers).perms(0).deny = False
                                    PermisListView.Items.Item(10).SubItems(2).Text = Chr(168)
                                    TodosPermisos.Item(numPers).perms(10).deny = False
                                End If
                            End If
                            TodosPermisos.Item(numPers).perms(10).allow = True
                        Else
                            If Not (PermisListView.Items.Item(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(1).Text = Chr(254)) Then
                                If Not PermisListView.Items.Item(10).SubItems(1).ForeColor = Color.DarkGray Then
                                    PermisListView.Items.Item(0).SubItems(1).Text = Chr(168)
                                    TodosPermisos.Item(numPers).perms(0).allow = False
                                    PermisListView.Items.Item(10).SubItems(1).Text = Chr(168)
                                    TodosPermisos.Item(numPers).perms(10).allow = False
                                End If
                            End If
                            TodosPermisos.Item(numPers).perms(10).deny = True
                        End If
                        ' i = 0 gives row 11 and i = 4 gives row 19; each gets the same exclusive
                        ' handling as row 10 above.
                        For i As Integer = 0 To 4 Step 1
                            PermisListView.Items.Item(2 * i + 11).SubItems(CurLoc.Col - 1).Text = Chr(254)
                            If CurLoc.Col = 2 Then

                                If Not (PermisListView.Items.Item(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(2).Text = Chr(254)) Then
                                    If Not PermisListView.Items.Item(2 * i + 11).SubItems(2).ForeColor = Color.DarkGray Then
                                        PermisListView.Items.Item(0).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(0).deny = False
                                        PermisListView.Items.Item(2 * i + 11).SubItems(2).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(2 * i + 11).deny = False
                                    End If
                                End If
                                TodosPermisos.Item(numPers).perms(2 * i + 11).allow = True
                            Else
                                If Not (PermisListView.Items.Item(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(1).Text = Chr(254)) Then
                                    If Not PermisListView.Items.Item(2 * i + 11).SubItems(1).ForeColor = Color.DarkGray Then
                                        PermisListView.Items.Item(0).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(0).allow = False
                                        PermisListView.Items.Item(2 * i + 11).SubItems(1).Text = Chr(168)
                                        TodosPermisos.Item(numPers).perms(2 * i + 11).allow = False
                                    End If
                                End If
                                TodosPermisos.Item(numPers).perms(2 * i + 11).deny = True
                            End If
                        Next
                    End If

                    ' Applies the exclusive rule to the clicked row after any cascade. For a row 0
                    ' click this is what sets perms(0).allow or perms(0).deny True.
                    If CurLoc.Col = 2 Then
                        If Not (PermisListView.Items.Item(0).SubItems(2).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(2).Text = Chr(254)) Then
                            If Not PermisListView.Items.Item(CurLoc.Row).SubItems(2).ForeColor = Color.DarkGray Then
                                PermisListView.Items.Item(0).SubItems(2).Text = Chr(168)
                                PermisListView.Items.Item(CurLoc.Row).SubItems(2).Text = Chr(168)
                                TodosPermisos.Item(numPers).perms(0).deny = False
                                TodosPermisos.Item(numPers).perms(CurLoc.Row).deny = False

                            End If
                        End If
                        TodosPermisos.Item(numPers).perms(CurLoc.Row).allow = True

                    Else
                        If Not (PermisListView.Items.Item(0).SubItems(1).ForeColor = Color.DarkGray And PermisListView.Items.Item(0).SubItems(1).Text = Chr(254)) Then
                            If Not PermisListView.Items.Item(CurLoc.Row).SubItems(1).ForeColor = Color.DarkGray Then
                                PermisListView.Items.Item(0).SubItems(1).Text = Chr(168)
                                TodosPermisos.Item(numPers).perms(0).allow = False
                                PermisListView.Items.Item(CurLoc.Row).SubItems(1).Text = Chr(168)
                                TodosPermisos.Item(numPers).perms(CurLoc.Row).allow = False


                            End If
                        End If
                        TodosPermisos.Item(numPers).perms(CurLoc.Row).deny = True

                    End If
                    ' Records that this row was last set.
                    bOWCheck(CurLoc.Row) = True
                End If
            End If

            If TodosPermisos.Item(numPers).modificado = False Then
                Dim pers As Permissions
                pers.usuario = TodosPermisos.Item(numPers).usuario
                pers.modificado = True
                ' Arrays are reference types, so the copy shares the very perms array the toggles
                ' above wrote into, fijo flags included.
                pers.perms = TodosPermisos.Item(numPers).perms
                ' From here on numPers no longer points at this entry; nothing below reads it.
                TodosPermisos.RemoveAt(numPers)
                TodosPermisos.Add(pers)
            End If
            ' permisChange records that a right was edited; it is set for every click that passes
            ' the first test, Col 1 included.
            permisChange = True

            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Maps a mouse X to a 1-based column number by adding up PermisListView's column widths from
    ''' the left. MyCell starts zeroed, so Col stays 0 when X lies past the last column.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Int32, ByVal Y As Int32) As MyCell
        Dim miCelda As MyCell
        Dim Xanterior As Integer = 0
        Dim XActual As Integer = 0

        'Comprobamos cual es la primera columna en la que se ha hecho clic
        '---------------------------------------------------------------------------
        For c As Integer = 0 To PermisListView.Columns.Count - 1 Step 1
            XActual = XActual + PermisListView.Columns.Item(c).Width
            ' Example: with columns 150, 60 and 60 pixels wide, X = 180 fails the first range (0
            ' to 150) and moves Xanterior to 150. It then passes 150 to 210, giving Col 2, the
            ' allow column. X exactly on a border, such as 150, goes to the left column because it
            ' is tested first.
            If Xanterior <= X And X <= XActual Then
                miCelda.Col = c + 1
                Exit For
            Else
                Xanterior = Xanterior + PermisListView.Columns.Item(c).Width
            End If
        Next

        ' The row comes from FocusedItem, not from Y. With no focused item, Col is set to 0.
        If PermisListView.FocusedItem Is Nothing Then
            miCelda.Col = 0
            Return miCelda
        End If
        miCelda.Row = PermisListView.FocusedItem.Index
        Return miCelda
    End Function

    Private Sub UsersGroupsListView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersGroupsListView.Click
        Me.Cursor = Cursors.WaitCursor

        Dim lvs As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        Dim lvsi As ListViewItem
        ' The GetDN result for Equipo is computed once and passed as ruta to every query of every
        ' selected name.
        Dim ruta As String = GenericClass.GetDN(Equipo)

        For Each lvsi In lvs
            ' seleccionado holds the list view position of the clicked name.
            seleccionado = lvsi.Index
            UGNameLabel.Text = lvsi.Text

            Dim recogido As Boolean = False
            Dim index As Integer = 0

            ' Cached entries are matched by name, and the first match is used.
            For i As Integer = 0 To TodosPermisos.Count - 1 Step 1
                If TodosPermisos(i).usuario = lvsi.Text Then
                    recogido = True
                    index = i
                    Exit For
                End If
            Next
            If Not recogido Then
                Dim listaacl() As Boolean
                Dim index2 As Integer = lvsi.Index
                Dim gravar(19) As allowDeny
                Dim temp As Permissions
                For i As Integer = 0 To 19 Step 1
                    Try
                        ' Each right is looked up by the name in column 0 of its grid row. The
                        ' returned array is read as 0 allow, 1 deny, 2 fijoA, 3 fijoD. The fijo
                        ' flags later paint a set mark DarkGray, and MouseUp will not toggle such
                        ' a cell.
                        listaacl = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items.Item(index2).Text, ruta, PermisListView.Items.Item(i).SubItems(0).Text)
                        gravar(i).fijoA = listaacl(2)
                        gravar(i).fijoD = listaacl(3)
                        If listaacl(0) Then
                            gravar(i).allow = True
                        Else
                            gravar(i).allow = False

                        End If
                        If listaacl(1) Then
                            gravar(i).deny = True
                        Else
                            gravar(i).deny = False

                        End If

                    Catch ex As Exception
                        ' On failure the message is shown and the Security panel is brought
                        ' forward with the other five hidden. gravar(i) keeps its zeroed defaults,
                        ' so that right is cached as neither allowed, denied nor fixed, and the
                        ' loop goes on with the next right.
                        MsgBox("Error al asignar el permiso" & PermisListView.Items.Item(i).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items.Item(index2).Text & ex.Message)

                        SecurityPanel.Visible = True
                        SecurityPanel.Dock = DockStyle.Fill

                        ManagedByPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ObjectPanel.Visible = False
                    End Try
                Next

                ' modificado False lets MouseUp tell, on the first edit, that this entry still
                ' holds exactly what was read.
                temp.perms = gravar
                temp.usuario = UsersGroupsListView.Items.Item(index2).Text
                temp.modificado = False
                TodosPermisos.Add(temp)
                index = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(index).usuario

                ' Paints each row. A set right gets Chr(254), in DarkGray when fixed and Black
                ' otherwise. An unset right gets Chr(168) in Black even if its fijo flag is set,
                ' so that cell stays clickable.
                For i As Integer = 0 To 19
                    If TodosPermisos.Item(index).perms(i).allow = True Then
                        PermisListView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoA Then
                            PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.Black
                        End If


                    Else
                        PermisListView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.Black

                    End If

                    If TodosPermisos.Item(index).perms(i).deny = True Then
                        PermisListView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoD Then
                            PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.Black
                        End If

                    Else
                        PermisListView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.Black

                    End If
                Next


            Else
                ' Same painting as above, taken from the cached entry.
                For i As Integer = 0 To 19
                    If TodosPermisos.Item(index).perms(i).allow = True Then
                        PermisListView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoA Then
                            PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.Black
                    End If

                    If TodosPermisos.Item(index).perms(i).deny = True Then
                        PermisListView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos.Item(index).perms(i).fijoD Then
                            PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.DarkGray
                        Else
                            PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.Black
                        End If
                    Else
                        PermisListView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                        PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.Black
                    End If

                Next
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds a name chosen in the Añadir dialog, which leaves its choice in Objeto. A new name gets
    ''' a cached entry allowing only row 1 and rows 12, 14, 16 and 18, the same set a click on row
    ''' 1's allow cell produces, and the grid is redrawn to match. A name already listed, or an
    ''' empty choice, only shows a message.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPButton.Click
        Añadir.Solo("vacio")
        Añadir.ShowDialog()
        ' An empty Objeto after the dialog closes means nothing was chosen.
        If Objeto <> "" Then
            Dim esNuevo As Boolean = True
            For i As Integer = 0 To UsersGroupsListView.Items.Count - 1 Step 1
                If UsersGroupsListView.Items.Item(i).Text = Objeto Then
                    esNuevo = False
                End If
            Next
            If esNuevo = True Then
                usersadd = True
                Dim list As ListViewItem
                list = New ListViewItem(Objeto)
                UsersGroupsListView.Items.Add(list)
                ' perma never gets modificado, so it stays False and the first cell click on this
                ' name moves the entry to the end as modified. fijoA and fijoD stay False, so no
                ' right of the new entry is fixed.
                Dim permime(19) As allowDeny
                Dim perma As Permissions

                For i As Integer = 0 To 19
                    permime(i).allow = False
                    permime(i).deny = False
                Next

                ' Example: u = 1 to 4 gives 2*u+10 = 12, 14, 16 and 18, which with row 1 makes
                ' five allowed rights.
                permime(1).allow = True
                For u As Integer = 1 To 4 Step 1
                    permime(2 * u + 10).allow = True
                Next

                perma.perms = permime
                perma.usuario = Objeto
                TodosPermisos.Add(perma)
                seleccionado = TodosPermisos.Count - 1
                UGNameLabel.Text = Objeto

                ' Marks on all 20 rows are cleared before the default rights are drawn.
                For i As Integer = 0 To 19 Step 1
                    PermisListView.Items.Item(i).SubItems(1).Text = Chr(168)
                    PermisListView.Items.Item(i).SubItems(2).Text = Chr(168)
                Next

                PermisListView.Items.Item(1).SubItems(1).Text = Chr(254)
                For u As Integer = 1 To 4 Step 1
                    PermisListView.Items.Item(2 * u + 10).SubItems(1).Text = Chr(254)
                Next

                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox("El elemento seleccionado ya pertenece al grupo")
            End If
        Else
            MsgBox("No se ha seleccionado ningún elemento a insertar")
        End If
    End Sub

    ''' <summary>
    ''' Removes every selected name. The name is queued in UsersToRemove, and its cached entry and
    ''' list view row are dropped when an entry with that name is found. Afterwards the grid shows
    ''' the first remaining cached entry, or keeps its old contents when none is left.
    ''' </summary>
    Private Sub RemovePButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemovePButton.Click
        Dim lvs As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems
        If lvs.Count > 0 Then
            usersremove = True
            For Each elemento As Object In lvs
                ' elemento is typed Object, so .text and .Remove are resolved at run time.
                UsersToRemove.Add(elemento.text)
                For i As Integer = 0 To TodosPermisos.Count - 1
                    If TodosPermisos.Item(i).usuario = elemento.text Then
                        TodosPermisos.RemoveAt(i)
                        elemento.Remove()
                        Exit For
                    End If
                Next
            Next

            seleccionado = 0
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos.Item(0).usuario
            For i As Integer = 0 To 19 Step 1
                If TodosPermisos.Item(0).perms(i).allow = True Then
                    PermisListView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                    If TodosPermisos.Item(0).perms(i).fijoA Then
                        PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.DarkGray
                    Else
                        PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.Black
                    End If
                Else
                    PermisListView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                    PermisListView.Items.Item(i).SubItems.Item(1).ForeColor = System.Drawing.Color.Black

                End If

                If TodosPermisos.Item(0).perms(i).deny = True Then
                    PermisListView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                    If TodosPermisos.Item(0).perms(i).fijoD Then
                        PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.DarkGray
                    Else
                        PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.Black
                    End If

                Else
                    PermisListView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                    PermisListView.Items.Item(i).SubItems.Item(2).ForeColor = System.Drawing.Color.Black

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
    ''' Shows the General panel filling the form and hides the other five; the two handlers below
    ''' follow the same pattern for their own panels.
    ''' </summary>
    Private Sub GeneralStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeneralStripButton.Click
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill


        MemberOfPanel.Visible = False
        OSPanel.Visible = False
        ManagedByPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub
    Private Sub ManagedByToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ManagedByToolStripButton.Click
        ManagedByPanel.Visible = True
        ManagedByPanel.Dock = DockStyle.Fill

        MemberOfPanel.Visible = False
        OSPanel.Visible = False
        GeneralPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

    Private Sub MemberOfToolStripButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemberOfToolStripButton.Click
        MemberOfPanel.Visible = True
        MemberOfPanel.Dock = DockStyle.Fill

        ManagedByPanel.Visible = False
        OSPanel.Visible = False
        GeneralPanel.Visible = False
        ObjectPanel.Visible = False
        SecurityPanel.Visible = False
    End Sub

End Class
