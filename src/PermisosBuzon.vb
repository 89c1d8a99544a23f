Public Class PermisosBuzon
    Dim Usuario As String 'Usuario al que va vinculado el buzón (dueño del buzón)
    Dim UsuarioToGrant As String 'Usuario al que quiero cambiar los permisos
    ''' <summary>
    ''' Filled by RemoveButton and read by the remove phase of both Apply and Accept; only Apply
    ''' empties it after use.
    ''' </summary>
    Dim UsersToRemove As New List(Of String) 'Usuario para los que quiero quitar permisos
    Dim primero As Boolean 'Variable para comprobar si es la primera vez que se hace click
    ''' <summary>
    ''' Left with five entries, indices 0 to 4, by the ReDim in Load, one per permission row;
    ''' MouseUp writes into it by row.
    ''' </summary>
    Dim bOWCheck() As Boolean 'Variable para comprobar si una casilla está marcada
    ''' <summary>
    ''' Cache of permission rows, one entry per name looked up so far, found by comparing usuario
    ''' with a list item's text or with UGNameLabel.Text. Because Permissions is a structure the
    ''' list hands out copies, so a change to modificado is made by removing the entry and adding a
    ''' rebuilt one, which moves it to the end of the list.
    ''' </summary>
    Dim TodosPermisos As New List(Of Permissions)
    ''' <summary>
    ''' Holds the index of the selected item, the last added cache entry after an add, or 0 after a
    ''' removal.
    ''' </summary>
    Dim seleccionado As Integer = 0
    Dim usersremove As Boolean = False 'Hay que retirar permisos al apply
    Dim usersadd As Boolean = False 'Hay que añadir permisos al apply
    ''' <summary>
    ''' Raised by any mouse-up on the lower grid once Load has finished; Apply and Accept run their
    ''' modify phase only while it is True.
    ''' </summary>
    Dim permisChange As Boolean = False
    ''' <summary>
    ''' Checked by AddButton_Click after the Añadir dialog closes; an empty value means there is
    ''' nothing to add.
    ''' </summary>
    Dim Objeto As String 'Usuario o grupo a incluir en las ACES

    'Estructuras de datos necesarias--------------------------------------------
    Private Structure allowDeny
        ''' <summary>
        ''' One permission row for one name: allow and deny mirror the Allow and Deny cells, while
        ''' fijoA and fijoD come from GetAcePermission and turn the matching cell dark gray, which
        ''' MouseUp treats as locked.
        ''' </summary>
        Dim allow As Boolean
        Dim deny As Boolean
        Dim fijoA As Boolean 'Devuelve si el permiso está fijo, es decir, si es heredado y no se puede borrar
        Dim fijoD As Boolean
    End Structure

    Private Structure MyCell 'Estructura para saber que chechbox se ha clickado
        ''' <summary>
        ''' Row is the focused item's index; Col is 1-based (1 name, 2 Allow, 3 Deny), with 0
        ''' meaning the click hit no column or no item had focus.
        ''' </summary>
        Dim Row As Integer
        Dim Col As Integer
    End Structure

    Private Structure Permissions 'Estructura para guardar los permisos de TODOS los usuarios seleccionados en la lista superior
        Dim perms() As allowDeny
        Dim usuario As String
        ''' <summary>
        ''' Set when a grid click edits this entry; the modify phase writes only entries with it
        ''' set, and Apply sets it back to False after writing.
        ''' </summary>
        Dim modificado As Boolean
    End Structure

    'Captura otro nombre para el usuario al que quiero cambiar los buzones---------------------------------------
    Friend Sub LoadU(ByVal User As String)
        UsuarioToGrant = User
    End Sub

    Friend Sub LoadUser(ByVal User As String) 'Usuario seleccionado en Active Directory
        ' Mailbox owner passed to every MailClass call; Load reads it at once, so it has to be set
        ' before the form is shown.
        Usuario = User
    End Sub

    Friend Sub LoadObjeto(ByVal obje As String) 'Usuario seleccionado en Active Directory
        ' Read by AddButton_Click right after the Añadir dialog returns.
        Objeto = obje
    End Sub
    'Carga permisos, asigna tamaños a cols del listview-----------------------------------------------------------------------------
    Private Sub PermisosBuzon_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer 'Iterador
        Dim j As Integer 'Iterador alternativo
        Dim UsersNames As IList(Of String)
        Dim flag As Boolean = False 'Flag para ver si hay que hacer log
        Dim texto As String
        ' Keeps the event handlers idle until the cache and grid are built; it is cleared again
        ' near the end of this method.
        primero = True
        UsersListView.ShowItemToolTips = True
        UsersListView.View = View.Details
        ' A single wide unnamed column, so each name fills one row.
        UsersListView.Columns.Add("", 380, HorizontalAlignment.Left)


        'Obtencion de nombre de objetos que tienen permisos, a izquierdas, sobre el mailbox
        Try
            ' Names holding rights on the owner's mailbox; if the call throws, the error is shown
            ' and logged and the form closes before either grid is built.
            UsersNames = MailClass.GetDaclNames(Usuario)
        Catch ex As Exception
            MsgBox("Error al obtener los objetos que poseen permisos sobre el buzón del usuario " + ex.Message)
            texto = texto + vbCrLf + "Error al obtener los objetos que poseen permisos sobre el buzón del usuario " + Usuario + ex.Message
            flag = True
            ' texto is logged here because the method exits before the normal log step at its end.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", texto, False, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try

        For i = 0 To UsersNames.Count - 1
            Dim ListItem As New ListViewItem(UsersNames(i).ToString)
            UsersListView.Items.Add(ListItem)
        Next

        ' Load reads permissions only for Items(0) after this call, so whichever name sorts first
        ' is the one cached and shown at start.
        UsersListView.Sort()

        ' The Allow and Deny cells draw their markers in this font; throughout the class, Chr(254)
        ' counts as checked and Chr(168) as unchecked.
        Dim MyFont As New Font("Wingdings", 12, FontStyle.Regular)

        UsersView.Columns.Add("Permiso", 208, HorizontalAlignment.Left)
        UsersView.Columns.Add("Allow", 50, HorizontalAlignment.Center)
        UsersView.Columns.Add("Deny", 50, HorizontalAlignment.Center)

        ' Declared with six slots, but only 0 to 4 are filled. Each row's text is also the
        ' permission name handed to GetAcePermission, AddAceToDacl and RemoveAceFromDacl, so
        ' renaming a row changes what the server calls receive.
        Dim Permissions(5) As String
        Permissions(0) = "Borrado de la memoria del buzón"
        Permissions(1) = "Permisos de lectura"
        Permissions(2) = "Permisos de modificación"
        Permissions(3) = "Tomar posesión"
        Permissions(4) = "Acceso total al buzón"

        With UsersView
            'Construcción de la lista inferior, con cada uno de los elementos
            For i = 0 To 4 Step 1
                .Items.Add(Permissions(i))
                ' Without this, ListView applies the item's style to every subitem, and the
                ' per-cell Font and ForeColor set below would be ignored.
                .Items.Item(i).UseItemStyleForSubItems = False
                ' SubItems(1) is the Allow cell and SubItems(2) the Deny cell; every cell starts
                ' unchecked and black.
                .Items.Item(i).SubItems.Add(Chr(168))
                .Items.Item(i).SubItems.Add(Chr(168))
                .Items.Item(i).SubItems.Item(1).ForeColor = Color.Black
                .Items.Item(i).SubItems.Item(1).Font = MyFont
                .Items.Item(i).SubItems.Item(2).ForeColor = Color.Black
                .Items.Item(i).SubItems.Item(2).Font = MyFont
                ' ReDim without Preserve discards the previous array on each pass; after the last
                ' pass bOWCheck holds five False entries, indices 0 to 4.
                ReDim bOWCheck(i)
            Next
        End With

        ' Index of the one name whose permissions Load fetches.
        i = 0

        ' One allowDeny per permission row, indices 0 to 4.
        Dim access(4) As allowDeny
        'Recepción y construcción de permisos inferiores
        For j = 0 To 4 Step 1
            Try 'As myAcePermision, the first position is a boolean than tells us if the permision is already allowed/denied by the system, the second one if it is deny, the third if it is fixed and the fourth if the permission is fixed
                ' The result is read by position: element 0 sets allow, 1 sets deny, 2 sets fijoA
                ' and 3 sets fijoD.
                Dim myAcePermision() As Boolean = MailClass.GetAcePermission(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text)
                access(j).fijoA = myAcePermision(2)
                access(j).fijoD = myAcePermision(3)
                If myAcePermision(0) = True Then
                    access(j).allow = True
                Else
                    access(j).allow = False
                End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                If myAcePermision(1) = True Then
                    access(j).deny = True
                Else
                    access(j).deny = False
                End If
            Catch ex As Exception
                ' A failed read leaves that row's flags at their default False, shows the error
                ' and appends it to texto; the loop carries on with the next permission.
                MsgBox("Error al obtener el permiso " + UsersView.Items(j).SubItems(0).Text + " para el objeto " + UsersListView.Items(i).Text + " sobre el buzón del usuario " + ex.Message)
                texto = texto + vbCrLf + "Error al obtener el permiso " + UsersView.Items(j).SubItems(0).Text + " para el objeto " + UsersListView.Items(i).Text + " sobre el buzón del usuario " + Usuario + ex.Message
                flag = True
            End Try
        Next
        'Creación de la primera lista de permisos-------------------------------------------------------------------------------------

        Dim myPermission As Permissions
        myPermission.perms = access
        ' The cache key is the list item's text, the same string later compared with
        ' UGNameLabel.Text and with the text of selected items.
        myPermission.usuario = UsersListView.Items(i).Text
        ' The entry starts unmodified, so the modify phase ignores it until a grid click sets
        ' modificado.
        myPermission.modificado = False
        TodosPermisos.Add(myPermission)

        If TodosPermisos.Count <> 0 Then
            ' Paint the grid from the first cached entry: a set flag shows the checked marker,
            ' dark gray when fixed so that MouseUp refuses to toggle it; an unset flag shows the
            ' unchecked marker in black.
            UGNameLabel.Text = TodosPermisos(0).usuario
            For i = 0 To 4
                If TodosPermisos(0).perms(i).allow = True Then
                    UsersView.Items(i).SubItems(1).Text = Chr(254)
                    If TodosPermisos(0).perms(i).fijoA Then
                        UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                    Else
                        UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(1).Text = Chr(168)
                End If
                If TodosPermisos(0).perms(i).deny = True Then
                    UsersView.Items(i).SubItems(2).Text = Chr(254)
                    If TodosPermisos(0).perms(i).fijoD Then
                        UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                    Else
                        UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(2).Text = Chr(168)
                End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
            Next
        End If
        ' From here on the grid and list events are live; clearing the pending-change flags means
        ' a freshly loaded form writes nothing until the user edits.
        primero = False
        usersremove = False
        usersadd = False
        permisChange = False

        ' Permission-read errors collected in texto are written in one call here.
        If flag = True Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", texto, False, MessageBoxIcon.Information)
        End If

        ' Accept and Apply stay disabled until an edit, add or remove enables them.
        AcceptButton.Enabled = False
        ApplyButton.Enabled = False
        CancelButton.Enabled = True
    End Sub

    'Permite el marcado y desmarcado de los Checkbox en la lista inferior---------------------------------------------
    Private Sub UsersView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UsersView.MouseUp
        Dim myCell As MyCell

        If primero = False Then 'Evito el cargado de los permisos sin seleccionar un usuario primero
            Dim indexuser As Integer = 0
            ' Set on every mouse-up after Load, before the cell is resolved, so a click anywhere
            ' on the grid marks the modify phase as pending.
            permisChange = True
            With Me
                ' Find the cached entry whose name matches the label; the last match wins, and
                ' indexuser stays 0 when none matches.
                For j = 0 To TodosPermisos.Count - 1
                    If TodosPermisos(j).usuario = UGNameLabel.Text Then
                        indexuser = j
                    End If
                Next
            End With
            ' Col 2 is Allow and Col 3 is Deny; WhichCell maps the X position to a column.
            myCell = WhichCell(UsersView, e.X, e.Y)
            ' Dark gray is the only on-screen record that a right is fixed, so a gray cell ignores
            ' clicks. Changing the gray colouring also changes which cells can be toggled. Col is
            ' 1-based and SubItems is 0-based, hence Col - 1. A click outside every column (Col 0)
            ' is ignored too.
            If myCell.Col > 0 AndAlso Not UsersView.Items(myCell.Row).SubItems(myCell.Col - 1).ForeColor = Color.DarkGray Then
                If (myCell.Col = 2 Or myCell.Col = 3) Then
                    If UsersView.Items(myCell.Row).SubItems(myCell.Col - 1).Text = Chr(254) Then  'if already checked
                        ' Unchecking clears only the clicked column's flag and leaves the opposite
                        ' column as it was.
                        UsersView.Items(myCell.Row).SubItems(myCell.Col - 1).Text = Chr(168)
                        If myCell.Col = 2 Then
                            TodosPermisos(indexuser).perms(myCell.Row).allow = False
                        Else
                            TodosPermisos(indexuser).perms(myCell.Row).deny = False
                        End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                        bOWCheck(myCell.Row) = False
                    Else  'if not checked
                        UsersView.Items(myCell.Row).SubItems(myCell.Col - 1).Text = Chr(254)
                        ' Checking Allow unchecks Deny, and checking Deny unchecks Allow, keeping
                        ' the two exclusive, but the opposite cell is left alone when it is dark
                        ' gray. Example: with Deny fixed, gray and checked, clicking Allow leaves
                        ' both cells checked, so allow becomes True while deny stays True.
                        If myCell.Col = 2 Then
                            If UsersView.Items(myCell.Row).SubItems(2).ForeColor <> Color.DarkGray Then
                                UsersView.Items(myCell.Row).SubItems(2).Text = Chr(168)
                                TodosPermisos(indexuser).perms(myCell.Row).deny = False
                            End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                            TodosPermisos(indexuser).perms(myCell.Row).allow = True
                            bOWCheck(myCell.Row) = True
                        Else
                            If UsersView.Items(myCell.Row).SubItems(1).ForeColor <> Color.DarkGray Then
                                UsersView.Items(myCell.Row).SubItems(1).Text = Chr(168)
                                TodosPermisos(indexuser).perms(myCell.Row).allow = False
                            End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                            TodosPermisos(indexuser).perms(myCell.Row).deny = True
                            bOWCheck(myCell.Row) = True
                        End If
                    End If
                End If
                If TodosPermisos(indexuser).modificado = False Then
                    Dim myPermission As Permissions
                    myPermission.modificado = True
                    myPermission.usuario = TodosPermisos(indexuser).usuario
                    myPermission.perms = TodosPermisos(indexuser).perms
                    TodosPermisos.RemoveAt(indexuser)
                    TodosPermisos.Add(myPermission)
                End If

                ' Reached only when the click landed on a column that isn't dark gray; a click
                ' that WhichCell maps to Col 0 leaves the buttons as they were.
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True

            End If
        End If

    End Sub
    'Devuelve qué celda ha sido clickada cuando se hace click en la lista inferior--------------------------------------
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        ' Walk the columns left to right, accumulating widths; a column matches when X lies
        ' between ColStart and ColEnd inclusive. With widths 208, 50 and 50, X = 230 fails column
        ' 0 (0 to 208) and matches column 1 (208 to 258), giving Col = 2, the Allow cell. X = 208
        ' matches the left column first, and an X past 308 leaves Col at 0.
        Dim ColStart As Integer = 0
        Dim ColEnd As Integer = 0
        With UsersView
            Dim myCell As MyCell
            For i = 0 To .Columns.Count - 1
                ColEnd = (ColEnd + .Columns.Item(i).Width)
                If (ColStart <= X And X <= ColEnd) Then

                    myCell.Col = i + 1
                    Exit For
                End If
                ColStart = (ColStart + .Columns.Item(i).Width)
            Next
            ' The row comes from the focused item rather than from the click position, so the
            ' clicked row must already have focus when MouseUp fires. FullRowSelect lets a click
            ' anywhere in the row give it focus. With no focused item, Col is set to 0.
            If .FocusedItem Is Nothing Then
                myCell.Col = 0
                Return myCell
            End If
            myCell.Row = .FocusedItem.Index
            ' Assigning to the function name sets the return value; execution reaches this only
            ' when an item has focus.
            WhichCell = myCell
        End With
    End Function
    'Carga la lista inferior en caso de seleccionar otro elemento ------------------------------------------------------------
    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged
        If primero = False Then 'Evito el cargado de los permisos sin seleccionar un usuario primero
            Me.Cursor = Cursors.WaitCursor
            With UsersListView
                Dim SelectedItem As ListViewItem
                ' With several items selected, each one is processed in turn, so the label and
                ' grid end up showing the last one in the collection.
                Dim SelectedItems As ListView.SelectedListViewItemCollection = Me.UsersListView.SelectedItems
                For Each SelectedItem In SelectedItems
                    seleccionado = SelectedItem.Index
                    UGNameLabel.Text = SelectedItem.Text

                    Dim encontrado As Boolean = False
                    Dim j As Integer = 0
                    ' Look the name up in the cache first, so permissions are fetched from
                    ' MailClass only the first time a name is selected; later selections repaint
                    ' from the cached copy, including unsaved edits.
                    For i = 0 To TodosPermisos.Count - 1 'Busco el indice en el que se encuentra el usuario para el que pedimos los permisos
                        If TodosPermisos(i).usuario = SelectedItem.Text Then
                            encontrado = True
                            j = i
                            Exit For
                        End If
                    Next

                    If encontrado = False Then
                        Dim seleccion As Permissions
                        Dim myIndex As Integer = SelectedItem.Index
                        Dim myAce(4) As allowDeny 'Permisos del usuario

                        'Rellena myAce (permisos del usuario)
                        For i = 0 To 4
                            Try 'As myAcePermision, the first position is a boolean than tells us if the permision is already allowed/denied by the system, the second one if it is deny, the third if it is fixed and the fourth if the permission is fixed
                                ' Read by position as in Load: 0 allow, 1 deny, 2 fijoA, 3 fijoD.
                                ' A failed read leaves that row at its default False flags and
                                ' only shows a message; unlike Load, nothing is logged.
                                Dim myAcePermision() As Boolean = MailClass.GetAcePermission(UsersListView.Items(myIndex).Text, Usuario, UsersView.Items(i).SubItems(0).Text)
                                myAce(i).fijoA = myAcePermision(2)
                                myAce(i).fijoD = myAcePermision(3)
                                If myAcePermision(0) = True Then
                                    myAce(i).allow = True
                                Else
                                    myAce(i).allow = False
                                End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                                If myAcePermision(1) = True Then
                                    myAce(i).deny = True
                                Else
                                    myAce(i).deny = False
                                End If
                            Catch ex As Exception
                                MsgBox("Error al obtener el permiso " + UsersView.Items(i).SubItems(0).Text + " para el objeto " + UsersListView.Items(myIndex).Text + " sobre el buzón del usuario " + ex.Message)
                            End Try
                        Next

                        'Prepara para añadirlo a la lista de aces
                        seleccion.perms = myAce
                        seleccion.usuario = UsersListView.Items(myIndex).Text

                        ' List.Add stores a copy of the structure, so the cached entry keeps
                        ' modificado at its default False regardless of the next assignment.
                        TodosPermisos.Add(seleccion)
                        seleccion.modificado = False
                        ' The new entry is the last in the list, so j points at it for the repaint
                        ' below.
                        j = TodosPermisos.Count - 1
                        'Visualizar
                        UGNameLabel.Text = TodosPermisos(j).usuario
                        For i = 0 To 4
                            ' Same painting rules as Load: checked, and dark gray when fixed;
                            ' otherwise unchecked and black.
                            If TodosPermisos(j).perms(i).allow Then
                                UsersView.Items(i).SubItems(1).Text = Chr(254)
                                If TodosPermisos(j).perms(i).fijoA Then
                                    UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items(i).SubItems(1).Text = Chr(168)
                                UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                            End If
                            If TodosPermisos(j).perms(i).deny Then
                                UsersView.Items(i).SubItems(2).Text = Chr(254)
                                If TodosPermisos(j).perms(i).fijoD Then
                                    UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items(i).SubItems(2).Text = Chr(168)
                                UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                            End If
                        Next
                    Else
                        For i = 0 To 4
                            If TodosPermisos(j).perms(i).allow Then
                                UsersView.Items(i).SubItems(1).Text = Chr(254)
                                If TodosPermisos(j).perms(i).fijoA Then
                                    UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items(i).SubItems(1).Text = Chr(168)
                                UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                            End If
                            If TodosPermisos(j).perms(i).deny Then
                                UsersView.Items(i).SubItems(2).Text = Chr(254)
                                If TodosPermisos(j).perms(i).fijoD Then
                                    UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                                End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                            Else
                                UsersView.Items(i).SubItems(2).Text = Chr(168)
                                UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                            End If
                        Next
                    End If
                Next
            End With
            Me.Cursor = Cursors.Default
        End If
    End Sub
    'Botón para añadir a la lista---------------------------------------------------------------------------
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim j As Integer
        ' usersadd is raised as soon as the dialog opens, so Apply and Accept run their add phase
        ' even when the dialog adds nothing; that phase writes only names not already in the DACL.
        usersadd = True
        Añadir.ShowDialog()
        ' Objeto is read after the modal dialog closes; in VB an unset string compares equal to
        ' "", so an unset value also skips the add.
        If Objeto <> "" Then
            Dim flag As Boolean = True
            ' Names are compared exactly with every list item; any match blocks the add and shows
            ' a message instead.
            For j = 0 To UsersListView.Items.Count - 1
                If UsersListView.Items(j).Text = Objeto Then
                    flag = False 'Existe en la lista
                End If
            Next
            If flag = True Then
                Dim ListItem As New ListViewItem(Objeto)
                UsersListView.Items.Add(ListItem)

                ' The new name starts with every allow and deny flag False and both fixed flags
                ' False, so its cells are black, unchecked and clickable.
                Dim access(6) As allowDeny

                For j = 0 To 5 Step 1
                    access(j).allow = False
                    access(j).deny = False
                Next

                ' modificado stays False: a new name is written by the add phase, which doesn't
                ' check modificado.
                Dim myPermission As Permissions

                myPermission.perms = access
                myPermission.usuario = Objeto

                TodosPermisos.Add(myPermission)
                ' seleccionado points at the new cache entry.
                seleccionado = TodosPermisos.Count - 1
                'Visualizar cambio
                UGNameLabel.Text = Objeto

                For j = 0 To 4 Step 1
                    UsersView.Items.Item(j).SubItems(1).Text = Chr(168)
                    UsersView.Items.Item(j).SubItems(2).Text = Chr(168)
                    UsersView.Items.Item(j).SubItems(1).ForeColor = Color.Black
                    UsersView.Items.Item(j).SubItems(2).ForeColor = Color.Black
                Next
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                MsgBox(Objeto + " ya tiene permisos")
            End If
        End If

    End Sub
    'Botón para retirar los permisos de un objeto o varios de la lista superior--------------------------------------------------------------------
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        Dim SelectedItem As Object
        Dim SelectedItems As ListView.SelectedListViewItemCollection = Me.UsersListView.SelectedItems

        ' Nothing happens when no item is selected.
        If SelectedItems.Count > 0 Then
            usersremove = True
            For Each SelectedItem In SelectedItems
                ' Every selected name is queued for the remove phase; its cache entry and list
                ' item are dropped only when a cached entry with the same name is found.
                UsersToRemove.Add(SelectedItem.text)
                For i = 0 To TodosPermisos.Count - 1
                    ' Exact name comparison; Exit For stops at the first match.
                    If TodosPermisos(i).usuario = SelectedItem.text Then
                        TodosPermisos.RemoveAt(i)
                        SelectedItem.Remove()
                        Exit For
                    End If
                Next
            Next

            seleccionado = 0
            ' After removal the first cached entry, if any, is the one displayed.
            If TodosPermisos.Count > 0 Then
                UGNameLabel.Text = TodosPermisos(0).usuario
                For i = 0 To 4
                    If TodosPermisos(0).perms(i).allow Then
                        UsersView.Items(i).SubItems(1).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoA Then
                            UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                        UsersView.Items(i).SubItems(1).Text = Chr(168)
                    End If
                    If TodosPermisos(0).perms(i).deny Then
                        UsersView.Items(i).SubItems(2).Text = Chr(254)
                        If TodosPermisos(0).perms(i).fijoD Then
                            UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        End If 'ALTERNATIVE IF (FALSE SI vs OBJECTACE)
                    Else
                        UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                        UsersView.Items(i).SubItems(2).Text = Chr(168)
                    End If
                Next
            End If
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub
    'Botón que aplica los cambios (para no cerrar la ventana y poder hacer más cambios en los permisos)-------------------------------------
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        ' Writes pending changes in three phases, add, modify and remove, each gated by its flag,
        ' and keeps the window open. Any exception not caught by an inner Try reaches the outer
        ' Catch, which logs it and then stops the whole application with End.
        Try 'Bloque Try para capturar errores
            Dim log As String
            Dim usermodif As String
            Dim UsersNames As IList(Of String)
            Dim encontrado As Boolean
            Dim i, j As Integer

            Me.Cursor = Cursors.WaitCursor

            log = "---------Permisos Buzón---------" + vbCrLf + "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"
            usermodif = ""

            log = log + vbCrLf + "Dueño del buzón:" + Usuario

            If usersadd Then 'Si se han añadido usuarios
                log += vbCrLf + "Añadir permisos a:"
                ' A fresh DACL read decides which list items are new: an item missing from it gets
                ' its cached flags written.
                UsersNames = MailClass.GetDaclNames(Usuario)
                For i = 0 To UsersListView.Items.Count - 1
                    encontrado = False
                    For k = 0 To UsersNames.Count - 1
                        If UsersNames(k) = UsersListView.Items(i).Text Then
                            encontrado = True
                        End If
                    Next
                    If encontrado = False Then
                        For k = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(k).usuario = UsersListView.Items(i).Text Then
                                log = log + vbCrLf + UsersListView.Items(i).Text
                                ' Allow takes precedence: a row with both flags set writes only
                                ' the Allow ACE, and a row with neither writes nothing.
                                For j = 0 To 4 Step 1
                                    If TodosPermisos(k).perms(j).allow = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                            log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                        End Try
                                    ElseIf TodosPermisos(k).perms(j).deny = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                            log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                        End Try
                                    End If
                                Next
                                ' usermodif keeps the last name written in the add phase. The modify
                                ' phase skips that name because the fresh DACL read below would
                                ' already list it.
                                usermodif = TodosPermisos(k).usuario
                            End If
                        Next
                    End If
                Next
            End If

            ' Modify phase: for each modified cache entry whose name is already in the DACL, every
            ' one of the five rows is read back from the server and compared with the cached
            ' flags, and only the differences are written.
            If permisChange Then
                log += vbCrLf + "Modificar permisos:"
                ' Re-read after the add phase, so names written moments ago show up here too.
                UsersNames = MailClass.GetDaclNames(Usuario)
                encontrado = False
                For i = 0 To UsersListView.Items.Count - 1
                    For k = 0 To UsersNames.Count - 1
                        If UsersNames(k) = UsersListView.Items(i).Text Then
                            encontrado = True
                        End If
                    Next
                    If encontrado = True Then
                        For k = 0 To TodosPermisos.Count - 1
                            If usermodif <> UsersListView.Items(i).Text Then
                                ' Only entries flagged modificado are compared; entries cached
                                ' only because a name was selected are skipped.
                                If TodosPermisos(k).usuario = UsersListView.Items(i).Text And TodosPermisos(k).modificado Then
                                    Dim myAce() As Boolean
                                    For j = 0 To 4 Step 1
                                        ' Current server state for this row, read just before the
                                        ' comparison: element 0 is allow, 1 is deny.
                                        myAce = MailClass.GetAcePermission(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text)

                                        ' Four independent checks follow. For example, cached
                                        ' allow True with server allow False adds an Allow ACE,
                                        ' and cached deny False with server deny True removes the
                                        ' Deny ACE, both in the same pass.
                                        If TodosPermisos(k).perms(j).allow = True And myAce(0) = False Then
                                            log += vbCrLf + "Añadir permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                            End Try
                                        End If

                                        If TodosPermisos(k).perms(j).allow = False And myAce(0) = True Then
                                            log += vbCrLf + "Quitar permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.RemoveAceFromDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                            End Try
                                        End If

                                        If TodosPermisos(k).perms(j).deny = True And myAce(1) = False Then
                                            Try
                                                log += vbCrLf + "Añadir permiso a:" + UsersListView.Items(i).Text
                                                MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                            End Try

                                        End If

                                        If TodosPermisos(k).perms(j).deny = False And myAce(1) = True Then
                                            log += vbCrLf + "Quitar permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.RemoveAceFromDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                            End Try
                                        End If
                                    Next
                                    Dim myPermission As Permissions
                                    myPermission.modificado = False 'Modificado pasa a ser falso 
                                    myPermission.usuario = TodosPermisos(k).usuario
                                    myPermission.perms = TodosPermisos(k).perms
                                    TodosPermisos.RemoveAt(k)
                                    TodosPermisos.Add(myPermission)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            ' Remove phase: each queued name loses its mailbox rights in one RemoveAcesMailbox
            ' call, and the queue is emptied afterwards even if some calls failed.
            If usersremove Then
                log += vbCrLf + "Quitar todos los permisos a:"
                For i = 0 To UsersToRemove.Count - 1
                    log = log + vbCrLf + UsersToRemove(i)
                    Try
                        MailClass.RemoveAcesMailbox(UsersToRemove(i), Usuario)
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre el buzón para " + UsersToRemove(i) + ex.Message)
                        log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersToRemove(i) + ex.Message
                    End Try
                Next
                UsersToRemove.Clear()
            End If

            ' The whole log, caught errors included, is written in a single call.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", log, False, MessageBoxIcon.Information)
            ' With the flags cleared, a second Apply without new edits writes nothing; Accept
            ' stays enabled so the window can still be closed through it.
            permisChange = False
            usersremove = False
            usersadd = False
            AcceptButton.Enabled = True
            ApplyButton.Enabled = False
            CancelButton.Enabled = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' End stops the application right after logging, without closing forms or running
            ' further handlers.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub
    'Botón para cancelar cerrando la ventana de permisos------------------------------------------------------------------------------------------------------
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        ' The form closes with no MailClass write, so unsaved edits, additions and queued removals
        ' are dropped.
        UsersListView.Clear()
        UsersView.Clear()
        TodosPermisos.Clear()
        Me.Close()
    End Sub
    'Botón para aplicar y cerrar la ventana--------------------------------------------------------------------------------------------------------------
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Dim indiceBorrar As Integer 'Guarda el indice para eliminar después de quitar las ACEs
        Try 'Try para capturar errores
            ' Any caught write failure sets hayError, which keeps the window open at the end
            ' instead of closing it.
            Dim hayError As Boolean 'Flag para llevar cuenta de si ha habido errores.
            Dim log As String
            Dim usermodif As String
            Dim UsersNames As IList(Of String)
            Dim encontrado As Boolean
            Dim i, j As Integer

            Me.Cursor = Cursors.WaitCursor
            hayError = False

            log = "---------Permisos Buzón---------" + vbCrLf + "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"
            usermodif = ""

            log = log + vbCrLf + "Dueño del buzón:" + Usuario

            ' The add and modify phases follow ApplyButton_Click. The differences are the hayError
            ' tracking, that modificado isn't reset after writing, and a different remove phase.
            If usersadd Then 'Si se han añadido usuarios
                log += vbCrLf + "Añadir permisos a:"
                UsersNames = MailClass.GetDaclNames(Usuario)
                For i = 0 To UsersListView.Items.Count - 1 'Nuevo usuario que quiere añadir
                    encontrado = False
                    For k = 0 To UsersNames.Count - 1 'Buscar en el antiguo listview
                        If UsersNames(k) = UsersListView.Items(i).Text Then
                            encontrado = True
                        End If
                    Next
                    If encontrado = False Then 'Si no se ha encontrado en el antiguo, necesito añadir
                        For k = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(k).usuario = UsersListView.Items(i).Text Then
                                log = log + vbCrLf + UsersListView.Items(i).Text
                                For j = 0 To 4 Step 1
                                    If TodosPermisos(k).perms(j).allow = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                            log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                            hayError = True
                                        End Try
                                    ElseIf TodosPermisos(k).perms(j).deny = True Then
                                        Try
                                            MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                            log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                            hayError = True
                                        End Try
                                    End If
                                Next
                                ' As in Apply, the last name written here is skipped by the modify
                                ' phase.
                                usermodif = TodosPermisos(k).usuario
                            End If
                        Next
                    End If
                Next
            End If

            If permisChange Then 'Si hay que cambiar permisos
                log += vbCrLf + "Modificar permisos:"
                UsersNames = MailClass.GetDaclNames(Usuario)
                encontrado = False
                For i = 0 To UsersListView.Items.Count - 1
                    For k = 0 To UsersNames.Count - 1
                        If UsersNames(k) = UsersListView.Items(i).Text Then
                            encontrado = True
                        End If
                    Next
                    If encontrado = True Then
                        For k = 0 To TodosPermisos.Count - 1
                            If usermodif <> UsersListView.Items(i).Text Then 'En caso que el posible nuevo usuario no haya sido añadido
                                If TodosPermisos(k).usuario = UsersListView.Items(i).Text And TodosPermisos(k).modificado Then
                                    Dim myAce() As Boolean
                                    For j = 0 To 4 Step 1
                                        myAce = MailClass.GetAcePermission(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text)

                                        If TodosPermisos(k).perms(j).allow = True And myAce(0) = False Then
                                            log += vbCrLf + "Añadir permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                                hayError = True
                                            End Try
                                        End If

                                        If TodosPermisos(k).perms(j).allow = False And myAce(0) = True Then
                                            log += vbCrLf + "Quitar permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.RemoveAceFromDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                                hayError = True
                                            End Try
                                        End If

                                        If TodosPermisos(k).perms(j).deny = True And myAce(1) = False Then
                                            log += vbCrLf + "Añadir permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.AddAceToDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al añadir un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                                hayError = True
                                            End Try

                                        End If

                                        If TodosPermisos(k).perms(j).deny = False And myAce(1) = True Then

                                            log += vbCrLf + "Quitar permiso a:" + UsersListView.Items(i).Text
                                            Try
                                                MailClass.RemoveAceFromDacl(UsersListView.Items(i).Text, Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message)
                                                log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersListView.Items(i).Text + ex.Message
                                                hayError = True
                                            End Try
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            ' Remove phase: unlike Apply, rights are removed row by row. A queued name counts as
            ' present when any DACL name contains it as a substring; for example, a queued "abc"
            ' matches a DACL name "abcd".
            If usersremove Then
                log += vbCrLf + "Quitar todos los permisos a:"
                UsersNames = MailClass.GetDaclNames(Usuario)
                For i = 0 To UsersToRemove.Count - 1
                    encontrado = False
                    For j = 0 To UsersNames.Count - 1
                        If UsersNames(j).Contains(UsersToRemove(i)) Then
                            encontrado = True
                        End If
                    Next
                    If encontrado = True Then
                                log = log + vbCrLf + UsersToRemove(i)
                                For j = 0 To 4
                                    ' For each of the five rows, read the current ACE and remove
                                    ' whichever of the Allow and Deny entries is set.
                                    Dim mypermission() As Boolean = MailClass.GetAcePermission(UsersToRemove(i), Usuario, UsersView.Items(j).SubItems(0).Text)
                                    If mypermission(0) = True Then
                                        Try
                                            MailClass.RemoveAceFromDacl(UsersToRemove(i), Usuario, UsersView.Items(j).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            MsgBox("Error al quitar un permiso al buzón para " + UsersToRemove(i) + ex.Message)
                                            log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersToRemove(i) + ex.Message
                                            hayError = True
                                        End Try
                                    End If
                                    If mypermission(1) = True Then
                                        Try
                                            MailClass.RemoveAceFromDacl(UsersToRemove(i), Usuario, UsersView.Items(j).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al quitar un permiso al buzón para " + UsersToRemove(i) + ex.Message)
                                            log += vbCrLf + "Error: al quitar un permiso al buzón para " + UsersToRemove(i) + ex.Message
                                            hayError = True
                                        End Try
                                    End If
                                Next
                    End If
                Next
            End If

            ' Both lists are emptied even when a write failed, so a window kept open by hayError
            ' shows empty lists.
            UsersListView.Items.Clear()
            UsersView.Items.Clear()
            Me.Cursor = Cursors.Default
            ' One log call for the whole run, written before the window decides whether to close.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", log, False, MessageBoxIcon.Information)


            ' Only a run with no caught failure clears the columns and the cache and closes the
            ' form; after an error the form stays open so the user can read the messages.
            If hayError = False Then
                UsersView.Clear()
                UsersListView.Clear()
                TodosPermisos.Clear()
                Me.Close()
            End If
        Catch ex As Exception
            ' As in Apply, an uncaught exception is logged and the application is ended.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub
End Class
