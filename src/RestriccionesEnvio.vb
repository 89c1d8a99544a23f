''' <summary>
''' Shows and edits one user's mail delivery restrictions. These are the outgoing and incoming
''' message size limits, whether only authenticated senders may reach the user, and a list of
''' senders that is either the only ones allowed or the ones blocked, held in the authOrig and
''' unauthOrig attributes. The caller passes the user name through LoadUser before the form loads.
''' The Load handler reads the current values through UserClass and sets the controls while Primero
''' is True, so the change handlers ignore those assignments. Afterwards each handler marks its
''' section dirty in a Boolean flag and enables Accept. Accept writes only the marked sections
''' through MailClass and UserClass, logs a text record of what it did, and closes only when no step
''' failed.
''' </summary>
Public Class RestriccionesEnvio

    ''' <summary>
    ''' Name of the user whose restrictions are shown. It is set by LoadUser, and every read in Load
    ''' and every write in Accept uses it, so LoadUser must run before the form is shown.
    ''' </summary>
    Dim Usuario As String
    ''' <summary>
    ''' True until the end of the Load handler. While it is True the change handlers skip their
    ''' work, so the programmatic setup of the controls neither enables Accept nor marks sections
    ''' for writing.
    ''' </summary>
    Dim Primero As Boolean = True
    ''' <summary>
    ''' Name picked for addition, set only through LoadU. AddButton_Click reads it after the picker
    ''' dialog closes and treats an empty value as no selection.
    ''' </summary>
    Dim Usuañadir As String

    ''' <summary>
    ''' Set when either receive-size radio button changes. It makes Accept write the incoming size
    ''' limit.
    ''' </summary>
    Dim RecieveRes As Boolean = False
    ''' <summary>
    ''' Set when either send-size radio button changes. It makes Accept write the outgoing size
    ''' limit.
    ''' </summary>
    Dim SendRes As Boolean = False
    ''' <summary>
    ''' Set when the authenticated-only checkbox changes. It makes Accept write the checkbox's
    ''' current state.
    ''' </summary>
    Dim AuthOnly As Boolean = False
    ''' <summary>
    ''' Set by any change to the sender mode or the list, including Add and Remove. It gates the
    ''' whole sender section of Accept.
    ''' </summary>
    Dim from As Boolean = False
    ''' <summary>
    ''' Set by Remove. It makes Accept delete the names in removeUsers from the stored lists before
    ''' writing the current list. Accept clears it only inside the sender section, which Remove also
    ''' enables through from.
    ''' </summary>
    Dim UsersToRemove As Boolean = False
    ''' <summary>
    ''' Names taken out of the list view by Remove. Each one is recorded before its item leaves the
    ''' view, so Accept can still delete it from storage.
    ''' </summary>
    Dim removeUsers As New List(Of String)


    ''' <summary>
    ''' Must be called before the form loads, because the Load handler reads Usuario straight away.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)

        Usuario = User

    End Sub
    ''' <summary>
    ''' Receives the name chosen in the picker dialog that AddButton_Click opens.
    ''' </summary>
    Friend Sub LoadU(ByVal User As String)

        Usuañadir = User

    End Sub
    ''' <summary>
    ''' Reads four settings, each in its own Try, so a failure in one still lets the others fill
    ''' their controls. Each failure shows a message box, appends a line to Cadena and sets anError.
    ''' The collected text is logged once at the end, and only if some read failed.
    ''' </summary>
    Private Sub RestriccionesEnvio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Cadena As String
        Dim anError As Boolean = False


        'vemos si el tamaño de envio de mensajes es el tamaño por defecto.
        Try
            Dim tamañoEnvio As Integer = UserClass.GetUserPropertyInteger(Usuario, "submissionContLength")
            ' An Integer compared with Nothing is compared with 0. A limit that reads as 0 is
            ' therefore shown as the default option with the KB box disabled, and any other value,
            ' for example 10240, selects the KB option and fills the box with "10240".
            If tamañoEnvio = Nothing Then

                'envio
                'Utilizamos el límite por defecto
                Me.senddefaultRadioButton.Checked = True
                Me.sendKBtextbox.Enabled = False
            Else
                Me.sendKBRadioButton.Checked = True
                Me.sendKBtextbox.Text = tamañoEnvio.ToString
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el límite de envío del usuario " + ex.Message)
            Cadena = Cadena + vbCrLf + "Error al obtener el límite de envío del usuario " + Usuario + ex.Message
            anError = True
        End Try


        'vemos si el tamaño de recpcion de mensajes es el por defecto
        Try
            Dim tamañoRecepcion As Integer = UserClass.GetUserPropertyInteger(Usuario, "delivContLength")
            ' Same rule as the send limit: a value of 0 selects the default option and locks the
            ' box.
            If tamañoRecepcion = Nothing Then

                'recepcion
                'Utilizamos el límite por defecto
                Me.ReciveDefaultRadioButton.Checked = True
                Me.ReciveKBTextBox.Enabled = False
            Else
                Me.ReciveKBRadioButton.Checked = True
                Me.ReciveKBTextBox.Text = tamañoRecepcion.ToString
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el límite de recepción del usuario " + ex.Message)
            Cadena = Cadena + vbCrLf + "Error al obtener el límite de recepción del usuario " + Usuario + ex.Message
            anError = True
        End Try


        'miramos si solo puede un objeto auntentificado enviar mail
        Try
            ' This is set while Primero is True, so the checkbox handler does not mark AuthOnly
            ' for this initial value.
            Me.AuthentifiedOnlyCheckBox.Checked = UserClass.GetUserPropertyBool(Usuario, "msExchRequireAuthToSendTo")
        Catch ex As Exception
            MsgBox("Error al conocer si solo los usuarios autenticados pueden enviar mensajes al usuario " + ex.Message)
            Cadena = Cadena + vbCrLf + "Error al conocer si solo los usuarios autenticados pueden enviar mensajes al usuario " + Usuario + ex.Message
            anError = True

        End Try


        Me.UsersListView.ShowItemToolTips = True
        Me.UsersListView.View = View.Details
        ' Clear removes columns as well as items, so the single Name column is added again
        ' afterwards.
        Me.UsersListView.Clear() 'creamos las columnas
        Me.UsersListView.Columns.Add("Name", 150)

        'de quien se puede recibir mensajes

        Try
            ' There are four cases. If neither attribute has a value, everyone may send. A single
            ' string value in unauthOrig or in authOrig is shown as one entry. Anything else is
            ' read as arrays. Because And does not short-circuit, both lookups run in the first
            ' test.
            If UserClass.GetUserPropertyObject(Usuario, "authOrig") Is Nothing And _
                UserClass.GetUserPropertyObject(Usuario, "unauthOrig") Is Nothing Then


                Me.FromEveryoneRadioButton.Checked = True
                Me.AddButton.Enabled = False
                Me.RemoveButton.Enabled = False
            ElseIf (Not (UserClass.GetUserPropertyObject(Usuario, "unauthOrig") Is Nothing) And UserClass.isUserPropertyString(Usuario, "unauthOrig")) Then

                ' The stored value passes through GenericClass.GetlogonN before display. Accept
                ' later works with the displayed text of each item.
                Dim lvItem As New ListViewItem(GenericClass.GetlogonN(UserClass.GetUserPropertyObject(Usuario, "unauthOrig").ToString)) 'Creamos el nuevo objeto
                Me.UsersListView.Items.Add(lvItem) 'Lo añadimos a la lista
                ' Checking this button raises its CheckedChanged event, but Primero is still True,
                ' so nothing is marked and Accept stays disabled.
                Me.ExceptfromRadioButton.Checked = True
                Me.OnlyFromRadioButton.Checked = False
                Me.AddButton.Enabled = True
                Me.RemoveButton.Enabled = False

            ElseIf (Not (UserClass.GetUserPropertyObject(Usuario, "authOrig") Is Nothing) And UserClass.isUserPropertyString(Usuario, "authOrig")) Then

                Dim lvItem As New ListViewItem(GenericClass.GetlogonN(UserClass.GetUserPropertyObject(Usuario, "authOrig").ToString)) 'Creamos el nuevo objeto
                Me.UsersListView.Items.Add(lvItem) 'Lo añadimos a la lista
                Me.ExceptfromRadioButton.Checked = False
                Me.OnlyFromRadioButton.Checked = True
                Me.AddButton.Enabled = True
                Me.RemoveButton.Enabled = False
            Else

                ' Multi-valued attributes are taken as Object arrays. When both arrays are
                ' present, entries from both are listed, and the exclusion option is the one
                ' selected last.
                Dim auth() As Object = UserClass.GetUserPropertyObject(Usuario, "authOrig")
                Dim unauth() As Object = UserClass.GetUserPropertyObject(Usuario, "unauthOrig")
                'añadimos  a la lista cada valor del array con un nuevo objeto que creamos
                If Not auth Is Nothing Then
                    For i As Integer = 0 To auth.Length - 1
                        Dim lvItem As New ListViewItem(GenericClass.GetlogonN(auth(i))) 'Creamos el nuevo objeto con el valor del array
                        Me.UsersListView.Items.Add(lvItem) 'Lo añadimos a la lista
                    Next
                    Me.OnlyFromRadioButton.Checked = True
                    Me.AddButton.Enabled = True
                    Me.RemoveButton.Enabled = False
                End If
                If Not unauth Is Nothing Then
                    For i As Integer = 0 To unauth.Length - 1
                        Dim lvItem As New ListViewItem(GenericClass.GetlogonN(unauth(i))) 'Creamos el nuevo objeto con el valor del array
                        Me.UsersListView.Items.Add(lvItem) 'Lo añadimos a la lista
                    Next
                    Me.ExceptfromRadioButton.Checked = True
                    Me.AddButton.Enabled = True
                    Me.RemoveButton.Enabled = False
                End If

            End If
        Catch ex As Exception
            MsgBox("Error al obtener los usuarios de los que puede recibir mensajes el usuario " + ex.Message)
            Cadena = Cadena + vbCrLf + "Error al obtener los usuarios de los que puede recibir mensajes el usuario " + Usuario + ex.Message
            anError = True
        End Try

        ' The log is written only when at least one of the reads above failed.
        If anError Then
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Cadena, False, MessageBoxIcon.Information)


        End If

        ' From here on, every control change counts as a user edit.
        Primero = False
        ' Accept stays disabled until some handler records a change.
        Me.AcceptButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Choosing the default clears and locks the KB box, and leaving it unlocks the box. A switch
    ''' raises CheckedChanged on both buttons of the pair, so RecieveRes is set whichever one is
    ''' clicked.
    ''' </summary>
    Private Sub ReciveDefaultRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveDefaultRadioButton.CheckedChanged
        If Not Primero Then
            If Me.ReciveDefaultRadioButton.Checked Then

                Me.ReciveKBTextBox.Text = ""
                Me.ReciveKBTextBox.Enabled = False
            Else
                Me.ReciveKBTextBox.Enabled = True
            End If
            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True

            RecieveRes = True
        End If
    End Sub

    ''' <summary>
    ''' This handler only marks the section. Enabling the box is done by the default button's
    ''' handler when it becomes unchecked.
    ''' </summary>
    Private Sub ReciveKBRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReciveKBRadioButton.CheckedChanged
        If Not Primero Then

            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True

            RecieveRes = True
        End If
    End Sub

    ''' <summary>
    ''' Choosing the default clears and locks the send KB box, and leaving it unlocks the box. Both
    ''' buttons of the pair raise the event on a switch.
    ''' </summary>
    Private Sub senddefaultRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles senddefaultRadioButton.CheckedChanged
        If Not Primero Then
            If Me.senddefaultRadioButton.Checked Then

                Me.sendKBtextbox.Text = ""
                Me.sendKBtextbox.Enabled = False
            Else
                Me.sendKBtextbox.Enabled = True
            End If
            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True

            SendRes = True
        End If
    End Sub

    ''' <summary>
    ''' This handler only marks the section. The box state is handled by the default button's
    ''' handler.
    ''' </summary>
    Private Sub sendKBRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sendKBRadioButton.CheckedChanged
        If Not Primero Then

            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True


            SendRes = True

        End If
    End Sub

    ''' <summary>
    ''' Accept writes whatever state the checkbox has at that moment, so toggling it twice still
    ''' causes a write of the unchanged value.
    ''' </summary>
    Private Sub AuthentifiedOnlyCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AuthentifiedOnlyCheckBox.CheckedChanged
        If Not Primero Then


            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True
            AuthOnly = True
        End If
    End Sub

    ''' <summary>
    ''' The button being unchecked also raises CheckedChanged but fails the Checked test, so only
    ''' the newly selected mode acts. Switching to everyone empties the list view, so Accept finds
    ''' no names to write.
    ''' </summary>
    Private Sub FromEveryoneRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FromEveryoneRadioButton.CheckedChanged
        If Me.FromEveryoneRadioButton.Checked Then
            If Not Primero Then


                Me.UsersListView.Items.Clear()
                Me.AddButton.Enabled = False
                Me.RemoveButton.Enabled = False
                Me.AcceptButton.Enabled = True
                Me.cancelButton.Enabled = True

                from = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list is kept. Accept will treat its entries as blocked senders, written through the
    ''' unauthOrig calls.
    ''' </summary>
    Private Sub ExceptfromRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExceptfromRadioButton.CheckedChanged
        If Me.ExceptfromRadioButton.Checked Then
            If Not Primero Then

                Me.AddButton.Enabled = True
                Me.RemoveButton.Enabled = False
                Me.AcceptButton.Enabled = True
                Me.cancelButton.Enabled = True
                from = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list is kept. Accept will treat its entries as the only allowed senders, written through
    ''' the authOrig calls.
    ''' </summary>
    Private Sub OnlyFromRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OnlyFromRadioButton.CheckedChanged
        If Me.OnlyFromRadioButton.Checked Then
            If Not Primero Then


                Me.AddButton.Enabled = True
                Me.RemoveButton.Enabled = False
                Me.AcceptButton.Enabled = True
                Me.cancelButton.Enabled = True

                from = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Control characters pass so that Backspace still works. Char.IsNumber also admits non-ASCII
    ''' numeric characters, which Integer.TryParse in Accept then rejects.
    ''' </summary>
    Private Sub sendKBtextbox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles sendKBtextbox.KeyPress
        '-----solo números
        If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same filter as the send box. In Accept this box is converted with CInt inside a Try, so text
    ''' that does not convert ends in its Catch.
    ''' </summary>
    Private Sub ReciveKBTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ReciveKBTextBox.KeyPress
        '-----solo números
        If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Closes without calling any setter, so changes marked by the flags are never written.
    ''' </summary>
    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sections run in a fixed order: send size, receive size, authenticated-only, then senders.
    ''' Each step catches its own errors, records them in cadena and sets anError, so later sections
    ''' still run. Only UsersToRemove is reset afterwards. If the dialog stays open and Accept is
    ''' pressed again, every section marked earlier is written again.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Try
            Dim cadena As String
            Me.Cursor = Cursors.WaitCursor
            Dim anError As Boolean = False
            ' These header lines start every record, so the log shows them even when no section
            ' was marked.
            cadena = "-------Restricciones envío-------" + vbCrLf + "Dentro de Propiedades Usuario"

            'miraos si se ha seleccionado el tamaño por defecto
            If SendRes Then


                If Me.senddefaultRadioButton.Checked Then
                    cadena = cadena + vbCrLf + "Establecer el tamaño máximo del mensaje como el tamaño por defecto"
                    Try
                        ' -1 is the value passed to request the default outgoing size.
                        MailClass.SetSendingMessageSize(Usuario, -1)
                    Catch ex As Exception
                        MsgBox("Error al establecer el tamaño de los mensajes de salida como tamaño de los mensajes de salida por defecto " + ex.Message)
                        cadena = cadena + vbCrLf + "Error: al establecer el tamaño de los mensajes de salida como tamaño de los mensajes de salida por defecto " + ex.Message
                        anError = True
                    End Try
                Else
                    ' An empty box with the KB option selected shows a message and sets anError.
                    ' Nothing is written and no line is added to cadena, so the dialog stays open.
                    If Not Me.sendKBtextbox.Text = "" Then
                        ' The KeyPress filters admit only digit and control keys. A value
                        ' that does not convert, such as "3000000000", keeps the dialog open.
                        Dim tamaño As Integer
                        If Not Integer.TryParse(Me.sendKBtextbox.Text, tamaño) Then
                            MsgBox("El tamaño del mensaje de salida no es válido")
                            cadena = cadena + vbCrLf + "Error: el tamaño del mensaje de salida no es válido: " + Me.sendKBtextbox.Text
                            anError = True
                        Else
                            ' For example, text "20480" parses to 20480, which is recorded in
                            ' cadena and passed as the limit.
                            cadena = cadena + vbCrLf + "Establecer el tamaño máximo del mensaje en KB como: " + vbCrLf + CStr(tamaño)
                            Try
                                MailClass.SetSendingMessageSize(Usuario, tamaño)
                            Catch ex As Exception When tamaño = ""
                                MsgBox("Error al establecer el tamaño de los mensajes de salida, el tamaño no puede ser vacio " + ex.Message)
                                cadena = cadena + vbCrLf + "Error: al establecer el tamaño de los mensajes de salida, el tamaño no puede ser vacio " + ex.Message
                                anError = True

                            Catch ex As Exception
                                MsgBox("Error al establecer el tamaño de los mensajes de salida " + ex.Message)
                                cadena = cadena + vbCrLf + "Error: al establecer el tamaño de los mensajes de salida " + ex.Message
                                anError = True
                            End Try
                        End If

                    Else
                        MsgBox("falta el tamaño para el mensaje de salida")
                        anError = True
                    End If

                End If
            End If
            If RecieveRes Then

                If Me.ReciveDefaultRadioButton.Checked Then
                    cadena = cadena + vbCrLf + "Establecer el tamaño máximo del mensaje que se puede recibir como el tamaño por defecto"
                    Try
                        ' -1 is the value passed to request the default incoming size.
                        MailClass.SetReceptionMessageSize(Usuario, -1)
                    Catch ex As Exception
                        MsgBox("Error al establecer el tamaño de los mensajes de entrada como tamaño de los mensajes de salida por defecto " + ex.Message)
                        cadena = cadena + vbCrLf + "Error: al establecer el tamaño de los mensajes de entrada como tamaño de los mensajes de salida por defecto " + ex.Message
                        anError = True
                    End Try
                Else
                    ' Unlike the send path there is no TryParse here. CInt runs inside the Try, so
                    ' text such as "9999999999" raises OverflowException. That exception goes to
                    ' the second Catch because the text is not empty, anError is set and the
                    ' dialog stays open.
                    If Not Me.ReciveKBTextBox.Text = "" Then
                        cadena = cadena + vbCrLf + "Establecer el tamaño máximo del mensaje que se puede recibir en KB como: " + vbCrLf + Me.ReciveKBTextBox.Text
                        Try
                            MailClass.SetReceptionMessageSize(Usuario, CInt(Me.ReciveKBTextBox.Text))
                        Catch ex As Exception When Me.ReciveKBTextBox.Text = ""
                            MsgBox("Error al establecer el tamaño de los mensajes de entrada, el tamaño no puede ser vacio " + ex.Message)
                            cadena = cadena + vbCrLf + "Error: al establecer el tamaño de los mensajes de entrada, el tamaño no puede ser vacio " + ex.Message
                            anError = True
                        Catch ex As Exception
                            MsgBox("Error al establecer el tamaño de los mensajes de entrada " + ex.Message)
                            cadena = cadena + vbCrLf + "Error: al establecer el tamaño de los mensajes de entrada " + ex.Message
                            anError = True
                        End Try
                    Else
                        MsgBox("falta el tamaño del mensaje de entrada")
                        anError = True
                    End If

                End If
            End If
            ' The checkbox state is written whether it is checked or not, but the record line has
            ' the same wording in both cases.
            If AuthOnly Then
                cadena = cadena + vbCrLf + "Solo pueden enviar mensajes al usuario los objetos autenticados"
                Try
                    MailClass.SetMailRequireAuthToSendTo(Usuario, Me.AuthentifiedOnlyCheckBox.Checked)
                Catch ex As Exception
                    MsgBox("Error al establecer que solo pueda recibir mensajes de usuarios autentificados " + ex.Message)
                    cadena = cadena + vbCrLf + "Error: al establecer que solo pueda recibir mensajes de usuarios autentificados " + ex.Message
                    anError = True
                End Try
            End If
            ' The sender section runs only after a mode change, an Add or a Remove.
            If from Then

                If Me.FromEveryoneRadioButton.Checked Then
                    cadena = cadena + vbCrLf + "El usuario puede recibir mensajes de cualquiera"

                    'eliminamos los usuarios que estaban en el atributo
                    If UserClass.GetUserPropertyObject(Usuario, "authOrig") Is Nothing = False Then
                        Try
                            UserClass.ClearUserProperty(Usuario, "authOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message)
                            cadena = cadena + vbCrLf + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message
                            anError = True
                        End Try


                    ElseIf UserClass.GetUserPropertyObject(Usuario, "unauthOrig") Is Nothing = False Then
                        Try
                            UserClass.ClearUserProperty(Usuario, "unauthOrig")
                        Catch ex As Exception
                            MsgBox("Error al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message)
                            cadena = cadena + vbCrLf + "Error: al eliminar usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + ex.Message
                            anError = True
                        End Try

                    End If
                Else


                    ' Removals run before the current list is written. That way the names taken
                    ' out of the view are already gone before the mode check below inspects the
                    ' remaining entries.
                    If UsersToRemove Then
                        cadena = cadena + vbCrLf + "Eliminar usuarios de los que solo se pueden recibir o de los que nno se pueden recibir mensajes: "
                        For i As Integer = 0 To removeUsers.Count - 1
                            cadena = cadena + vbCrLf + removeUsers(i)

                            ' Each name is removed from the list that holds it: unauthOrig when
                            ' IsInOrigUnauth reports it, otherwise authOrig. For example,
                            ' removeUsers {"a","b"} with only "a" blocked calls RemoveOrigUnauth
                            ' for "a" and RemoveOrigAuth for "b".
                            If MailClass.IsInOrigUnauth(Usuario, removeUsers(i)) Then
                                Try
                                    MailClass.RemoveOrigUnauth(Usuario, removeUsers(i))
                                Catch ex As Exception When removeUsers(i) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    anError = True
                                Catch ex As Exception
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + removeUsers(i) + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + removeUsers(i) + ex.Message
                                    anError = True
                                End Try
                            Else
                                Try
                                    MailClass.RemoveOrigAuth(Usuario, removeUsers(i))
                                Catch ex As Exception When removeUsers(i) = ""
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    anError = True
                                Catch ex As Exception
                                    MsgBox("Error al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + removeUsers(i) + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al eliminar usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + removeUsers(i) + ex.Message
                                    anError = True
                                End Try
                            End If
                        Next

                    End If

                    ' The modes are checked in the order only-from, then except-from. The everyone
                    ' case was handled above.
                    If Me.OnlyFromRadioButton.Checked Then
                        cadena = cadena + vbCrLf + "El usuario solo puede recibir mensajes de: "
                        ' The flag only records that at least one listed name is in unauthOrig.
                        ' However many names match, ChangeOrigAuth runs at most once per Accept,
                        ' and before any name is added.
                        Dim hayQueIntercambiar As Boolean = False
                        'mirramos si contiene usuarios en la lista que esten en el grupo uanauth
                        For i As Integer = 0 To Me.UsersListView.Items.Count - 1
                            If MailClass.IsInOrigUnauth(Usuario, Me.UsersListView.Items(i).Text) Then
                                hayQueIntercambiar = True

                            End If
                        Next

                        If hayQueIntercambiar Then
                            Try
                                ' Only the user name is passed here. The listed names are not.
                                MailClass.ChangeOrigAuth(Usuario)
                            Catch ex As Exception When Usuario = ""
                                MsgBox("Error al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, el usuario no puede ser vacio  " + ex.Message)
                                cadena = cadena + vbCrLf + "Error: al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, el usuario no puede ser vacio  " + ex.Message
                                anError = True
                            Catch ex As Exception
                                MsgBox("Error al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, con el usuario " + Usuario + ex.Message)
                                cadena = cadena + vbCrLf + "Error: al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, con el usuario " + Usuario + ex.Message
                                anError = True
                            End Try
                        End If

                        'Añadimos los usuarios de la lista

                        For i As Integer = 0 To Me.UsersListView.Items.Count - 1
                            cadena = cadena + vbCrLf + Me.UsersListView.Items(i).Text
                            ' Names already in authOrig are skipped, so applying the same list
                            ' again adds nothing. For example, list {"a","b"} with "a" already
                            ' allowed calls AddOrigAuth only for "b".
                            If Not MailClass.IsInOrigAuth(Usuario, Me.UsersListView.Items(i).Text) Then
                                Try
                                    MailClass.AddOrigAuth(Usuario, Me.UsersListView.Items(i).Text)
                                Catch ex As Exception When Me.UsersListView.Items(i).Text = ""
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                    anError = True
                                Catch ex As Exception
                                    MsgBox("Error al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + Me.UsersListView.Items(i).Text + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al añadir usuarios autorizados para recibir solo de ellos mensajes al permitir recibir de cualquiera, con el usuario " + Me.UsersListView.Items(i).Text + ex.Message
                                    anError = True
                                End Try
                            End If
                        Next


                    Else

                        ' This mirrors the only-from branch, with the roles of authOrig and
                        ' unauthOrig swapped.
                        If Me.ExceptfromRadioButton.Checked Then
                            cadena = cadena + vbCrLf + "El usuario puede recibir mensajes de cualquiera menos de: "
                            Dim hayQueIntercambiar As Boolean = False
                            'mirramos si contiene usuarios en la lista que esten en el grupo auauth
                            For i As Integer = 0 To Me.UsersListView.Items.Count - 1
                                ' A single listed name found in authOrig is enough to trigger the
                                ' one ChangeOrigAuth call below.
                                If MailClass.IsInOrigAuth(Usuario, Me.UsersListView.Items(i).Text) Then
                                    hayQueIntercambiar = True

                                End If
                            Next


                            If hayQueIntercambiar Then
                                Try
                                    MailClass.ChangeOrigAuth(Usuario)
                                Catch ex As Exception When Usuario = ""
                                    MsgBox("Error al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, el usuario no puede ser vacio  " + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, el usuario no puede ser vacio  " + ex.Message
                                    anError = True
                                Catch ex As Exception
                                    MsgBox("Error al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, con el usuario " + Usuario + ex.Message)
                                    cadena = cadena + vbCrLf + "Error: al cambiar usuarios no autorizados para recibir de ellos a permitidos a recibir solo de ellos o viceversa, con el usuario " + Usuario + ex.Message
                                    anError = True
                                End Try
                            End If

                            'Añadimos los usuarios de la lista

                            For i As Integer = 0 To Me.UsersListView.Items.Count - 1
                                cadena = cadena + vbCrLf + Me.UsersListView.Items(i).Text
                                ' Names already blocked are skipped, so only new entries are
                                ' passed to AddOrigUnauth.
                                If Not MailClass.IsInOrigUnauth(Usuario, Me.UsersListView.Items(i).Text) Then
                                    Try
                                        MailClass.AddOrigUnauth(Usuario, Me.UsersListView.Items(i).Text)
                                    Catch ex As Exception When Me.UsersListView.Items(i).Text = ""
                                        MsgBox("Error al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message)
                                        cadena = cadena + vbCrLf + "Error: al añadir usuarios no  autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, el usuario no puede ser vacio " + ex.Message
                                        anError = True
                                    Catch ex As Exception
                                        MsgBox("Error al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + Me.UsersListView.Items(i).Text + ex.Message)
                                        cadena = cadena + vbCrLf + "Error: al añadir usuarios no autorizados para recibir de ellos mensajes al permitir recibir de cualquiera, con el usuario " + Me.UsersListView.Items(i).Text + ex.Message
                                        anError = True
                                    End Try
                                End If
                            Next
                        End If
                    End If

                End If
                ' Cleared after the sender section, so removals run again only after another use
                ' of Remove.
                UsersToRemove = False
            End If

            Me.Cursor = Cursors.Default()
            ' The record is logged on every Accept, whether or not a step failed.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", cadena, False, System.Windows.Forms.MessageBoxIcon.Information)

            ' On any failure the dialog stays open with the user's edits, so they can be corrected
            ' and Accept pressed again.
            If Not anError Then
                Me.Close()
            End If
        Catch ex As Exception
            ' An exception that no inner Catch handled is logged, and then the End statement
            ' terminates the whole application, not just this dialog.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try


    End Sub


    ''' <summary>
    ''' The picker is limited with Solo("userGroupExch") and shown modally, so the code below runs
    ''' only after it closes and has had the chance to call LoadU.
    ''' </summary>
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddButton.Click

        Añadir.Solo("userGroupExch")
        Añadir.ShowDialog()
        If Usuañadir = "" Then
            MsgBox("No se ha seleccionado ningún usuario a añadir")
            Exit Sub
        End If

        'comprobamos que el usuario no pertenezca ya a la lista
        Dim esNuevo As Boolean = True
        ' Every item is compared with the chosen name by exact text, and the loop does not stop at
        ' the first match.
        For i As Integer = 0 To Me.UsersListView.Items.Count - 1
            If Me.UsersListView.Items(i).Text = Usuañadir Then
                esNuevo = False
            End If

        Next

        ' Adding marks the sender section. The mode button stays as it is, so the new name takes
        ' the meaning of the current mode when Accept runs.
        If esNuevo Then
            from = True


            Dim lvItem As New ListViewItem(Usuañadir) 'Creamos el nuevo objeto
            Me.UsersListView.Items.Add(lvItem) 'Lo añadimos a la lista
            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True
        Else
            MsgBox("El usuario ya pertenece a la lista")
        End If
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click

        ' With nothing selected, no flag is set and nothing is recorded.
        If Me.UsersListView.SelectedItems.Count = 0 Then
            MsgBox("selecciona algún usuario")
            Exit Sub
        End If

        from = True

        Dim ListElements As ListView.SelectedListViewItemCollection = UsersListView.SelectedItems

        ' The first column's text is recorded before the item leaves the view, so Accept can
        ' delete that name from storage.
        For Each item As ListViewItem In ListElements
            removeUsers.Add(item.SubItems(0).Text)
            item.Remove()
        Next

        ' When the list becomes empty, the form switches to everyone. That raises
        ' FromEveryoneRadioButton's handler, which clears the view and disables Add and Remove.
        If Me.UsersListView.Items.Count = 0 Then
            Me.FromEveryoneRadioButton.Checked = True
            Me.ExceptfromRadioButton.Checked = False
            Me.OnlyFromRadioButton.Checked = False
        End If

        If Not Primero Then

            Me.AcceptButton.Enabled = True
            Me.cancelButton.Enabled = True
        End If
        ' Set after the loop so that Accept processes every name recorded by this and earlier
        ' removals.
        UsersToRemove = True

    End Sub

    ''' <summary>
    ''' Remove is usable only while an item is selected. Load leaves it disabled.
    ''' </summary>
    Private Sub UsersListView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UsersListView.SelectedIndexChanged
        If Me.UsersListView.SelectedItems.Count = 0 Then
            Me.RemoveButton.Enabled = False
        Else
            Me.RemoveButton.Enabled = True
        End If
    End Sub
End Class
