' Shows the shared folders of a chosen server in a tree and lets the user create, rename and
' delete subfolders, edit their permissions and copy their UNC path. Opening the combo box fills
' it with servers from GenericClass. Selecting a server builds a tree with the server as root and
' its non-hidden shares as children, and selecting a folder node loads its subfolders on demand
' through WMIClass. Each node's text is the folder name, so a leading \\ plus TreeNode.FullPath is
' the path every operation uses. Create and rename read the nombre field, which only loadName
' sets, right after NombreNuevaCarpeta is shown. After each change the tree is rebuilt to share
' level and a log entry is written.
Imports System.Management
Imports System.IO

Imports Microsoft.VisualBasic.ApplicationServices
Public Class recursosCompartidosArbol
    Private primero As String
    ''' <summary>
    ''' Server names from the last drop-down opening, refilled each time and used only to fill the
    ''' combo box items.
    ''' </summary>
    Private servidores As List(Of String)
    ''' <summary>
    ''' Folder name used by create and rename. It holds whatever loadName last received and is never
    ''' cleared here, so a dialog that doesn't call loadName leaves the previous name in place.
    ''' </summary>
    Private nombre As String

    ''' <summary>
    ''' Friend so other forms in the same assembly can hand a name back to this form; the value is
    ''' read only after NombreNuevaCarpeta.ShowDialog returns.
    ''' </summary>
    Friend Sub loadName(ByVal name As String)
        nombre = name
    End Sub

    ''' <summary>
    ''' Empties the combo box, tree, menu and path label on closing, so the next time this form is
    ''' shown no stale server or folder can be acted on.
    ''' </summary>
    Private Sub recursosCompartidosArbol_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ServerComboBox.Text = ""
        ServerComboBox.Items.Clear()
        TreeView1.Nodes.Clear()
        ContextMenuStrip1.Enabled = False
        Label2.Text = ""
    End Sub
    'When the form loads the items that have to be ready
    Private Sub recursosCompartidosArbol_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ServerComboBox.Text = ""
        ServerComboBox.Items.Clear()
    End Sub
    'When the combobox is clicked it calls a function that returns a list with all the servers of AD
    Private Sub ServerComboBox_DropDown(sender As Object, e As System.EventArgs) Handles ServerComboBox.DropDown
        ' Items are cleared before each fill so repeated openings don't add the same servers
        ' twice.
        ServerComboBox.Items.Clear()
        'Makes cursor wait symbol
        Cursor = Cursors.WaitCursor
        'Calls the funtion
        servidores = GenericClass.BuscarServidoresGeneral(ServerComboBox.Text)

        For i As Integer = 0 To servidores.Count - 1
            'Populates the combobox
            ServerComboBox.Items.Add(servidores.Item(i))
        Next
        'Makes cursor normal
        Cursor = Cursors.Default
        primero = True
    End Sub
    'When a server is selected it calls a function that returns a list with all the shared resources in that server
    Private Sub ServerComboBox_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        Cursor = Cursors.WaitCursor
        ContextMenuStrip1.Enabled = False
        TreeView1.Nodes.Clear()
        ' The root's key is "server" and its text is the server name. FullPath joins node texts
        ' with "\", so a share below it has a FullPath like SRV1\Datos, which becomes
        ' \\SRV1\Datos.
        TreeView1.Nodes.Add("server", ServerComboBox.SelectedItem.ToString())
        crearArbolR("server", TreeView1.Nodes.Item("server"))
        Cursor = Cursors.Default
        Label2.Text = "Seleccione una carpeta para ver su dirección"
    End Sub
    'Actualiza el arbol cuando hay un cambio
    Private Sub actualizaArbol()
        ContextMenuStrip1.Enabled = False
        Label2.Text = "Seleccione una carpeta para ver su dirección"
        Cursor = Cursors.WaitCursor
        TreeView1.SelectedNode = Nothing ' Mono's Nodes.Clear keeps the removed node selected
        TreeView1.Nodes.Clear()
        TreeView1.Nodes.Add("server", ServerComboBox.SelectedItem.ToString())
        crearArbolR("server", TreeView1.Nodes.Item("server"))
        Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Adds the server's shares under NodoPadre; dn is not used, and the server always comes from
    ''' the combo box. Names containing "$" are skipped, which drops Windows hidden shares such as
    ''' C$ or ADMIN$, and only entries WMIClass reports as directories are kept. Example: share
    ''' Datos on SRV1 becomes a node keyed \\SRV1\Datos with text Datos and image index 1.
    ''' </summary>
    Private Sub crearArbolR(ByVal dn As String, ByRef NodoPadre As TreeNode)
        Dim fullPath As String
        Dim lista As New List(Of String)
        lista = WMIClass.getSharedElements(ServerComboBox.SelectedItem.ToString())
        If lista.Count <> 0 Then
            For i As Integer = 0 To lista.Count - 1
                If lista.Item(i).Contains("$") = False Then
                    fullPath = "\\" + ServerComboBox.SelectedItem.ToString() + "\" + lista.Item(i)
                    If WMIClass.isDirectory(fullPath) Then
                        NodoPadre.Nodes.Add(fullPath, lista.Item(i), 1)
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds the subfolders of the UNC path dn under NodoPadre. A path containing ".LOG"
    ''' (case-sensitive) is not expanded. Each entry is joined to dn, e.g. \\SRV1\Datos plus
    ''' Informes gives \\SRV1\Datos\Informes, and is kept only if it is a directory.
    ''' </summary>
    Private Sub crearArbolF(ByVal dn As String, ByRef NodoPadre As TreeNode)
        Dim fullPath As String
        Dim lista As New List(Of String)
        If dn.Contains(".LOG") = False Then
            lista = WMIClass.SFolderelements3(dn)

            If lista.Count <> 0 And lista Is Nothing = False Then
                For i As Integer = 0 To lista.Count - 1
                    fullPath = dn + "\" + lista.Item(i)
                    If WMIClass.isDirectory(fullPath) Then
                        ' ContainsKey without searchAllChildren looks only at the tree's top-level
                        ' nodes, so this key test compares against the root level.
                        If TreeView1.Nodes.ContainsKey(fullPath) = False Then
                            NodoPadre.Nodes.Add(fullPath, lista.Item(i), 1)
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the direct child of Tree whose key is dnNode; a missing key makes IndexOfKey return
    ''' -1, which Nodes.Item rejects with an exception.
    ''' </summary>
    Function GetNode(ByVal dnNode As String, ByVal Tree As TreeNode) As TreeNode
        Return Tree.Nodes.Item(Tree.Nodes.IndexOfKey(dnNode))
    End Function
    'When a folder is selected the function builds the whole tree related to the selected folder
    Private Sub TreeView1_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Cursor = Cursors.WaitCursor
        Dim s As String = TreeView1.SelectedNode.FullPath
        ' Subfolders load lazily, only when the selected node has no children. A node that already
        ' has children is not queried again, so later changes show only after actualizaArbol; a
        ' folder with no subfolders is queried on every selection.
        If e.Node.Nodes.Count = 0 Then
            crearArbolF("\\" + s, TreeView1.SelectedNode)
        End If
        ' One segment is the server root and two segments is a share root, so only rename and
        ' security are disabled there. Three or more segments is a subfolder, and all three items
        ' are enabled.
        Dim path() As String = s.Split("\")
        ContextMenuStrip1.Enabled = True
        ' Example: SRV1\Datos\Informes splits into 3 parts and enables all three items, SRV1\Datos
        ' gives 2 and SRV1 gives 1.
        If path.Count <> 2 Then
            If path.Count <> 1 Then
                RenombrarCarpetaToolStripMenuItem.Enabled = True
                SeguridadToolStripMenuItem.Enabled = True
                CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Enabled = True
            Else
                RenombrarCarpetaToolStripMenuItem.Enabled = False
                SeguridadToolStripMenuItem.Enabled = False
                CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Enabled = True
            End If
        Else
            RenombrarCarpetaToolStripMenuItem.Enabled = False
            SeguridadToolStripMenuItem.Enabled = False
            CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Enabled = True
        End If
        Dim selectedNode As String = e.Node.Name
        'This label Will show the selected folder path
        Label2.Text = "\\" + TreeView1.SelectedNode.FullPath
        ' Runs after the lazy load above, so a folder shows its subfolders as soon as it is first
        ' selected.
        If e.Node.Nodes.Count > 0 Then
            e.Node.Expand()
        End If
        Cursor = Cursors.Default
    End Sub
    'When the add button is clicked, creates a subfolder in the selected folder
    Private Sub AddButton_Click(sender As System.Object, e As System.EventArgs) Handles AddButton.Click
        Try
            Dim logEntry As String = "-------Añadir carpeta en recurso compartido-------"
            ' The log is written for every branch below, including refusals; when no detail was
            ' added it holds only the header.
            If TreeView1.SelectedNode Is Nothing Then
                Cursor = Cursors.Default
                MsgBox("Se debe de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                logEntry = logEntry + vbCrLf + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
            Else
                ' Case-sensitive substring tests on the whole path, so every folder below one
                ' whose name contains .LOG or REMOVE is refused too; this branch adds nothing to
                ' the log entry.
                If TreeView1.SelectedNode.FullPath.Contains(".LOG") Or TreeView1.SelectedNode.FullPath.Contains("REMOVE") Then
                    Cursor = Cursors.Default
                    MsgBox("No se pueden modificar las carpertas de sistema")
                Else
                    ' TopNode is the first node visible in the view, so nothing but the log
                    ' happens when that node is selected. With the tree scrolled to the top, that
                    ' node is the server root.
                    If TreeView1.SelectedNode.Equals(TreeView1.TopNode) = False Then
                        If WMIClass.isDirectory("\\" + TreeView1.SelectedNode.FullPath) = False Then
                            MsgBox("Se debe seleccionar una carpeta para poder crear otra dentro de ella")
                            logEntry = logEntry + vbCrLf + "Error: al crear la carpeta, se ha intentado crear la carpeta en un archivo"
                        Else
                            ' The new name is taken from nombre after the dialog closes, so it
                            ' must have reached loadName by then. The dialog result is not
                            ' checked, so closing it still goes on with the current nombre.
                            NombreNuevaCarpeta.ShowDialog()
                            logEntry = logEntry + vbCrLf + "Nombre de nueva carpeta:" + nombre + vbCrLf + "dirección de nueva carpeta:\\" + TreeView1.SelectedNode.FullPath + vbCrLf + "Creando carpeta..."
                            Dim index As Integer
                            Try
                                Cursor = Cursors.WaitCursor
                                WMIClass.createFolderArbol("\\" + TreeView1.SelectedNode.FullPath, nombre)
                                logEntry = logEntry + vbCrLf + "Carpeta creada"
                                logEntry = logEntry + vbCrLf + "Se ha creado una carpeta dentro de los recursos compartidos del servidor"
                                Cursor = Cursors.Default
                            Catch ex As Exception When nombre = ""
                                MsgBox("Error al crear la carpeta, el nombre de la nueva carpeta no puede ser vacío " + ex.Message)
                                logEntry = logEntry + vbCrLf + "Error: al crear la carpeta, el nombre de la nueva carpeta no puede ser vacío " + ex.Message
                            Catch ex As Exception
                                MsgBox("Error al crear la carpeta " + ex.Message)
                                logEntry = logEntry + vbCrLf + "Error: al crear la carpeta " + ex.Message
                            End Try
                            Cursor = Cursors.Default
                            index = TreeView1.SelectedNode.Index
                            ' Runs even after a failed create, collapsing the tree back to share
                            ' level.
                            actualizaArbol()
                            Cursor = Cursors.Default
                        End If
                    End If
                End If
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logEntry, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            ' An unexpected exception is reduced to its message in the log, and the form stays
            ' open, unlike the rename and delete handlers.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
        End Try
    End Sub
    Private Sub TreeView1_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        ' Right-clicking moves the selection to the clicked node so the context menu acts on it.
        ' Setting SelectedNode raises AfterSelect, which loads subfolders, enables the menu items
        ' and updates the path label.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            TreeView1.SelectedNode = e.Node
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking a folder renames it with the same steps as the rename menu item, but this
    ''' path is not limited by the menu enablement set in AfterSelect.
    ''' </summary>
    Private Sub TreeView1_NodeMouseDoubleClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseDoubleClick
        Try
            Dim logEntry As String = "-------Renombrar carpeta en recurso compartido-------"
            If TreeView1.SelectedNode Is Nothing = False Then
                If TreeView1.SelectedNode.Equals(TreeView1.TopNode) = False Then
                    If WMIClass.isDirectory("\\" + TreeView1.SelectedNode.FullPath) = False Then
                        MsgBox("Se debe seleccionar una carpeta para poder renombrarla")
                        logEntry = logEntry + vbCrLf + "Error: no se ha seleccionado una carpeta para renombrarla"
                    Else
                        NombreNuevaCarpeta.ShowDialog()
                        logEntry = logEntry + vbCrLf + "Nombre nuevo para la carpeta:" + nombre + vbCrLf + "dirección de la carpeta:\\" + TreeView1.SelectedNode.FullPath + vbCrLf + "Renombrando carpeta..."
                        Try
                            ' renameFolder gets FullPath without the leading \\ that the other
                            ' WMIClass calls here receive, e.g. SRV1\Datos\Informes.
                            WMIClass.renameFolder(TreeView1.SelectedNode.FullPath, nombre)
                            logEntry = logEntry + vbCrLf + "Nombre de la carpeta cambiado"
                        Catch ex As Exception When nombre = ""
                            MsgBox("Error al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " + ex.Message)
                            logEntry = logEntry + vbCrLf + "Error: al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " + ex.Message
                        Catch ex As Exception
                            MsgBox("Error al renombrar la carpeta " + ex.Message)
                            logEntry = logEntry + vbCrLf + "Error: al renombrar la carpeta " + ex.Message
                        End Try
                        actualizaArbol()
                    End If
                Else
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                    logEntry = logEntry + vbCrLf + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logEntry, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            ' After logging, the End statement that follows stops the whole application.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub
    'When the delete button is pressed, the selected folder is deleted
    Private Sub deleteButton_Click(sender As Object, e As System.EventArgs) Handles deleteButton.Click
        Try
            Dim logEntry As String = "-------Eliminar carpeta en recurso compartido-------"
            If TreeView1.SelectedNode Is Nothing = False Then
                Cursor = Cursors.WaitCursor
                ' Same TopNode test as in AddButton_Click: the first visible node cannot be
                ' deleted.
                If TreeView1.SelectedNode.Equals(TreeView1.TopNode) = False Then
                    If WMIClass.isDirectory("\\" + TreeView1.SelectedNode.FullPath) = False Then
                        Cursor = Cursors.Default
                        MsgBox("Se debe seleccionar una carpeta para poder eliminarla")
                        logEntry = logEntry + vbCrLf + "Error: no se ha seleccionado una carpeta para eliminarla"
                    Else
                        ' s(0) is the server and the last element is the selected folder's name.
                        ' The test asks whether a folder of that name sits directly at the server
                        ' root, as a share does. Example: SRV1\Datos checks \\SRV1\Datos and is
                        ' refused; SRV1\Datos\Informes checks \\SRV1\Informes and goes on unless
                        ' that path exists.
                        Dim s As String() = TreeView1.SelectedNode.FullPath.Split("\")
                        If WMIClass.isDirectory("\\" + s(0) + "\" + s(s.Length() - 1)) Then
                            Cursor = Cursors.Default
                            MsgBox("No se puede eliminar un Recurso Compartido")
                        Else
                            logEntry = logEntry + vbCrLf + "dirección de la carpeta:\\" + TreeView1.SelectedNode.FullPath + vbCrLf + "Eliminando carpeta..."
                            Try
                                WMIClass.deleteFolderArbol("\\" + TreeView1.SelectedNode.FullPath)
                                logEntry = logEntry + vbCrLf + "Carpeta eliminada"
                                Cursor = Cursors.Default
                            Catch ex As Exception
                                Cursor = Cursors.Default
                                MsgBox("Error al eliminar la carpeta " + ex.Message)
                                logEntry = logEntry + vbCrLf + "Error: al eliminar la carpeta " + ex.Message
                            End Try
                            Cursor = Cursors.Default
                            ' Rebuilt after success or failure, so a deleted folder disappears
                            ' only through this full reload.
                            actualizaArbol()
                        End If
                    End If
                Else
                    Cursor = Cursors.Default
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                    logEntry = logEntry + vbCrLf + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If
            Else
                Cursor = Cursors.Default
                MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                logEntry = logEntry + vbCrLf + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logEntry, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            ' As in the rename handlers, the End after logging stops the application.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the double-click rename, reached from the context menu, which AfterSelect
    ''' enables only for paths of three or more segments.
    ''' </summary>
    Private Sub RenombrarCarpetaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenombrarCarpetaToolStripMenuItem.Click
        Try
            Dim logEntry As String = "-------Renombrar carpeta en recurso compartido-------"
            If TreeView1.SelectedNode Is Nothing = False Then
                If TreeView1.SelectedNode.Equals(TreeView1.TopNode) = False Then
                    If WMIClass.isDirectory("\\" + TreeView1.SelectedNode.FullPath) = False Then
                        MsgBox("Se debe seleccionar una carpeta para poder renombrarla")
                        logEntry = logEntry + vbCrLf + "Error: no se ha seleccionado una carpeta para renombrarla"
                    Else
                        NombreNuevaCarpeta.ShowDialog()
                        logEntry = logEntry + vbCrLf + "Nombre nuevo para la carpeta:" + nombre + vbCrLf + "dirección de la carpeta:\\" + TreeView1.SelectedNode.FullPath + vbCrLf + "Renombrando carpeta..."
                        Try
                            WMIClass.renameFolder(TreeView1.SelectedNode.FullPath, nombre)
                            logEntry = logEntry + vbCrLf + "Nombre de la carpeta cambiado"
                        Catch ex As Exception When nombre = ""
                            MsgBox("Error al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " + ex.Message)
                            logEntry = logEntry + vbCrLf + "Error: al renombrar la carpeta, el nombre a asignar a la carpeta no puede ser vacío " + ex.Message
                        Catch ex As Exception
                            MsgBox("Error al renombrar la carpeta " + ex.Message)
                            logEntry = logEntry + vbCrLf + "Error: al renombrar la carpeta " + ex.Message
                        End Try
                        actualizaArbol()
                    End If
                Else
                    MsgBox("Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor")
                    logEntry = logEntry + vbCrLf + "No se ha seleccionado una carpeta dentro de los recursos compartidos del servidor"
                End If
            End If
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logEntry, False, MessageBoxIcon.Asterisk)
        Catch ex As Exception
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same share-root test as delete, but here it only warns and does not stop.
    ''' editableFolder alone decides whether the dialog opens, and LoadCarpeta must run before
    ''' ShowDialog so the dialog works on the selected path.
    ''' </summary>
    Private Sub SeguridadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SeguridadToolStripMenuItem.Click
        Dim s As String() = TreeView1.SelectedNode.FullPath.Split("\")
        If WMIClass.isDirectory("\\" + s(0) + "\" + s(s.Length() - 1)) Then
            MsgBox("Al establecer permisos de forma remota en la carpeta raíz de un recurso compartido quitará todos los permisos heredados de dicha carpeta raíz y de todas sus subcarpetas. Para establecer permisos sin quitar los permisos heredados, cambie los permisos en las carpetas secundarias.")
        End If
        If WMIClass.editableFolder("\\" + TreeView1.SelectedNode.FullPath) Then
            Cursor = Cursors.WaitCursor
            SeguridadCarpeta.LoadCarpeta("\\" + TreeView1.SelectedNode.FullPath)
            SeguridadCarpeta.ShowDialog()
            Cursor = Cursors.Default
        Else
            MsgBox("Para esa carpeta no se pueden cambiar los permisos")
        End If
    End Sub

    Private Sub CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem.Click
        ' Clipboard.SetText rejects an empty string. Label2 is emptied on closing, and this item
        ' is enabled only after AfterSelect has filled the label with a path.
        Clipboard.SetText(Label2.Text)
    End Sub
End Class
