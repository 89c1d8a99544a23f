' A wizard form that runs one Exchange mail task on a single directory object, either a user or a
' group. LoadUser must be called before the form loads, because the Load handler reads Usuario and
' tipo to decide which tasks to list. NextButton_Click moves through the steps by checking which
' panel is visible, calls the matching MailClass operation, and then shows EndPanel. The Cargar
' helpers and the two server combo handlers fill the lists each panel needs. Every step adds a
' line to salida, and the Finalizar click writes that text to the Log folder under the application
' directory and closes the form.
Imports System.Windows.Forms.ListView

Public Class TareasExch
    ''' <summary>
    ''' Name of the object being worked on; it is passed to every UserClass, groupClass and
    ''' MailClass call in this form. Only LoadUser sets it.
    ''' </summary>
    Dim Usuario As String
    ''' <summary>
    ''' Only compared with "GROUP"; any other value, including Nothing, makes the object be treated
    ''' as a user.
    ''' </summary>
    Dim tipo As String
    ''' <summary>
    ''' Holds each task item while the Load handler builds it; nothing outside the Load handler
    ''' reads it.
    ''' </summary>
    Private TempNode As ListViewItem
    ''' <summary>
    ''' Set by any failed mail step. While it is True, Finalizar on the end panel writes the log
    ''' with error severity before closing the form.
    ''' </summary>
    Dim HayError As Boolean = False
    ''' <summary>
    ''' Log text built up across the steps, one line per event. The Load handler resets it, and it
    ''' is written once, when Finalizar is clicked.
    ''' </summary>
    Dim salida As String
    ''' <summary>
    ''' Has to run before the form is shown, since TareasExch_Load uses both values right away to
    ''' build the task list.
    ''' </summary>
    Friend Sub LoadUser(User As String, tipe As String)
        Usuario = User
        tipo = tipe
    End Sub

    ''' <summary>
    ''' Resets the log and error flag, shows only GeneralPanel, and fills TareasListView with the
    ''' tasks that fit the object's current mail state.
    ''' </summary>
    Private Sub TareasExch_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        salida = "-----------Tareas Exchange------------"
        HayError = False
        salida = salida & vbNewLine & "Sobre el objeto: " & Usuario & " del tipo: " & tipo
        GeneralPanel.Visible = True
        GeneralPanel.Dock = DockStyle.Fill
        NuevoBuzónPanel.Visible = False
        MoverPanel.Visible = False
        DeletePanel.Visible = False
        EndPanel.Visible = False
        MovingPanel.Visible = False
        NextButton.Text = "Siguiente>"
        CancelButton.Enabled = True
        DeleteGroupMailPanel.Visible = False
        MailPanel.Visible = False
        BackButton.Enabled = False
        TareasListView.ShowItemToolTips = True
        TareasListView.View = View.Details
        TareasListView.Columns.Clear()
        TareasListView.Columns.Add("Tarea", 300)
        Label1.Text = "Selecciona una de las tareas para ver su descripción"
        Dim homeMDB As String
        ' For groups homeMDB stays Nothing, and in VB a Nothing string compares equal to "", so
        ' groups always take the first branch below.
        If Not tipo = "GROUP" Then
            homeMDB = UserClass.GetUserProperty(Usuario, "homeMDB")
        End If
        

        ' A user with a homeMDB gets exactly two items, "Mover Buzón" at index 0 and "Eliminar
        ' Buzón" at index 1; every other case gets one item. TareasListView_SelectedIndexChanged
        ' depends on this order and count.
        If homeMDB = "" Then
            If Not tipo = "GROUP" Then
                TareasListView.Items.Clear()
                Dim tarea As String
                tarea = "Crear Buzón"
                TempNode = New ListViewItem(tarea)
                TareasListView.Items().Add(TempNode)
            Else
                Dim legacy As String
                ' An empty legacyExchangeDN means the group has no mail yet, so only "Establecer
                ' correo" is offered; otherwise only "Eliminar correo" is offered.
                legacy = groupClass.GetGroupProperty(Usuario, "legacyExchangeDN")
                If legacy = "" Then
                    TareasListView.Items.Clear()
                    Dim tarea As String
                    tarea = "Establecer correo"
                    TempNode = New ListViewItem(tarea)
                    TareasListView.Items().Add(TempNode)
                Else
                    TareasListView.Items.Clear()
                    Dim tarea As String
                    tarea = "Eliminar correo"
                    TempNode = New ListViewItem(tarea)
                    TareasListView.Items().Add(TempNode)
                End If

            End If
            
        Else
            TareasListView.Items.Clear()
            Dim tarea As String
            tarea = "Mover Buzón"
            TempNode = New ListViewItem(tarea)
            TareasListView.Items().Add(TempNode)
            tarea = "Eliminar Buzón"
            TempNode = New ListViewItem(tarea)
            TareasListView.Items().Add(TempNode)
        End If

    End Sub

    ''' <summary>
    ''' Panel visibility acts as the wizard's state: the branches are tested in order and only one
    ''' panel is expected to be visible. The outer Try logs any exception the inner blocks do not
    ''' catch and puts the buttons back in a usable state.
    ''' </summary>
    Private Sub NextButton_Click(sender As System.Object, e As System.EventArgs) Handles NextButton.Click
        Try

            If GeneralPanel.Visible Then
                If TareasListView.SelectedItems.Count = 0 Then
                    MsgBox("No se ha seleccionado ninguna Tarea")
                    Exit Sub
                End If
                ' The chosen action is logged before the dispatch below. The task texts compared
                ' here must match exactly the strings added in TareasExch_Load.
                salida = salida & vbNewLine & "Acción a realizar: " & TareasListView.SelectedItems.Item(0).Text

                If TareasListView.SelectedItems.Item(0).Text = "Crear Buzón" Then
                    GeneralPanel.Visible = False
                    CargarNuevoBuzonPanel()
                    NuevoBuzónPanel.Visible = True
                    NuevoBuzónPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True

                ElseIf TareasListView.SelectedItems.Item(0).Text = "Mover Buzón" Then
                    GeneralPanel.Visible = False
                    NuevoBuzónPanel.Visible = False
                    CargarMoverPanel()
                    ' CargarMoverPanel shows GeneralPanel again when no target server is left. In
                    ' that case the handler stops here so that MoverPanel is not shown over it.
                    If GeneralPanel.Visible Then Exit Sub
                    MoverPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = True
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True
                ElseIf TareasListView.SelectedItems.Item(0).Text = "Eliminar Buzón" Then
                    ' No data is loaded for deletion. DeletePanel only asks for confirmation, and
                    ' the next Next click runs DeleteMailbox.
                    GeneralPanel.Visible = False
                    NuevoBuzónPanel.Visible = False
                    DeletePanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = True
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True
                ElseIf TareasListView.SelectedItems.Item(0).Text = "Establecer correo" Then
                    GeneralPanel.Visible = False
                    CargarMailPanel()
                    MailPanel.Visible = True
                    MailPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True
                ElseIf TareasListView.SelectedItems.Item(0).Text = "Eliminar correo" Then
                    GeneralPanel.Visible = False
                    NuevoBuzónPanel.Visible = False
                    DeleteGroupMailPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeleteGroupMailPanel.Visible = True
                    EndPanel.Visible = False
                    MovingPanel.Visible = False
                    BackButton.Enabled = True
                Else
                    MsgBox("No se ha seleccionado ninguna Tarea")
                End If
            ElseIf NuevoBuzónPanel.Visible Then
                ' Or evaluates both tests, and an empty selection in either combo stops the step
                ' before any call is made.
                If MailboxStoreComboBox.SelectedItem Is Nothing Or ServerComboBox.SelectedItem Is Nothing Then
                    MsgBox("Se han de seleccionar el MailboxStore y Servidor para crear el buzón")
                    Exit Sub
                End If
                Dim datos As String()
                ' Store entries are expected in "a/b/..." form, and datos(1) is the second
                ' segment.
                datos = MailboxStoreComboBox.SelectedItem.ToString.Split("/")
                Me.Cursor = Cursors.WaitCursor

                Try
                    MailClass.User_MailEnable(Usuario, datos(1), ServerComboBox.SelectedItem.ToString)
                Catch ex As Exception

                    MsgBox("Error Creando buzón de usuario " & ex.Message)
                    salida = salida & vbNewLine & "Error Creando buzón de usuario " & ex.Message
                    HayError = True
                End Try
                salida = salida & vbNewLine & "Creado buzón de usuario"
                ' When the alias box is empty, mailNickName is cleared instead of set. Exceptions
                ' from ClearUserProperty are not caught here, so they go to the outer Catch.
                If Not AliasTextBox.Text = "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception
                        HayError = True
                        MsgBox("Error al asignar el nick del mail " & ex.Message)
                    End Try
                Else
                    UserClass.ClearUserProperty(Usuario, "mailNickName")
                End If

                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                ' On the end panel Cancel is disabled, so Finalizar is the only button that closes
                ' the form, and Finalizar also writes the log.
                NextButton.Text = "Finalizar"
                CancelButton.Enabled = False

            ElseIf MoverPanel.Visible Then
                If (MailboxMComboBox.SelectedItem = "" Or ServerMComboBox.SelectedItem = "") Then
                    MsgBox("Se han de seleccionar el MailboxStore y Servidor al que mover el buzón")
                    Exit Sub
                End If
                ' All three buttons are disabled while MoveMailbox blocks, so a second click
                ' cannot start another move. Only Next is turned back on afterwards.
                BackButton.Enabled = False
                CancelButton.Enabled = False
                NextButton.Enabled = False
                Dim datos As String()
                ' Same "a/b/..." store format as in the create step; datos(1) is the second
                ' segment.
                datos = MailboxMComboBox.SelectedItem.ToString.Split("/")
                Me.Cursor = Cursors.WaitCursor
                Try
                    MailClass.MoveMailbox(Usuario, datos(1), ServerMComboBox.SelectedItem.ToString)
                Catch ex As Exception
                    MsgBox("Error Moviendo el buzón del usuario " & ex.Message)
                    salida = salida & vbNewLine & "Error Moviendo el buzón del usuario " & ex.Message
                    HayError = True
                End Try
                salida = salida & vbNewLine & "Buzón Movido"

                Me.Cursor = Cursors.Default
                NextButton.Enabled = True
                GeneralPanel.Visible = False
                ' After a move, MovingPanel is an extra step between the move and the end. One
                ' more Next reaches EndPanel, and Back and Cancel stay disabled meanwhile.
                MovingPanel.Visible = True
                NuevoBuzónPanel.Visible = False
                MovingPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = False

            ElseIf DeletePanel.Visible Then
                ' Deletion needs only the object name; the confirmation was the earlier
                ' DeletePanel step.
                Me.Cursor = Cursors.WaitCursor
                Try
                    MailClass.DeleteMailbox(Usuario)
                Catch ex As Exception
                    MsgBox("Error eliminando el buzón del usuario " & ex.Message)
                    salida = salida & vbNewLine & "Error eliminando buzón de usuario " & ex.Message
                    HayError = True
                End Try

                salida = salida & vbNewLine & "Buzón eliminado"

                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                BackButton.Enabled = False
                CancelButton.Enabled = False
            ElseIf MovingPanel.Visible Then
                ' No operation runs here; this branch only moves from the move-result panel to
                ' EndPanel.
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                BackButton.Enabled = False
                CancelButton.Enabled = False
            ElseIf MailPanel.Visible Then
                ' ComprobarPanelCorreo checks that both the alias and the administrative group
                ' text are filled before Group_MailEnable is called.
                If ComprobarPanelCorreo() Then
                    Me.Cursor = Cursors.WaitCursor

                    Try
                        ' Passes the chosen administrative group and the alias typed in
                        ' AliasSinBuzonTextBox.
                        MailClass.Group_MailEnable(Usuario, AdminGroupComboBox.SelectedItem.ToString, AliasSinBuzonTextBox.Text)

                    Catch ex As Exception
                        MsgBox("Error estableciendo el mail del grupo " & ex.Message)
                        salida = salida & vbNewLine & "Error estableciendo el mail del grupo " & ex.Message
                        HayError = True
                    End Try
                    salida = salida & vbNewLine & "Establecido mail del grupo"
                    Me.Cursor = Cursors.Default
                    GeneralPanel.Visible = False
                    NuevoBuzónPanel.Visible = False
                    MailPanel.Visible = False
                    EndPanel.Dock = DockStyle.Fill
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = True
                    MovingPanel.Visible = False
                    NextButton.Text = "Finalizar"
                    BackButton.Enabled = False
                    CancelButton.Enabled = False
                Else
                    MsgBox("Para crear el correo para el grupo se necesita el Alias y el Grupo Administrativo")
                End If


            ElseIf DeleteGroupMailPanel.Visible Then
                Me.Cursor = Cursors.WaitCursor

                Try
                    ' Removing group mail needs only the group name; DeleteGroupMailPanel adds no
                    ' input of its own.
                    MailClass.Group_MailDisable(Usuario)

                Catch ex As Exception
                    MsgBox("Error eliminando el mail del grupo " & ex.Message)
                    salida = salida & vbNewLine & "Error eliminando el mail del grupo " & ex.Message
                    HayError = True
                End Try
                salida = salida & vbNewLine & "Eliminado mail del grupo"
                Me.Cursor = Cursors.Default
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                DeleteGroupMailPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False
                NextButton.Text = "Finalizar"
                BackButton.Enabled = False
                CancelButton.Enabled = False


            ElseIf EndPanel.Visible Then
                ' The log is written and the form closed; if a step set HayError it is logged as
                ' an error.
                Log(My.Application.Info.DirectoryPath & "\Log", salida, False, If(HayError, MessageBoxIcon.Error, MessageBoxIcon.Information))
                Me.Close()
            End If
        Catch ex As Exception

            ' The outer Catch logs the message with error severity, restores the cursor and
            ' re-enables Next and Cancel. Back is enabled only on intermediate panels, so on
            ' GeneralPanel or EndPanel it stays off.
            Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
            NextButton.Enabled = True
            CancelButton.Enabled = True
            ' With Boolean operands And acts as a logical AND. For example, on MoverPanel both Not
            ' terms are True, so Back is enabled.
            BackButton.Enabled = Not GeneralPanel.Visible And Not EndPanel.Visible
            MsgBox("Error " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Fills only the server list. The store list depends on the chosen server, so
    ''' ServerComboBox_SelectedIndexChanged fills it later.
    ''' </summary>
    Private Sub CargarNuevoBuzonPanel()
        Cursor = Cursors.WaitCursor
        Dim ServerList As New List(Of String)
        ServerList = CargarServidoresExch()

        ' Cleared first so that going Back and choosing the task again does not add the servers
        ' twice.
        ServerComboBox.Items.Clear()
        For Each Server In ServerList
            ServerComboBox.Items.Add(Server)
        Next
        Cursor = Cursors.Default
    End Sub

    Private Sub ServerComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        ' Returns when no server is selected, for example after the list has been cleared.
        If ServerComboBox.SelectedItem Is Nothing Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim MailboxList As New List(Of String)
        MailboxList = CargarMailBoxes(ServerComboBox.SelectedItem.ToString)

        ' The store list is replaced every time the server changes, so stores from a server chosen
        ' earlier never stay in the list.
        MailboxStoreComboBox.Items.Clear()
        For Each Mailbox In MailboxList
            MailboxStoreComboBox.Items.Add(Mailbox)
        Next
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Shows the mailbox's current server/group/store and fills ServerMComboBox with the servers it
    ''' could move to. That list is limited to the administrative group read from legacyExchangeDN.
    ''' </summary>
    Private Sub CargarMoverPanel()
        Cursor = Cursors.WaitCursor
        Dim homeMDB As String
        Dim LegacyExchangeDN As String
        homeMDB = UserClass.GetUserProperty(Usuario, "homeMDB")
        LegacyExchangeDN = UserClass.GetUserProperty(Usuario, "legacyExchangeDN")

        Dim homebd_values As String()
        Dim almacenActual As String
        Dim grupoAlmacenamiento As String
        Dim serverActual As String
        ' With an empty homeMDB nothing is loaded, and MoverPanel opens with empty lists.
        If Not homeMDB = "" Then
            ' homeMDB is a distinguished name. The first RDN is the store, the second is the storage
            ' group, and the server is the RDN just before "CN=Servers". For example,
            ' "CN=Store1,CN=SG1,CN=InformationStore,CN=SRV01,CN=Servers,..." shows as
            ' "SRV01/SG1/Store1". If there is no "CN=Servers" part, serverActual stays Nothing.
            homebd_values = homeMDB.Split(",")
            almacenActual = homebd_values(0).Replace("CN=", "")
            grupoAlmacenamiento = homebd_values(1).Replace("CN=", "")
            ' Scanning starts after the store and storage-group RDNs. If "CN=Servers" appears more
            ' than once, the last match wins.
            For i = 2 To homebd_values.Length - 1
                If homebd_values(i) = "CN=Servers" Then
                    serverActual = homebd_values(i - 1).Replace("CN=", "")
                End If
            Next
            ActualMailboxTextBox.Text = serverActual & "/" & grupoAlmacenamiento & "/" & almacenActual
            Dim ServerList As New List(Of String)
            Dim data As String()
            Dim grupoAdministrativo As String
            ' Split("/") gives the text before the first slash in data(0). data(2), the
            ' administrative group with "ou=" removed, is what selects the servers listed.
            data = LegacyExchangeDN.Split("/")
            grupoAdministrativo = data(2).Replace("ou=", "")
            ServerList = CargarServidoresExchMove(grupoAdministrativo)

            ServerMComboBox.Items.Clear()
            ' A server whose name contains the current server name is kept only if it has more
            ' than one store, because a move within it needs a second store. For example, the
            ' current server SRV01 with one store is dropped, while SRV02 is kept whatever its
            ' count.
            For i = 0 To ServerList.Count - 1
                If Not ServerList(i).Contains(serverActual) Then
                    ServerMComboBox.Items.Add((ServerList(i)))
                ElseIf NumeroMailBoxes(ServerList(i)) > 1 Then
                    ServerMComboBox.Items.Add((ServerList(i)))
                End If
            Next

            ' With no target left, the user is sent back to the task list. NextButton_Click checks
            ' GeneralPanel.Visible right after this call and stops there.
            If ServerMComboBox.Items.Count <= 0 Then
                MsgBox("No se puede mover el buzón porque solo hay un Almacén de buzones")
                GeneralPanel.Visible = True
                GeneralPanel.Dock = DockStyle.Fill
                NuevoBuzónPanel.Visible = False
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = False
                BackButton.Enabled = False
            End If

        End If
       
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Lists the stores on the chosen target server, leaving out any store whose text contains the
    ''' current store name. That name is the first RDN of homeMDB, read again here.
    ''' </summary>
    Private Sub ServerMComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ServerMComboBox.SelectedIndexChanged
        If ServerMComboBox.SelectedItem Is Nothing Then Exit Sub
        Cursor = Cursors.WaitCursor
        Dim MailboxList As New List(Of String)
        MailboxList = CargarMailBoxes(ServerMComboBox.SelectedItem.ToString)
        Dim homeMDB As String
        Dim homebd_values As String()
        Dim DN As String
        homeMDB = UserClass.GetUserProperty(Usuario, "homeMDB")
        homebd_values = homeMDB.Split(",")
        DN = homebd_values(0).Replace("CN=", "")

        MailboxMComboBox.Items.Clear()

        For i = 0 To MailboxList.Count - 1
            If Not MailboxList(i).Contains(DN) Then
                MailboxMComboBox.Items.Add((MailboxList(i)))

            End If
        Next

        ' If the only store on that server is the current one, the form goes back to the task list
        ' instead of letting the user pick a store.
        If MailboxMComboBox.Items.Count <= 0 Then
            MsgBox("No se puede mover el buzón porque solo hay un Almacén de buzones")
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        End If

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closes without writing the log, so nothing in salida is saved.
    ''' </summary>
    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each branch returns from a first-level panel to the task list and disables Back. MovingPanel
    ''' and EndPanel have no branch here. The "Acción a realizar" line already added to salida
    ''' stays, so a later log can list more than one action.
    ''' </summary>
    Private Sub BackButton_Click(sender As System.Object, e As System.EventArgs) Handles BackButton.Click
        If NuevoBuzónPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        ElseIf MoverPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        ElseIf DeletePanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        ElseIf MailPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
            MailPanel.Visible = False
        ElseIf DeleteGroupMailPanel.Visible Then
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
            DeleteGroupMailPanel.Visible = False
        End If
    End Sub

    Private Sub TareasListView_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles TareasListView.SelectedIndexChanged
        Dim item As ListView.SelectedListViewItemCollection = TareasListView.SelectedItems

        ' More than one item only happens in the user-with-mailbox case, where "Mover Buzón" is at
        ' index 0 and "Eliminar Buzón" at index 1. The one-item case covers creating a mailbox and
        ' setting or removing group mail.
        If TareasListView.Items.Count > 1 Then
            If TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Mover Buzón" Then
                Label1.Text = "Mover el buzón seleccionado a otro almacén"
            ElseIf TareasListView.Items(1).Selected And TareasListView.Items(1).SubItems(0).Text = "Eliminar Buzón" Then
                Label1.Text = "Eliminar el buzón del usuario seleccionado"
            Else
                Label1.Text = "Selecciona una de las tareas para ver su descripción"
            End If
        Else
            If TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Crear Buzón" Then
                Label1.Text = "Crear un buzón para el usuario seleccionado"
            ElseIf TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Establecer correo" Then
                Label1.Text = "Crear una dirección de correo para el grupo"
            ElseIf TareasListView.Items(0).Selected And TareasListView.Items(0).SubItems(0).Text = "Eliminar correo" Then
                Label1.Text = "Elimina la dirección de correo de el grupo"
            Else
                Label1.Text = "Selecciona una de las tareas para ver su descripción"


            End If
        End If

    End Sub

    ''' <summary>
    ''' The administrative group list is cleared and loaded again on every visit to MailPanel.
    ''' </summary>
    Private Sub CargarMailPanel()
        Cursor = Cursors.WaitCursor
        LimpiarComboBox()
        CargarGruposAdministrativos()
        Cursor = Cursors.Default
    End Sub

    Private Sub LimpiarComboBox()
        AdminGroupComboBox.Items.Clear()
        ' Text is cleared as well as Items, so ComprobarPanelCorreo, which checks Text, sees an
        ' empty value until a group is chosen again.
        AdminGroupComboBox.Text = ""
    End Sub

    Private Sub CargarGruposAdministrativos()
        Dim GroupsList As New List(Of String)
        GroupsList = CargarGruposAdmin()
        For i = 0 To (GroupsList.Count - 1)
            AdminGroupComboBox.Items.Add(GroupsList(i))
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when both the alias and the administrative group text are non-empty;
    ''' otherwise it shows its own message first and returns False.
    ''' </summary>
    Private Function ComprobarPanelCorreo() As Boolean
        If Not AliasSinBuzonTextBox.Text = "" And Not AdminGroupComboBox.Text = "" Then
            Return True
        Else
            MsgBox("Es necesario rellenar todos los campos")
            Return False
        End If

    End Function
End Class
