Imports System.Security
Imports System.Security.Permissions
Public Class SeguridadCarpeta
    ''' <summary>
    ''' Folder path given by LoadCarpeta. Every WMIClass call in the form passes it, and Load builds
    ''' the window title from its last backslash-separated segment.
    ''' </summary>
    Dim carpeta As String
    ''' <summary>
    ''' Account name that AddPButton_Click reads after the Añadir dialog closes. An empty string
    ''' means that no account was chosen.
    ''' </summary>
    Dim Objeto As String
    Dim UsuarioToGrant As String
    ''' <summary>
    ''' Accounts that lose all their rights on the folder in the last pass of Apply and Accept.
    ''' RemovePButton_Click and the inheritance checkbox fill it, Apply empties it after that pass,
    ''' and FormClosing clears it.
    ''' </summary>
    Dim UsersToRemove As New List(Of String)
    ''' <summary>
    ''' Cached rights of one account. perms always has six entries, indexed like the UsersView rows
    ''' (0 Control total through 5 Escribir). usuario is the account name as UsersListView shows it.
    ''' modificado marks an entry edited in the grid whose differences Apply still has to write to
    ''' the folder.
    ''' </summary>
    Private Structure Permissions
        Dim perms() As allowDeny
        Dim usuario As String
        Dim modificado As Boolean
    End Structure
    ''' <summary>
    ''' State of one right for one account. allow and deny come from grants(0) and grants(1) of
    ''' WMIClass.GetPermission and are then edited in the grid. fijoA and fijoD come from grants(2)
    ''' and grants(3); the grid paints such cells DarkGray, and MouseUp then ignores clicks on them.
    ''' </summary>
    Private Structure allowDeny
        Dim allow As Boolean
        Dim deny As Boolean
        Dim fijoA As Boolean
        Dim fijoD As Boolean
    End Structure
    ''' <summary>
    ''' Cell hit by a click in UsersView. Row is the item index and Col is the 1-based column
    ''' number, so the SubItems index is Col - 1. Col 0 means no column was hit.
    ''' </summary>
    Private Structure MyCell
        Dim Row As Integer
        Dim Col As Integer
    End Structure
    ''' <summary>
    ''' True while the form is loading. SelectedIndexChanged, MouseUp and the checkbox handler all
    ''' return early on it, so the events raised while the controls are filled do nothing.
    ''' </summary>
    Dim primero As Boolean
    ''' <summary>
    ''' Set by Load when a right shown for the first account is fixed, and cleared when the checkbox
    ''' is unchecked.
    ''' </summary>
    Dim conheredados As Boolean
    ''' <summary>
    ''' There is one flag per UsersView row, shared by both columns. It records that a cell in that
    ''' row was last set; UsersView_MouseUp decides from the clicked cell's text instead.
    ''' </summary>
    Dim bOWCheck() As Boolean     'Es true cuando ha sido marcado el flag ole correspondiente. false eoc.
    ''' <summary>
    ''' Cache of rights per account, filled lazily. An entry is added the first time an account is
    ''' shown and is then edited in place, so later selections reuse it instead of querying the
    ''' folder again. Lookups always go by usuario, never by position, because editing and applying
    ''' move entries to the end of the list.
    ''' </summary>
    Dim TodosPermisos As New List(Of Permissions)
    Dim seleccionado As Integer = 0 'Para saber el elemento seleccionado del listview de los usuarios
    ''' <summary>
    ''' These three flags decide which passes Apply and Accept run: usersadd the add pass,
    ''' permisChange the reconcile pass and usersremove the remove pass. Load and Apply reset all
    ''' three to False.
    ''' </summary>
    Dim usersremove As Boolean = False
    Dim usersadd As Boolean = False
    Dim permisChange As Boolean = False
    ''' <summary>
    ''' Must be called before the form loads, because Load splits carpeta for the title and queries
    ''' its accounts without checking for Nothing.
    ''' </summary>
    Friend Sub LoadCarpeta(ByVal folder As String)
        carpeta = folder
    End Sub
    ''' <summary>
    ''' Setter for Objeto, which AddPButton_Click reads once the Añadir dialog returns.
    ''' </summary>
    Friend Sub LoadObjeto(ByVal obje As String)
        Objeto = obje
    End Sub
    ''' <summary>
    ''' Runs on every close, including after Accept and Cancel, so a reopened instance keeps no old
    ''' accounts or queued removals. ListView.Clear also removes the columns, which Load adds again.
    ''' </summary>
    Private Sub SeguridadCarpeta_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        UsersListView.Clear()
        UsersView.Clear()
        TodosPermisos.Clear()
        UsersToRemove.Clear()
    End Sub
    ''' <summary>
    ''' Lists the accounts with rights on the folder, builds the six-row rights grid and shows the
    ''' rights of the account that sorts first. A failure on a single right is shown, collected in
    ''' log and written at the end. A failure while listing the accounts closes the form.
    ''' </summary>
    Private Sub SeguridadCarpeta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim elemen As IList(Of String)
        Dim log As String
        Dim errores As Boolean = False
        ' Set before anything else so that handlers raised by the next steps return at once.
        ' Setting Checked on the next line, for example, fires CheckedChanged.
        primero = True
        HeredadosCheckBox.Checked = True
        UsersListView.ShowItemToolTips = True
        UsersListView.View = View.Details
        ' A single unnamed column holds the account names.
        UsersListView.Columns.Add("", 290, HorizontalAlignment.Left)
        ' For example, carpeta "D:\Datos\Ventas" gives folders(2) = "Ventas", so the title ends in
        ' "Ventas".
        Dim folders() As String = carpeta.Split("\")
        Me.Text = "Seguridad carpeta " & folders(folders.Count - 1)
        Try
            ' If listing the accounts fails, the form closes before the grid is built.
            elemen = WMIClass.getElementsP(carpeta)
        Catch ex As Exception
            MsgBox("Error al obtener los objetos que poseen permisos sobre la carpeta " & ex.Message)
            errores = True
            Me.Close()
            Exit Sub
        End Try
        For i = 0 To elemen.Count - 1
            Dim ob() As String = elemen(i).Split("\")
            Dim lsvitem As ListViewItem
            If ob.Count > 1 Then
                lsvitem = New ListViewItem(ob(1))

            Else
                lsvitem = New ListViewItem(ob(0))
            End If
            UsersListView.Items.Add(lsvitem)
        Next

        ' Sorting happens before any rights are loaded, so the account shown first is the one that
        ' sorts first, not the first one getElementsP returned.
        UsersListView.Sorting = System.Windows.Forms.SortOrder.Ascending
        UsersListView.Sort()
        ' Allow and Deny cells show one marker character in this font: Chr(254) when the right is
        ' set and Chr(168) when it is not. Every handler compares the cell text with these two
        ' values.
        Dim newfont As New Font("Wingdings", 12, FontStyle.Regular)
        UsersView.Columns.Add("Permiso", 190, HorizontalAlignment.Left)
        UsersView.Columns.Add("Allow", 50, HorizontalAlignment.Center)
        UsersView.Columns.Add("Deny", 50, HorizontalAlignment.Center)
        ' This row order fixes the index of each right everywhere else: perms(i) and the
        ' implication rules in UsersView_MouseUp use these positions. The row text is also the
        ' permission name passed to every WMIClass call.
        Dim LiViewItmS(5) As String
        LiViewItmS(0) = "Control total"
        LiViewItmS(1) = "Modificar"
        LiViewItmS(2) = "Lectura y ejecución"
        LiViewItmS(3) = "Mostrar el contenido de la carpeta"
        LiViewItmS(4) = "Leer"
        LiViewItmS(5) = "Escribir"
        With UsersView
            For i = 0 To 5
                .Items.Add(LiViewItmS(i))
                ' Turned off so that each Allow and Deny cell can have its own colour and font.
                .Items(i).UseItemStyleForSubItems = False
                .Items(i).SubItems.Add(Chr(168))
                .Items(i).SubItems.Add(Chr(168))
                .Items(i).SubItems(1).ForeColor = Color.Black
                .Items(i).SubItems(1).Font = newfont
                .Items(i).SubItems(2).ForeColor = Color.Black
                .Items(i).SubItems(2).Font = newfont
                ' ReDim without Preserve recreates the array on each pass. After the loop it
                ' therefore has six elements, 0 to 5, all False, one per row.
                ReDim bOWCheck(i)
            Next
        End With
        ' grants is read by position: 0 allow, 1 deny, 2 fixed allow, 3 fixed deny. If the call
        ' fails for a right, that entry keeps the structure defaults (all False), and the grid
        ' shows it unset and clickable.
        Dim permisos(5) As allowDeny
        For i = 0 To 5
            Try
                Dim grants As Boolean()
                ' Needs at least one listed account, because Items(0) is read without a check.
                grants = WMIClass.GetPermission(carpeta, UsersListView.Items(0).Text, UsersView.Items(i).SubItems(0).Text)
                permisos(i).fijoA = grants(2)
                permisos(i).fijoD = grants(3)
                If grants(0) = True Then
                    permisos(i).allow = True
                Else
                    permisos(i).allow = False
                End If
                If grants(1) = True Then
                    permisos(i).deny = True
                Else
                    permisos(i).deny = False
                End If
            Catch ex As Exception
                MsgBox("Error al obtener el permiso " & UsersView.Items(i).SubItems(0).Text & " para el objeto " & UsersListView.Items(0).Text & " sobre la carpeta " & ex.Message)
                ' The log line, unlike the message box, also carries the folder path. The loop
                ' goes on with the next right.
                log = log & vbCrLf & "Error al obtener el permiso " & UsersView.Items(i).SubItems(0).Text & " para el objeto " & UsersListView.Items(0).Text & " sobre la carpeta " & carpeta & ex.Message
                errores = True
            End Try
        Next
        Dim tot As Permissions
        tot.perms = permisos
        tot.usuario = UsersListView.Items(0).Text
        tot.modificado = False
        TodosPermisos.Add(tot)
        ' Painting rule shared by every refresh block. A set right gets the set marker, in
        ' DarkGray if it is fixed and otherwise in Black. An unset right gets the unset marker in
        ' Black. Resetting to Black matters because MouseUp locks a cell by its colour alone.
        If TodosPermisos.Count <> 0 Then
            UGNameLabel.Text = TodosPermisos.Item(0).usuario
            For i = 0 To 5
                If TodosPermisos.Item(0).perms(i).allow Then
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                    If TodosPermisos.Item(0).perms(i).fijoA Then
                        UsersView.Items(i).SubItems(1).ForeColor = Color.DarkGray
                        conheredados = True
                    Else
                        UsersView.Items(i).SubItems(1).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items.Item(i).SubItems.Item(1).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(1).Text = Chr(168)
                End If
                If TodosPermisos.Item(0).perms(i).deny Then
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(254)
                    If TodosPermisos.Item(0).perms(i).fijoD Then
                        UsersView.Items(i).SubItems(2).ForeColor = Color.DarkGray
                        conheredados = True
                    Else
                        UsersView.Items(i).SubItems(2).ForeColor = Color.Black
                    End If
                Else
                    UsersView.Items.Item(i).SubItems.Item(2).ForeColor = Color.Black
                    UsersView.Items(i).SubItems(2).Text = Chr(168)
                End If
            Next
        End If
        ' primero is still True here, so this assignment does not run the checkbox handler.
        If conheredados Then HeredadosCheckBox.Checked = True
        ' From here on the event handlers act on user input, and the three pending-change flags
        ' start cleared.
        primero = False
        usersremove = False
        usersadd = False
        permisChange = False
        ' log starts as Nothing, which string concatenation treats as empty. The log is only
        ' written when something failed.
        If errores Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", log, False, MessageBoxIcon.Asterisk)
        End If
        ' Accept and Apply stay disabled until an edit, an add or a remove enables them.
        AcceptButton.Enabled = False
        ApplyButton.Enabled = False
        CancelButton.Enabled = True
    End Sub
    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged
        If primero = False Then
            Dim i As ListViewItem
            Me.Cursor = Cursors.WaitCursor
            For Each i In UsersListView.SelectedItems
                ' Here seleccionado holds a position in UsersListView.
                seleccionado = i.Index
                UGNameLabel.Text = i.Text
                Dim yaestaen As Boolean = False
                Dim eselemento As Integer = 0
                ' Looks the account up by name. The position is no use, because entries move when
                ' they are edited.
                For j = 0 To TodosPermisos.Count - 1     'Solo si ha habido cambiós ya
                    If TodosPermisos(j).usuario = i.Text Then
                        yaestaen = True
                        eselemento = j
                        Exit For
                    End If
                Next
                ' Not cached yet: all six rights are queried. Unlike in Load, a failure is only
                ' shown, not logged, and that right stays unset.
                If yaestaen = False Then
                    Dim elseleccionado As Integer = i.Index
                    Dim permisos(5) As allowDeny
                    Dim tot As Permissions
                    For j = 0 To 5
                        Try
                            Dim grants As Boolean()
                            grants = WMIClass.GetPermission(carpeta, UsersListView.Items(elseleccionado).Text, UsersView.Items(j).SubItems(0).Text)
                            permisos(j).fijoA = grants(2)
                            permisos(j).fijoD = grants(3)
                            If grants(0) = True Then
                                permisos(j).allow = True
                            Else
                                permisos(j).allow = False
                            End If
                            If grants(1) = True Then
                                permisos(j).deny = True
                            Else
                                permisos(j).deny = False
                            End If
                        Catch ex As Exception
                            MsgBox("Error al obtener el permiso " & UsersView.Items(j).SubItems(0).Text & " para el objeto " & UsersListView.Items(elseleccionado).Text & " sobre el buzón del usuario " & ex.Message)
                        End Try
                    Next
                    tot.perms = permisos
                    tot.usuario = UsersListView.Items(elseleccionado).Text
                    tot.modificado = False
                    ' Added with modificado False, so Apply only reconciles it with the folder
                    ' after a grid edit.
                    TodosPermisos.Add(tot)
                    eselemento = TodosPermisos.Count - 1
                    UGNameLabel.Text = TodosPermisos.Item(eselemento).usuario
                    For j = 0 To 5
                        If TodosPermisos.Item(eselemento).perms(j).allow Then
                            UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                            If TodosPermisos.Item(eselemento).perms(j).fijoA Then
                                UsersView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(j).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                            UsersView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                        End If
                        If TodosPermisos.Item(eselemento).perms(j).deny Then
                            UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                            If TodosPermisos.Item(eselemento).perms(j).fijoD Then
                                UsersView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(j).SubItems(2).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                            UsersView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                        End If
                    Next
                Else
                    ' Already cached: the grid is repainted from the entry, which holds any edits
                    ' not yet applied, not from the folder.
                    For k = 0 To 5
                        If TodosPermisos.Item(eselemento).perms(k).allow Then
                            UsersView.Items.Item(k).SubItems.Item(1).Text = Chr(254)
                            If TodosPermisos.Item(eselemento).perms(k).fijoA Then
                                UsersView.Items(k).SubItems(1).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(k).SubItems(1).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(k).SubItems.Item(1).Text = Chr(168)
                            UsersView.Items.Item(k).SubItems.Item(1).ForeColor = Color.Black
                        End If
                        If TodosPermisos.Item(eselemento).perms(k).deny Then
                            UsersView.Items.Item(k).SubItems.Item(2).Text = Chr(254)
                            If TodosPermisos.Item(eselemento).perms(k).fijoD Then
                                UsersView.Items(k).SubItems(2).ForeColor = Color.DarkGray
                            Else
                                UsersView.Items(k).SubItems(2).ForeColor = Color.Black
                            End If
                        Else
                            UsersView.Items.Item(k).SubItems.Item(2).Text = Chr(168)
                            UsersView.Items.Item(k).SubItems.Item(2).ForeColor = Color.Black
                        End If
                    Next
                End If
            Next
            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Maps the click's X to a column by adding up the widths of UsersView's columns, and takes the
    ''' row from the focused item instead of from Y. With the widths from Load (190, 50, 50), X =
    ''' 200 is outside column 0 (0 to 190) but inside 190 to 240, which gives Col 2, the Allow
    ''' column. An X exactly on a boundary, such as 190, counts for the left column. An X past 290
    ''' leaves Col at 0.
    ''' </summary>
    Private Function WhichCell(ByVal lvw As ListView, ByVal X As Integer, ByVal Y As Integer) As MyCell
        Dim W As Integer, W2 As Integer, iCol As Integer
        Dim rVal As MyCell
        W = 0
        W2 = 0 ' Col header width
        For iCol = 0 To UsersView.Columns.Count - 1
            W2 = W2 + UsersView.Columns.Item(iCol).Width
            If W <= X And X <= W2 Then
                rVal.Col = iCol + 1
                Exit For
            End If
            W = W + UsersView.Columns.Item(iCol).Width
        Next
        ' With no focused item, Col is set to 0.
        If UsersView.FocusedItem Is Nothing Then
            rVal.Col = 0
            Return rVal
        End If
        ' Row is whichever item has the focus when the button is released.
        rVal.Row = UsersView.FocusedItem.Index
        Return rVal
    End Function
    ''' <summary>
    ''' Toggles the clicked Allow or Deny cell for the account named in UGNameLabel. It changes the
    ''' grid and the cached entry together, cell by cell, so the two stay in step, and applies the
    ''' implication rules below. It then marks the entry modified and enables Accept and Apply.
    ''' </summary>
    Private Sub UsersView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UsersView.MouseUp
        If primero = False Then
            permisChange = True
            Dim indiceUsuario As Integer = 0
            ' Finds the entry by the name in UGNameLabel, and the last match wins. If no entry
            ' matches, entry 0 is edited.
            For j = 0 To TodosPermisos.Count - 1     'Solo para saber el índice del seleccionado
                If TodosPermisos(j).usuario = UGNameLabel.Text Then
                    indiceUsuario = j
                End If
            Next
            Dim CellSel As MyCell
            CellSel = WhichCell(UsersView, e.X, e.Y)
            ' DarkGray marks a fixed right, and clicks on such a cell are ignored, as are clicks
            ' outside every column (Col 0). permisChange has already been set at this point.
            If CellSel.Col = 0 OrElse UsersView.Items(CellSel.Row).SubItems(CellSel.Col - 1).ForeColor = Color.DarkGray Then Exit Sub
            ' Col 2 is Allow (SubItems 1) and Col 3 is Deny (SubItems 2). A click on the name
            ' column (Col 1) changes no right here but still marks the entry modified further
            ' down.
            If CellSel.Col = 2 Or CellSel.Col = 3 Then
                ' Clearing a right that is set. In the same column this also clears row 0 and then
                ' the rows listed for the clicked row.
                If UsersView.Items(CellSel.Row).SubItems(CellSel.Col - 1).Text = Chr(254) Then
                    UsersView.Items(CellSel.Row).SubItems(CellSel.Col - 1).Text = Chr(168)
                    UsersView.Items(0).SubItems(CellSel.Col - 1).Text = Chr(168)
                    If CellSel.Col = 2 Then
                        TodosPermisos(indiceUsuario).perms(0).allow = False
                        TodosPermisos(indiceUsuario).perms(CellSel.Row).allow = False
                    Else
                        TodosPermisos(indiceUsuario).perms(0).deny = False
                        TodosPermisos(indiceUsuario).perms(CellSel.Row).deny = False
                    End If
                    ' Rows 1 to 3 clear every row from 1 up to the clicked row. For example,
                    ' clearing Allow on row 3 (Mostrar el contenido de la carpeta) clears rows 0,
                    ' 1, 2 and 3 and leaves Leer and Escribir. Row 4 clears rows 1 and 2, and row
                    ' 5 clears row 1.
                    If (CellSel.Row = 1 Or CellSel.Row = 2 Or CellSel.Row = 3) Then
                        For j = 1 To CellSel.Row
                            UsersView.Items(j).SubItems(CellSel.Col - 1).Text = Chr(168)
                            If CellSel.Col = 2 Then
                                TodosPermisos(indiceUsuario).perms(j).allow = False
                            Else
                                TodosPermisos(indiceUsuario).perms(j).deny = False
                            End If
                        Next
                    ElseIf CellSel.Row = 4 Then
                        For j = 1 To 2
                            UsersView.Items(j).SubItems(CellSel.Col - 1).Text = Chr(168)
                            If CellSel.Col = 2 Then
                                TodosPermisos(indiceUsuario).perms(j).allow = False
                            Else
                                TodosPermisos(indiceUsuario).perms(j).deny = False
                            End If
                        Next
                    ElseIf CellSel.Row = 5 Then
                        UsersView.Items(1).SubItems(CellSel.Col - 1).Text = Chr(168)
                        If CellSel.Col = 2 Then
                            TodosPermisos(indiceUsuario).perms(1).allow = False
                        Else
                            TodosPermisos(indiceUsuario).perms(1).deny = False
                        End If
                    End If
                    bOWCheck(CellSel.Row) = False
                Else
                    ' Setting a right. The marker is drawn first. Then the opposite column of the
                    ' same row, and of row 0, is cleared unless that cell is fixed.
                    UsersView.Items(CellSel.Row).SubItems(CellSel.Col - 1).Text = Chr(254)
                    If CellSel.Col = 2 Then
                        If UsersView.Items(CellSel.Row).SubItems(2).ForeColor <> Color.DarkGray Then
                            UsersView.Items(CellSel.Row).SubItems(2).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(CellSel.Row).deny = False
                            UsersView.Items(0).SubItems(2).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).deny = False
                        End If
                        TodosPermisos(indiceUsuario).perms(CellSel.Row).allow = True
                        ' Rows that the set right includes are set too, and their Deny is cleared,
                        ' skipping fixed cells at each step. For example, Allow on row 1
                        ' (Modificar) sets Allow on rows 2 to 5 and clears their Deny. Allow on
                        ' row 2 sets Allow on rows 2 to 4 and clears Deny on rows 0 to 4.
                        If (CellSel.Row = 0) Then
                            For j = 1 To 5
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(254)
                                    TodosPermisos(indiceUsuario).perms(j).allow = True
                                End If

                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).deny = False
                                End If
                            Next
                        ElseIf (CellSel.Row = 1) Then
                            For j = 2 To 5
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(254)
                                    TodosPermisos(indiceUsuario).perms(j).allow = True
                                End If

                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).deny = False
                                End If
                            Next
                        ElseIf (CellSel.Row = 2) Then
                            For j = 2 To 4
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(254)
                                    TodosPermisos(indiceUsuario).perms(j).allow = True
                                End If
                            Next
                            For j = 0 To 4
                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).deny = False
                                End If
                            Next
                        ElseIf CellSel.Row = 3 Or CellSel.Row = 4 Then
                            For j = 0 To 4
                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).deny = False
                                End If
                            Next
                        ElseIf CellSel.Row = 5 Then
                            For j = 0 To 1
                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).deny = False
                                End If
                            Next
                        End If
                        bOWCheck(CellSel.Row) = True
                    Else
                        ' Deny column, the mirror image of the Allow case: Allow on the same row
                        ' and on row 0 is cleared unless fixed, and Deny spreads to the included
                        ' rows.
                        If UsersView.Items(CellSel.Row).SubItems(1).ForeColor <> Color.DarkGray Then
                            UsersView.Items(CellSel.Row).SubItems(1).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(CellSel.Row).allow = False
                            UsersView.Items(0).SubItems(1).Text = Chr(168)
                            TodosPermisos(indiceUsuario).perms(0).allow = False
                        End If
                        TodosPermisos(indiceUsuario).perms(CellSel.Row).deny = True
                        ' For example, Deny on row 0 sets Deny on every row from 1 to 5 that is
                        ' not fixed and clears their Allow. Deny on row 2 sets Deny on rows 2 to 4
                        ' and clears Allow on rows 0 to 4.
                        If (CellSel.Row = 0) Then
                            For j = 1 To 5
                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(254)
                                    TodosPermisos(indiceUsuario).perms(j).deny = True
                                End If
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).allow = False
                                End If
                            Next
                        ElseIf (CellSel.Row = 1) Then
                            For j = 2 To 5
                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(254)
                                    TodosPermisos(indiceUsuario).perms(j).deny = True
                                End If
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).allow = False
                                End If
                            Next
                        ElseIf (CellSel.Row = 2) Then
                            For j = 2 To 4
                                If UsersView.Items(j).SubItems(2).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(2).Text = Chr(254)
                                    TodosPermisos(indiceUsuario).perms(j).deny = True
                                End If
                            Next
                            For j = 0 To 4
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).allow = False
                                End If
                            Next
                        ElseIf CellSel.Row = 3 Or CellSel.Row = 4 Then
                            For j = 0 To 4
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).allow = False
                                End If
                            Next
                        ElseIf CellSel.Row = 5 Then
                            For j = 0 To 1
                                If UsersView.Items(j).SubItems(1).ForeColor <> Color.DarkGray Then
                                    UsersView.Items(j).SubItems(1).Text = Chr(168)
                                    TodosPermisos(indiceUsuario).perms(j).allow = False
                                End If
                            Next
                        End If
                        bOWCheck(CellSel.Row) = True
                    End If
                End If
            End If
            ' modificado cannot be assigned through the list indexer, because the indexer returns
            ' a copy of the structure, so the entry is replaced instead. RemoveAt followed by Add
            ' moves the entry to the end of the list, which is why indiceUsuario is looked up by name
            ' on every click.
            If TodosPermisos(indiceUsuario).modificado = False Then
                Dim add As Permissions
                add.usuario = TodosPermisos(indiceUsuario).usuario
                add.modificado = True
                add.perms = TodosPermisos(indiceUsuario).perms
                TodosPermisos.RemoveAt(indiceUsuario)
                TodosPermisos.Add(add)
            End If
            ' Every click that gets past the early exit enables these, even one on the name column
            ' that changed no right.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Adds one account chosen in the Añadir dialog with a default set of rights, unless the list
    ''' already shows that name. usersadd is set before the dialog opens, so it stays True even when
    ''' nothing is added; Apply's add pass then finds no new account.
    ''' </summary>
    Private Sub AddPButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPButton.Click
        usersadd = True
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        ' Objeto is read after ShowDialog returns. An empty value means no choice was made.
        If Objeto <> "" Then
            Dim esNuevo As Boolean = True
            ' The duplicate check compares against the displayed names, which carry no domain
            ' prefix.
            For i = 0 To UsersListView.Items.Count - 1
                If (UsersListView.Items(i).Text = Objeto) Then
                    esNuevo = False
                End If
            Next
            If esNuevo Then
                Dim tot As Permissions
                Dim lsvitem As New ListViewItem(Objeto)
                UsersListView.Items.Add(lsvitem)
                Dim permisos(5) As allowDeny
                ' Default rights: everything cleared, then Allow on rows 2 to 4 (Lectura y
                ' ejecución, Mostrar el contenido de la carpeta, Leer). fijoA and fijoD stay
                ' False, so every cell of the new account can be clicked.
                For i = 0 To 5
                    permisos(i).allow = False
                    permisos(i).deny = False
                Next
                For i = 2 To 4
                    permisos(i).allow = True
                    permisos(i).deny = False
                Next
                tot.perms = permisos
                tot.usuario = Objeto
                ' modificado stays False. Apply's add pass writes the account without looking at
                ' that flag, and grid edits made before applying change this same entry.
                TodosPermisos.Add(tot)
                seleccionado = TodosPermisos.Count - 1
                ' UGNameLabel is switched to the new account, and MouseUp uses it to find the
                ' entry to edit. The selection in UsersListView is left as it was.
                UGNameLabel.Text = Objeto
                ' Repaints the grid in Black with the same defaults: unset everywhere, then set on
                ' Allow for rows 2 to 4.
                For i = 0 To 5
                    UsersView.Items.Item(i).SubItems.Item(1).ForeColor = Color.Black
                    UsersView.Items.Item(i).SubItems.Item(2).ForeColor = Color.Black
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(168)
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                Next
                For i = 2 To 4
                    UsersView.Items.Item(i).SubItems.Item(1).Text = Chr(254)
                    UsersView.Items.Item(i).SubItems.Item(2).Text = Chr(168)
                Next
                AcceptButton.Enabled = True
                ApplyButton.Enabled = True
                CancelButton.Enabled = True
            Else
                ' Nothing changes when the name is already listed. The buttons are also left as
                ' they were.
                MsgBox(Objeto & " ya tiene permisos")
            End If
        Else
            MsgBox("No se ha seleccionado ningún objeto que añadir")
        End If

    End Sub
    ''' <summary>
    ''' Queues each selected account for full removal and drops it from the list and the cache. It
    ''' then shows the rights of the first remaining list item, taken from the cache if present and
    ''' otherwise from WMIClass.
    ''' </summary>
    Private Sub RemovePButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemovePButton.Click
        Dim selectedItems As ListView.SelectedListViewItemCollection = UsersListView.SelectedItems
        If selectedItems.Count > 0 Then
            usersremove = True
            For Each foundItem In selectedItems
                ' The name is queued before the cache lookup. An account with no cached entry is
                ' therefore still queued for removal, but its list item is only removed when an
                ' entry is found.
                UsersToRemove.Add(foundItem.text)
                For i = 0 To TodosPermisos.Count - 1
                    If TodosPermisos(i).usuario = foundItem.text Then
                        TodosPermisos.RemoveAt(i)
                        foundItem.Remove()
                        Exit For
                    End If
                Next

            Next
            ' Shows whichever account is now first in the list.
            Dim existe As Boolean = False
            For i = 0 To TodosPermisos.Count - 1
                If TodosPermisos(i).usuario = UsersListView.Items(0).Text Then
                    seleccionado = i
                    existe = True
                    Exit For
                End If
            Next
            If existe Then
                UGNameLabel.Text = TodosPermisos(seleccionado).usuario
                For j = 0 To 5
                    If TodosPermisos(seleccionado).perms(j).allow Then
                        UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos(seleccionado).perms(j).fijoA Then
                            UsersView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                        UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                    End If
                    If TodosPermisos(seleccionado).perms(j).deny Then
                        UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos(seleccionado).perms(j).fijoD Then
                            UsersView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                        UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                    End If
                Next
            ElseIf UsersListView.Items.Count > 0 Then
                Dim elseleccionado As Integer = 0
                Dim permisos(5) As allowDeny
                Dim tot As Permissions
                For j = 0 To 5
                    Try
                        Dim grants As Boolean()
                        grants = WMIClass.GetPermission(carpeta, UsersListView.Items(elseleccionado).Text, UsersView.Items(j).SubItems(0).Text)
                        permisos(j).fijoA = grants(2)
                        permisos(j).fijoD = grants(3)
                        If grants(0) = True Then
                            permisos(j).allow = True
                        Else
                            permisos(j).allow = False
                        End If
                        If grants(1) = True Then
                            permisos(j).deny = True
                        Else
                            permisos(j).deny = False
                        End If
                    Catch ex As Exception
                        MsgBox("Error al obtener el permiso " & UsersView.Items(j).SubItems(0).Text & " para el objeto " & UsersListView.Items(elseleccionado).Text & " sobre el buzón del usuario " & ex.Message)
                    End Try
                Next
                tot.perms = permisos
                tot.usuario = UsersListView.Items(elseleccionado).Text
                tot.modificado = False
                TodosPermisos.Add(tot)
                Dim eselemento As Integer = TodosPermisos.Count - 1
                UGNameLabel.Text = TodosPermisos.Item(eselemento).usuario
                For j = 0 To 5
                    If TodosPermisos.Item(eselemento).perms(j).allow Then
                        UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                        If TodosPermisos.Item(eselemento).perms(j).fijoA Then
                            UsersView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(j).SubItems(1).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                        UsersView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                    End If
                    If TodosPermisos.Item(eselemento).perms(j).deny Then
                        UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                        If TodosPermisos.Item(eselemento).perms(j).fijoD Then
                            UsersView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                        Else
                            UsersView.Items(j).SubItems(2).ForeColor = Color.Black
                        End If
                    Else
                        UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                        UsersView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                    End If
                Next
            End If
            AcceptButton.Enabled = True
            ApplyButton.Enabled = True
            CancelButton.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Closes without writing anything. Queued edits and removals are dropped together with the
    ''' lists, and FormClosing clears them once more.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        UsersListView.Clear()
        UsersView.Clear()
        TodosPermisos.Clear()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes the pending changes to the folder in three ordered passes, logs them, and keeps the
    ''' form open with the flags reset. A failed WMIClass call is shown and logged, and its pass
    ''' goes on. Any other exception is logged, and the End statement then stops the whole
    ''' application.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ApplyButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim log As String = "---------Permisos Buzón---------" & vbCrLf & "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"
            Dim modif As String = ""
            log = log & vbCrLf & "Dirección de la carpeta:" & carpeta
            'AÑADIMOS LOS NUEVOS
            If usersadd Then
                log = log & vbCrLf & "Añadir permisos a:"
                ' An account not returned here (by its name after any "DOMAIN\" prefix, as the
                ' list shows it) is treated as new, and all its set rights are added.
                Dim usersenlaces As IList(Of String) = WMIClass.getElementsP(carpeta)
                For i = 0 To UsersListView.Items.Count - 1
                    Dim existe As Boolean = False
                    For k = 0 To usersenlaces.Count - 1
                        ' Matches on the text after the last backslash of each returned entry. The
                        ' list shows the second segment, so for a plain "DOMAIN\name" entry both
                        ' give the same name.
                        If usersenlaces(k).Split("\").Last() = UsersListView.Items(i).Text Then
                            existe = True
                        End If
                    Next
                    If existe = False Then
                        For j = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = UsersListView.Items(i).Text Then
                                log = log & vbCrLf & UsersListView.Items(i).Text
                                For k = 0 To 5
                                    If TodosPermisos(j).perms(k).allow Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                            log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                        End Try
                                    ElseIf TodosPermisos(j).perms(k).deny Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                            log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                        End Try
                                    End If
                                Next
                                ' modif keeps the name of the last account written in this pass.
                                ' The reconcile pass skips list items with that name.
                                modif = TodosPermisos(j).usuario
                            End If
                        Next
                    End If
                Next
            End If
            'MODIFICAMOS LOS EXISTENTES
            If permisChange Then
                log = log & vbCrLf & "Modificar permisos:"
                ' The accounts are listed again, so accounts just written by the add pass can
                ' match here. modif excludes the last of them.
                Dim usersenlaces As IList(Of String) = WMIClass.getElementsP(carpeta)
                For i = 0 To UsersListView.Items.Count - 1
                    Dim existe As Boolean = False
                    For k = 0 To usersenlaces.Count - 1
                        If usersenlaces(k).Split("\").Last() = UsersListView.Items(i).Text Then
                            existe = True
                        End If
                    Next
                    If existe Then
                        For j = 0 To TodosPermisos.Count - 1
                            ' This check depends only on the list item, so it skips every cache
                            ' entry for that name.
                            If modif <> UsersListView.Items(i).Text Then
                                If TodosPermisos(j).usuario = UsersListView.Items(i).Text And TodosPermisos(j).modificado Then
                                    For k = 0 To 5
                                        ' Read per right, so the comparison uses the folder's
                                        ' state after the add pass.
                                        Dim grants As Boolean() = WMIClass.GetPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text)
                                        If TodosPermisos(j).perms(k).allow = True AndAlso grants(0) = False Then
                                            log = log & vbCrLf & "Añadir permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "allow")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                            End Try
                                        End If
                                        If TodosPermisos(j).perms(k).allow = False AndAlso grants(0) = True Then
                                            log = log & vbCrLf & "Quitar permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.RemovePermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "allow")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al quitar un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                            End Try
                                        End If
                                        If TodosPermisos(j).perms(k).deny = True AndAlso grants(1) = False Then
                                            log = log & vbCrLf & "Añadir permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                            End Try
                                        End If
                                        If TodosPermisos(j).perms(k).deny = False AndAlso grants(1) = True Then
                                            log = log & vbCrLf & "Quitar permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.RemovePermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al quitar un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                            End Try
                                        End If
                                    Next
                                    Dim add As Permissions                          'CAMBIAMOS EL MODIFICADO DE ESE USUARIO, A FALSE, PORQUE YA NO HAY CAMBIOS EN ESA PESTAÑA
                                    add.usuario = TodosPermisos(j).usuario
                                    add.modificado = False
                                    add.perms = TodosPermisos(j).perms
                                    ' RemoveAt followed by Add moves the entry to the end of the
                                    ' list. The new copy has modificado False, so reaching it
                                    ' again later in this loop does nothing.
                                    TodosPermisos.RemoveAt(j)
                                    TodosPermisos.Add(add)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            'ELIMINAMOS LOS ANTIGUOS
            If usersremove Then
                log = log & vbCrLf & "Quitar todos los permisos a:"
                For i = 0 To UsersToRemove.Count - 1
                    log = log & vbCrLf & UsersToRemove(i)
                    Try
                        WMIClass.RemoveAllPermissions(carpeta, UsersToRemove(i))
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre la carpeta para " & UsersToRemove(i) & ex.Message)
                        log = log & vbCrLf & "Error: al quitar un permiso al buzón para " & UsersToRemove(i) & ex.Message
                    End Try
                Next
                UsersToRemove.Clear()
            End If
            ' The log is written on every Apply, not only after a failure.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", log, False, MessageBoxIcon.Asterisk)
            permisChange = False
            usersremove = False
            usersadd = False
            ' Accept stays enabled so the user can close the form. Apply is enabled again by the
            ' next edit, add or remove.
            AcceptButton.Enabled = True
            ApplyButton.Enabled = False
            CancelButton.Enabled = True
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Reached by any exception that the per-call handlers did not catch. It is logged, and
            ' the End statement on the next line stops the whole application.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same three passes as ApplyButton_Click and records any failed WMIClass call in
    ''' errores. The form closes only when no call failed. Unlike Apply, it does not reset
    ''' modificado, the flags or UsersToRemove. If it stays open after a failure, a second click
    ''' therefore runs every pass again, including the queued removals.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim errores As Boolean = False
            Dim log As String = "---------Permisos Buzón---------" & vbCrLf & "Cambios al hacer click en el botón aplicar (Propiedades Usuario)"
            Dim modif As String = ""
            log = log & vbCrLf & "Dirección de la carpeta:" & carpeta
            'AÑADIMOS LOS NUEVOS
            If usersadd Then
                log = log & vbCrLf & "Añadir permisos a:"
                ' The add pass works as in ApplyButton_Click: only listed accounts that the folder
                ' does not return yet are written.
                Dim usersenlaces As IList(Of String) = WMIClass.getElementsP(carpeta)
                For i = 0 To UsersListView.Items.Count - 1
                    Dim existe As Boolean = False
                    For k = 0 To usersenlaces.Count - 1
                        If usersenlaces(k).Split("\").Last() = UsersListView.Items(i).Text Then
                            existe = True
                        End If
                    Next
                    If existe = False Then
                        For j = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = UsersListView.Items(i).Text Then
                                log = log & vbCrLf & UsersListView.Items(i).Text
                                For k = 0 To 5
                                    If TodosPermisos(j).perms(k).allow Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "allow")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                            log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                            errores = True
                                        End Try
                                    ElseIf TodosPermisos(j).perms(k).deny Then
                                        Try
                                            WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                            log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                            errores = True
                                        End Try
                                    End If
                                Next
                                modif = TodosPermisos(j).usuario
                            End If
                        Next
                    End If
                Next
            End If
            'MODIFICAMOS LOS EXISTENTES
            If permisChange Then
                log = log & vbCrLf & "Modificar permisos:"
                ' The account list is read again after the add pass, exactly as in
                ' ApplyButton_Click.
                Dim usersenlaces As IList(Of String) = WMIClass.getElementsP(carpeta)
                For i = 0 To UsersListView.Items.Count - 1
                    Dim existe As Boolean = False
                    For k = 0 To usersenlaces.Count - 1
                        If usersenlaces(k).Split("\").Last() = UsersListView.Items(i).Text Then
                            existe = True
                        End If
                    Next
                    If existe Then
                        For j = 0 To TodosPermisos.Count - 1
                            If modif <> UsersListView.Items(i).Text Then
                                If TodosPermisos(j).usuario = UsersListView.Items(i).Text And TodosPermisos(j).modificado Then
                                    For k = 0 To 5
                                        Dim grants As Boolean() = WMIClass.GetPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text)
                                        If TodosPermisos(j).perms(k).allow = True AndAlso grants(0) = False Then
                                            log = log & vbCrLf & "Añadir permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "allow")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                                errores = True
                                            End Try
                                        End If
                                        If TodosPermisos(j).perms(k).allow = False AndAlso grants(0) = True Then
                                            log = log & vbCrLf & "Quitar permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.RemovePermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "allow")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al quitar un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                                errores = True
                                            End Try
                                        End If
                                        If TodosPermisos(j).perms(k).deny = True AndAlso grants(1) = False Then
                                            log = log & vbCrLf & "Añadir permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.AddPermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al añadir un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                                errores = True
                                            End Try
                                        End If
                                        If TodosPermisos(j).perms(k).deny = False AndAlso grants(1) = True Then
                                            log = log & vbCrLf & "Quitar permiso a:" & UsersListView.Items(i).Text
                                            Try
                                                WMIClass.RemovePermission(carpeta, UsersListView.Items(i).Text, UsersView.Items(k).SubItems(0).Text, "deny")
                                            Catch ex As Exception
                                                MsgBox("Error al quitar un permiso a la carpeta para " & UsersListView.Items(i).Text & ex.Message)
                                                log = log & vbCrLf & "Error: al quitar un permiso al buzón para " & UsersListView.Items(i).Text & ex.Message
                                                errores = True
                                            End Try
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next
            End If
            'ELIMINAMOS LOS ANTIGUOS
            If usersremove Then
                ' The queue is not emptied here. The form either closes, or, after a failure, the
                ' next click removes the same accounts again.
                log = log & vbCrLf & "Quitar todos los permisos a:"
                For i = 0 To UsersToRemove.Count - 1
                    log = log & vbCrLf & UsersToRemove(i)
                    Try
                        WMIClass.RemoveAllPermissions(carpeta, UsersToRemove(i))
                    Catch ex As Exception
                        MsgBox("Error al quitar todos los permisos sobre la carpeta para " & UsersToRemove(i) & ex.Message)
                        log = log & vbCrLf & "Error: al quitar un permiso al buzón para " & UsersToRemove(i) & ex.Message
                        errores = True
                    End Try
                Next
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", log, False, MessageBoxIcon.Asterisk)
            Me.Cursor = Cursors.Default
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", log, False, MessageBoxIcon.Asterisk)
            ' After a failure the lists stay filled, so the user can try again.
            If errores = False Then
                UsersListView.Items.Clear()
                UsersView.Items.Clear()
                UsersView.Clear()
                UsersListView.Clear()
                TodosPermisos.Clear()
                Me.Close()
            End If
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Unchecking queues every account returned by WMIClass.getElementsPH for full removal and
    ''' drops it from the list and the cache. Checking the box again does nothing and does not bring
    ''' those accounts back. Afterwards the grid shows the first remaining list item, as in
    ''' RemovePButton_Click.
    ''' </summary>
    Private Sub HeredadosCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HeredadosCheckBox.CheckedChanged
        If primero Then Exit Sub
        If HeredadosCheckBox.Checked = False Then
            conheredados = False
            Dim elementenlaces As IList(Of String)
            Try
                ' If this query fails, nothing changes, and the box stays unchecked.
                elementenlaces = WMIClass.getElementsPH(carpeta)
            Catch ex As Exception
                MsgBox("Error al obtener los objetos que poseen permisos heredados sobre la carpeta " & ex.Message)
                Exit Sub
            End Try
            ' An empty result changes nothing, not even the pending-change flags or the buttons.
            If elementenlaces.Count > 0 Then
                Dim acambiar As New List(Of String)
                For i = 0 To elementenlaces.Count - 1
                    ' Names are cut to the second backslash-separated segment, as in Load, so that
                    ' they match the list text.
                    Dim ob() As String = elementenlaces(i).Split("\")
                    Dim objetoplano As String
                    If ob.Count > 1 Then
                        objetoplano = ob(1)
                    Else
                        objetoplano = elementenlaces(i)
                    End If
                    acambiar.Add(objetoplano)
                Next
                If acambiar.Count > 0 Then
                    usersremove = True
                    For i = 0 To acambiar.Count - 1
                        UsersToRemove.Add(acambiar(i))
                        ' Removes every list item with that text.
                        For Each foundItem In UsersListView.Items
                            If foundItem.text = acambiar(i) Then
                                foundItem.remove()
                            End If
                        Next
                        ' Only the first cache entry with that name is removed. Exit For also
                        ' stops the loop from indexing past the shortened list.
                        For j = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = acambiar(i) Then
                                TodosPermisos.RemoveAt(j)
                                Exit For
                            End If
                        Next
                    Next


                    ' Shows whichever account is now first in the list: from the cache if present,
                    ' otherwise queried and cached.
                    Dim existe As Boolean = False
                    For j = 0 To TodosPermisos.Count - 1
                        If TodosPermisos(j).usuario = UsersListView.Items(0).Text Then
                            seleccionado = j
                            existe = True
                            Exit For
                        End If
                    Next
                    If existe Then
                        UGNameLabel.Text = TodosPermisos(seleccionado).usuario
                        For j = 0 To 5
                            If TodosPermisos(seleccionado).perms(j).allow Then
                                UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                                If TodosPermisos(seleccionado).perms(j).fijoA Then
                                    UsersView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(j).SubItems(1).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                                UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                            End If
                            If TodosPermisos(seleccionado).perms(j).deny Then
                                UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                                If TodosPermisos(seleccionado).perms(j).fijoD Then
                                    UsersView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(j).SubItems(2).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                                UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                            End If
                        Next
                    Else
                        Dim elseleccionado As Integer = 0
                        Dim permisos(5) As allowDeny
                        Dim tot As Permissions
                        For j = 0 To 5
                            Try
                                Dim grants As Boolean()
                                grants = WMIClass.GetPermission(carpeta, UsersListView.Items(elseleccionado).Text, UsersView.Items(j).SubItems(0).Text)
                                permisos(j).fijoA = grants(2)
                                permisos(j).fijoD = grants(3)
                                If grants(0) = True Then
                                    permisos(j).allow = True
                                Else
                                    permisos(j).allow = False
                                End If
                                If grants(1) = True Then
                                    permisos(j).deny = True
                                Else
                                    permisos(j).deny = False
                                End If
                            Catch ex As Exception
                                MsgBox("Error al obtener el permiso " & UsersView.Items(j).SubItems(0).Text & " para el objeto " & UsersListView.Items(elseleccionado).Text & " sobre el buzón del usuario " & ex.Message)
                            End Try
                        Next
                        tot.perms = permisos
                        tot.usuario = UsersListView.Items(elseleccionado).Text
                        tot.modificado = False
                        ' Cached with modificado False, like a first selection in
                        ' SelectedIndexChanged.
                        TodosPermisos.Add(tot)
                        Dim eselemento As Integer = TodosPermisos.Count - 1
                        UGNameLabel.Text = TodosPermisos.Item(eselemento).usuario
                        For j = 0 To 5
                            If TodosPermisos.Item(eselemento).perms(j).allow Then
                                UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(254)
                                If TodosPermisos.Item(eselemento).perms(j).fijoA Then
                                    UsersView.Items(j).SubItems(1).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(j).SubItems(1).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items.Item(j).SubItems.Item(1).Text = Chr(168)
                                UsersView.Items.Item(j).SubItems.Item(1).ForeColor = Color.Black
                            End If
                            If TodosPermisos.Item(eselemento).perms(j).deny Then
                                UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(254)
                                If TodosPermisos.Item(eselemento).perms(j).fijoD Then
                                    UsersView.Items(j).SubItems(2).ForeColor = Color.DarkGray
                                Else
                                    UsersView.Items(j).SubItems(2).ForeColor = Color.Black
                                End If
                            Else
                                UsersView.Items.Item(j).SubItems.Item(2).Text = Chr(168)
                                UsersView.Items.Item(j).SubItems.Item(2).ForeColor = Color.Black
                            End If
                        Next
                    End If
                    ' Enabled because accounts were queued for removal, so Apply has a pass to
                    ' run.
                    AcceptButton.Enabled = True
                    ApplyButton.Enabled = True
                    CancelButton.Enabled = True
                End If
            End If
        End If
    End Sub
End Class
