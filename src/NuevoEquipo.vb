' Runs a three-step wizard form that creates a computer account in a directory container. The
' steps are a name step, a step for an optional managing object and network-boot GUID, and a
' summary step. NextButton_Click works out the current step from which panel is visible and moves
' forward; on the summary step it calls crearequipo, which creates the account, enables it,
' optionally grants rights to the chosen object and writes the GUID. DN_OU must be set before the
' form loads. Failures set HayError, which keeps the form open, and the catch blocks move the
' wizard back to the step whose input failed.
Imports System.Text.RegularExpressions
Public Class NuevoEquipo
    ''' <summary>
    ''' Object that gets rights over the new computer. It is set by loadObjectAdmin or by
    ''' ChangeButton_Click from the picker's logU, and crearequipo reads it only once UserMTextBox
    ''' no longer holds the default text.
    ''' </summary>
    Public administrador As String
    Private bool As Boolean = False
    ''' <summary>
    ''' Cleared at the start of crearequipo and set on each of its failure paths; NextButton_Click
    ''' closes the form only while this stays False.
    ''' </summary>
    Private HayError As Boolean = False
    ''' <summary>
    ''' Call this before showing the form to preset the managing object. crearequipo still skips the
    ''' rights step while UserMTextBox shows its default text.
    ''' </summary>
    Friend Sub loadObjectAdmin(ByVal user As String)
        administrador = user
    End Sub
    
    ''' <summary>
    ''' Container where the new account is created. Load copies it into OULabel, so it must be
    ''' assigned before the form is shown. If it is empty and creation throws, crearequipo uses its
    ''' dedicated catch.
    ''' </summary>
    Private _DN_OU As String
    Public Property DN_OU() As String
        Get
            Return _DN_OU
        End Get
        Set(ByVal value As String)
            _DN_OU = value
        End Set
    End Property


    Private _MailBoxStore As String
    Public Property MailBoxStore() As String
        Get
            Return _MailBoxStore
        End Get
        Set(ByVal value As String)
            _MailBoxStore = value
        End Set
    End Property

    Private Sub NuevoEquipo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whether the wizard finishes, the user cancels or CancelButton is
        ' pressed.
        Arbol.PropertiesClosed()
    End Sub

    ''' <summary>
    ''' Starts on the name step with Next and Back disabled; Next turns on only when
    ''' NameTextBox_TextChanged sees text. The placeholder "Default: Domain Admins" matters:
    ''' crearequipo tests for "Default" to decide whether to grant rights.
    ''' </summary>
    Private Sub NuevoEquipo_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        NextButton.Text = "Siguiente>"
        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        ResumePanel.Visible = False
        NextButton.Enabled = False

        BackButton.Enabled = False
        OULabel.Text = DN_OU
        If UserMTextBox.Text = "" Then
            UserMTextBox.Text = "Default: Domain Admins"
        End If
    End Sub

    Private Sub NextButton_Click(sender As System.Object, e As System.EventArgs) Handles NextButton.Click
        ' Which panel is visible is the only record of the current step, so exactly one panel must
        ' be visible for the right branch to run.
        If NamePanel.Visible = True Then
            Dim tempName As String = NameTextBox.Text
            ' A name is rejected if any computer, user or group already uses it. VB's Or does not
            ' short-circuit, so all three lookups run before the format check.
            If GenericClass.ComputerExists(tempName) = True Or (UserClass.UserNameExists(tempName) = True Or groupClass.GroupExists(tempName) = True) Then
                MsgBox("El nombre de equipo ya existe en el dominio." & vbNewLine & "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo usuario")
            Else
                ' Only a free name reaches the format check. For example, "PC-01" passes, while
                ' "PC_01" fails because of the underscore.
                If Not (checkRejexCName(tempName)) Then
                    MsgBox("El nombre de equipo no tiene el formato adecuado, solo se pueden utilizar letras, números o el símbolo -" & vbNewLine & "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo usuario")
                Else
                    NamePanel.Dock = DockStyle.None
                    ManagedByPanel.Dock = DockStyle.Fill
                    ManagedByPanel.Visible = True
                    NamePanel.Visible = False
                    BackButton.Enabled = True
                End If
            End If
        ElseIf ManagedByPanel.Visible = True Then
            ResumePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None
            ResumePanel.Visible = True
            ManagedByPanel.Visible = False
            ' Relabelling Next to "Finalizar" marks the summary step, whose next click runs the
            ' creation.
            NextButton.Text = "Finalizar"
        Else
            If ResumePanel.Visible = True Then
                ' The wait cursor covers the directory calls. If crearequipo hits its outer catch,
                ' the application ends and the cursor is never restored.
                Me.Cursor = Cursors.WaitCursor
                crearequipo()
                Me.Cursor = Cursors.Default
                ' After a failure the form stays open on whichever step the catch block chose, so
                ' the user can correct the input and press Next again.
                If Not HayError Then
                    Me.Close()
                End If
            End If
        End If
    End Sub

    Private Sub BackButton_Click(sender As System.Object, e As System.EventArgs) Handles BackButton.Click
        ' Back moves one step, mirroring the Next transitions. Leaving the summary step restores
        ' the "Siguiente >" label that NextButton_Click replaced.
        If ManagedByPanel.Visible = True Then
            NamePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None
            NamePanel.Visible = True
            ManagedByPanel.Visible = False
        ElseIf ResumePanel.Visible = True Then
            NextButton.Text = "Siguiente >"
            ResumePanel.Dock = DockStyle.None
            ManagedByPanel.Dock = DockStyle.Fill
            ResumePanel.Visible = False
            ManagedByPanel.Visible = True
        End If
    End Sub

    Private Sub CancelButton_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the name step gates Next here; the GUID handlers change the same button on the second
    ''' step.
    ''' </summary>
    Private Sub NameTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles NameTextBox.TextChanged
        If NameTextBox.Text <> "" Then
            NextButton.Enabled = True
        Else
            NextButton.Enabled = False
        End If
    End Sub

    Private Sub ChangeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeButton.Click
        ' Opens the picker limited by "usergroup"; an empty logU afterwards means nothing was
        ' chosen and the previous selection is kept.
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        If Añadir.logU <> "" Then
            administrador = Añadir.logU
            UserMTextBox.ReadOnly = False
            ' The chosen name is looked up as a user first. If that gives an empty canonicalName,
            ' it is tried as a group. ReadOnly is lifted only while the text is written.
            UserMTextBox.Text = UserClass.GetUserPropertyRefresh(administrador, "canonicalName")
            If UserMTextBox.Text = "" Then
                UserMTextBox.Text = groupClass.GetGroupPropertyRefresh(administrador, "canonicalName")
            End If
            UserMTextBox.ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' Fires both when the panel hides and when it shows; the summary is rebuilt only on show.
    ''' Whether the GUID line appears depends on GuidTextBox text, not on the checkbox.
    ''' </summary>
    Private Sub ResumePanel_VisibleChanged(sender As System.Object, e As System.EventArgs) Handles ResumePanel.VisibleChanged
        If ResumePanel.Visible = True Then
            Dim cadena As String = "", guid As String = "", [resume] As String = ""
            cadena = NameTextBox.Text
            guid = GuidTextBox.Text

            If guid <> "" Then
                [resume] = "Full name: " + cadena + vbNewLine + "Este es un PC administrado: " + vbNewLine + "GUID:{" + guid + "}"
            Else
                [resume] = "Full name: " + cadena
            End If
            ResumeTextBox.Text = [resume]
        End If
    End Sub
    Private Sub ManagedByCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ManagedByCheckBox.CheckedChanged
        If ManagedByCheckBox.Checked = True Then
            GuidTextBox.Enabled = True
            ' The pattern accepts only hex digits from start to end, and the length test below
            ' demands exactly 32. For example, "00112233445566778899AABBCCDDEEFF" enables Next,
            ' while a 32-character value containing "g" does not.
            Dim esHex As Boolean = Regex.IsMatch(GuidTextBox.Text, "\A\b[0-9a-fA-F]+\b\Z")

            If (GuidTextBox.Text.Length = 32) And (esHex = True) Then
                NextButton.Enabled = True
            Else
                NextButton.Enabled = False
            End If
        Else
            GuidTextBox.Enabled = False
            ' Unchecking always re-enables Next, whatever the GUID box holds, because crearequipo
            ' writes the GUID only when the box is checked.
            NextButton.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Creates the account, then re-checks that it exists before enabling it and applying the
    ''' optional rights and GUID steps. Progress is collected in Log, and HayError and the wizard
    ''' panels are updated on each failure. It returns True whenever the account exists after
    ''' creation, even if the rights or GUID step failed; callers must read HayError to tell these
    ''' cases apart.
    ''' </summary>
    Public Function crearequipo() As Boolean
        Try
            ' Reset here so a failure from an earlier attempt does not keep the form open after a
            ' successful retry.
            HayError = False
            Dim Resultado As Boolean
            Dim Log As String = "-------Crear Equipo-------" + vbNewLine + "Datos del Equipo"
            Log = Log + vbNewLine + "Nombre del equipo:" + NameTextBox.Text
            Log = Log + vbNewLine + "Se crea el equipo..."

            Try
                ' The When filters are tried in order, so an empty name takes precedence over an
                ' empty DN_OU. Each branch resets the wizard to the name step with Next disabled
                ' until the name is edited.
                GenericClass.CreateComputer(NameTextBox.Text, DN_OU)
            Catch ex As Exception When NameTextBox.Text = ""
                MsgBox("Error al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                Log = Log + vbNewLine + "Error: al crear un nuevo equipo, el nombre del equipo no puede ser vacío " + ex.Message
                HayError = True
                NextButton.Text = "Siguiente >"
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception When DN_OU = ""
                MsgBox("Error al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message)
                Log = Log + vbNewLine + "Error: al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " + ex.Message
                HayError = True
                NextButton.Text = "Siguiente >"
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception
                MsgBox("Error al crear un nuevo equipo " & ex.Message)
                Log = Log + vbNewLine + "Error: al crear un nuevo equipo " + ex.Message
                HayError = True
                NextButton.Text = "Siguiente >"
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            End Try



            ' This point is reached even after a caught creation error. This existence check, not
            ' the exception, decides whether the remaining steps run.
            If GenericClass.ComputerExists(NameTextBox.Text) = True Then
                ' Computer accounts are addressed by the computer name plus a trailing "$", as
                ' with directory sAMAccountName values; the rights and GUID calls below use the
                ' same form.
                GenericClass.EnableAccount(NameTextBox.Text + "$")
                Log = Log + vbNewLine + "Equipo creado"
                ' The rights step is skipped while the box still shows the "Default: …"
                ' placeholder, meaning no object was picked through ChangeButton_Click.
                If UserMTextBox.Text.Contains("Default") = False Then
                    Try
                        GenericClass.RightsComputer(NameTextBox.Text + "$", administrador)
                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message)
                        Log = Log + vbNewLine + "Error: al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " + ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente >"
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When administrador = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message)
                        Log = Log + vbNewLine + "Error: al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " + ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True

                    Catch ex As Exception
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message)
                        Log = Log + vbNewLine + "Error: al conceder permisos de administrador sobre el equipo a un objeto " + ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    End Try
                    
                    ' This line is appended even when the rights call failed, so the log records
                    ' the intended administrator, not a confirmed grant.
                    Log = Log + vbNewLine + "Administrador del equipo" + administrador
                End If
                If ManagedByCheckBox.Checked Then
                    Try
                        ' The 32-character hex text from GuidTextBox is written to netbootGUID
                        ' through the hex-specific setter; the Next-button checks only enforce the
                        ' length and characters.
                        GenericClass.SetComputerPropertyHex(NameTextBox.Text + "$", "netbootGUID", GuidTextBox.Text)
                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                        Log = Log + vbNewLine + "Error: al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " + ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente >"
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When GuidTextBox.Text = ""
                        MsgBox("Error al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message)
                        Log = Log + vbNewLine + "Error: al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " + ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    Catch ex As Exception
                        MsgBox("Error al asignar el GUID al equipo " & ex.Message)
                        Log = Log + vbNewLine + "Error: al asignar el GUID al equipo " + ex.Message
                        HayError = True
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    End Try

                    Log = Log + vbNewLine + "GUID del equipo" + GuidTextBox.Text
                End If
                ' The log file under the application folder is written only on this branch. When
                ' the account cannot be found afterwards, nothing is logged.
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", Log, False, MessageBoxIcon.Asterisk)
                Resultado = True
            Else
                ' The catch blocks above may already have shown a message; this one covers the
                ' account not existing after the create attempt.
                MsgBox("Error al crear al equipo.")
                HayError = True
                Resultado = False
            End If
            Return Resultado
        Catch ex As Exception
            ' Any exception not handled inside is logged, and then End terminates the whole
            ' application at once instead of returning to the wizard.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try
    End Function

    Private Sub GuidTextBox_TextChanged(sender As System.Object, e As System.EventArgs) Handles GuidTextBox.TextChanged
        ' Applies the same 32-hex-digit rule on every edit, whether or not ManagedByCheckBox is
        ' checked.
        Dim esHex As Boolean = Regex.IsMatch(GuidTextBox.Text, "\A\b[0-9a-fA-F]+\b\Z")

        If (GuidTextBox.Text.Length = 32) And (esHex = True) Then
            NextButton.Enabled = True
        Else
            NextButton.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Accepts one or more ASCII letters, digits or hyphens. An empty string fails because of the
    ''' "+", and accented letters such as "ñ" fail too.
    ''' </summary>
    Private Function checkRejexCName(strFindin As String) As Boolean
        'letters, digit, "-" is permitted
        Dim rgExp As Regex = New Regex("^([0-9a-zA-Z]|-)+$")
        If rgExp.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
