' A three-step wizard form that creates a computer account in the directory. The first panel takes
' the name, the second picks an administrator and an optional netboot GUID, and the third shows a
' summary and runs the creation. Steps are switched by docking the current panel to Fill and
' hiding the others, and the Next and Back handlers work out the current step from which panel is
' visible. crearequipo does the directory work and reports failure through HayError, which the
' Next handler reads to decide whether the form may close.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Public Class NUsuario
    ''' <summary>
    ''' Container DN in which the computer is created; it is copied to OULabel on load and passed to
    ''' CreateComputer, so it must be set before the form is shown.
    ''' </summary>
    Public Property DN_OU() As String
    Public Property MailBoxStore() As String
    ''' <summary>
    ''' Object that is granted admin rights on the new computer; ChangeButton reads it right after
    ''' Añadir.ShowDialog returns, so it must be set by then, through loadObjectAdmin or directly.
    ''' </summary>
    Public administrador As String
    ''' <summary>
    ''' Set by crearequipo whenever any step fails; while it is True, the finish click leaves the
    ''' form open on the panel the error handler chose.
    ''' </summary>
    Private HayError As Boolean = False

    Friend Sub loadObjectAdmin(ByVal user As String)
        Me.administrador = user
        MsgBox("loadObjectAdmin: " & Me.administrador)
    End Sub

    ''' <summary>
    ''' Starts on the name step with Next disabled until a name is typed. The "Default" placeholder
    ''' matters later, because crearequipo skips granting rights whenever UserMTextBox contains
    ''' "Default".
    ''' </summary>
    Private Sub LoadNuevoUsuario(sender As Object, e As EventArgs) Handles Me.Load
        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill
        ManagedByPanel.Visible = False
        ResumePanel.Visible = False
        NextButton.Enabled = False
        BackButton.Enabled = False
        Me.OULabel.Text = DN_OU
        If UserMTextBox.Text = "" Then
            UserMTextBox.Text = "Default: Domain Admins"
        End If
    End Sub

    Private Sub NextButton_Click(sender As Object, e As EventArgs) Handles NextButton.Click
        If NamePanel.Visible = True Then
            Dim nombre As String = NameTextBox.Text
            ' Checks both the bare name and the name with a trailing "$", since crearequipo
            ' creates and looks up the account with that suffix.
            If ComputerExists(nombre) OrElse ComputerExists(nombre + "$") Then
                MsgBox("El nombre de equipo ya existe en el dominio." & vbCrLf & "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo usuario")
            Else
                NamePanel.Dock = DockStyle.None
                ManagedByPanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = True
                NamePanel.Visible = False
                BackButton.Enabled = True
            End If

        ElseIf ManagedByPanel.Visible = True Then
            ' Making ResumePanel visible fires ResumePanel_VisibleChanged, which fills the summary
            ' text before the user sees it.
            ResumePanel.Dock = DockStyle.Fill
            ManagedByPanel.Dock = DockStyle.None
            ResumePanel.Visible = True
            ManagedByPanel.Visible = False
            'Next button changes to finish
            NextButton.Text = "Finalizar"
        ElseIf ResumePanel.Visible = True Then
            ' crearequipo may already have moved the wizard back to an earlier panel on error; the
            ' close decision relies only on HayError, not on the returned value.
            If crearequipo() Then
                MsgBox("equipo creado")
            End If
            If Not HayError Then
                Me.Close()
            End If
        End If

    End Sub

    Private Sub BackButton_Click(sender As Object, e As EventArgs) Handles BackButton.Click
        ' Mirrors the Next handler in reverse. Leaving the summary restores the Next caption,
        ' because "Finalizar" is only meant for the last step.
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

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Enables Next once the box has text. Emptying the box again does not disable it, so an empty
    ''' name can still reach crearequipo, which has catch branches for that case.
    ''' </summary>
    Private Sub NameTextBox_TextChanged(sender As Object, e As EventArgs) Handles NameTextBox.TextChanged
        If NameTextBox.Text <> "" Then
            NextButton.Enabled = True
        End If
    End Sub

    Private Sub ChangeButton_Click(sender As Object, e As EventArgs) Handles ChangeButton.Click
        ' Opens the picker restricted through Solo("usergroup"). The canonicalName of the chosen
        ' object is then shown, and ReadOnly is lifted only for the moment of assignment.
        Añadir.Solo("usergroup")
        Añadir.ShowDialog()
        MsgBox(administrador)
        If Not (administrador = "") Then
            UserMTextBox.ReadOnly = False
            UserMTextBox.Text = GetUserPropertyRefresh(administrador, "canonicalName")
            UserMTextBox.ReadOnly = True
        End If
    End Sub

    Private Sub ResumePanel_VisibleChanged(sender As Object, e As EventArgs) Handles ResumePanel.VisibleChanged
        ' Rebuilt each time the panel becomes visible, so edits made after going Back are
        ' reflected. Example: name PC01 and GUID abc give three lines ending in "GUID:{abc}"; the
        ' GUID line depends on the text box, not on ManagedByCheckBox.
        If ResumePanel.Visible Then
            Dim fname As String = ""
            Dim guid As String = ""

            fname = NameTextBox.Text
            guid = GUIDTextBox.Text

            Dim message As String

            If guid <> "" Then
                message = ("Full name: " & fname & vbCrLf & _
                "Este es un PC administrado: " & vbCrLf & _
                "GUID:{" & guid & "}")
            Else
                message = ("Full name: " & fname)
            End If

            ResumeTextBox.Text = message
        End If

    End Sub

    Private Sub ManagedByCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ManagedByCheckBox.CheckedChanged
        ' Only the checkbox decides whether crearequipo writes netbootGUID; this handler just lets
        ' the box be edited.
        If ManagedByCheckBox.Checked Then
            GUIDTextBox.Enabled = True
        Else
            GUIDTextBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs the steps in order: create the account, confirm it exists, grant rights, set the GUID,
    ''' then write a log. It returns True whenever the account exists afterwards, even if granting
    ''' rights or setting the GUID failed; in that case HayError is True and the wizard has been
    ''' reset. Every step and error is added to mensaje for the log.
    ''' </summary>
    Public Function crearequipo() As Boolean

        Try
            HayError = False
            Dim mensaje As String = "-------Crear Equipo-------" & vbCrLf & "Datos del Equipo"
            mensaje += vbCrLf & "Nombre del equipo:" & NameTextBox.Text
            mensaje += vbCrLf & "Se crea el equipo..."
            Try
                ' Creation is skipped when the account already exists, so finishing again after a
                ' partial failure does not try to create it twice.
                If Not ComputerExists(NameTextBox.Text + "$") Then Call CreateComputer(NameTextBox.Text + "$", DN_OU)
            Catch ex As Exception When NameTextBox.Text = ""
                MsgBox("Error al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                mensaje += vbCrLf & "Error: al crear un nuevo equipo, el nombre del equipo no puede ser vacío " & ex.Message
                NextButton.Text = "Siguiente >"
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception When DN_OU = ""
                MsgBox("Error al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message)
                mensaje += vbCrLf & "Error: al crear un nuevo equipo, la dirección en la que crear el equipo no puede ser vacío " & ex.Message
                NextButton.Text = "Siguiente >"
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            Catch ex As Exception
                MsgBox("Error al crear un nuevo equipo " & ex.Message)
                mensaje += vbCrLf & "Error: al crear un nuevo equipo " & ex.Message
                NextButton.Text = "Siguiente >"
                HayError = True
                NamePanel.Visible = True
                NamePanel.Dock = DockStyle.Fill
                ManagedByPanel.Visible = False
                ResumePanel.Visible = False
                NextButton.Enabled = False
                BackButton.Enabled = False
            End Try
            ' The outcome depends on this second existence check, not on whether CreateComputer
            ' threw, so an account that exists despite an error still counts as created.
            If ComputerExists(NameTextBox.Text + "$") Then
                mensaje += vbCrLf & "Equipo creado"
                ' Rights are granted only when a real object was picked, since the load-time
                ' placeholder contains "Default".
                If Not UserMTextBox.Text.Contains("Default") Then
                    Try
                        Call RightsComputer(NameTextBox.Text + "$", administrador)
                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message)
                        mensaje += vbCrLf & "Error: al conceder permisos de administrador sobre el equipo a un objeto, el nombre del equipo no puede ser vacío " & ex.Message
                        NextButton.Text = "Siguiente >"
                        HayError = True
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When administrador = ""
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message)
                        mensaje += vbCrLf & "Error: al conceder permisos de administrador sobre el equipo a un objeto, el objeto al que conceder permisos de administración sobre el equipo no puede ser vacío " & ex.Message
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Visible = False
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    Catch ex As Exception
                        MsgBox("Error al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message)
                        mensaje += vbCrLf & "Error: al conceder permisos de administrador sobre el equipo a un objeto " & ex.Message
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Visible = False
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    End Try
                    mensaje += vbCrLf & "Administrador del equipo" & administrador
                End If
                If ManagedByCheckBox.Checked Then
                    Try
                        ' The GUID text is written to netbootGUID through SetComputerPropertyHex.
                        ' Empty-name and empty-GUID failures each lead back to the step where that
                        ' value is entered.
                        GenericClass.SetComputerPropertyHex(NameTextBox.Text + "$", "netbootGUID", GUIDTextBox.Text)
                    Catch ex As Exception When NameTextBox.Text = ""
                        MsgBox("Error al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message)
                        mensaje += vbCrLf & "Error: al asignar el GUID al equipo, el nombre del equipo no puede ser vacío " & ex.Message
                        NextButton.Text = "Siguiente >"
                        HayError = True
                        NamePanel.Visible = True
                        NamePanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = False
                        ResumePanel.Visible = False
                        NextButton.Enabled = False
                        BackButton.Enabled = False
                    Catch ex As Exception When GUIDTextBox.Text = ""
                        MsgBox("Error al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message)
                        mensaje += vbCrLf & "Error: al asignar el GUID al equipo, el GUID del equipo no puede ser vacío " & ex.Message
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Visible = False
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    Catch ex As Exception
                        MsgBox("Error al asignar el GUID al equipo " & ex.Message)
                        mensaje += vbCrLf & "Error: al asignar el GUID al equipo " & ex.Message
                        NextButton.Text = "Siguiente >"
                        ResumePanel.Visible = False
                        HayError = True
                        NamePanel.Dock = DockStyle.None
                        ManagedByPanel.Dock = DockStyle.Fill
                        ManagedByPanel.Visible = True
                        NamePanel.Visible = False
                        BackButton.Enabled = True
                    End Try
                    mensaje += vbCrLf & "GUID del equipo" & GUIDTextBox.Text
                End If
                ' The log is written only on this path, where the account exists, and it includes
                ' any error lines gathered by the earlier steps.
                Log(My.Application.Info.DirectoryPath & "\Log", mensaje, False, MessageBoxIcon.Information)
                crearequipo = True
                Exit Function
            End If
            ' Reached only when the account still does not exist after the creation attempt; the
            ' current panel is left unchanged unless a creation catch branch already reset it.
            HayError = True
            MsgBox("Error al crear al equipo.")
            crearequipo = False

        Catch ex As Exception
            ' An unexpected error outside the inner handlers is logged, and End then stops the
            ' whole application, not just this form.
            Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
    End Function
End Class
