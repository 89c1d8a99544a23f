Imports System.Windows.Forms.ListView
Imports System.DirectoryServices
Imports System.Management

''' <summary>
''' Wizard form. Only one panel of PartePanel is meant to be visible at a time, and NextButton_Click
''' picks its action by testing which panel is visible, in a fixed order. Any step that shows a
''' panel must hide the others, or the earlier test in that chain wins.
''' </summary>
Public Class TareasExchange
    Dim Usuario As String
    Dim tipo As String

    Dim TempNode As ListViewItem
    Dim HayError As Boolean = False

    ''' <summary>
    ''' Must be called before the form is shown, since the Load handler reads both values. Only the
    ''' exact, case-sensitive value "GROUP" selects the group tasks; any other value is treated as a
    ''' user.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String, ByVal tipe As String)
        Usuario = User
        tipo = tipe

    End Sub


    Private Sub TareasExchange_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        MsgBox("2")


        'Por Defecto muestro el Panel General

        GeneralPanel.Visible = True
        ' Panels are laid out small in the designer. Every step that shows a panel also docks it
        ' to fill PartePanel.
        GeneralPanel.Dock = DockStyle.Fill
        'Ocultamos el resto de Paneles
        NuevoBuzónPanel.Visible = False
        MoverPanel.Visible = False
        DeletePanel.Visible = False
        EndPanel.Visible = False
        MovingPanel.Visible = False


        'Botones Ajuste
        NextButton.Text = "Siguiente>"
        CancelButton.Enabled = True
        DeleteGroupMailPanel.Visible = False
        MailPanel.Visible = False

        'Deshabilitamos hasta que se elija la tarea
        BackButton.Enabled = False

        'En este punto tendremos que mirar la Tarea que se debe mostrar en el primer panel

        TareasListView.ShowItemToolTips = True
        TareasListView.View = View.Details
        TareasListView.Columns.Clear()
        TareasListView.Columns.Add("Tarea", 300)
        Label1.Text = "Selecciona una de las tareas para ver su descripción"
        Dim HomeMDB As String

        'Si la tarea es sobre un grupo no buscaré el homeMDB
        If Not tipo = "GROUP" Then
            'Obtengo la propiedad home MDB. Si tiene algún valor es que el usuario tiene buzón
            HomeMDB = UserClass.GetUserProperty(Usuario, "homeMDB")
        End If


        ' For a group HomeMDB is never assigned and stays Nothing, which VB compares equal to "",
        ' so groups always take this branch.
        If HomeMDB = "" Then


            'Si no ha sido el caso anterior y el usuario no tiene buzón comprobamos si la tarea es sobre un grupo
            'En tal caso se le activará el correo si no tiene valor o se le desactivará si esta seleccionada la tarea "Quitar correo"
            If Not tipo = "GROUP" Then

                'Borro los elementos del listview cada vez que mando a llamar a este procedimiento
                TareasListView.Items.Clear()

                'Crear buzón es la opción a mostrar para los usuarios que no lo tienen
                'Para el grupo creamos la tarea quitar correo sólo si tiene el valor legacyExchangeDN
                Dim Crear As String = "Crear Buzón"
                TempNode = New ListViewItem(Crear)

                TareasListView.Items.Add(TempNode)
            Else

                ' An empty legacyExchangeDN means the group has no mail address yet, so only
                ' "Establecer correo" is offered; otherwise only "Eliminar correo" is offered.
                Dim legacy As String = groupClass.GetGroupProperty(Usuario, "legacyExchangeDN")

                If legacy = "" Then
                    'Borro los elementos del listview cada vez que mando a llamar a este procedimiento
                    TareasListView.Items.Clear()
                    Dim Set_Mail As String = "Establecer correo"
                    TempNode = New ListViewItem(Set_Mail)

                    TareasListView.Items.Add(TempNode)
                Else
                    'Borro los elementos del listview cada vez que mando a llamar a este procedimiento
                    TareasListView.Items.Clear()
                    Dim Delete_Mail As String = "Eliminar correo"
                    TempNode = New ListViewItem(Delete_Mail)

                    TareasListView.Items.Add(TempNode)


                End If


            End If

        Else

            'Borro los elementos del listview cada vez que mando a llamar a este procedimiento
            TareasListView.Items.Clear()


            ' A user with a mailbox gets exactly two tasks in this order. The description handler
            ' relies on "Mover Buzón" being at index 0 and "Eliminar Buzón" at index 1.
            Dim mover As String = "Mover Buzón"
            TempNode = New ListViewItem(mover)

            TareasListView.Items.Add(TempNode)

            Dim delete As String = "Eliminar Buzón"
            TempNode = New ListViewItem(delete)

            TareasListView.Items.Add(TempNode)


        End If

    End Sub

    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click

        'Si esta visible el Panel General se mostrará la siguiente ventana para esa tarea

        If GeneralPanel.Visible Then

            If TareasListView.SelectedItems.Count = 0 Then
                MsgBox("No se ha seleccionado ninguna Tarea")
            Else
                Dim Crear As String = "Crear Buzón"
                Dim mover As String = "Mover Buzón"
                Dim delete As String = "Eliminar Buzón"
                Dim set_mail As String = "Establecer correo"
                Dim delete_mail As String = "Eliminar correo"

                ' These strings must match the item texts added in the Load handler character for
                ' character, or the selection falls through to Case Else.
                Select Case TareasListView.SelectedItems(0).Text

                    Case Crear

                        GeneralPanel.Visible = False
                        'Muestro el Panel Nuevo Buzón
                        NuevoBuzónPanel.Visible = True
                        NuevoBuzónPanel.Dock = DockStyle.Fill
                        'Ocultamos el resto de Paneles
                        MoverPanel.Visible = False
                        DeletePanel.Visible = False
                        EndPanel.Visible = False
                        MovingPanel.Visible = False

                        'Habilitamos el botón atrás
                        BackButton.Enabled = True

                    Case mover
                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = False
                        MoverPanel.Dock = DockStyle.Fill
                        'Muesto el Panel Mover Buzón
                        MoverPanel.Visible = True
                        DeletePanel.Visible = False
                        EndPanel.Visible = False
                        MovingPanel.Visible = False

                        'Habilitamos el botón atrás
                        BackButton.Enabled = True
                    Case delete

                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = False
                        DeletePanel.Dock = DockStyle.Fill
                        'Muesto el Panel Eliminar Buzón
                        MoverPanel.Visible = False
                        DeletePanel.Visible = True
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        'Habilitamos el botón atrás
                        BackButton.Enabled = True

                    Case set_mail
                        'Muesto el Panel Establecer correo
                        GeneralPanel.Visible = False
                        MailPanel.Visible = True
                        MailPanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = False
                        DeletePanel.Visible = False
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        'Habilitamos el botón atrás
                        BackButton.Enabled = True

                    Case delete_mail
                        GeneralPanel.Visible = False
                        NuevoBuzónPanel.Visible = False
                        DeleteGroupMailPanel.Dock = DockStyle.Fill
                        'Muesto el Panel Eliminar correo
                        MoverPanel.Visible = False
                        DeleteGroupMailPanel.Visible = True
                        EndPanel.Visible = False
                        MovingPanel.Visible = False
                        'Habilitamos el botón atrás
                        BackButton.Enabled = True


                    Case Else
                        'Si no se la escogido ninguna tarea muestro mensaje de alerta
                        MsgBox("No se ha seleccionado ninguna Tarea")
                End Select
            End If


        Else

            'Si estan visibles los paneles iniciales es que alguna tarea se esta ejecutando
            If NuevoBuzónPanel.Visible Then

                'Se ejecuta aquí el código de creación del buzón
                'Obtenemos el Alias del nuevo Buzón del Textbox y el servidor y mailboxstore del combo

                If MailboxStoreComboBox.SelectedItem Is Nothing Or ServerComboBox.SelectedItem Is Nothing Then
                    MsgBox("Se han de seleccionar el MailboxStore y Servidor para crear el buzón")
                    Exit Sub
                End If

                Dim MDBStore() As String
                ' A store must be selected and its text must contain "/". Element 1 of the split
                ' is the store name passed on, so for "A/B/C" it is "B".
                MDBStore = MailboxStoreComboBox.SelectedItem.ToString.Split("/")

                'Para mover el cursor
                Me.Cursor = Cursors.WaitCursor

                'Creamos el mailbox a partir del alias
                MailClass.User_MailEnable(Usuario, MDBStore(1), ServerComboBox.SelectedItem.ToString)

                'Ahora le establecemos el Alias
                If Not AliasTextBox.Text = "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception
                        ' HayError later stops the Finish click on EndPanel from closing the form;
                        ' the wizard still moves on to EndPanel.
                        HayError = True
                        MsgBox("Error al asignar el nick del mail " + ex.Message)
                    End Try
                Else
                    ' An empty alias clears mailNickName rather than writing an empty value.
                    UserClass.ClearUserProperty(Usuario, "mailNickName")
                End If

                'Cierro el cursor
                Me.Cursor = Cursors.Default


                'Ocultamos el resto de Paneles
                GeneralPanel.Visible = False
                NuevoBuzónPanel.Visible = False
                EndPanel.Dock = DockStyle.Fill
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = True
                MovingPanel.Visible = False

                ' From EndPanel only NextButton is active, and its next click ends the wizard.
                NextButton.Text = "Finalizar"
                CancelButton.Enabled = False


            Else
                If MoverPanel.Visible Then

                    ' With nothing selected SelectedItem is Nothing, which compares equal to ""
                    ' here, so this catches an empty selection in either combo.
                    If MailboxMComboBox.SelectedItem = "" Or ServerMComboBox.SelectedItem = "" Then
                        MsgBox("Se han de seleccionar el MailboxStore y Servidor al que mover el buzón")
                    Else

                        ' All buttons stay disabled while the move runs, so a second click cannot
                        ' start another move. Only NextButton is enabled again afterwards.
                        BackButton.Enabled = False
                        CancelButton.Enabled = False
                        NextButton.Enabled = False

                        'Obtenemos el mailboxStore del combo
                        Dim MDBStore() As String
                        MDBStore = MailboxMComboBox.SelectedItem.ToString.Split("/")

                        'Mostramos el cursor
                        Me.Cursor = Cursors.WaitCursor

                        'Movemos el mailbox pasándole también el mailboxstore
                        MailClass.MoveMailbox(Usuario, MDBStore(1), ServerMComboBox.SelectedItem.ToString)

                        'Restauramos el cursor
                        Me.Cursor = Cursors.Default

                        NextButton.Enabled = True


                        'Ocultamos el resto de Paneles
                        GeneralPanel.Visible = False
                        ' A move passes through MovingPanel first. The next click on NextButton
                        ' reaches EndPanel through the MovingPanel branch below.
                        MovingPanel.Visible = True
                        NuevoBuzónPanel.Visible = False
                        MovingPanel.Dock = DockStyle.Fill
                        MoverPanel.Visible = False
                        DeletePanel.Visible = False
                        EndPanel.Visible = False

                    End If

                Else

                    ' No further confirmation is asked. Reaching this panel and pressing
                    ' NextButton deletes the mailbox.
                    If DeletePanel.Visible Then
                        'Llamamos a la función que elimina el buzón
                        'EXCHANGE HARC CODED
                        'Mostramos el cursor
                        Me.Cursor = Cursors.WaitCursor
                        'Eliminamos el mailbox
                        MailClass.DeleteMailbox(Usuario)
                        Me.Cursor = Cursors.Default
                        'Ocultamos el resto de Paneles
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
                    Else

                        'Paneles con parámetros
                        If MovingPanel.Visible Then

                            'Ocultamos el resto de Paneles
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

                        Else

                            ' Group mail is enabled only after ComprobarPanelCorreo passes. That
                            ' check requires non-empty group text, which in a DropDownList combo
                            ' means an item is selected, so SelectedItem is set for the call.
                            If MailPanel.Visible Then
                                'La tarea a realizar es Mail Enable del grupo
                                If ComprobarPanelCorreo() Then

                                    'Poner el correo
                                    'Mostramos el cursor
                                    Me.Cursor = Cursors.WaitCursor
                                    'GROUP HARD CODED
                                    MailClass.Group_MailEnable(Usuario, AdminGroupComboBox.SelectedItem.ToString(), AliasSinBuzonTextBox.Text)
                                    'Restauramos cursor
                                    Me.Cursor = Cursors.Default

                                    'Estableceremos los controles
                                    'Ocultamos el resto de Paneles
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


                            Else
                                If DeleteGroupMailPanel.Visible Then

                                    'Llamamos a la función que desactiva el mail del grupo seleccionado
                                    'Mostramos el cursor
                                    Me.Cursor = Cursors.WaitCursor
                                    'Quitamos el correo del grupo
                                    MailClass.Group_MailDisable(Usuario)
                                    'Restauramos cursor
                                    Me.Cursor = Cursors.Default

                                    'Ocultamos el resto de Paneles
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


                                Else

                                    ' HayError is only set when writing the alias fails and is
                                    ' never reset. After such a failure this click leaves the form
                                    ' open.
                                    If EndPanel.Visible Then
                                        'Si llegamos al final cerramos el formulario
                                        If Not HayError Then
                                            Me.Close()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub




    ''' <summary>
    ''' VisibleChanged fires on hide as well as on show, hence the check. The server list is
    ''' reloaded every time the panel is shown.
    ''' </summary>
    Private Sub NuevoBuzónPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NuevoBuzónPanel.VisibleChanged

        'Cuando se muestre el panel cargaremos los datos iniciales de de los servidores y los mailboxes

        If NuevoBuzónPanel.Visible Then

            'Cargamos los ComboBoxes
            Me.Cursor = Cursors.WaitCursor

            'CARGAR SERVIDORES
            'EXCHANGE COMO SOLO HARC-CODED
            Dim listaServidores As New List(Of String)

            listaServidores = GenericClass.CargarServidoresExch()

            ServerComboBox.Items.Clear()

            For i As Integer = 0 To listaServidores.Count - 1
                ServerComboBox.Items.Add(listaServidores.Item(i))
            Next
            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the store list whenever a server is chosen, so the store combo only ever holds
    ''' stores of the selected server.
    ''' </summary>
    Private Sub ServerComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        'Cuando cambie el servidor tendremos que cargar los almacenes de buzones de ese servidor

        Me.Cursor = Cursors.WaitCursor

        'CARGAR MAILBOXES
        Dim listaMailBoxes As New List(Of String)

        listaMailBoxes = GenericClass.CargarMailBoxes(ServerComboBox.SelectedItem.ToString)

        MailboxStoreComboBox.Items.Clear()

        For i As Integer = 0 To listaMailBoxes.Count - 1
            MailboxStoreComboBox.Items.Add(listaMailBoxes.Item(i))
        Next

        Me.Cursor = Cursors.Default

    End Sub


    Private Sub MoverPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoverPanel.VisibleChanged
        If MoverPanel.Visible Then

            'Estamos llamando a la función de cargar servidores pasándole un site como parámetro
            'Siendo los servidores buscados aquellos que estén en el mismo site
            'Para eso buscamos que parte de la cadena legacyExchangeDN es la siguiente a ou=
            'Esto nos dice que es el site

            'Mostramos el cursor
            Me.Cursor = Cursors.WaitCursor

            'Valor del homeMDB del usuario conectado
            Dim homeMDB As String = UserClass.GetUserProperty(Usuario, "homeMDB")

            'Valor del legacyExchangeDN del activeDirectory
            Dim distnam As String = UserClass.GetUserProperty(Usuario, "legacyExchangeDN")

            ' Without a homeMDB nothing is loaded and both combos stay empty.
            If homeMDB <> "" Then

                'homeMDB es de la forma  CN=usuario MBX1 - SC,CN=nombre servidor,CN=Servers,CN=Exchange Administrtive Group (Nombre Dominio),CN=Administrative Groups,CN=SpSites,CN=Services,CN=Configuration,DC=subdominio,DC=dominio,DC=es"
                Dim servidor, grupoAlmacenamiento, MDBActual As String
                ' Worked example: for "CN=DB1,CN=SG1,CN=InformationStore,CN=SRV1,CN=Servers,..."
                ' this gives MDBActual "DB1", grupoAlmacenamiento "SG1" and servidor "SRV1", shown as
                ' "SRV1/SG1/DB1". The loop starts at 2, so i - 1 never goes below 1. If no element
                ' equals "CN=Servers", servidor stays Nothing.
                Dim vector() As String = homeMDB.Split(",")

                grupoAlmacenamiento = vector(1).Replace("CN=", "")
                MDBActual = vector(0).Replace("CN=", "")

                'Buscamos el valor del servidor en el bucle
                For i = 2 To vector.Length - 1
                    If vector(i) = "CN=Servers" Then
                        'En la posición anterior a CN=Servers está el servidor
                        servidor = vector(i - 1).Replace("CN=", "")

                    End If
                Next


                'Ponemos como texto el mailboxStore actual
                ActualMailboxTextBox.Text = servidor + "/" + grupoAlmacenamiento + "/" + MDBActual


                'Vamos cargar los Servidores a partir de el Site al que pertenece el servidor conectado
                'Constará de dos pasos
                '1- Obtener el site correspondiente al servidor dado
                '2- Obtener los servidores del site obtenido
                Dim site As String
                Dim listaServidores As New List(Of String)

                ' The site is element 1 of the "/"-split legacyExchangeDN with "ou=" removed.
                ' Replace is case-sensitive, so only a lower-case "ou=" is stripped.
                Dim vector_site() As String = distnam.Split("/")

                site = vector_site(1).Replace("ou=", "")

                'CARGAR SERVIDORES
                'EXCHANGE COMO SOLO HARC-CODED
                listaServidores = GenericClass.CargarServidoresExchMove(site)


                ServerMComboBox.Items.Clear()

                ' The server match is by substring. The current server, or any entry containing
                ' its name, is only offered when it holds more than one store, because a move
                ' within the same server needs a second store.
                For i As Integer = 0 To listaServidores.Count - 1
                    'Compruebo que el servidor no sea el mismo que el del buzón
                    'Si es del mismo servidor miro que tenga más de un almacen sino no podré moverlo al mismo servidor
                    'Por eso compruebo si tiene más de un almacén
                    If Not (listaServidores.Item(i)).Contains(servidor) Then
                        ServerMComboBox.Items.Add(listaServidores.Item(i))
                    Else

                        Dim count As Integer = GenericClass.NumeroMailBoxes(listaServidores.Item(i))

                        If count > 1 Then
                            ServerMComboBox.Items.Add(listaServidores.Item(i))
                        End If

                    End If


                Next

                'Si después de estas comprobaciones no hay servidores a los que mover el buzón
                If ServerMComboBox.Items.Count <= 0 Then
                    ' With no target server the wizard returns to the task list. Hiding MoverPanel
                    ' here raises this handler again, which then does nothing.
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

            'Restauramos el cursor
            Me.Cursor = Cursors.Default

        End If
    End Sub

    Private Sub ServerMComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ServerMComboBox.SelectedIndexChanged


        'Mostramos el cursor
        Me.Cursor = Cursors.WaitCursor

        'Cargar los almacenes de buzones de el servidor especificado.
        'Al igual que cuando cargamos los almacenes del buzón actual quitaremos el segundo valor de la cadena
        'para buscar los almacenes disponibles en el servidor

        Dim listaMailBoxes As New List(Of String)

        'EXCHANGE COMO SOLO HARC-CODED
        listaMailBoxes = GenericClass.CargarMailBoxes(ServerMComboBox.SelectedItem.ToString)

        Dim homeMDB_m As String
        Dim almacenActual As String

        homeMDB_m = UserClass.GetUserProperty(Usuario, "homeMDB")

        'Cojo la primera cadena de caracteres del homeMDB
        Dim vector() As String = homeMDB_m.Split(",")

        ' almacenActual is the current store name, the first part of homeMDB
        ' without "CN=". Stores whose entry contains it are left out; the match is by substring,
        ' so a current "DB1" also drops "DB10".
        almacenActual = vector(0).Replace("CN=", "")

        'Borramos los elementos del combo
        MailboxMComboBox.Items.Clear()

        For i As Integer = 0 To listaMailBoxes.Count - 1

            'Sólo añadiremos los Mailboxes que no contengan el almacén actual
            If Not listaMailBoxes.Item(i).Contains(almacenActual) Then
                MailboxMComboBox.Items.Add(listaMailBoxes.Item(i))
            End If


        Next

        'Miro si no hay elementos para mostrar un mensaje de alerta
        If MailboxMComboBox.Items.Count <= 0 Then
            ' Same fallback as when loading servers. With no other store to move to, the wizard
            ' goes back to the task list.
            MsgBox("No se puede mover el buzón porque solo hay un Almacén de buzones")
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            BackButton.Enabled = False
        End If

        'Restauramos el cursor
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        'Cerramos la ventana
        Me.Close()
    End Sub

    ''' <summary>
    ''' Back is only enabled on the first panel of a task. Once a task has run it stays disabled.
    ''' </summary>
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click

        'Ocultamos los demás paneles y mostramos el General
        'Si esta visible el Panel Nuevo Buzón se mostrará la ventana general

        If NuevoBuzónPanel.Visible Then

            'Muestro el Panel General
            GeneralPanel.Visible = True
            GeneralPanel.Dock = DockStyle.Fill
            'Ocultamos el resto de Paneles
            NuevoBuzónPanel.Visible = False
            MoverPanel.Visible = False
            DeletePanel.Visible = False
            EndPanel.Visible = False
            'Deshabilitamos el botón Atrás
            BackButton.Enabled = False

        Else

            If MoverPanel.Visible Then

                'Muesto el Panel General
                GeneralPanel.Visible = True
                GeneralPanel.Dock = DockStyle.Fill
                'Ocultamos el resto de Paneles
                NuevoBuzónPanel.Visible = False
                MoverPanel.Visible = False
                DeletePanel.Visible = False
                EndPanel.Visible = False
                'Deshabilitamos el botón Atrás
                BackButton.Enabled = False

            Else

                If DeletePanel.Visible Then
                    'Muesto el Panel General
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    NuevoBuzónPanel.Visible = False
                    MoverPanel.Visible = False
                    DeletePanel.Visible = False
                    EndPanel.Visible = False
                    'Deshabilitamos el botón Atrás
                    BackButton.Enabled = False
                Else

                    ' MailPanel and DeleteGroupMailPanel are not in the common hide list, so each
                    ' of these branches hides its own panel last.
                    If MailPanel.Visible Then
                        'Muesto el Panel General
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        NuevoBuzónPanel.Visible = False
                        MoverPanel.Visible = False
                        DeletePanel.Visible = False
                        EndPanel.Visible = False

                        'Deshabilitamos el botón Atrás
                        BackButton.Enabled = False

                        'Limpiamos el panel anterior
                        MailPanel.Visible = False

                    Else
                        If DeleteGroupMailPanel.Visible Then

                            'Muesto el Panel General
                            GeneralPanel.Visible = True
                            GeneralPanel.Dock = DockStyle.Fill
                            NuevoBuzónPanel.Visible = False
                            MoverPanel.Visible = False
                            DeletePanel.Visible = False
                            EndPanel.Visible = False

                            'Deshabilitamos el botón Atrás
                            BackButton.Enabled = False

                            'Limpiamos el panel anterior
                            DeleteGroupMailPanel.Visible = False

                        End If
                    End If

                End If

            End If

        End If

    End Sub

    Private Sub TareasListView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TareasListView.SelectedIndexChanged
        Dim selectedItems As ListView.SelectedListViewItemCollection = Me.TareasListView.SelectedItems()


        ' Two items can only be the mailbox owner's list, with Mover at index 0 and Eliminar at
        ' index 1. The Load handler always adds at least one item, so index 0 exists.
        If Me.TareasListView.Items.Count > 1 Then
            If (Me.TareasListView.Items.Item(0).Selected And Me.TareasListView.Items(0).SubItems(0).Text = "Mover Buzón") Then
                Me.Label1.Text = "Mover el buzón seleccionado a otro almacén"
            ElseIf Me.TareasListView.Items.Item(1).Selected And Me.TareasListView.Items(1).SubItems(0).Text = "Eliminar Buzón" Then
                Me.Label1.Text = "Eliminar el buzón del usuario seleccionado"

            Else
                Me.Label1.Text = "Selecciona una de las tareas para ver su descripción"
            End If

        Else

            If (Me.TareasListView.Items.Item(0).Selected And Me.TareasListView.Items(0).SubItems(0).Text = "Crear Buzón") Then
                Me.Label1.Text = "Crear un buzón para el usuario seleccionado"
            ElseIf (Me.TareasListView.Items.Item(0).Selected And Me.TareasListView.Items(0).SubItems(0).Text = "Establecer correo") Then
                Me.Label1.Text = "Crear una dirección de correo para el grupo"
            ElseIf (Me.TareasListView.Items.Item(0).Selected And Me.TareasListView.Items(0).SubItems(0).Text = "Eliminar correo") Then
                Me.Label1.Text = "Elimina la dirección de correo de el grupo"
            Else
                Me.Label1.Text = "Selecciona una de las tareas para ver su descripción"
            End If

        End If

    End Sub

    Private Sub MailPanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MailPanel.VisibleChanged
        If MailPanel.Visible Then

            'Cargamos los ComboBoxes
            Me.Cursor = Cursors.WaitCursor

            'Limpio el grupo administrativo
            LimpiarComboBox()

            'Cargamos los grupos administrativos
            CargarGruposAdministrativos()

            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub LimpiarComboBox()

        AdminGroupComboBox.Items.Clear()
        ' Clears the visible text too, so ComprobarPanelCorreo sees no group until one is picked
        ' again.
        AdminGroupComboBox.Text = ""

    End Sub

    Private Sub CargarGruposAdministrativos()


        'CARGAR GRUPOS ADMINISTRATIVOS
        'EXCHANGE COMO SOLO HARC-CODED
        Dim listaGrupos As New List(Of String)

        listaGrupos = GenericClass.CargarGruposAdmin()

        For i As Integer = 0 To listaGrupos.Count - 1
            AdminGroupComboBox.Items.Add(listaGrupos.Item(i))
        Next


    End Sub

    ''' <summary>
    ''' True only when both the alias and an administrative group are filled in. On False it shows
    ''' its own message, and the caller then shows a second one.
    ''' </summary>
    Private Function ComprobarPanelCorreo() As Boolean

        'Comprobar los textbox del alias y los combobox de los grupos administrativos.
        ComprobarPanelCorreo = False


        ' Not binds tighter than And, so each field is tested for emptiness on its own.
        If Not AliasSinBuzonTextBox.Text = "" And Not AdminGroupComboBox.Text = "" Then

            ComprobarPanelCorreo = True
        Else
            MsgBox("Es necesario rellenar todos los campos")

        End If


    End Function

End Class
