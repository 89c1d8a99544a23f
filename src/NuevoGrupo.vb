' Runs a three-page wizard that creates a directory group and can then mail-enable it.
' NextButton_Click moves through the pages, working out the current page from which panel is
' visible. The name page rejects names already used by a group, user or computer, or names with
' forbidden characters. It then opens the mail page only when GenericClass.CargarServidoresExch
' returns at least one server, and otherwise goes straight to the summary page. On the summary
' page, CrearGrupo creates the group inside DN_OU, checks it with groupClass.GroupExists and can
' call MailClass.Group_MailEnable, while HayError and GrupoCreado carry the outcome between clicks
' so that a failed mail step can be retried.
Imports System.DirectoryServices

Public Class NuevoGrupo

    Private _DN_OU As String

    ''' <summary>
    ''' Container passed to groupClass.CreateGroup as the place for the new group. Load copies it
    ''' into OULabel only once, so the caller must set it before the form is shown.
    ''' </summary>
    Public Property DN_OU As String
        Get
            Return _DN_OU
        End Get
        Set(ByVal value As String)
            _DN_OU = value
        End Set
    End Property

    ''' <summary>
    ''' Read by NextButton_Click after CrearGrupo to decide whether to close the form. CrearGrupo
    ''' resets it to False at its start, so a value set by GroupNameTextBox_TextChanged does not
    ''' carry into a creation attempt.
    ''' </summary>
    Private HayError As Boolean = False

    ' True once the group has been created by this wizard, so a retry only repeats the mail step.
    Private GrupoCreado As Boolean = False


    ''' <summary>
    ''' Runs on every close: Cancel, the window's close box, and the Close call after a successful
    ''' creation.
    ''' </summary>
    Private Sub NuevoGrupo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Arbol.PropertiesClosed()
    End Sub

    ''' <summary>
    ''' The defaults of Local scope and Security type match the rule in
    ''' DistributionRadioButton_CheckedChanged, which allows Universal only for distribution groups.
    ''' Next stays disabled until GroupNameTextBox_TextChanged sees a name.
    ''' </summary>
    Private Sub NuevoGrupo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        NextButton.Text = "Siguiente>"
        NamePanel.Visible = True
        NamePanel.Dock = DockStyle.Fill
        MailPanel.Visible = False
        ResumePanel.Visible = False

        NextButton.Enabled = False
        BackButton.Enabled = False

        DomLocalRadioButton.Checked = True
        SecurityRadioButton.Checked = True
        DomUniversalRadioButton.Enabled = False

        OULabel.Text = DN_OU


    End Sub

    ''' <summary>
    ''' The page shown is whichever panel is visible, so each branch must hide the old panel and
    ''' show the new one. Otherwise two branches could match on a later click.
    ''' </summary>
    Private Sub NextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextButton.Click

        If NamePanel.Visible Then

            Dim objectName As String = GroupNameTextBox.Text

            ' The name is checked against groups, users and computers in turn, and all three
            ' clashes give the same message. A name passes only when none of the three lookups
            ' finds it and it matches the pattern in checkRejexUName.
            If groupClass.GroupExists(objectName) Then
                MsgBox("El nombre de grupo ya existe en el dominio." + vbNewLine + "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo grupo")
            Else
                If UserClass.UserNameExists(objectName) Then
                    MsgBox("El nombre de grupo ya existe en el dominio." + vbNewLine + "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo grupo")
                Else
                    If GenericClass.ComputerExists(objectName) Then
                        MsgBox("El nombre de grupo ya existe en el dominio." + vbNewLine + "Elija otro e intentelo de nuevo.", MsgBoxStyle.Exclamation, "Nuevo grupo")
                    Else
                        If checkRejexUName(objectName) = False Then
                            MsgBox("El formato del nombre no es el adecuado, no se puede añadir \/[]:;|=,+*?<> o """)
                        Else
                            ' With no servers returned, the mail page is skipped entirely.
                            ' MailCheckBox then keeps its current state, which is unchecked unless
                            ' the user changed it earlier.
                            Dim Cargados As List(Of String) = GenericClass.CargarServidoresExch()
                            If Cargados.Count = 0 Then
                                ResumePanel.Dock = DockStyle.Fill
                                NamePanel.Dock = DockStyle.None
                                ResumePanel.Visible = True
                                MailPanel.Visible = False
                                NamePanel.Visible = False
                                NextButton.Text = "Finalizar"
                            Else
                                MailPanel.Dock = DockStyle.Fill
                                NamePanel.Dock = DockStyle.None
                                MailPanel.Visible = True
                                NamePanel.Visible = False
                                BackButton.Enabled = True
                                ' Alias and admin group stay disabled here.
                                ' MailCheckBox_CheckedChanged enables them when mail is requested.
                                AliasTextBox.Enabled = False
                                AdminGroupComboBox.Enabled = False

                            End If
                        End If
                    End If
                End If
            End If

        ElseIf MailPanel.Visible Then

            If ComprobarPanelCorreo() Then
                ResumePanel.Dock = DockStyle.Fill
                MailPanel.Dock = DockStyle.None
                ResumePanel.Visible = True
                MailPanel.Visible = False
                NextButton.Text = "Finalizar"
            End If

        ElseIf ResumePanel.Visible Then
            ' If CrearGrupo fails, it has already moved the wizard back to the name or mail page.
            ' The form stays open on that page.
            Cursor = Cursors.WaitCursor
            CrearGrupo()
            Cursor = Cursors.Default


            ' HayError is set by CrearGrupo. On failure the form stays open so the user can
            ' retry.
            If Not HayError Then
                Close()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Steps back one page. Going back from the summary page lands on the mail page, and BackButton
    ''' is only enabled once the mail page has been reached.
    ''' </summary>
    Private Sub BackButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackButton.Click
        If MailPanel.Visible Then
            NamePanel.Dock = DockStyle.Fill
            MailPanel.Dock = DockStyle.None
            NamePanel.Visible = True
            MailPanel.Visible = False
        ElseIf ResumePanel.Visible Then
            NextButton.Text = "Siguiente >"
            ResumePanel.Dock = DockStyle.None
            MailPanel.Dock = DockStyle.Fill
            ResumePanel.Visible = False
            MailPanel.Visible = True
        End If
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Next is enabled only when there is a name, the scope is Global or Local, and a type is
    ''' chosen. A Universal scope on its own does not satisfy the scope test.
    ''' </summary>
    Private Sub ComprobarHabilitarBotonSiguiente()

        If GroupNameTextBox.Text <> "" Then
            If DomGlobalRadioButton.Checked = True Or DomLocalRadioButton.Checked = True Then
                If DistributionRadioButton.Checked = True Or SecurityRadioButton.Checked = True Then
                    NextButton.Enabled = True
                Else
                    NextButton.Enabled = False
                End If
            Else
                NextButton.Enabled = False
            End If
        Else
            NextButton.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Each time the box becomes empty, for example when the user deletes the last character, a
    ''' message box appears and HayError is set. Typing any character enables Next again.
    ''' </summary>
    Private Sub GroupNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupNameTextBox.TextChanged
        If GroupNameTextBox.Text = "" Then
            MsgBox("No se puede crear un grupo sin nombre")
            HayError = True
            NextButton.Enabled = False
        Else
            NextButton.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Universal scope is offered only while Distribution is chosen. Switching back to Security
    ''' turns a Universal choice into Local, so that CrearGrupo never gets a Universal security
    ''' group from this form.
    ''' </summary>
    Private Sub DistributionRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DistributionRadioButton.CheckedChanged

        If DistributionRadioButton.Checked Then 'si distribution esta seleccionado, habilitamos dominio universal
            DomUniversalRadioButton.Enabled = True
        Else ' else lo deshabilitamos
            DomUniversalRadioButton.Enabled = False
            If DomUniversalRadioButton.Checked Then
                DomUniversalRadioButton.Checked = False
                DomLocalRadioButton.Checked = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns True when the group is found after creation and False when it is not.
    ''' NextButton_Click ignores this value and reads HayError instead. Any failure sends the wizard
    ''' back a page, and the group result is logged before the mail step runs.
    ''' </summary>
    Private Function CrearGrupo()
        Dim Resultado As Object
        Try
            Dim Resumen As String = "-------Crear Grupo-------" + vbNewLine + "Datos del Grupo"
            HayError = False
            ' If no scope button is checked, DominioGrupo stays Nothing. The Nothing = "" test in
            ' the later filter is True in VB, so that filter matches.
            Dim DominioGrupo As String
            If DomLocalRadioButton.Checked Then
                DominioGrupo = "Local"
            ElseIf DomGlobalRadioButton.Checked Then
                DominioGrupo = "Global"
            ElseIf DomUniversalRadioButton.Checked Then
                DominioGrupo = "Universal"
            End If

            Dim TipoGrupo As String

            If SecurityRadioButton.Checked Then
                TipoGrupo = "Security"
            ElseIf DistributionRadioButton.Checked Then
                TipoGrupo = "Distribution"
            End If

            If GroupNameTextBox.Text = "" Then
                MsgBox("No se puede crear un grupo sin nombre")
                HayError = True
            Else
                Resumen += vbNewLine + "Nombre del grupo:" + GroupNameTextBox.Text
                Resumen += vbNewLine + "Tipo de dominio:" + DominioGrupo
                Resumen += vbNewLine + "Tipo de grupo:" + TipoGrupo
                Resumen += vbNewLine + "Comienzo de la creación del grupo..."
                Try
                    ' After a failed mail step, GrupoCreado is True. A retry then skips creation
                    ' and only checks existence and repeats the mail step.
                    If Not GrupoCreado Then
                        groupClass.CreateGroup(GroupNameTextBox.Text, DominioGrupo, TipoGrupo, DN_OU)
                    End If

                Catch ex As Exception When GroupNameTextBox.Text = ""
                    MsgBox("Error al crear el nuevo grupo, el nombre del grupo no puede ser vacío " & ex.Message)
                    Resumen += vbNewLine + "Error: al crear el nuevo grupo, el nombre del grupo no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    ' Unchecking MailCheckBox fires MailCheckBox_CheckedChanged, which clears the
                    ' admin group list and the alias before the user goes back to the name page.
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    NamePanel.Visible = True

                Catch ex As Exception When DominioGrupo = ""
                    MsgBox("Error al crear el nuevo grupo, el dominio no puede ser vacío " & ex.Message)
                    Resumen += vbNewLine + "Error: al crear el nuevo grupo, el dominio no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    NamePanel.Visible = True

                Catch ex As Exception When TipoGrupo = ""
                    MsgBox("Error al crear el nuevo grupo, el tipo no puede ser vacío " & ex.Message)
                    Resumen += vbNewLine + "Error: al crear el nuevo grupo, el tipo no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    NamePanel.Visible = True

                Catch ex As Exception When DN_OU = ""
                    MsgBox("Error al crear el nuevo grupo, la direccíon en la que crear el nuevo grupo no puede ser vacío " & ex.Message)
                    Resumen += vbNewLine + "Error: al crear el nuevo grupo, la direccíon en la que crear el nuevo grupo no puede ser vacío " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    NamePanel.Visible = True

                Catch ex As Exception
                    MsgBox("Error al crear el nuevo grupo " & ex.Message)
                    Resumen += vbNewLine + "Error: al crear el nuevo grupo " & ex.Message
                    HayError = True
                    NextButton.Text = "Siguiente>"
                    MailCheckBox.Checked = False
                    NamePanel.Dock = DockStyle.Fill
                    ResumePanel.Dock = DockStyle.None
                    ResumePanel.Visible = False
                    NamePanel.Visible = True

                End Try
            End If

            ' Existence is checked even when CreateGroup threw an exception. A group that was
            ' created despite the exception is still treated as created. If no group is found, a
            ' second message appears after the one from the catch block.
            If groupClass.GroupExists(GroupNameTextBox.Text) Then
                Resumen += vbNewLine + "grupo creado correctamente"
                GrupoCreado = True
                ' The log entry is written here, before the mail step. Mail errors added to
                ' Resumen later are not written by this method.
                GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", Resumen, False, MessageBoxIcon.Information)

                'AQUI SE GENERA EL CORREO DEL GRUPO
                If MailCheckBox.Checked Then
                    Try
                        Dim GrupoAdmin As String = AdminGroupComboBox.SelectedItem.ToString()
                        Dim Alias1 As String = AliasTextBox.Text
                        MailClass.Group_MailEnable(GroupNameTextBox.Text, GrupoAdmin, Alias1)
                    Catch ex As Exception
                        MsgBox("Error al habilitar el correo al grupo " & ex.Message)
                        Resumen += vbNewLine + "Error: al habilitar el correo al grupo " & ex.Message
                        HayError = True
                        ' The group already exists, so the wizard returns to the mail page and
                        ' Back is disabled to keep the same name.
                        NextButton.Text = "Siguiente >"
                        ' With Back disabled, the user can only fix the mail fields or cancel. The
                        ' next click on the summary page then goes straight to the mail step.
                        BackButton.Enabled = False
                        MailPanel.Dock = DockStyle.Fill
                        ResumePanel.Dock = DockStyle.None
                        ResumePanel.Visible = False
                        MailPanel.Visible = True
                    End Try

                End If
                Resultado = True
            Else
                MsgBox("Error al crear al usuario.")
                HayError = True
                Resultado = False
            End If
        Catch ex As Exception
            ' Any exception not handled above is written to the log. The End statement then stops
            ' the whole application at once, instead of returning to the wizard.
            GenericClass.Log(My.Application.Info.DirectoryPath + "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try
        Return Resultado
    End Function

    ''' <summary>
    ''' The summary text is rebuilt every time the page is shown, so it always reflects the current
    ''' name.
    ''' </summary>
    Private Sub ResumePanel_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResumePanel.VisibleChanged

        If ResumePanel.Visible Then
            Dim Texto As String = "Full name: " + GroupNameTextBox.Text
            ResumeTextBox.Text = Texto
        End If

    End Sub

    ''' <summary>
    ''' Unchecking clears the list, and checking reloads it through CargarGruposAdministrativos.
    ''' This means toggling twice does not add the admin groups twice.
    ''' </summary>
    Private Sub MailCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MailCheckBox.CheckedChanged
        If MailCheckBox.Checked = False Then
            LimpiarComboBox()
            AliasTextBox.Enabled = False
            AdminGroupComboBox.Enabled = False
            AliasTextBox.Text = ""
        Else
            CargarGruposAdministrativos()
            AliasTextBox.Enabled = True
            AdminGroupComboBox.Enabled = True
        End If
    End Sub

    Private Sub LimpiarComboBox()
        AdminGroupComboBox.Items.Clear()
        AdminGroupComboBox.Text = ""
    End Sub

    'Cargamos los grupos administrativos
    Private Sub CargarGruposAdministrativos()

        Cursor = Cursors.WaitCursor

        Dim Cargados As New List(Of String)
        Cargados = GenericClass.CargarGruposAdmin()
        For i = 0 To Cargados.Count - 1
            AdminGroupComboBox.Items.Add(Cargados(i))
        Next
        Cursor = Cursors.Default
    End Sub


    'Bool true si no hay fallos
    Private Function ComprobarPanelCorreo() As Boolean
        ' When mail is requested, both the alias and the admin group text must be non-empty. The
        ' combo's Text is tested, not SelectedItem, which CrearGrupo reads later.
        If MailCheckBox.Checked Then
            If AliasTextBox.Text <> "" And AdminGroupComboBox.Text <> "" Then
                Return True
            Else
                MsgBox("Es necesario rellenar todos los campos")
                Return False
            End If
        Else
            Return True
        End If

    End Function

    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        ' Needs at least one character and none of \ / [ ] : ; | = , + * ? < > or ". For example,
        ' "Ventas" matches, while "a/b" and "" do not, because the + quantifier requires a
        ' character.
        Dim r As New System.Text.RegularExpressions.Regex("^([^\\/\[\]:;\|=,\+\*\?<>""])+$")
        If (r.IsMatch(strFindin)) Then
            checkRejexUName = True
        Else
            checkRejexUName = False
        End If
    End Function


End Class
