' Runs a four-step Windows Forms wizard that creates an Active Directory user in the container
' whose distinguished name is placed in DN_OU before the form loads. NextButton_Click and
' BackButton_Click move between the name, password, mail and summary panels by checking which one
' is Visible, docking it to Fill and hiding the others, so panel visibility is the wizard's
' position. The mail step appears only when GenericClass.CargarServidoresExch returns at least one
' server, and its combo selections feed the MailBoxStore property. On the summary step
' CrearUsuario creates the account through UserClass, then applies mailbox and password options
' and records failures in HayError, which the click handler reads to decide whether the form
' closes.
Imports System.DirectoryServices
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices.Marshal

''' <summary>
''' Holds the wizard's cross-step state in two public properties and one flag; callers must set
''' DN_OU before the form loads because the Load handler copies it into OULabel only once.
''' </summary>
Public Class NuevoUsuario
    ''' <summary>
    ''' DN del OU que llega al formulario
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DN_OU() As String
        Get
            Return m_DN_OU
        End Get
        Set(ByVal value As String)
            m_DN_OU = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for DN_OU; passed unchanged to UserClass.CreateAdAccount2 as the parent
    ''' container, and an empty value sends a creation exception to the container-specific catch in
    ''' CrearUsuario.
    ''' </summary>
    Private m_DN_OU As String

    ''' <summary>
    ''' Se almacena el MailBoxStore seleccionado
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MailBoxStore() As String
        Get
            Return m_MailBoxStore
        End Get
        Set(ByVal value As String)
            m_MailBoxStore = value
        End Set
    End Property
    ''' <summary>
    ''' Backing field for MailBoxStore; within this form it is written only by
    ''' MailboxStoreComboBox_SelectedIndexChanged and read into the HomeMDB entry of CrearUsuario's
    ''' property table, by CrearBuzon and by the creation log.
    ''' </summary>
    Private m_MailBoxStore As String

    ''' <summary>
    ''' Reset to False at the start of CrearUsuario and set to True by any of its catch blocks;
    ''' NextButton_Click reads it after a True result to choose between closing the form and staying
    ''' open on the panel the failing catch made visible.
    ''' </summary>
    Private HayError As Boolean = False

    ''' <summary>
    ''' Al cerrar se hace refresco del arbol
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NuevoUsuario_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, including Cancel, Me.Close after a successful finish and the
        ' window's own close button, so it is reached whether or not a user was created.
        Arbol.PropertiesClosed()
    End Sub
    ''' <summary>
    ''' Carga inicial del formulario
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LoadNuevoUsuario(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wizard starts on the name panel with both buttons disabled; NextButton is enabled
        ' later only by ComprobarHabilitarBotonSiguiente once the logon name and full name are
        ' both non-empty.
        NextButton.Text = "Siguiente>"
        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill
        PasswordPanel.Visible = False
        MailPanel.Visible = False
        ResumePanel.Visible = False
        NextButton.Enabled = False
        BackButton.Enabled = False
        ' DN_OU is read here only once, so a value assigned after loading is not shown in OULabel,
        ' although CrearUsuario still uses the current value.
        OULabel.Text = DN_OU
    End Sub
    ''' <summary>
    ''' Paso al siguiente panel dependiendo de la posición en la que se encuentre la wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click
        ' Branches are tested in the order Name, Password, Mail, Resume; each move docks the new
        ' panel to Fill, undocks the old one and swaps their Visible flags, so only one panel is
        ' meant to be visible at a time.
        If NamePanel.Visible Then
            Dim Valor As String = LogonNameTextBox.Text
            ' The directory lookup runs before the format checks, so a name that is already taken
            ' is reported even if it also contains forbidden characters.
            If UserClass.UserExists(Valor) Then
                MsgBox("El nombre de usuario ya existe en el dominio." + vbCrLf + "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo usuario")
            Else
                ' Both the logon name and the full name must pass checkRejexUName; either failure
                ' shows the same message and leaves the wizard on the name panel.
                If checkRejexUName(Valor) Then
                    If checkRejexUName(FullNameTextBox.Text) Then
                        NamePanel.Dock = DockStyle.None
                        PasswordPanel.Dock = DockStyle.Fill
                        PasswordPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    Else
                        MsgBox("El formato de los nombres no es el adecuado, no se puede añadir \/[]:;|=,+*?<>@ o """, MsgBoxStyle.OkOnly)
                    End If
                Else
                    MsgBox("El formato de los nombres no es el adecuado, no se puede añadir \/[]:;|=,+*?<>@ o """, MsgBoxStyle.OkOnly)
                End If

            End If

        ElseIf PasswordPanel.Visible Then
            ' ComprobarPasswords only requires the two boxes to match and be non-empty: "abc" and
            ' "abc" pass, "abc" and "abd" fail, and two empty boxes fail.
            If ComprobarPasswords() Then
                Dim listaServidores As List(Of String)
                ' The server list is queried again here rather than cached, and BackButton_Click
                ' repeats the same query so Back from the summary returns to the panel Next came
                ' from.
                listaServidores = GenericClass.CargarServidoresExch()
                If listaServidores.Count = 0 Then 'Si no hay servidores de exchange creados...
                    ' With no Exchange server the mail panel is skipped entirely and the summary
                    ' becomes the final step.
                    ResumePanel.Dock = DockStyle.Fill
                    PasswordPanel.Dock = DockStyle.None
                    ResumePanel.Visible = True
                    PasswordPanel.Visible = False
                    ' The Finalizar label marks the step on which the next click runs
                    ' CrearUsuario.
                    NextButton.Text = "Finalizar"
                Else
                    MailPanel.Dock = DockStyle.Fill
                    PasswordPanel.Dock = DockStyle.None
                    MailPanel.Visible = True
                    PasswordPanel.Visible = False
                End If
            Else
                Dim Texto As String
                Texto = "Las contraseñas no coinciden o no tienen nigún valor asignado."
                MsgBox(Texto, MsgBoxStyle.OkOnly, "Active Directory")
                ' Both boxes are cleared after a failed check so the pair is re-entered from
                ' scratch.
                PasswordTextBox.Text = ""
                ConfirmPasswordTextBox.Text = ""
            End If

        ElseIf MailPanel.Visible Then
            ' ComprobarPanelCorreo shows its own message on failure, so this branch only has to
            ' advance on success.
            If ComprobarPanelCorreo() Then
                ResumePanel.Dock = DockStyle.Fill
                MailPanel.Dock = DockStyle.None
                ResumePanel.Visible = True
                MailPanel.Visible = False
                NextButton.Text = "Finalizar"
            End If

        ElseIf ResumePanel.Visible Then

            ' The wait cursor covers all of CrearUsuario's directory work, which runs
            ' synchronously on the UI thread.
            Me.Cursor = Cursors.WaitCursor

            ' A False result means the account was not found after the creation attempt; the
            ' wizard then returns to the name panel with Back disabled, the same layout as at
            ' load.
            If Not CrearUsuario() Then
                Me.Cursor = Cursors.Default
                NextButton.Text = "Siguiente>"
                NamePanel.Dock = DockStyle.Fill
                PasswordPanel.Dock = DockStyle.None
                ResumePanel.Dock = DockStyle.None
                ResumePanel.Visible = False
                PasswordPanel.Visible = False
                NamePanel.Visible = True
                BackButton.Enabled = False
            Else
                Me.Cursor = Cursors.Default
                ' CrearUsuario returns True once the account exists even if a later option step
                ' failed, so HayError alone decides whether the form closes.
                If HayError = False Then
                    Me.Close()
                Else
                    ' Only the summary panel is hidden here; the panel left on screen is the one
                    ' the failing catch block in CrearUsuario made visible, and the button leaves
                    ' its Finalizar wording.
                    NextButton.Text = "Siguiente >"
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Boton atras. Vuelvo al paso anterior
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        ' Mirrors NextButton_Click in reverse; Back is disabled whenever the name panel shows
        ' because that is the first step.
        If PasswordPanel.Visible Then
            PasswordPanel.Dock = DockStyle.None
            NamePanel.Dock = DockStyle.Fill
            PasswordPanel.Visible = False
            NamePanel.Visible = True
            BackButton.Enabled = False
        ElseIf MailPanel.Visible Then
            PasswordPanel.Dock = DockStyle.Fill
            MailPanel.Dock = DockStyle.None
            PasswordPanel.Visible = True
            MailPanel.Visible = False
        ElseIf ResumePanel.Visible Then
            NextButton.Text = "Siguiente >"
            ResumePanel.Dock = DockStyle.None
            ' Chooses the previous step the same way NextButton_Click did: with no Exchange
            ' servers the summary was reached straight from the password panel.
            If GenericClass.CargarServidoresExch().Count = 0 Then
                PasswordPanel.Dock = DockStyle.Fill
                ResumePanel.Visible = False
                PasswordPanel.Visible = True
            Else
                MailPanel.Dock = DockStyle.Fill
                ResumePanel.Visible = False
                MailPanel.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Al hacer click en cancelar, cerramos el formulario
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Compruebo que las password coinciden y no sean ""
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComprobarPasswords() As Boolean
        ' The empty check only runs once the two entries are equal, so two empty boxes reach the
        ' inner test and return False there.
        If PasswordTextBox.Text = ConfirmPasswordTextBox.Text Then
            If PasswordTextBox.Text <> "" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' No pueden estar seleccionados a la vez la opcion de que el usuario tenga que cambiar la password en el primer acceso y que no expire nunca
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PassChangeCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PassChangeCheckBox.CheckedChanged
        ' The never-expires conflict is tested first, so with all three boxes checked only
        ' PassChangeCheckBox is cleared and the deny-change branch is not reached on that call.
        If (PassChangeCheckBox.Checked = True) And (NeverExpiresPassCheckBox.Checked = True) Then
            Dim strPrompt As String = "Has establecido que el password nunca expira." + vbCrLf + "El usuario no deberá cambiar el password al acceder la siguiente vez."
            MsgBox(strPrompt, MsgBoxStyle.OkOnly, "Directorio Activo")
            ' Clearing the box raises this handler again, which then finds both conditions false
            ' and does nothing.
            PassChangeCheckBox.Checked = False
        ElseIf (PassChangeCheckBox.Checked = True) And (CannotPassCheckBox.Checked = True) Then
            Dim strPrompt As String = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
            MsgBox(strPrompt, MsgBoxStyle.OkOnly, "Directorio Activo")
            ' Here the other box is cleared, keeping the must-change option just ticked; the
            ' CannotPassCheckBox handler then runs and finds no conflict.
            CannotPassCheckBox.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' No pueden estar seleccionados a la vez la opcion de que el usuario tenga que cambiar la password en el primer acceso y que el usuario no pueda cambiar el password
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CannotChangePassCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CannotPassCheckBox.CheckedChanged
        ' This handler clears the box just ticked, and the PassChange handler clears this same
        ' box, so whichever of the two is checked second, CannotPassCheckBox is the one unchecked.
        If (PassChangeCheckBox.Checked = True) And (CannotPassCheckBox.Checked = True) Then
            Dim strPrompt As String = "Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password."
            MsgBox(strPrompt, MsgBoxStyle.OkOnly, "Directorio Activo")
            CannotPassCheckBox.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' No pueden estar seleccionados a la vez la opcion de que el usuario tenga que cambiar la password en el primer acceso y que no expire nunca
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PassNeverExpiresCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeverExpiresPassCheckBox.CheckedChanged
        ' Both this handler and the PassChange handler clear PassChangeCheckBox, so must-change
        ' always yields to never-expires whatever the click order.
        If (PassChangeCheckBox.Checked = True) And (NeverExpiresPassCheckBox.Checked = True) Then
            Dim strPrompt As String
            strPrompt = "Si se establece que la contraseña del usuario no expira nunca." + vbCrLf + "El usuario no podrá cambiar el password en el siguiente acceso."
            MsgBox(strPrompt, MsgBoxStyle.OkOnly, "Directorio Activo")
            PassChangeCheckBox.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Cuando se escribe el campo nombre se escribe automaticamente en el nombre completo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FirstNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirstNameTextBox.TextChanged
        ActualizarFullNameTextBox()
    End Sub
    ''' <summary>
    ''' Cuando se escribe el campo apellidos se escribe automaticamente en el nombre completo
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LastNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LastNameTextBox.TextChanged
        ActualizarFullNameTextBox()
    End Sub
    ''' <summary>
    ''' Proceso para actualizar el campo nombre completo
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ActualizarFullNameTextBox()
        ' Builds the full name from the two fields: "Ana" and "Ruiz" give "Ana Ruiz", an empty
        ' first name gives "Ruiz", and an empty last name gives "Ana " with a trailing space,
        ' which still passes checkRejexUName.
        If FirstNameTextBox.Text = "" Then
            ' Assigning FullNameTextBox.Text raises FullNameTextBox_TextChanged, so the Next
            ' button state also follows edits to the first and last names; a full name typed by
            ' hand is overwritten by the next edit to either field.
            FullNameTextBox.Text = LastNameTextBox.Text
        Else
            FullNameTextBox.Text = FirstNameTextBox.Text + " " + LastNameTextBox.Text
        End If
    End Sub
    ''' <summary>
    ''' Si en el textbox del nombre de entrada hay algun valor, habilito el boton de siguiente, sino no
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LogonNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LogonNameTextBox.TextChanged
        ComprobarHabilitarBotonSiguiente()
    End Sub
    ''' <summary>
    ''' Si en el textbox del nombre completo hay algun valor, habilito el boton de siguiente, sino no
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FullNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FullNameTextBox.TextChanged
        ComprobarHabilitarBotonSiguiente()
    End Sub
    ''' <summary>
    ''' Booleano para habilitar el boton siguiente
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ComprobarHabilitarBotonSiguiente()
        ' Both sides are evaluated on each keystroke in either box; Next stays disabled while
        ' either is empty, for example when a logon name is typed before any first or last name.
        If FullNameTextBox.Text <> "" And LogonNameTextBox.Text <> "" Then
            NextButton.Enabled = True
        Else
            NextButton.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Funcion que crea un buzón a nivel de usuario
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CrearBuzon()
        ' Resolves the distinguished name by logon name, so this can only succeed once the account
        ' exists; a False result from MailClass.CreateMailbox shows a message, while True does
        ' nothing further.
        Dim UserDn As String
        UserDn = UserClass.GetUserDN(LogonNameTextBox.Text)
        If MailClass.CreateMailbox(UserDn, MailBoxStore) Then

        Else
            MsgBox("Error al crear el buzon para el usuario " + LogonNameTextBox.Text)
        End If
    End Sub
    ''' <summary>
    ''' Función para comprobar los elementos del panel del correo
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ComprobarPanelCorreo() As Boolean
        ' Only the displayed Text of the two combo boxes is checked, not SelectedItem; with the
        ' mailbox option unchecked the panel always passes.
        If MailBoxCheckBox.Checked Then
            If AliasTextBox.Text <> "" And ServerComboBox.Text <> "" And MailboxStoreComboBox.Text <> "" Then
                Return True
            Else
                MsgBox("Es necesario rellenar todos los campos")
                Return False
            End If
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Busco los servidores exchange del AD
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MailboxCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailBoxCheckBox.CheckedChanged
        ' Unchecking empties both combo lists, which keeps toggling the box off and on from
        ' duplicating servers because CargarServidores appends without clearing; the alias text is
        ' kept but disabled.
        If MailBoxCheckBox.Checked = False Then
            LimpiarComboBox()
            AliasTextBox.Enabled = False
            ServerComboBox.Enabled = False
            MailboxStoreComboBox.Enabled = False
        Else
            CargarServidores()
            AliasTextBox.Enabled = True
            ServerComboBox.Enabled = True
            MailboxStoreComboBox.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Limpio los combobox cuando se selecciona o se deselecciona el mailbox checkbox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LimpiarComboBox()
        ServerComboBox.Items.Clear()
        MailboxStoreComboBox.Items.Clear()
        ServerComboBox.Text = ""
        MailboxStoreComboBox.Text = ""
    End Sub
    ''' <summary>
    ''' Cargo los servidores de exchange del AD
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CargarServidores()
        ' Copies the list returned by GenericClass.CargarServidoresExch into ServerComboBox in the
        ' same order, under a wait cursor.
        Me.Cursor = Cursors.WaitCursor
        Dim ListaServidores As New List(Of String)
        ListaServidores = GenericClass.CargarServidoresExch()
        For i As Integer = 0 To ListaServidores.Count - 1
            ServerComboBox.Items.Add(ListaServidores(i))
        Next
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Selecciono el servidor, busco los mailbox stores y los cargo en el combobox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ServidorComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ServerComboBox.SelectedIndexChanged
        ' Selecting a server reloads the store list for that server, under a wait cursor.
        Cursor = Cursors.WaitCursor
        CargarMailboxStores()
        Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Busco los mailbox stores del servidor seleccionado y los cargo en el combobox
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CargarMailboxStores()
        Dim ListaMailBoxStores As New List(Of String)
        ' The selected server's display string is passed to GenericClass.CargarMailBoxes as it
        ' stands; the store list is cleared first so switching servers replaces the entries
        ' instead of appending.
        ListaMailBoxStores = GenericClass.CargarMailBoxes(ServerComboBox.SelectedItem.ToString)
        MailboxStoreComboBox.Items.Clear()
        For i As Integer = 0 To ListaMailBoxStores.Count - 1
            MailboxStoreComboBox.Items.Add(ListaMailBoxStores(i))
        Next
    End Sub
    ''' <summary>
    ''' Busco el nombre distinguido de la mailbox seleccionada, para posteriormente crearle un buzón
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MailboxStoreComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailboxStoreComboBox.SelectedIndexChanged
        ' Store items are split on "/" and the second part is the store name: "A/B" and "A/B/C"
        ' both pass "B" with the server string to GenericClass.GetMailBoxStoreName, whose result
        ' becomes MailBoxStore. An item with no slash leaves index 1 outside the array and throws.
        MailBoxStore = GenericClass.GetMailBoxStoreName(ServerComboBox.SelectedItem.ToString, MailboxStoreComboBox.SelectedItem.ToString.Split("/"c)(1))

    End Sub
    ''' <summary>
    ''' Muestro un resumen de lo que va a hacer la wizard
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ResumePanel_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResumePanel.VisibleChanged
        ' Fires on every Visible change, hides included, so the text is rebuilt only when the
        ' panel becomes visible; each option line starts empty and keeps its place in the summary
        ' when unchecked, leaving a blank line.
        Dim pccl As String
        Dim nepcl As String
        Dim cplcl As String
        Dim dalcl As String
        Dim mbscl As String
        pccl = ""
        nepcl = ""
        cplcl = ""
        dalcl = ""
        mbscl = ""
        If ResumePanel.Visible Then
            If PassChangeCheckBox.Checked Then
                pccl = "El usuario ha de cambiar el password en el siguiente Login"
            End If
            If NeverExpiresPassCheckBox.Checked Then
                nepcl = "El password nunca expira"
            End If
            If CannotPassCheckBox.Checked Then
                cplcl = "El usuario no puede cambiar el password"
            End If
            If DisabledAccountCheckBox.Checked Then
                dalcl = "La cuenta está deshabilitada"
            End If
            If MailBoxCheckBox.Checked Then
                mbscl = "Alias: " + AliasTextBox.Text + vbCrLf
                mbscl = mbscl + "Se creara un buzon de Exchange en el almacen " + vbCrLf
                ' Only the last slash-separated segment of the server text is shown, so "A/B"
                ' shows "B"; a text without a slash is shown whole because Split then returns a
                ' single element.
                Dim strSplit() As String = ServerComboBox.Text.Split("/"c)
                mbscl = mbscl + strSplit(strSplit.Count - 1) + "/" + MailboxStoreComboBox.Text + vbCrLf
            End If
            ' The summary reads the boxes' current values, so going Back and then Next again
            ' always shows the latest edits.
            ResumeTextBox.Text = "Full name: " & FullNameTextBox.Text & vbCrLf & "User logon name: " & LogonNameTextBox.Text & vbCrLf & pccl & vbCrLf & nepcl & vbCrLf & cplcl & vbCrLf & dalcl & vbCrLf & mbscl
        End If
    End Sub
    ''' <summary>
    ''' Proceso de creación del usuario
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CrearUsuario()
        ' Builds a log while it works, creates the account, confirms it with a fresh lookup, then
        ' applies each optional setting in turn; each step has its own Try, so a failure is shown,
        ' logged and flagged in HayError without stopping the later steps.
        Try
            'Log
            Dim log As String
            ' Cleared first so a failure from an earlier Finalizar attempt cannot keep a later
            ' successful run from closing the form.
            HayError = False
            log = "-------Crear Usuario-------" & vbCrLf & "Datos del Usuario"

            ' Only the sn, displayName and mailNickname entries are read back below; the seven
            ' keys are distinct, so none of the Add calls meets an existing key.
            Dim prpList As New Hashtable
            prpList.Add("givenName", FirstNameTextBox.Text)
            prpList.Add("sn", LastNameTextBox.Text)
            prpList.Add("displayName", FullNameTextBox.Text)
            prpList.Add("samAccountName", LogonNameTextBox.Text)
            prpList.Add("password", PasswordTextBox.Text)
            prpList.Add("HomeMDB", MailBoxStore)
            prpList.Add("mailNickname", AliasTextBox.Text)

            ' The password goes into the log as a fixed mask, never as the typed value.
            log = log & vbCrLf & "nombre:" & FirstNameTextBox.Text & vbCrLf & _
                "apellido:" & LastNameTextBox.Text & vbCrLf & _
                "nombre de login:" & LogonNameTextBox.Text & vbCrLf & _
                "password:" & "********"

            log = log & vbCrLf & "Creando el usuario..."
            ' Checked again after the name step because the directory can change while the wizard
            ' is open; on the taken-name path only a message is shown and no Return statement
            ' runs.
            If UserClass.UserExists(LogonNameTextBox.Text) = False Then
                'Se crea la cuenta en el contenedor padre indicado por DN_OU
                Try
                    ' Arguments are logon name, password, first name, parent container and full
                    ' name; the last name is written separately below, and only when non-empty.
                    UserClass.CreateAdAccount2(LogonNameTextBox.Text, _
                                           PasswordTextBox.Text, _
                                           FirstNameTextBox.Text, _
                                           DN_OU, _
                                           FullNameTextBox.Text)
                Catch excLogonname As Exception When LogonNameTextBox.Text = ""
                    ' Catch filters are tested top to bottom, so with an empty logon name this
                    ' block handles the failure even if the password or container is also empty;
                    ' no catch here rethrows, so execution always goes on to the existence check.
                    MsgBox("Error al crear el usuario, el nombre de login no puede ser vacio " + excLogonname.Message)
                    log = log & vbCrLf & "Error: al crear el usuario, el nombre de login no puede ser vacio " + excLogonname.Message
                    HayError = True
                    PasswordPanel.Dock = DockStyle.None
                    NamePanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = False
                    NamePanel.Visible = True
                    BackButton.Enabled = True
                Catch excPassword As Exception When PasswordTextBox.Text = ""
                    MsgBox("Error al crear el usuario, el password no puede ser vacio " + excPassword.Message)
                    log = log & vbCrLf & "Error: al crear el usuario, el password no puede ser vacio " + excPassword.Message
                    HayError = True
                    NamePanel.Dock = DockStyle.None
                    PasswordPanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = True
                    NamePanel.Visible = False
                    BackButton.Enabled = True
                Catch ex2 As Exception When (DN_OU = "")
                    MsgBox("Error al crear el usuario, la dirección en la que se crea el nuevo usuario no puede ser vacio " + ex2.Message)
                    log = log & vbCrLf & "Error: al crear el usuario, la dirección en la que se crea el nuevo usuario no puede ser vacio " + ex2.Message
                    HayError = True
                    PasswordPanel.Dock = DockStyle.None
                    NamePanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = False
                    NamePanel.Visible = True
                    BackButton.Enabled = True
                Catch ex As Exception
                    MsgBox("Error al crear el usuario " + ex.Message)
                    log = log & vbCrLf & "Error: al crear el usuario " + ex.Message
                    HayError = True
                    PasswordPanel.Dock = DockStyle.None
                    NamePanel.Dock = DockStyle.Fill
                    PasswordPanel.Visible = False
                    NamePanel.Visible = True
                    BackButton.Enabled = True

                End Try

                'Se comprueba por el sAMAccountName que el usuario se ha creado
                If UserClass.UserExists(LogonNameTextBox.Text) Then
                    log = log & vbCrLf & "Usuario creado"
                    ' sn is written only for a non-empty last name, while displayName is always
                    ' written with the full name from the name step.
                    If LastNameTextBox.Text <> "" Then UserClass.SetUserProperty(LogonNameTextBox.Text, "sn", prpList("sn"))
                    UserClass.SetUserProperty(LogonNameTextBox.Text, "displayName", prpList("displayName"))

                    If MailBoxCheckBox.Checked Then
                        log = log & vbCrLf & "Estableciendo mail del usuario y creando el buzón..."

                        Try
                            ' The store name is again the part after the first slash of the
                            ' selected item, the same rule used when MailBoxStore was set, while
                            ' the server is passed as its full display string; an item without a
                            ' slash throws here and is handled by one of the catches below.
                            Dim SplitMailBoxStore() As String = MailboxStoreComboBox.SelectedItem.ToString.Split("/"c)
                            UserClass.SetUserProperty(LogonNameTextBox.Text, "mailNickname", prpList("mailNickname"))
                            MailClass.User_MailEnable(LogonNameTextBox.Text, SplitMailBoxStore(1), ServerComboBox.SelectedItem.ToString)
                        Catch exp As Exception When (LogonNameTextBox.Text = "")
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario, el nombre de login debe tener algun valor " + exp.Message)
                            log = log & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario, el nombre de login debe tener algun valor " + exp.Message
                            HayError = True
                            PasswordPanel.Dock = DockStyle.None
                            NamePanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = False
                            NamePanel.Visible = True
                            BackButton.Enabled = True
                        Catch exp2 As Exception When (MailboxStoreComboBox.SelectedItem.ToString = "")
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario, el nombre de mailstore debe tener algun valor " + exp2.Message)
                            log = log & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario, el nombre de mailstore debe tener algun valor " + exp2.Message
                            HayError = True
                            ' Mailbox failures not tied to the logon name move the wizard to the
                            ' mail panel so the server and store can be chosen again.
                            NamePanel.Dock = DockStyle.None
                            MailPanel.Dock = DockStyle.Fill
                            MailPanel.Visible = True
                            NamePanel.Visible = False
                            PasswordPanel.Visible = False
                        Catch exp3 As Exception When (ServerComboBox.SelectedItem.ToString = "")
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario, el nombre de servidor debe tener algun valor " + exp3.Message)
                            log = log & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario, el nombre de servidor debe tener algun valor " + exp3.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            MailPanel.Dock = DockStyle.Fill
                            MailPanel.Visible = True
                            NamePanel.Visible = False
                            PasswordPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al habilitar el correo y crear el buzón del usuario " + ex.Message)
                            log = log & vbCrLf & "Error: al habilitar el correo y crear el buzón del usuario " + ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            MailPanel.Dock = DockStyle.Fill
                            MailPanel.Visible = True
                            NamePanel.Visible = False
                            PasswordPanel.Visible = False

                        End Try

                        ' Appended whether or not the mailbox step threw, so after a failure the
                        ' log holds both the error line and this summary.
                        log = log & vbCrLf & "Con buzón de correo" & vbCrLf & "Home del buzón:" & MailBoxStore & vbCrLf & "nickname:" & AliasTextBox.Text

                    End If

                    ' The entry is fetched once and shared by the must-change, deny-change and
                    ' never-expires steps, whose filters test it for Nothing; DisableAccount works
                    ' from the logon name instead.
                    Dim entryUser As DirectoryEntry
                    entryUser = UserClass.getUserDirectoryEntry(LogonNameTextBox.Text)
                    If PassChangeCheckBox.Checked Then
                        Try
                            ' Failures in the password-option steps all return the wizard to the
                            ' password panel with Back enabled.
                            UserClass.MustChangePasswordNextLogon(entryUser)
                        Catch ex2 As Exception When (entryUser Is Nothing)
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " + ex2.Message)
                            log = log & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " + ex2.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez " + ex.Message)
                            log = log & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez " + ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try
                        ' Like the mailbox summary, this line is appended even if
                        ' MustChangePasswordNextLogon threw.
                        log = log & vbCrLf & "El usuario debe cambiar el password"
                    Else
                        ' In Active Directory, writing -1 to pwdLastSet stamps the current time,
                        ' so the user is not forced to change the password at next logon.
                        log = log & vbCrLf & "El usuario no tiene que cambiar el password en el primer acceso"
                        Try
                            ' The value goes through SetUserPropertyInt by logon name rather than
                            ' through entryUser, so this branch does not rely on the shared entry.
                            UserClass.SetUserPropertyInt(LogonNameTextBox.Text, "pwdLastSet", -1)
                        Catch ex3 As Exception When LogonNameTextBox.Text = ""
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " + ex3.Message)
                            log = log & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez, El usuario no puede ser nulo " + ex3.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el usuario tenga que actualizar el password al acceder por primera vez " + ex.Message)
                            log = log & vbCrLf & "Error: al establecer que el usuario tenga que actualizar el password al acceder por primera vez " + ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try

                    End If

                    ' optionally check to see if the user should be allowed to change their own password
                    If CannotPassCheckBox.Checked Then
                        Try
                            ' The checkbox handlers keep this option and PassChangeCheckBox from
                            ' both being checked, so it is never applied together with the forced
                            ' change above.
                            UserClass.DenyChangePassword(entryUser)
                        Catch ex2 As Exception When (entryUser Is Nothing)
                            MsgBox("Error al establecer que el usuario no pueda actualizar el password, El usuario no puede ser nulo " + ex2.Message)
                            log = log & vbCrLf & "Error: al establecer que el usuario no pueda actualizar el password, El usuario no puede ser nulo " + ex2.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el usuario no pueda actualizar el password " + ex.Message)
                            log = log & vbCrLf & "Error: al establecer que el usuario no pueda actualizar el password " + ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try
                        log = log & vbCrLf & "El usuario no puede cambiar el password"
                    End If

                    If NeverExpiresPassCheckBox.Checked Then
                        Try
                            ' The checkbox handlers likewise keep never-expires and must-change
                            ' exclusive, so this never combines with MustChangePasswordNextLogon.
                            UserClass.DontExpirePassword(entryUser)
                        Catch ex2 As Exception When (entryUser Is Nothing)
                            MsgBox("Error al establecer que el password del usuario no expire nunca, El usuario no puede ser nulo " + ex2.Message)
                            log = log & vbCrLf & "Error: al establecer que el password del usuario no expire nunca, El usuario no puede ser nulo " + ex2.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al establecer que el password del usuario no expire nunca " + ex.Message)
                            log = log & vbCrLf & "Error: al establecer que el password del usuario no expire nunca " + ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try

                        log = log & vbCrLf & "El password del usuario no expira"
                    End If

                    If DisabledAccountCheckBox.Checked Then
                        Try
                            ' Disabling is the last directory change, made after all password
                            ' settings, and is addressed by logon name.
                            UserClass.DisableAccount(LogonNameTextBox.Text)
                        Catch exp As Exception When (LogonNameTextBox.Text = "")
                            MsgBox("Error al deshabilitar la nueva cuenta de usuario, el nombre de login del usuario no puede ser vacío " + exp.Message)
                            log = log & vbCrLf & "Error: al deshabilitar la nueva cuenta de usuario, el nombre de login del usuario no puede ser vacío " + exp.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        Catch ex As Exception
                            MsgBox("Error al deshabilitar la nueva cuenta de usuario " + ex.Message)
                            log = log & vbCrLf & "Error: al deshabilitar la nueva cuenta de usuario " + ex.Message
                            HayError = True
                            NamePanel.Dock = DockStyle.None
                            PasswordPanel.Dock = DockStyle.Fill
                            PasswordPanel.Visible = True
                            NamePanel.Visible = False
                            BackButton.Enabled = True
                        End Try

                        log = log & vbCrLf & "Cuenta del usuario deshabilitada"
                    End If

                    ' The log file is written only on the path where the account was found after
                    ' creation; the False and taken-name paths show messages but write no log
                    ' here.
                    GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", log, False, MessageBoxIcon.Information)

                    ' True only means the account exists; HayError carries whether any optional
                    ' step failed.
                    Return True

                Else
                    ' Reached when the account is still missing after CreateAdAccount2; the caller
                    ' then sends the wizard back to the name panel.
                    Return False
                End If

            Else
                MsgBox("El nombre de usuario ya pertenece al directorio activo")
            End If
        Catch ex As Exception
            ' Any exception not handled by the inner Try blocks, such as one from
            ' UserClass.UserExists or getUserDirectoryEntry, is written to the log, and the End
            ' statement that follows terminates the whole application immediately.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Function
    ''' <summary>
    ''' Función que me comprueba si la cadena pasada corresponde a los caracteres permitidos
    ''' </summary>
    ''' <param name="strFindin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        ' Rejects \ / [ ] : ; | = , + * ? < > @ and the double quote; spaces are allowed. "Ana Ruiz"
        ' matches, "a,b" does not, and an empty string does not because + needs at least one
        ' character.
        Dim Validate As New Regex("^([^\\/\[\]:;\|=,\+\*\?<>@""])+$")
        If Validate.IsMatch(strFindin) = True Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
