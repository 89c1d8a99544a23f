' Loads the Internet Explorer proxy settings of a named computer through WMIClass.IExplorerDatos,
' shows them for editing, and writes them back through WMIClass.IExplorerCarga. The edit controls
' start disabled and are enabled only when a search returns data. EquipoAceptado records that a
' search succeeded for the name now in ComputerTextBox, and any change to that name clears it, so
' Accept refuses to save until a new search succeeds. The local field carries the ";<local>"
' bypass marker from the loaded list to the saved one. Each save attempt is written to the Log
' file in the application folder through GenericClass.Log, and the form then closes.
Imports System.Text.RegularExpressions

Public Class IExplorer

    ''' <summary>
    ''' True when the loaded bypass list ended with ";&lt;local&gt;". It carries that marker over to
    ''' the save without showing it in ExceptionsTextBox.
    ''' </summary>
    Dim local As Boolean
    ''' <summary>
    ''' Set True only at the end of a search that returned data, and cleared at the start of every
    ''' search and by ComputerTextBox_TextChanged. It therefore stays True only while the name in
    ''' the box is the one whose data is shown.
    ''' </summary>
    Dim EquipoAceptado As Boolean = False

    ''' <summary>
    ''' Fetches the settings for the computer named in ComputerTextBox and fills the radio buttons
    ''' and the proxy, port and exceptions boxes, enabling each control it fills. An empty name only
    ''' shows a message.
    ''' </summary>
    Private Sub SearchButton_Click(sender As System.Object, e As System.EventArgs) Handles SearchButton.Click

        If ComputerTextBox.Text = "" Then
            MsgBox("Para cargar los datos de IExplorer de un equipo, hay que especificar su nombre")
        Else
            ' Spaces are stripped before the lookup, so "PC 01" is queried as "PC01". Rewriting
            ' Text also raises TextChanged, which clears EquipoAceptado.
            ComputerTextBox.Text = ComputerTextBox.Text.Replace(" ", "")
            Dim Matriz As New List(Of String)
            Me.Cursor = Cursors.WaitCursor
            ' The result is read as three entries: index 0 is the on/off flag, index 1 is the
            ' proxy string and index 2 is the bypass list. Nothing leaves every control as it
            ' was and EquipoAceptado False.
            EquipoAceptado = False
            Matriz = WMIClass.IExplorerDatos(ComputerTextBox.Text)

            If Matriz IsNot Nothing Then
                ' These are the controls IExplorer_Load disabled. Once enabled they stay enabled
                ' for later searches, including ones that return Nothing.
                EnabledRadioButton.Enabled = True
                DisabledRadioButton.Enabled = True
                'Establece si se ha de habilitar o no
                If Matriz(0) = 1 Then
                    EnabledRadioButton.Checked = True
                    DisabledRadioButton.Checked = False
                Else
                    EnabledRadioButton.Checked = False
                    DisabledRadioButton.Checked = True
                End If

                'Establece el texbox para proxy y puerto como existente
                ProxyTextBox.Enabled = True
                PortTextBox.Enabled = True

                'Divide el proxy y puerto.
                ' Puede tener formato Proxy:port o proxy:port;proxy2:port2
                Dim p As String = Matriz(1)
                ' "proxy:8080" splits into exactly 2 parts. A per-protocol list such as
                ' "http=a:80;https=b:81" gives more than 2, so the whole string goes to
                ' ProxyTextBox and PortTextBox is cleared.
                Dim tmp As String() = p.Split(":")
                If tmp.Count = 2 Then
                    'Tiene formato Proxy:port
                    ProxyTextBox.Text = tmp(0)
                    ' Host and port are shown apart here, and Accept joins them again as host +
                    ' ":" + port.
                    PortTextBox.Text = tmp(1)
                Else
                    'Tiene formato proxy:port;proxy2:port2
                    ProxyTextBox.Text = Matriz(1)
                    ' With the port box empty, Accept refuses to save until a port is typed in.
                    PortTextBox.Text = ""
                End If

                'Actualiza el la variable global para saber si se han de poner en los datos para enviar
                '<local> o no
                local = False
                Dim filterException As String = Matriz(2)
                If Matriz(2).EndsWith(";<local>") Then
                    local = True
                    ' The marker ";<local>" is 8 characters long, so "*.corp;<local>" becomes
                    ' "*.corp". A list that is only "<local>", with no leading semicolon, does not
                    ' match EndsWith and stays in the box unchanged.
                    filterException = filterException.Substring(0, filterException.Length - 8)
                End If
                
                ExceptionsTextBox.Enabled = True

                ExceptionsTextBox.Text = filterException
                EquipoAceptado = True
                
                
            End If
            Me.Cursor = Cursors.Default
        End If
       

    End Sub

    ''' <summary>
    ''' Validates the edited values, pushes them to the computer through WMIClass.IExplorerCarga,
    ''' logs the outcome and closes the form. Unless a search has succeeded for the current name, it
    ''' only shows a message.
    ''' </summary>
    Private Sub AcceptButton_Click(sender As System.Object, e As System.EventArgs) Handles AcceptButton.Click
        Try

            Me.Cursor = Cursors.WaitCursor
            If EquipoAceptado Then
                Dim log As String = "-------Configuración IExplorer-------" + vbNewLine +
                    "Cambios que se producen en la configuración de Internet Explorer"

                ' enabled is a String, so the numeric literals are stored as "-1", "1" and "0" and
                ' are appended to the log as text.
                Dim enabled As String = -1
                If EnabledRadioButton.Checked = True Then
                    enabled = 1
                Else
                    enabled = 0
                End If
                ' By this point enabled always holds "1" or "0", so only an empty proxy or port box
                ' stops the save here.
                If enabled = -1 Or ProxyTextBox.Text = "" Or PortTextBox.Text = "" Then
                    Me.Cursor = Cursors.Default
                    MsgBox(" Se ha de establecer, por lo menos, si está habilitado, el proxy y su puerto")
                    Exit Sub
                End If

                If checkRejexProxy(ProxyTextBox.Text) = False Then
                    If checkRejexIP(ProxyTextBox.Text) = False Then
                        Me.Cursor = Cursors.Default
                        MsgBox("El proxy debe ser un nombre o una dirección de ip")
                    Else
                        ' This branch and the outer Else below build the same log and make the
                        ' same call. The log records the host but not the port.
                        log = log + vbNewLine + "Nombre del equipo:" + ComputerTextBox.Text
                        log = log + vbNewLine + "Estado, Habilitado(1)/Deshabilitado(0):" + enabled
                        log = log + vbNewLine + "Proxy:" + ProxyTextBox.Text
                        log = log + vbNewLine + "Excepciones:" + ExceptionsTextBox.Text
                        log = log + vbNewLine + "Carga de datos..."
                        ' The When filters are tried in order, and only the first whose condition
                        ' holds handles the exception. When none of the conditions hold, the plain
                        ' Catch takes it and shows ex.ToString as well as the message.
                        Try
                            Dim t As String = ExceptionsTextBox.Text
                            If local = True Then
                                t = t + ";<local>"
                            End If
                            'Cargar los datos en WMI
                            WMIClass.IExplorerCarga(ComputerTextBox.Text, enabled, ProxyTextBox.Text + ":" + PortTextBox.Text,
                                           t)
                        Catch ex As Exception When ComputerTextBox.Text = ""
                            MsgBox("Error al cargar los datos a InternetExplorer, " +
                                   "el nombre del equipo al que pertenece no puede ser vacío " + ex.Message)
                            log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer, " +
                                   "el nombre del equipo al que pertenece no puede ser vacío " + ex.Message
                        Catch ex As Exception When enabled = ""
                            MsgBox("Error al cargar los datos a InternetExplorer, " +
                                   "no se ha elegido si se habilita o deshabilita " + ex.Message)
                            log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer, " +
                                   "no se ha elegido si se habilita o deshabilita " + ex.Message
                        Catch ex As Exception When ProxyTextBox.Text = ""
                            MsgBox("Error al cargar los datos a InternetExplorer, " +
                                   "el proxy no puede ser vacío " + ex.Message)
                            log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer, " +
                                   "el proxy no puede ser vacío " + ex.Message

                        Catch ex As Exception
                            MsgBox("Error al cargar los datos a InternetExplorer " + ex.Message + ex.ToString)

                            log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer " + ex.Message
                        End Try


                        ' The log is written and the form closed whether or not the call raised an
                        ' exception, and any error text has already been appended to log above.
                        log = log + vbNewLine + "Configuración cambiada"
                        GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", log, False, MessageBoxIcon.Asterisk)

                        Me.Cursor = Cursors.Default
                        Me.Close()
                    End If
                Else
                    log = log + vbNewLine + "Nombre del equipo:" + ComputerTextBox.Text
                    log = log + vbNewLine + "Estado, Habilitado(1)/Deshabilitado(0):" + enabled
                    log = log + vbNewLine + "Proxy:" + ProxyTextBox.Text
                    log = log + vbNewLine + "Excepciones:" + ExceptionsTextBox.Text
                    log = log + vbNewLine + "Carga de datos..."
                    Dim t As String = ExceptionsTextBox.Text
                    If local = True Then
                        t = t + ";<local>"
                    End If
                    Try
                        'Cargar los datos en WMI
                        WMIClass.IExplorerCarga(ComputerTextBox.Text, enabled, ProxyTextBox.Text + ":" + PortTextBox.Text,
                                       t)
                    Catch ex As Exception When ComputerTextBox.Text = ""
                        MsgBox("Error al cargar los datos a InternetExplorer, " +
                               "el nombre del equipo al que pertenece no puede ser vacío " + ex.Message)
                        log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer, " +
                               "el nombre del equipo al que pertenece no puede ser vacío " + ex.Message
                    Catch ex As Exception When enabled = ""
                        MsgBox("Error al cargar los datos a InternetExplorer, " +
                               "no se ha elegido si se habilita o deshabilita " + ex.Message)
                        log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer, " +
                               "no se ha elegido si se habilita o deshabilita " + ex.Message
                    Catch ex As Exception When ProxyTextBox.Text = ""
                        MsgBox("Error al cargar los datos a InternetExplorer, " +
                               "el proxy no puede ser vacío " + ex.Message)
                        log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer, " +
                               "el proxy no puede ser vacío " + ex.Message

                    Catch ex As Exception
                        ' This catch-all appends ex.Data.ToString to the message box, where the
                        ' matching catch in the other branch appends ex.ToString.
                        MsgBox("Error al cargar los datos a InternetExplorer " + ex.Message + ex.Data.ToString)

                        log = log + vbNewLine + "Error: al cargar los datos a InternetExplorer " + ex.Message
                    End Try


                    log = log + vbNewLine + "Configuración cambiada"
                    GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", log, False, MessageBoxIcon.Asterisk)

                    Me.Cursor = Cursors.Default
                    Me.Close()
                End If
            Else
                Me.Cursor = Cursors.Default
                MsgBox("No se ha establecido el equipo al que pertenece el Internet Explorer a configurar")
            End If
        Catch ex As Exception
            ' An exception not handled inside is logged with its message, and then End stops the
            ' whole application at once rather than just closing this form.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Sub


    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any edit to the name, including the space removal in SearchButton_Click, blocks Accept until
    ''' the next successful search.
    ''' </summary>
    Private Sub ComputerTextBox_TextChanged(sender As Object, e As System.EventArgs) Handles ComputerTextBox.TextChanged
        EquipoAceptado = False
    End Sub

    ''' <summary>
    ''' Keeps the edit controls off until SearchButton_Click has loaded data into them.
    ''' </summary>
    Private Sub IExplorer_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        'Poner los elementos de interfaz a no habilitados
        EnabledRadioButton.Enabled = False
        DisabledRadioButton.Enabled = False
        ProxyTextBox.Enabled = False
        ExceptionsTextBox.Enabled = False
        PortTextBox.Enabled = False

    End Sub

    'EXPRESIONES REGULARES Y TRATAMIENTO DE CADENAS
    Private Function checkRejexIP(ByVal strFindin As String) As Boolean
        'Comprueba que "Fuente" sea una cadena de texto con dirección IP

        Dim myRegex = New Regex("^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|25[0-5]|2[0-4]\d)$")

        If myRegex.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Accepts a host name made of dot-separated labels, each starting with a letter, ending with a
    ''' letter or digit, and holding hyphens only inside. "proxy" and "proxy-1.corp.local" match;
    ''' "-proxy", "proxy." and anything with a colon or port do not.
    ''' </summary>
    Private Function checkRejexProxy(ByVal strFindin As String) As Boolean
        'Comprueva que Fuente sea una direccion proxy

        Dim myRegex = New Regex("^(([a-zA-Z]|[a-zA-Z][a-zA-Z0-9\-]*[a-zA-Z0-9])\.)*([A-Za-z]|[A-Za-z][A-Za-z0-9\-]*[A-Za-z0-9])$")

        If myRegex.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Drops any key that is neither a number nor a control character, so Backspace still works
    ''' while letters and ":" are refused.
    ''' </summary>
    Private Sub PortTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles PortTextBox.KeyPress
        'Solo números
        If Char.IsNumber(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
End Class
