Imports System.DirectoryServices
Imports System.Management
Imports System.Text.RegularExpressions

Partial Public Class PropiedadesEquipo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-permission state for one user or group. allow and deny are the current flags, filled
    ''' from elements 0 and 1 of the query result. fijoA and fijoD come from elements 2 and 3, and
    ''' they only change the colour the mark is painted in.
    ''' </summary>
    Private Structure allowDeny
        Public allow As Boolean
        Public deny As Boolean
        Public fijoA As Boolean
        Public fijoD As Boolean
    End Structure

    ''' <summary>
    ''' Cache entry. perms holds 20 allowDeny values indexed like the rows of PermisListView,
    ''' usuario is the list text used as the lookup key, and modificado is False when the entry is
    ''' first loaded.
    ''' </summary>
    Private Structure Permissions
        Public perms() As allowDeny
        Public usuario As String
        Public modificado As Boolean
    End Structure


    ''' <summary>
    ''' Row and column index pair.
    ''' </summary>
    Private Structure MyCell
        Public Row As Integer
        Public Col As Integer
    End Structure


#Region "General TAB"

    ''' <summary>
    ''' Closes the form; this handler does nothing with pending changes first.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
#End Region

#Region "Security TAB"

#Region "Aceptar los Cambios"

    ''' <summary>
    ''' Runs on every key press in the list, so arrow-key navigation refreshes the grid. KeyUp below
    ''' repeats these steps exactly, so any change here must be mirrored there.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyDown
        Me.Cursor = Cursors.WaitCursor
        Dim selecteditems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems

        ' The distinguished name is resolved once per event and shared by all 20 queries for every
        ' selected item.
        Dim DN As String = GenericClass.GetDN(Equipo)
        For Each item As ListViewItem In selecteditems
            ' With several items selected, seleccionado, the label and the grid all end up showing
            ' the last item processed.
            seleccionado = item.Index
            UGNameLabel.Text = item.Text
            Dim existe As Boolean = False
            Dim veces As Integer = 0
            ' Linear search by exact name text. On a hit, Exit For leaves veces at the matching
            ' index for the Else branch. On a miss it ends at Count and is reassigned after the
            ' Add.
            For veces = 0 To TodosPermisos.Count - 1
                If TodosPermisos(veces).usuario = item.Text Then
                    existe = True
                    Exit For
                End If
            Next

            If Not existe Then
                Dim ug As Integer = item.Index
                ' An upper bound of 19 gives 20 elements, matching the fixed 0 To 19 row loops, so
                ' PermisListView must have at least 20 rows with three subitems each.
                Dim permisos(19) As allowDeny
                Dim filas As Integer = 0
                For filas = 0 To 19
                    Try
                        ' The permission name is read from column 0 of the matching grid row. The
                        ' returned array is read as allow, deny, fixed-allow and fixed-deny at
                        ' indexes 0 to 3.
                        Dim Mas As Boolean() = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(ug).Text, DN, PermisListView.Items(filas).SubItems(0).Text)
                        permisos(filas).fijoA = Mas(2)
                        permisos(filas).fijoD = Mas(3)
                        If Mas(0) = True Then
                            permisos(filas).allow = True
                        Else
                            permisos(filas).allow = False
                        End If
                        If Mas(1) = True Then
                            permisos(filas).deny = True
                            ' This only skips the Else, because the row is already complete;
                            ' control moves on to the next permission.
                            Continue For
                        Else
                            permisos(filas).deny = False
                        End If
                    Catch ex As Exception
                        ' A failed query leaves this row at its default with all four flags False,
                        ' and the loop goes on to the next row, so each failing row shows its own
                        ' message box. The panels are switched so the security view fills the
                        ' form.
                        MsgBox("Error al asignar el permiso" & PermisListView.Items(filas).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items(ug).Text & ex.Message)
                        SecurityPanel.Visible = True
                        SecurityPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ObjectPanel.Visible = False
                        Continue For
                    End Try
                Next
                ' The entry is cached even when some rows failed, so later selections of this name
                ' show the False defaults and do not query again.
                Dim Miper As Permissions
                Miper.perms = permisos
                Miper.modificado = False
                Miper.usuario = UsersGroupsListView.Items(ug).Text
                TodosPermisos.Add(Miper)

                ' veces is pointed at the entry just added so the painting loop below reads it.
                veces = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(veces).usuario
                Dim fil As Integer = 0
                For fil = 0 To 19
                    ' For example, allow True with fijoA True paints the Chr(254) mark in dark
                    ' grey. allow False always paints the Chr(168) mark in black, whatever fijoA
                    ' holds.
                    If TodosPermisos(veces).perms(fil).allow = True Then
                        PermisListView.Items(fil).SubItems(1).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoA Then
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(1).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(veces).perms(fil).deny = True Then
                        PermisListView.Items(fil).SubItems(2).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoD Then
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(2).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                For fil As Integer = 0 To 19
                    If TodosPermisos(veces).perms(fil).allow = True Then
                        PermisListView.Items(fil).SubItems(1).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoA Then
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(1).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(veces).perms(fil).deny = True Then
                        PermisListView.Items(fil).SubItems(2).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoD Then
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(2).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub NameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged
        ' While primera is True, text changes are ignored and the buttons are left as they are.
        ' Otherwise the rename is recorded in Namechanged and Accept, Cancel and Apply are
        ' enabled.
        If Not primera Then
            Me.Namechanged = True
            AcceptButton.Enabled = True
            CancelButton.Enabled = True
            ApplyButton.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the whole string is one or more ASCII letters, digits or hyphens. For
    ''' example, "PC-01" passes and "PC_01" and "PC 01" fail. An empty string fails because of the +
    ''' quantifier.
    ''' </summary>
    Private Function checkRejexCName(ByVal strFindin As String) As Boolean
        Dim myRegex As New Regex("^([0-9a-zA-Z]|-)+$")
        If myRegex.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same steps as KeyDown. When both fire for one keystroke on a new name, KeyDown queries and
    ''' caches the entry, and this pass finds it cached and only repaints.
    ''' </summary>
    Private Sub UsersGroupsListView_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UsersGroupsListView.KeyUp
        Me.Cursor = Cursors.WaitCursor
        Dim selecteditems As ListView.SelectedListViewItemCollection = UsersGroupsListView.SelectedItems

        Dim DN As String = GenericClass.GetDN(Equipo)
        For Each item As ListViewItem In selecteditems
            seleccionado = item.Index
            UGNameLabel.Text = item.Text
            Dim existe As Boolean = False
            Dim veces As Integer = 0
            For veces = 0 To TodosPermisos.Count - 1
                If TodosPermisos(veces).usuario = item.Text Then
                    existe = True
                    Exit For
                End If
            Next

            If Not existe Then
                Dim ug As Integer = item.Index
                ' Twenty rows again, so this loop has the same grid-size precondition as in
                ' KeyDown.
                Dim permisos(19) As allowDeny
                Dim filas As Integer = 0
                For filas = 0 To 19
                    Try
                        Dim Mas As Boolean() = MailClass.GetAcePermissionComputerNT(UsersGroupsListView.Items(ug).Text, DN, PermisListView.Items(filas).SubItems(0).Text)
                        permisos(filas).fijoA = Mas(2)
                        permisos(filas).fijoD = Mas(3)
                        If Mas(0) = True Then
                            permisos(filas).allow = True
                        Else
                            permisos(filas).allow = False
                        End If
                        If Mas(1) = True Then
                            permisos(filas).deny = True
                            Continue For
                        Else
                            permisos(filas).deny = False
                        End If
                    Catch ex As Exception
                        ' Same recovery as KeyDown: the row keeps its False defaults, the security
                        ' panel is shown, and the entry is still cached after the loop.
                        MsgBox("Error al asignar el permiso" & PermisListView.Items(filas).SubItems(0).Text & "para el equipo" & Equipo & " a " & UsersGroupsListView.Items(ug).Text & ex.Message)
                        SecurityPanel.Visible = True
                        SecurityPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        OSPanel.Visible = False
                        GeneralPanel.Visible = False
                        MemberOfPanel.Visible = False
                        ObjectPanel.Visible = False
                        Continue For
                    End Try
                Next
                Dim Miper As Permissions
                Miper.perms = permisos
                Miper.modificado = False
                Miper.usuario = UsersGroupsListView.Items(ug).Text
                TodosPermisos.Add(Miper)

                ' After the Add the new entry is last, so Count - 1 selects it for painting.
                veces = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos(veces).usuario
                Dim fil As Integer = 0
                For fil = 0 To 19
                    If TodosPermisos(veces).perms(fil).allow = True Then
                        PermisListView.Items(fil).SubItems(1).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoA Then
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(1).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(veces).perms(fil).deny = True Then
                        PermisListView.Items(fil).SubItems(2).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoD Then
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(2).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            Else
                ' veces still holds the index found by the search above, because Exit For stopped
                ' the loop on the match.
                For fil As Integer = 0 To 19
                    If TodosPermisos(veces).perms(fil).allow = True Then
                        PermisListView.Items(fil).SubItems(1).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoA Then
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(1).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos(veces).perms(fil).deny = True Then
                        PermisListView.Items(fil).SubItems(2).Text = Chr(254)
                        If TodosPermisos(veces).perms(fil).fijoD Then
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        PermisListView.Items(fil).SubItems(2).Text = Chr(168)
                        PermisListView.Items(fil).SubItems(2).ForeColor = Color.Black
                    End If
                Next
            End If
        Next
        Me.Cursor = Cursors.Default
    End Sub

#End Region

#End Region

End Class
