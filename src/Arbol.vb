' Drives the main window for browsing an Active Directory tree and acting on the objects in it.
' The tree is filled lazily: the root is built on load, and each container gets its child
' containers the first time it is selected. Selecting a node loads its objects into the grid and
' its details into the label, and records its distinguished name in Actual_OU. Every create, move,
' copy, rename and delete action reads from or refreshes Actual_OU. Right-clicking a grid row
' builds a context menu from ten shared menu-item fields whose Enabled flags are recalculated for
' the row's object category.
Imports System.DirectoryServices
Public Class Arbol
    ''' <summary>
    ''' These items are created once and reused by every context menu built later, so their Text and
    ''' Enabled values carry over from one right-click to the next unless a branch sets them again.
    ''' </summary>
    Private WithEvents Movement As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Rename As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Delete As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Properties As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Enable As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Disable As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Unlock As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents PasswordChange As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents ExchangeTasks As New System.Windows.Forms.ToolStripMenuItem
    Private WithEvents Copy As New System.Windows.Forms.ToolStripMenuItem
    Private formscerradas As Boolean = False
    ''' <summary>
    ''' Set once in Arbol_Load from the Exchange server lookup; it decides whether ExchangeTasks is
    ''' enabled in every user and group menu.
    ''' </summary>
    Private ConExchange As Boolean
    ''' <summary>
    ''' Holds the menu built by the most recent right-click, so DataGridView1_CellMouseDown can
    ''' empty it before the shared items are added to a new one.
    ''' </summary>
    Dim strip As ContextMenuStrip
    ''' <summary>
    ''' Distinguished name of the container currently shown in the grid; only TreeView1_AfterSelect
    ''' assigns it, and every action handler refreshes the grid from it.
    ''' </summary>
    Private Actual_OU As String
    ''' <summary>
    ''' Exchange slot for NuevoNombre: Rename_Click clears it before showing that dialog, and a
    ''' value stored here through loadNewName is taken as the requested new name.
    ''' </summary>
    Private nombre As String

    Friend Sub loadNewName(ByVal name As String)
        'Carga el nombre introducido en el formulario NuevoNombre
        nombre = name
    End Sub
    ''' <summary>
    ''' Reloads the grid for Actual_OU, so it shows the container last selected in the tree, not
    ''' necessarily the parent of the object whose properties were open.
    ''' </summary>
    Friend Sub PropertiesClosed()
        'Actualiza el contenedor cuando se cierran las propiedades 
        ActualizarContenedor(Actual_OU)
    End Sub

    ''' <summary>
    ''' Adds only one level: each distinguished name from ElementosNodo becomes a child whose key is
    ''' the full DN and whose text is the short name, with image index 1. For example, a child
    ''' "OU=Ventas,DC=corp,DC=local" is added under key "OU=Ventas,DC=corp,DC=local" with the text
    ''' returned by GetName. Deeper levels are added when the child is selected.
    ''' </summary>
    Private Sub crearArbol(ByVal dn As String, ByRef NodoPadre As System.Windows.Forms.TreeNode)
        'Crea el arbol del container que se esta comprobando
        Dim value As String
        Dim DNname As String
        Dim Elementos As List(Of String)
        Elementos = GenericClass.ElementosNodo(dn)
       
        ' A Nothing result leaves the parent without children, so TreeView1_AfterSelect will query
        ' it again on its next selection.
        If Elementos IsNot Nothing Then
            
            For i As Integer = 0 To Elementos.Count - 1
                DNname = Elementos.Item(i)
                value = GenericClass.GetName(Elementos.Item(i))
                NodoPadre.Nodes.Add(DNname, value, 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Any visible form owned by this window blocks closing. Forms opened with Show(Me) count as
    ''' owned; forms opened with a plain ShowDialog do not.
    ''' </summary>
    Private Sub Arbol_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'Si se esta intentando cerrrar el formulario y esta activada alguna ventana hija, no dejara cerrar el formulario
        For Each f As Form In Me.OwnedForms
            If f.Visible Then
                e.Cancel = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same logic as RefreshToolStripButton_Click and ActualizarToolStripMenuItem_Click. Refreshing
    ''' the root rebuilds the whole tree and collapses every loaded branch. Refreshing any other
    ''' node only reloads the grid and the label for that node.
    ''' </summary>
    Private Sub Arbol_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Refresca el treeview y el datagrid al pulsar F5
        If e.KeyValue = Keys.F5 Then
            Dim nodo As New TreeNode
            nodo = TreeView1.SelectedNode
            ' The root is recognised by its text matching userDNSDomain, which is the text it was
            ' given when it was added.
            If TreeView1.SelectedNode.Text = My.Settings.userDNSDomain Then
                TreeView1.Nodes.Clear()
                TreeView1.Nodes.Add(My.Settings.ADRoot, My.Settings.userDNSDomain)
                crearArbol(My.Settings.ADRoot, TreeView1.Nodes(My.Settings.ADRoot))
                TreeView1.SelectedNode = TreeView1.Nodes(My.Settings.ADRoot)
            Else
                TreeView1.SelectedNode = nodo
                Dim dn = nodo.Name
                ActualizarContenedor(dn)
                ActualizarInformacion(dn)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exchange detection runs before anything else so ConExchange is set before the first context
    ''' menu can be built.
    ''' </summary>
    Private Sub Arbol_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Carga inicial del formulario
        'Busca servidores Exchange y si encuentra alguno activa las funciones necesarias para Exchange
        Dim exservers As List(Of String) = GenericClass.CargarServidoresExch()
        If exservers.Count > 0 Then
            ConExchange = True
        Else
            ConExchange = False
        End If
        TreeView1.Nodes.Clear()
        ' Clearing the columns first ensures that, after the table is bound later, the rollover
        ' column added below is the only column that does not come from the data source.
        DataGridView1.Columns.Clear()
       
        TreeView1.Nodes.Add(My.Settings.ADRoot, My.Settings.userDNSDomain)

        crearArbol(My.Settings.ADRoot, TreeView1.Nodes(My.Settings.ADRoot))

        Dim IndexColumn As New DataGridViewRolloverCellColumn()


        DataGridView1.Columns.Add(IndexColumn)

        ' Selecting the root raises AfterSelect, which also loads the grid and sets Actual_OU to
        ' ADRoot. The root already has children at this point, so crearArbol is not called again
        ' there.
        TreeView1.SelectedNode = TreeView1.Nodes(My.Settings.ADRoot)

        ActualizarContenedor(My.Settings.ADRoot)
        ActualizarInformacion(My.Settings.ADRoot)


    End Sub

    ''' <summary>
    ''' Entry point for every container change, whether it comes from a mouse click, a right-click,
    ''' a refresh or a double-click in the grid. The node's Name, its key, is the container DN.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        'Muestra el contenedor una vez seleccionado
        Cursor = Cursors.WaitCursor
        Dim dn As String
        dn = e.Node.Name

        ActualizarContenedor(dn)
        ActualizarInformacion(dn)
        Actual_OU = dn

        'Si no se ha extendido el arbol lo extiendo
        If e.Node.Nodes.Count = 0 Then
            crearArbol(dn, e.Node)
        End If
        Cursor = Cursors.Default

    End Sub

    Private Sub ActualizarToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActualizarToolStripMenuItem.Click
        'Hace lo mismo que pulsar la tecla F5 en el trewiew
        Dim nodo As New TreeNode
        
        nodo = TreeView1.SelectedNode
        If TreeView1.SelectedNode.Text = My.Settings.userDNSDomain Then
            TreeView1.Nodes.Clear()
            TreeView1.Nodes.Add(My.Settings.ADRoot, My.Settings.userDNSDomain)
            crearArbol(My.Settings.ADRoot, TreeView1.Nodes(My.Settings.ADRoot))

            TreeView1.SelectedNode = TreeView1.Nodes(My.Settings.ADRoot)

        Else
            TreeView1.SelectedNode = nodo
            Dim dn = nodo.Name
            ActualizarContenedor(dn)
            ActualizarInformacion(dn)
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the grid to a fresh DataTable for the container. The table must include a HiddenName
    ''' column, because that column is looked up by name and hidden straight after binding.
    ''' </summary>
    Private Sub ActualizarContenedor(ByVal dname As String)
        'Actualiza el contenedor
        DataGridView1.DataSource = GenericClass.ContenedorDataTable(dname)
        DataGridView1.Columns.Item("HiddenName").Visible = False
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' The label shows the DN followed by a space and whatever summary text InfoContenedor returns
    ''' for it.
    ''' </summary>
    Private Sub ActualizarInformacion(ByVal dname As String)
        'Actualiza la información del container actual mostrada bajo el datagrid
        Label1.Text = dname & " " & GenericClass.InfoContenedor(dname)
    End Sub


    ''' <summary>
    ''' Uppercases the input, keeps the text before the first comma and strips "CN=". For example,
    ''' "CN=Person,CN=Schema,DC=corp" becomes "PERSON". The input must contain a comma; with none,
    ''' posi is -1 and Substring throws.
    ''' </summary>
    Public Function GetobjectCategory(ByVal cadena As String) As String
        Dim posi As Integer
        Dim size As Integer
        posi = cadena.IndexOf(",")
        size = cadena.Length
        cadena = cadena.ToUpper
        cadena = cadena.Substring(0, posi)
        cadena = cadena.Replace("CN=", "")
        Return cadena


    End Function

    ''' <summary>
    ''' Builds the row's context menu by category. Users get the full set of items, groups omit
    ''' Enable, Disable and Unlock, and computers omit Unlock, PasswordChange and ExchangeTasks.
    ''' Other categories leave e.ContextMenuStrip unchanged. The row comes from the first selected
    ''' cell, which DataGridView1_CellMouseDown sets to the clicked cell before calling here.
    ''' </summary>
    Private Sub DataGridView1_CellContextMenuStripNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded
        'Menu contextual del contenedor seleccionado
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        Dim n As String = DataGridView1.Item("HiddenName", fila).Value.ToString


        ' The category strings are compared in uppercase, as in "PERSON", "GROUP" and "COMPUTER".
        If a = "PERSON" Then
            'Menu contextual de las cuentas de usuario
            'Añade las interacciones posibles
            Enable.Enabled = True
            Disable.Enabled = True
            Movement.Enabled = True
            Rename.Enabled = True
            Delete.Enabled = True
            Unlock.Enabled = True

            strip = New ContextMenuStrip
            'Mover
            Movement.Text = "Mover"
            'Borrar
            Delete.Text = "Eliminar"
            Properties.Text = "Propiedades"
            strip.Items.Add(Properties)
            strip.Items.Add(Movement)
            strip.Items.Add(Delete)
            'Activar and disable
            Enable.Text = "Habilitar"
            Disable.Text = "Deshabilitar"
            strip.Items.Add(Enable)
            strip.Items.Add(Disable)
            'Unlock
            Unlock.Text = "Desbloquear"
            strip.Items.Add(Unlock)
            'Reset password
            PasswordChange.Text = "Reseteo Contraseña"
            strip.Items.Add(PasswordChange)
            'Renombrar
            Rename.Text = "Cambiar nombre"
            strip.Items.Add(Rename)
            'Copiar
            Copy.Text = "Copiar"
            strip.Items.Add(Copy)
            'Tareas 
            ExchangeTasks.Text = "Tareas Exchange"
            strip.Items.Add(ExchangeTasks)
            e.ContextMenuStrip = strip

            'Si la cuenta de usuario no esta bloqueada desactivo el desbloqueo
            If UserClass.isUserlocked(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)) = False Then
                Unlock.Enabled = False
            End If
            'Activar/desactivar en la cuenta de usuario

            Enable.Enabled = False
            If UserClass.isDisabled(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)) Then
                Enable.Enabled = True
                Disable.Enabled = False
            End If
            'Exchange
            If ConExchange = True Then
                ExchangeTasks.Enabled = True
            Else
                ExchangeTasks.Enabled = False
            End If

        ElseIf a = "GROUP" Then
            'Menu contextual de grupo, he eliminado las posibles interacciones de los grupos del sistema
            'Añade las interacciones posibles
            strip = New ContextMenuStrip
            'Mover
            Movement.Text = "Mover"
            'Borrar
            Delete.Text = "Eliminar"
            Properties.Text = "Propiedades"
            strip.Items.Add(Properties)
            strip.Items.Add(Movement)
            strip.Items.Add(Delete)

            'Renombrar
            Rename.Text = "Cambiar nombre"
            strip.Items.Add(Rename)
            'Copiar
            Copy.Text = "Copiar"
            strip.Items.Add(Copy)

            'Tareas 
            ExchangeTasks.Text = "Tareas Exchange"
            strip.Items.Add(ExchangeTasks)

            e.ContextMenuStrip = strip
            'Si el grupo es de sistema desactivo interacciones
            If groupClass.GetGroupProperty(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString), "systemFlags") = "-1946157056" Then 'Grupo de sistema
                Movement.Enabled = False
                Rename.Enabled = False
                Delete.Enabled = False

            Else
                Movement.Enabled = True
                Rename.Enabled = True
                Delete.Enabled = True

            End If
            'Exchange
            If ConExchange = True Then
                ExchangeTasks.Enabled = True
            Else
                ExchangeTasks.Enabled = False
            End If
        ElseIf a = "COMPUTER" Then
            'Menu contextual de equipo
            'Añade las interacciones posibles
            Enable.Enabled = True
            Disable.Enabled = True
            Movement.Enabled = True
            Rename.Enabled = True
            Delete.Enabled = True

            strip = New ContextMenuStrip
            'Mover
            Movement.Text = "Mover"
            'Borrar
            Delete.Text = "Eliminar"
            Properties.Text = "Propiedades"
            strip.Items.Add(Properties)
            strip.Items.Add(Movement)
            strip.Items.Add(Delete)
            'Activar and disable
            Enable.Text = "Habilitar"
            Disable.Text = "Deshabilitar"
            strip.Items.Add(Enable)
            strip.Items.Add(Disable)
          
            'Nombre y copiar
            Rename.Text = "Cambiar nombre"
            strip.Items.Add(Rename)
            Copy.Text = "Copiar"
            strip.Items.Add(Copy)
            e.ContextMenuStrip = strip
            Enable.Enabled = False
            'Activar/desactivar en la cuenta de equipo
            If GenericClass.isDisabled(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)) Then
                Enable.Enabled = True
                Disable.Enabled = False
            End If


        End If

    End Sub


    ''' <summary>
    ''' Clicking the header named "Name" sorts by the column immediately to its right rather than by
    ''' the clicked column. For example, clicking Name at index 2 sorts column 3. Headers with any
    ''' other name are left alone by this handler.
    ''' </summary>
    Private Sub dataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        'Ordena el datagrid, en función de la columna que pulse
        If DataGridView1.Columns().Item(e.ColumnIndex).Name = "Name" Then
            Dim newColumn As DataGridViewColumn = DataGridView1.Columns().Item(e.ColumnIndex + 1)
            Dim oldColumn As DataGridViewColumn = DataGridView1.SortedColumn
            

            Dim direction As System.ComponentModel.ListSortDirection

            ' Sort in oposite direction
            If DataGridView1.SortOrder = SortOrder.Ascending Then
                direction = System.ComponentModel.ListSortDirection.Descending

            Else
                direction = System.ComponentModel.ListSortDirection.Ascending

            End If

            DataGridView1.Sort(newColumn, direction)

            ' Set the direction
            If direction = System.ComponentModel.ListSortDirection.Ascending Then
                newColumn.HeaderCell.SortGlyphDirection = SortOrder.Ascending
            Else
                newColumn.HeaderCell.SortGlyphDirection = SortOrder.Descending
            End If

        End If
    End Sub

    ''' <summary>
    ''' Searches only the direct children of Tree by key. A DN that is not a child key makes
    ''' IndexOfKey return -1, and indexing with -1 throws.
    ''' </summary>
    Public Function GetNode(ByVal dnNode As String, ByVal Tree As TreeNode) As System.Windows.Forms.TreeNode


        Return Tree.Nodes(Tree.Nodes.IndexOfKey(dnNode))
    End Function

    ''' <summary>
    ''' Creation is refused at the root. Otherwise the dialog gets the current container and is
    ''' shown modelessly with this window as owner, so Show returns at once and the refresh below
    ''' runs while the dialog is still open.
    ''' </summary>
    Private Sub NewUserStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewUserStripButton.Click
        'Creara un nuevo usuario en el container actual
        If Actual_OU = My.Settings.ADRoot Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NuevoUsuario As New NuevoUsuario
            NuevoUsuario.DN_OU = Actual_OU
            NuevoUsuario.Show(Me)
            ActualizarContenedor(Actual_OU)
        End If

    End Sub

    Private Sub UsuarioToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsuarioToolStripMenuItem.Click
        'Creara un nuevo usuario en el container actual
        If Actual_OU = My.Settings.ADRoot Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NuevoUsuario As New NuevoUsuario
            NuevoUsuario.DN_OU = Actual_OU
            NuevoUsuario.Show(Me)
            ActualizarContenedor(Actual_OU)
        End If
    End Sub
   
    Private Sub SearchToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripButton.Click
        'Buscador de Objetos
        Añadir.Solo("vacio")
        Añadir.Show(Me)
    End Sub

    Private Sub NewGroupToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewGroupToolStripButton.Click
        'Creador de nuevo grupo
        If Actual_OU = My.Settings.ADRoot Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NuevoGrupo As New NuevoGrupo
            NuevoGrupo.DN_OU = Actual_OU
            NuevoGrupo.Show(Me)
            ActualizarContenedor(Actual_OU)
        End If

    End Sub

    Private Sub GrupoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrupoToolStripMenuItem.Click
        'Creador de nuevo grupo
        If Actual_OU = My.Settings.ADRoot Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NuevoGrupo As New NuevoGrupo
            NuevoGrupo.DN_OU = Actual_OU
            NuevoGrupo.Show(Me)
            ActualizarContenedor(Actual_OU)
        End If

    End Sub

    ''' <summary>
    ''' Only users, groups and computers can be moved. Mover is modal, so the grid and label are
    ''' refreshed after it closes.
    ''' </summary>
    Private Sub Movement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Movement.Click
        'Cambair el objeto de unidad organizativa 
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        If a = "PERSON" Or a = "GROUP" Or a = "COMPUTER" Then
            Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
            Mover.LoadObject(parameter)
            Mover.ShowDialog()
            ActualizarContenedor(Actual_OU)
            ActualizarInformacion(Actual_OU)
        End If

    End Sub

    ''' <summary>
    ''' Users and computers must already be disabled before deletion, while groups skip this check.
    ''' The confirmation dialog gets the short name, the category, the login name and the current
    ''' container.
    ''' </summary>
    Private Sub Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete.Click
        'Eliminar objetos del AD
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        If a = "PERSON" Or a = "GROUP" Or a = "COMPUTER" Then
            Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
            Dim cn As String = GenericClass.GetName(DataGridView1.Item("distinguishedName", fila).Value.ToString)

            If a = "PERSON" Or a = "COMPUTER" Then
                If GenericClass.isDisabled(parameter) = False Then
                    MsgBox("Para poder eliminar " & cn & " debe estar deshabilitado")
                    Exit Sub
                End If
            End If
            EliminarAviso.loadObject(cn, a, parameter, Actual_OU)
            EliminarAviso.ShowDialog()

            ActualizarContenedor(Actual_OU)
            ActualizarInformacion(Actual_OU)
        End If

    End Sub

   
    Private Sub EquipoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EquipoToolStripMenuItem.Click
        'Creador de nuevo equipo
        If Actual_OU = My.Settings.ADRoot Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NuevoEquipo As New NuevoEquipo
            NuevoEquipo.DN_OU = Actual_OU
            NuevoEquipo.Show(Me)
            ActualizarContenedor(Actual_OU)
        End If


    End Sub

    ''' <summary>
    ''' Opens the category's own properties form, modeless and owned by this window, so this window
    ''' cannot close while it is open. Other categories do nothing.
    ''' </summary>
    Private Sub Properties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Properties.Click
        'Muestra las propiedades del objeto
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
        If a = "PERSON" Then
            Cursor = Cursors.WaitCursor
            Dim MostrarPropiedades As New UserProperties
            MostrarPropiedades.LoadUser(parameter)
            MostrarPropiedades.Show(Me)
            Cursor = Cursors.Default

        ElseIf a = "GROUP" Then
            Cursor = Cursors.WaitCursor
            Dim MostrarPropiedadesG As New PropiedadesGrupo
            MostrarPropiedadesG.LoadGroup(parameter)
            MostrarPropiedadesG.Show(Me)
            Cursor = Cursors.Default

        ElseIf a = "COMPUTER" Then
            Cursor = Cursors.WaitCursor
            Dim MostrarPropiedadesE As New PropiedadesEquipo
            MostrarPropiedadesE.LoadComputer(parameter)
            MostrarPropiedadesE.Show(Me)
            Cursor = Cursors.Default

        End If

    End Sub

    ''' <summary>
    ''' Each step is appended to strL as it runs, and the text is written to the Log file in the
    ''' application folder only at the end. Errors from EnableAccount are shown and logged while
    ''' execution continues. Any other exception in this handler is logged by the outer Catch, and
    ''' End then terminates the whole application.
    ''' </summary>
    Private Sub Enable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Enable.Click
        'Habilita la cuenta de usuario
        Dim strL As String

        Try
            strL = "-------Habilitar-------"

            Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
            Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
            If a = "PERSON" Or a = "COMPUTER" Then
                Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
                strL = strL & vbNewLine & "Habilitar: " & parameter & " tipo: " & a
                strL = strL & vbNewLine & "Habilitar..."
                Try
                    GenericClass.EnableAccount(parameter)
                Catch ex As Exception When parameter = ""
                    MsgBox("Error al habilitar la cuenta, el nombre de login del objeto a habilitar no puede ser vacío " & ex.Message)
                    strL = strL & vbNewLine & "Error: al habilitar la cuenta, el nombre de login del objeto a habilitar no puede ser vacío " & ex.Message
                Catch ex As Exception
                    MsgBox("Error al habilitar la cuenta " & ex.Message)
                    strL = strL & vbNewLine & "Error: al habilitar la cuenta " & ex.Message
                End Try

                ActualizarContenedor(Actual_OU)
                strL = strL & vbNewLine & "Habilitado"

            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", strL, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Users are renamed through their own dialog. Groups and computers go through NuevoNombre,
    ''' whose result comes back through loadNewName into nombre.
    ''' </summary>
    Private Sub Rename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rename.Click
        'Renombrar objetos
        Dim newn As String
        Dim strL As String
        Try
            strL = "-------Renombrar-------"

            Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
            Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
            Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
            If a = "PERSON" Then
                NuevoNombreUsuario.LoadUser(parameter)
                NuevoNombreUsuario.ShowDialog()
                ActualizarContenedor(Actual_OU)
            ElseIf a = "GROUP" Or a = "COMPUTER" Then
                ' Clearing nombre first means an empty value after the dialog closes shows that no
                ' name was entered.
                nombre = ""
                NuevoNombre.loadtipo(a)
                NuevoNombre.ShowDialog()
                If nombre = "" Then
                    'Se ha cerrado sin introducir nada
                ElseIf nombre = parameter Then
                    'Es el mismo nombre que ya tiene,no me vale
                    MsgBox("El nombre que se quiere asignar es el mismo que ya tiene el objeto")
                Else
                    newn = nombre
                    strL = strL & vbNewLine & "Renombrar: " & parameter & " tipo: " & a
                    strL = strL & vbNewLine & "Por el nombre: " & newn
                    strL = strL & vbNewLine & "Renombrar..."
                    Try
                        GenericClass.Rename(parameter, newn, a)
                        strL = strL & vbNewLine & "Renombrado"
                    Catch ex As Exception When parameter = ""
                        MsgBox("Error al cambiar el nombre al objeto, el nombre de login del objeto no puede ser vacío " & ex.Message)
                        strL = strL & vbNewLine & "Error: al cambiar el nombre al objeto, el nombre de login del objeto no puede ser vacío " & ex.Message
                    Catch ex As Exception When newn = ""
                        MsgBox("Error al cambiar el nombre al objeto, el nuevo nombre a asignarle al objeto no puede ser vacío " & ex.Message)
                        strL = strL & vbNewLine & "Error: al cambiar el nombre al objeto, el nuevo nombre a asignarle al objeto no puede ser vacío " & ex.Message
                    Catch ex As Exception When a = ""
                        MsgBox("Error al cambiar el nombre al objeto, el tipo del objeto no puede ser vacío " & ex.Message)
                        strL = strL & vbNewLine & "Error: al cambiar el nombre al objeto, el tipo del objeto no puede ser vacío " & ex.Message
                    Catch ex As Exception
                        MsgBox("Error al cambiar el nombre al objeto " & ex.Message)
                        strL = strL & vbNewLine & "Error: al cambiar el nombre al objeto " & ex.Message
                    End Try
                    ActualizarContenedor(Actual_OU)
                End If
                
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", strL, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors Enable_Click, calling DisableAccount with the same logging, message and shutdown
    ''' pattern.
    ''' </summary>
    Private Sub Disable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Disable.Click
        'Deshabilita la cuenta de usuario
        Dim strL As String
        Try
            strL = "-------Deshabilitar-------"

            Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
            Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
            If a = "PERSON" Or a = "COMPUTER" Then
                Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
                strL = strL & vbNewLine & "Deshabilitar: " & parameter & " tipo: " & a
                strL = strL & vbNewLine & "Desabilitar..."
                Try
                    GenericClass.DisableAccount(parameter)
                Catch ex As Exception When parameter = ""
                    MsgBox("Error al deshabilitar la cuenta, el nombre de login del objeto a deshabilitar no puede ser vacío " & ex.Message)
                    strL = strL & vbNewLine & "Error: al deshabilitar la cuenta, el nombre de login del objeto a deshabilitar no puede ser vacío " & ex.Message
                Catch ex As Exception
                    MsgBox("Error al deshabilitar la cuenta " & ex.Message)
                    strL = strL & vbNewLine & "Error: al deshabilitar la cuenta " & ex.Message
                End Try

                ActualizarContenedor(Actual_OU)
                strL = strL & vbNewLine & "Desabilitado"

            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", strL, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Only users can be unlocked here. This matches the context menu, which offers Unlock to users
    ''' only.
    ''' </summary>
    Private Sub Unlock_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Unlock.Click
        'Desbloquea la cuenta de usuario
        Dim strL As String
        Try
            strL = "-------Desbloquear-------"

            Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
            Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
            If a = "PERSON" Then
                Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
                strL = strL & vbNewLine & "Desbloquear: " & parameter
                strL = strL & vbNewLine & "Desbloquear..."
                Try
                    UserClass.UnlockUser(parameter)
                Catch ex As Exception When parameter = ""
                    MsgBox("Error al desbloquear el usuario, el nombre de login del ususario no puede ser vacío " & ex.Message)
                    strL = strL & vbNewLine & "Error: al desbloquear el usuario, el nombre de login del ususario no puede ser vacío " & ex.Message
                Catch ex As Exception
                    MsgBox("Error al desbloquear el usuario " & ex.Message)
                    strL = strL & vbNewLine & "Error: al desbloquear el usuario " & ex.Message
                End Try

                ActualizarContenedor(Actual_OU)
                strL = strL & vbNewLine & "Desbloqueado"

            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", strL, False, MessageBoxIcon.Information)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath & "\" & "Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try


    End Sub

    ''' <summary>
    ''' Opens the modal reset dialog for users and computers. The menu only offers this item on user
    ''' rows.
    ''' </summary>
    Private Sub PasswordChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasswordChange.Click
        'Reset de contraseña
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        If a = "PERSON" Or a = "COMPUTER" Then
            Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
            ResetPassword.loadU(parameter)
            ResetPassword.ShowDialog()
            ActualizarContenedor(Actual_OU)
        End If


    End Sub


    Private Sub RefreshToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripButton.Click
        'Hace lo mismo que pulsar la tecla F5 en el treeview
        Dim nodo As New TreeNode

        nodo = TreeView1.SelectedNode
        If TreeView1.SelectedNode.Text = My.Settings.userDNSDomain Then
            TreeView1.Nodes.Clear()
            TreeView1.Nodes.Add(My.Settings.ADRoot, My.Settings.userDNSDomain)
            crearArbol(My.Settings.ADRoot, TreeView1.Nodes(My.Settings.ADRoot))
            TreeView1.SelectedNode = TreeView1.Nodes(My.Settings.ADRoot)
        Else
            TreeView1.SelectedNode = nodo
            Dim dn = nodo.Name
            ActualizarContenedor(dn)
            ActualizarInformacion(dn)
        End If
    End Sub

    ''' <summary>
    ''' Offered for users and groups. A disabled object is refused before TareasExch opens, and the
    ''' same isDisabled check is applied to groups.
    ''' </summary>
    Private Sub ExchangeTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExchangeTasks.Click
        'Tareas relacionadas con Exchange
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        Dim n As String = DataGridView1.Item("HiddenName", fila).Value.ToString

        If a = "PERSON" Or a = "GROUP" Then
            If GenericClass.isDisabled(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)) Then
                MsgBox("No se pueden realizar tareas relacionadas con Exchange cuando el usuario está deshabilitado")
                Exit Sub
            End If

            Dim parameter As String = GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString)
            Cursor = Cursors.WaitCursor
            TareasExch.LoadUser(parameter, a)
            TareasExch.ShowDialog()
            ActualizarContenedor(Actual_OU)
            Cursor = Cursors.Default
        End If
    End Sub

    Private Sub NewCompToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewCompToolStripButton.Click
        'Creador de nuevo equipo
        If Actual_OU = My.Settings.ADRoot Then
            MsgBox("No se puede crear en la raíz")
        Else
            Dim NuevoEquipo As New NuevoEquipo
            NuevoEquipo.DN_OU = Actual_OU
            NuevoEquipo.Show(Me)
            ActualizarContenedor(Actual_OU)
        End If

    End Sub

    ''' <summary>
    ''' The copy is created in Actual_OU, the container currently shown, using the helper for the
    ''' row's category. The label is refreshed for every category, including ones that copy nothing.
    ''' </summary>
    Private Sub Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Copy.Click
        'Copiar objeto
        Dim fila As Integer = DataGridView1.SelectedCells.Item(0).RowIndex
        Dim a As String = DataGridView1.Item("objectCategory", fila).Value.ToString()
        Dim n As String = DataGridView1.Item("HiddenName", fila).Value.ToString

        If a = "PERSON" Then
            Cursor = Cursors.WaitCursor
            UserClass.CopyUser(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString), Actual_OU)
            ActualizarContenedor(Actual_OU)
            Cursor = Cursors.Default
        ElseIf a = "GROUP" Then
            Cursor = Cursors.WaitCursor
            groupClass.CopyGroup(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString), Actual_OU)
            ActualizarContenedor(Actual_OU)
            Cursor = Cursors.Default
        ElseIf a = "COMPUTER" Then
            Cursor = Cursors.WaitCursor
            GenericClass.CopyComputer(GenericClass.GetlogonN(DataGridView1.Item("distinguishedName", fila).Value.ToString), Actual_OU)
            ActualizarContenedor(Actual_OU)
            Cursor = Cursors.Default
        End If
        ActualizarInformacion(Actual_OU)

    End Sub

    ''' <summary>
    ''' Container rows navigate the tree, and user, group and computer rows open their properties
    ''' form. Header clicks arrive with a negative row index and are ignored.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        'Al entrar con doble click en un objeto, seleciono el treeview el nodo que toca, y al hacer esto ya se actualiza el datagrida
        Dim dname As String
        If e.RowIndex < 0 Then Exit Sub
        dname = DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString

        If DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString = "CONTAINER" Or DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString = "ORGANIZATIONAL-UNIT" Or DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString = "BUILTIN-DOMAIN" Then

            Cursor = Cursors.WaitCursor
            ' The container's node must already be a child of the selected node. It is, because
            ' selecting that node ran crearArbol. Selecting the child raises AfterSelect, which
            ' reloads the grid.
            TreeView1.SelectedNode = GetNode(dname, TreeView1.SelectedNode)
            Cursor = Cursors.Default
        ElseIf DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString = "PERSON" Then
            ' Login names here come from category-specific helpers, whereas the context-menu
            ' actions use GenericClass.GetlogonN for every category.
            Dim parameter As String = UserClass.GetUserlogonN(DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString)
            Cursor = Cursors.WaitCursor
            Dim MostrarPropiedades As New UserProperties
            MostrarPropiedades.LoadUser(parameter)
            MostrarPropiedades.Show(Me)
            Cursor = Cursors.Default

        ElseIf DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString = "GROUP" Then
            Dim parameter As String = groupClass.GetGrouplogonN(DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString)
            Cursor = Cursors.WaitCursor
            Dim MostrarPropiedadesG As New PropiedadesGrupo
            MostrarPropiedadesG.LoadGroup(parameter)
            MostrarPropiedadesG.Show(Me)
            Cursor = Cursors.Default

        ElseIf DataGridView1.Item("objectCategory", e.RowIndex).Value.ToString = "COMPUTER" Then
            Dim parameter As String = GenericClass.GetComputerlogonN(DataGridView1.Item("distinguishedName", e.RowIndex).Value.ToString)
            Cursor = Cursors.WaitCursor
            Dim MostrarPropiedadesE As New PropiedadesEquipo
            MostrarPropiedadesE.LoadComputer(parameter)
            MostrarPropiedadesE.Show(Me)
            Cursor = Cursors.Default

        End If


    End Sub

   
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        'Para que seleccione al hacer click con el botón derecho
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' Selecting on right-click raises AfterSelect, so the grid switches to the clicked
            ' container as well.
            TreeView1.SelectedNode = e.Node
        End If
    End Sub

    Private Sub DataGridView1_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        'Para que seleccione al hacer click con el botón derecho
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            DataGridView1.CurrentCell = DataGridView1(e.ColumnIndex, e.RowIndex)
            'Mono no pide el menú de la celda (CellContextMenuStripNeeded): se construye aquí y el grid lo muestra como suyo.
            'El menú anterior se vacía antes, porque Mono no le quita los elementos compartidos al añadirlos al nuevo
            If strip IsNot Nothing Then strip.Items.Clear()
            ' Synthetic arguments for the clicked cell. Their ContextMenuStrip stays Nothing
            ' unless a category branch sets it, so rows of other categories leave the grid with no
            ' menu.
            Dim menu As New DataGridViewCellContextMenuStripNeededEventArgs(e.ColumnIndex, e.RowIndex)
            DataGridView1_CellContextMenuStripNeeded(sender, menu)
            ' Assigning the result to the grid itself replaces, or removes, the menu shown for the
            ' previous row.
            DataGridView1.ContextMenuStrip = menu.ContextMenuStrip
        End If
    End Sub
End Class
