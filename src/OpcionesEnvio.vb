''' <summary>
''' Dialog that shows and edits a mailbox owner's sending options, read from directory properties:
''' who may send on the owner's behalf (publicDelegates), mail forwarding (altRecipient with
''' DeliverAndRedirect) and the per-message recipient limit (msExchRecipLimit). The caller stores
''' the owner with LoadUser before the form loads. The Load handler then fills the controls while
''' primero is True, so the change handlers ignore those programmatic updates. After loading, user
''' changes enable Accept and set the flags forwarding, recipients or UserP. Users are chosen
''' through the Añadir picker, and the choice is read from NuevoUsu, which LoadU fills.
''' AcceptButton_Click writes back only the flagged sections, logs what it did, and closes the form
''' only if no step failed.
''' </summary>
Public Class OpcionesEnvio
    ''' <summary>
    ''' Mailbox owner's account name as given to LoadUser. Every property read uses it, as do the
    ''' DeliverAndRedirect and publicDelegates writes, while the forwarding and limit writes use
    ''' UsuDN instead.
    ''' </summary>
    Dim Usuario As String
    ''' <summary>
    ''' User picked in the Añadir dialog, stored through LoadU. An empty value means no choice was
    ''' made.
    ''' </summary>
    Dim NuevoUsu As String

    ''' <summary>
    ''' True only while OpcionesEnvio_Load runs. The change handlers test it so that values set from
    ''' the directory do not count as user edits.
    ''' </summary>
    Dim primero As Boolean
    ''' <summary>
    ''' Dirty flags read by AcceptButton_Click: forwarding covers redirection and
    ''' DeliverAndRedirect, and recipients covers the recipient limit. Nothing here clears them, so
    ''' a second Accept after a failure re-applies every section changed so far.
    ''' </summary>
    Dim forwarding As Boolean = False
    Dim recipients As Boolean = False
    Dim UsersToRemove As Boolean = False
    Dim removeUsers As String()
    ''' <summary>
    ''' Set when the delegate list is touched, which makes Accept rebuild publicDelegates from the
    ''' whole list.
    ''' </summary>
    Dim UserP As Boolean = False
    ''' <summary>
    ''' Collects names taken out of the list by RemoveButton_Click. Accept rebuilds publicDelegates
    ''' from the remaining list items instead.
    ''' </summary>
    Dim lNewList As New List(Of String)
    ''' <summary>
    ''' Owner's distinguished name, read once at load. It stays unset if that read fails, and the
    ''' forwarding and limit writes pass it as it is.
    ''' </summary>
    Dim UsuDN As String
    ''' <summary>
    ''' Set by any failing step. At load it causes the collected error text to be logged, and at
    ''' Accept it keeps the form open.
    ''' </summary>
    Dim HayError As Boolean = False

    ''' <summary>
    ''' Must run before the form is shown, since the Load handler reads every property from this
    ''' account.
    ''' </summary>
    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub

    ''' <summary>
    ''' Stores the picker's choice. The handlers that open the picker read NuevoUsu right after
    ''' ShowDialog returns.
    ''' </summary>
    Friend Sub LoadU(ByVal User As String)
        NuevoUsu = User
    End Sub

    Private Sub OpcionesEnvio_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sError As String
        ' While this is True, the radio, text and check box handlers fired by the assignments
        ' below return without marking anything dirty.
        primero = True

        Try
            ' Each read sits in its own Try, so one failing property leaves the rest of the form
            ' loaded and only adds a line to sError.
            UsuDN = GetUserProperty(Usuario, "distinguishedName")
        Catch ex As Exception
            MsgBox("Error al obtener la dirección del usuario " + ex.Message)
            sError = sError + vbCrLf + "Error al obtener la dirección del usuario " + Usuario + ex.Message
            HayError = True
        End Try

        UsersListView.ShowItemToolTips = True
        UsersListView.View = View.Details


        ' Clear removes the columns as well as the items, so the single Name column is added again
        ' before any items.
        UsersListView.Clear()
        UsersListView.Columns.Add("Name", 150)

        'lista de usuarios que pueden  enviar como Dueño Del BUzon

        Try
            ' The value is handled either as a single string or as an object array, depending on
            ' isUserPropertyString. Each entry is converted by GetUserlogonN into the name shown
            ' in the list.
            If Not GetUserPropertyObject(Usuario, "publicDelegates") Is Nothing Then
                If isUserPropertyString(Usuario, "publicDelegates") Then
                    Dim nameType As String
                    Dim Newname As String
                    nameType = GetUserProperty(Usuario, "publicDelegates")
                    Newname = GetUserlogonN(nameType)
                    Dim item As New ListViewItem(Newname)
                    UsersListView.Items.Add(item)
                Else
                    Dim nameType As Object()
                    Dim Newname As String
                    nameType = GetUserPropertyObject(Usuario, "publicDelegates")
                    For i As Integer = 0 To nameType.Length - 1
                        Dim split As String() = nameType(i).ToString.Split(",")
                        Newname = GetUserlogonN(nameType(i).ToString)
                        Dim item As New ListViewItem(Newname)
                        UsersListView.Items.Add(item)
                    Next
                End If
            End If

        Catch ex As Exception
            MsgBox("Error al obtener usuarios con permisos de envío como el usuario " + ex.Message)
            sError = sError + vbCrLf + "Error al obtener usuarios con permisos de envío como el usuario " + Usuario + ex.Message
            HayError = True
        End Try

        Try
            ' A non-empty altRecipient selects Forward to. GetlogonN turns its value into the name
            ' shown in the text box, and Accept later turns that name back into a DN with
            ' GetUserDN.
            If GetUserProperty(Usuario, "altRecipient") <> "" Then
                ForwardToRadioButton.Checked = True
                NoneRadioButton.Checked = False
                Dim usu As String
                usu = GetUserProperty(Usuario, "altRecipient").ToString()
                Dim us As String
                us = GetlogonN(usu)
                ForwardToTextBox.Text = us
                DeliverbothCheckBox.Enabled = True
                DeliverbothCheckBox.Checked = GetUserProperty(Usuario, "DeliverAndRedirect")
            Else
                ForwardToTextBox.Text = ""
                NoneRadioButton.Checked = True
                ForwardToRadioButton.Checked = False
                DeliverbothCheckBox.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el usuario al que hay que redirigir el correo del usuario " + ex.Message)
            sError = sError + vbCrLf + "Error al obtener el usuario al que hay que redirigir el correo del usuario " + Usuario + ex.Message
            HayError = True
        End Try

        Try
            ' Read again separately and only when non-empty, because converting an empty string to
            ' Boolean throws. This sets the check box even when no forwarding is configured.
            If GetUserProperty(Usuario, "DeliverAndRedirect") <> "" Then
                DeliverbothCheckBox.Checked = GetUserProperty(Usuario, "DeliverAndRedirect")
            End If

        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece si el se redirige el correo al dueño también " + ex.Message)
            sError = sError + vbCrLf + "Error al obtener el dato que establece si el se redirige el correo al dueño también " + Usuario + ex.Message
            HayError = True

        End Try

        'Limite de  destinatarios
        Try
            ' Comparing with Nothing compares with the type's default value, which is 0 for a
            ' numeric result, so a stored limit of 0 shows as the default. Assigning the number to
            ' Text gives its decimal string, e.g. 500 becomes "500".
            If GetUserPropertyInteger(Usuario, "msExchRecipLimit") <> Nothing Then
                DefaultRecipientsRadioButton.Checked = False
                MaxRecipientsTextBox.Text = GetUserPropertyInteger(Usuario, "msExchRecipLimit")
            Else
                DefaultRecipientsRadioButton.Checked = True
                MaxRecipientsTextBox.Text = ""
                MaxRecipientsTextBox.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Error al obtener el dato que establece el límite de destinatarios del correo del usuario " + ex.Message)
            sError = sError + vbCrLf + "Error al obtener el dato que establece el límite de destinatarios del correo del usuario " + Usuario + ex.Message
            HayError = True
        End Try

        ' sError is written to the Log folder only when some read failed.
        If HayError Then
            Log(My.Application.Info.DirectoryPath + "\Log", sError, False, MessageBoxIcon.Asterisk)
        End If

        ' From here on, control changes count as edits. Accept starts disabled until one of them
        ' happens.
        primero = False
        AcceptButton.Enabled = False
    End Sub
    Private Sub DefaultRecipientsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DefaultRecipientsRadioButton.CheckedChanged
        ' Choosing the default clears and disables the limit box. At Accept this leads to
        ' SetReceptientLimits with -1.
        If DefaultRecipientsRadioButton.Checked And Not primero Then
            MaxRecipientsTextBox.Text = ""
            MaxRecipientsTextBox.Enabled = False
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            MaxRecipientsTextBox.Enabled = False
            recipients = True
        End If
    End Sub

    Private Sub MaxRecipientsTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MaxRecipientsTextBox.KeyPress
        ' Only digits and control keys such as Backspace get through, because setting e.Handled to
        ' True discards any other key.
        If Not (Char.IsNumber(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then e.Handled = True
    End Sub
    Private Sub MaxRecipientsTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxRecipientsTextBox.TextChanged
        ' Any text change after load marks the limit as changed, including the clear done by the
        ' default option's handler.
        If Not primero Then
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            recipients = True
        End If
    End Sub
    Private Sub MaxRecipientsRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MaxRecipientsRadioButton.CheckedChanged
        ' This only enables the box. recipients is set when the text changes, so selecting this
        ' option without typing writes nothing at Accept.
        If MaxRecipientsRadioButton.Checked And Not primero Then
            MaxRecipientsTextBox.Enabled = True
            AcceptButton.Enabled = True
            cancelButton.Enabled = True

        End If
    End Sub

    Private Sub NoneRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoneRadioButton.CheckedChanged
        ' Accept checks NoneRadioButton first and clears the forwarding address.
        ' DeliverAndRedirect is still written from the check box, which keeps its checked state
        ' while disabled.
        If NoneRadioButton.Checked And Not primero Then
            ForwardToTextBox.Text = ""
            ModifyButton.Enabled = False
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            DeliverbothCheckBox.Enabled = False
            forwarding = True
        End If
    End Sub
    Private Sub ForwardToRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardToRadioButton.CheckedChanged
        ' Selecting Forward to does not pick a recipient. Accept reports an empty target unless
        ' Modify set a name or the loaded name is still in the box.
        If ForwardToRadioButton.Checked And Not primero Then
            ModifyButton.Enabled = True
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            DeliverbothCheckBox.Enabled = True
            forwarding = True
        End If
    End Sub
    ''' <summary>
    ''' The check box belongs to the forwarding section, so toggling it makes Accept rewrite the
    ''' forwarding address too.
    ''' </summary>
    Private Sub DeliverbothCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeliverbothCheckBox.CheckedChanged
        If Not primero Then
            AcceptButton.Enabled = True
            cancelButton.Enabled = True
            forwarding = True

        End If
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' UserP is set before the picker opens, so even a cancelled choice makes Accept rewrite
        ' publicDelegates.
        UserP = True
        Añadir.Solo("userExch")
        Añadir.ShowDialog()
        ' NuevoUsu is not cleared before the dialog, so it holds whatever LoadU last stored.
        If NuevoUsu = "" Then
            MsgBox("No se ha elegido ningún usuario")
        Else
            Dim NoRepeat As Boolean = True
            ' Exact text comparison against every shown entry. Picking a name already listed shows
            ' the message and leaves the list unchanged.
            For i = 0 To UsersListView.Items.Count - 1
                If UsersListView.Items(i).Text = NuevoUsu Then
                    NoRepeat = False
                End If
            Next
            If NoRepeat Then
                Dim item As New ListViewItem(NuevoUsu)
                UsersListView.Items.Add(item)
                AcceptButton.Enabled = True
                cancelButton.Enabled = True
            Else
                MsgBox("No se pueden repetir usuarios en la lista")
            End If

        End If
    End Sub
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        If UsersListView.SelectedItems.Count <> 0 Then
            UserP = True
            Dim collection As ListView.SelectedListViewItemCollection = UsersListView.SelectedItems
            Dim count As Integer = 0
            ' The selected names are copied into an array sized to the selection (three selected
            ' gives indexes 0 to 2), recorded in lNewList and removed from the view. Accept
            ' rebuilds publicDelegates from what remains.
            Dim removeUsers(collection.Count - 1) As String

            For Each selected As ListViewItem In collection
                removeUsers(count) = selected.Text
                lNewList.Add(selected.Text)
                count = count + 1
                selected.Remove()
            Next

            If UsersToRemove Then
                For i = 0 To removeUsers.Count - 1
                    lNewList.Add(removeUsers(i))
                Next
            Else
                lNewList.AddRange(removeUsers)
            End If

            If Not primero Then
                AcceptButton.Enabled = True
                cancelButton.Enabled = True
            End If

            UsersToRemove = True
        Else
            MsgBox("selecciona algún usuario")

        End If

    End Sub
    Private Sub ModifyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyButton.Click
        ' primero is False once loading ends, so this guard only blocks clicks during load.
        If Not primero Then
            Añadir.Solo("userExch")
            Añadir.ShowDialog()
            If NuevoUsu = "" Then
                MsgBox("No se ha seleccionado ningún usuario")
            Else
                forwarding = True
                Dim DNusu As String
                ' The distinguished name is looked up here, but the text box receives the picked
                ' name itself. Accept resolves that name again with GetUserDN.
                DNusu = GetUserProperty(NuevoUsu, "distinguishedName")
                Dim DNsplit As String() = DNusu.Split(",")
                ForwardToTextBox.Text = NuevoUsu
                AcceptButton.Enabled = True
                cancelButton.Enabled = True

            End If
        End If

    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click

        Try
            Cursor = Cursors.WaitCursor
            ' HayError is reset so that only failures of this attempt decide whether the form
            ' closes. sSuccess collects one line per action and per error for the log.
            HayError = False
            Dim sSuccess = "-------Opciones de Envio-------" + vbCrLf
            sSuccess = sSuccess + "Dentro de Propiedades Usuario"
            sSuccess = sSuccess + vbCrLf + "Dueño del buzón:" + Usuario
            'configurar  la opcion de redireccion
            If forwarding Then

                ' None takes precedence over the text box, and the forwarding address is cleared
                ' by passing an empty string.
                If NoneRadioButton.Checked Then
                    sSuccess = sSuccess + vbCrLf + "Eliminar redirección de correo"
                    Try
                        'Eliminar redirección
                        SetForwardingAddress(UsuDN, "")
                        ForwardToTextBox.Text = ""
                    Catch xE As Exception
                        MsgBox("Error al modificar redireccion de mensajes : " + xE.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al modificar redireccion de mensajes : " + xE.Message
                        HayError = True
                    End Try
                ElseIf (ForwardToTextBox.Text = "") Then
                    MsgBox("No hay ningún usuario seleccionado al que redireccionar el correo")
                    HayError = True
                Else
                    'establecer el la direccion a la que se redirige el correo

                    sSuccess = sSuccess + vbCrLf + "Asignar dirección a la que redireccionar el correo:" + GetUserProperty(ForwardToTextBox.Text, "distinguishedName")
                    ' GetUserDN turns the shown user name into the DN that SetForwardingAddress
                    ' stores for the owner. This lookup and the one for the log line are outside
                    ' the inner Try.
                    Dim ForwardTo As String = GetUserDN(ForwardToTextBox.Text)
                    Try
                        SetForwardingAddress(UsuDN, ForwardTo)
                    Catch xE As Exception
                        MsgBox("Error al modificar redireccion de mensajes : " + xE.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al modificar redireccion de mensajes : " + xE.Message
                        HayError = True
                    End Try

                End If
                '---------------------------------------
                'Poner los mensajes redireccionados los recibe el usuario también

                If DeliverbothCheckBox.Checked Then
                    ' Written whenever the forwarding section is dirty, whichever radio button is
                    ' chosen.
                    sSuccess = sSuccess + vbCrLf + "Mensajes redireccionados los recibe el usuario también"
                    Try
                        SetUserPropertyBoolR(Usuario, "DeliverAndRedirect", True)
                    Catch ex As Exception
                        MsgBox("Error al establecer que los mensajes redireccionados los reciba el usuario también " + ex.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al establecer que los mensajes redireccionados los reciba el usuario también " + ex.Message
                        HayError = True
                    End Try
                Else

                    sSuccess = sSuccess + vbCrLf + "Mensajes redireccionados no los recibe el usuario"
                    Try
                        SetUserPropertyBoolR(Usuario, "DeliverAndRedirect", False)
                    Catch ex As Exception
                        MsgBox("Error al establecer que los mensajes redireccionados no los reciba el usuario también " + ex.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al establecer que los mensajes redireccionados no los reciba el usuario también " + ex.Message
                        HayError = True
                    End Try

                End If

            End If
            '-----------------------------------
            'Número máximo de destinatarios  
            '-----------------------------------
            If recipients Then
                ' The default option sends -1 as the limit, and the other option sends the box's
                ' text.
                If DefaultRecipientsRadioButton.Checked Then
                    sSuccess = sSuccess + vbCrLf + "Número máximo de destinatarios por defecto"
                    'poner numero máximo de destinatarios, por defecto
                    Try
                        SetReceptientLimits(UsuDN, -1)
                    Catch ex As Exception
                        MsgBox("Error al establecer el numero de destinatarios como número de destinatarios por defecto: " + ex.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al establecer el numero de destinatarios como número de destinatarios por defecto: " + ex.Message
                        HayError = True
                    End Try
                Else
                    sSuccess = sSuccess + vbCrLf + "Número máximo de destinatarios del mensaje:" + MaxRecipientsTextBox.Text
                    ' An empty box with the maximum option chosen is refused, and the form stays
                    ' open.
                    If MaxRecipientsTextBox.Text = "" Then
                        MsgBox("Njo se ha establecido el número de destinatarios")
                        HayError = True
                    Else
                        'Establecer número máximo de destinatarios de un mensaje
                        Try
                            ' The text is passed as typed, e.g. "250". KeyPress only let digits
                            ' and control keys into it.
                            SetReceptientLimits(UsuDN, MaxRecipientsTextBox.Text)

                        Catch ex As Exception
                            MsgBox("Error al modificar el numero de destinatarios del mensaje : " + ex.Message)
                            sSuccess = sSuccess + vbCrLf + "Error: al modificar el numero de destinatarios del mensaje : " + ex.Message
                            HayError = True
                        End Try
                    End If

                End If

            End If

            'Actualizar lista de usuarios con permiso de envío como el dueño del buzón
            If UserP Then
                'Borrando la propiedad publicDelegates del usuario Usuario para crearla de nuevo (UPDATE EXTREMADAMENTE LENTO)
                ClearUserProperty(Usuario, "publicDelegates")
                ' The property has just been cleared, so it is refilled one entry at a time in
                ' list order with index i. Any entry whose insert fails is missing from the stored
                ' list, because the old values are already gone.
                For i = 0 To UsersListView.Items.Count - 1
                    sSuccess = sSuccess + vbCrLf + "Actualizar lista de usuarios con usuario:" + UsersListView.Items(i).Text
                    Try
                        ' Each shown name is turned back into a distinguished name by
                        ' GetUserPropertyRefresh before the insert.
                        SetUserPropertyInsert(Usuario, "publicDelegates", GetUserPropertyRefresh(UsersListView.Items(i).Text, "distinguishedName"), i)
                    Catch ex As Exception When UsersListView.Items(i).Text = ""
                        MsgBox("Error al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos), el destinatario a añadir no puede ser vacio " + ex.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos), el destinatario a añadir no puede ser vacio " + ex.Message
                        HayError = True
                    Catch ex As Exception

                        MsgBox("Error al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos) " + ex.Message)
                        sSuccess = sSuccess + vbCrLf + "Error: al añadir el usuario al grupo de los que es posible enviar como ellos(suplantarlos) " + ex.Message
                        HayError = True
                    End Try

                Next i
            End If

            Cursor = Cursors.Default

            ' The log is written after success and failure alike.
            Log(My.Application.Info.DirectoryPath + "\Log", sSuccess, False, MessageBoxIcon.Asterisk)

            ' On any failure the form stays open with the flags still set, so the user can correct
            ' the values and accept again.
            If Not HayError Then
                Me.Close()
            End If

        Catch ex As Exception
            ' Anything not caught by an inner Try, such as a failing lookup of the forwarding
            ' target, is logged, and then End stops the whole application.
            Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub

    ''' <summary>
    ''' Closes without writing anything, since only Accept sends changes to the directory.
    ''' </summary>
    Private Sub cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cancelButton.Click
        Me.Close()
    End Sub
End Class
