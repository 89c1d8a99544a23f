Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes each changed setting of the user account to the directory, panel by panel in a
    ''' fixed order. A setting is sent only when its control differs from the value cached for
    ''' it, or when its change flag is set. A failure does not stop later settings: each one is
    ''' shown in a message box, logged, and makes its panel the visible one.
    ''' </summary>
    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        ' The whole handler runs inside this Try, so any exception that no inner Catch takes ends
        ' at the single handler at the bottom. Nothing is rolled back at that point. Directory
        ' writes already committed stay committed, and cached fields and flags already updated
        ' keep their new values.
        Try
            ' error_b records whether any setting failed. At the end it decides whether the
            ' form closes or stays open for correction.
            Dim error_b As Boolean = False
            ' Logstring collects every change and error in memory, one CR LF separated line
            ' each. It is written to the log file once, at the end.
            Dim Logstring As String = "-------Cambios en las propiedades de usuario-------" & vbCrLf & "Datos cambiados al darle al botón aceptar"
            ' tmp is a scratch string shared by two sections. The Exchange features section builds
            ' each protocolSettings value in it. The Security section resets it and then stores in
            ' it the name of the last new principal it handled.
            Dim tmp As String
            ' userdn is taken before any change. It is reused by the Security section and
            ' refreshed only after a full name change.
            Dim userdn As String = GenericClass.GetDN(Usuario)
            ' The wait cursor is set back only on the normal path at the end of the method.
            Me.Cursor = Cursors.WaitCursor
            '=================================================================================================================================================
            ' General Panel (GeneralPanel)
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            'nombre de login:

            Logstring &= vbCrLf & "Nombre de login del usuario:" & Usuario
            'nombre
            If Not Me.FirstNameTextBox.Text = firstname And Not Me.FirstNameTextBox.Text = "" Then

                ' SetUserProperty shows its own message and returns normally when no account has
                ' the login name. It does the same for unauthorized, format and null-reference
                ' failures at commit. Those cases never reach the handlers below and never set
                ' error_b. Only other exceptions arrive here, such as directory errors raised by
                ' the search or the commit. The same holds for every SetUserProperty call in this
                ' method.
                Try
                    ' An empty box never reaches this point, because the condition above
                    ' requires text. givenName can be changed from here but never cleared, and
                    ' the same holds for sn, the full name, mail and the login name.
                    UserClass.SetUserProperty(Usuario, "givenName", Me.FirstNameTextBox.Text)

                Catch ex As Exception When Me.FirstNameTextBox.Text = ""

                    error_b = True
                    MsgBox("El nombre debe tener algún valor " & ex.Message)
                    Logstring &= vbCrLf & "Error: El nombre debe tener algún valor " & ex.Message
                    ' Every error handler makes its own panel the only visible one and docks
                    ' it to fill the form. Settings run in panel order, so with several
                    ' failures the panel of the last failed setting stays on screen.
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    error_b = True
                    ' MsgBox is modal, so the remaining settings wait until the user dismisses it.
                    ' With several failures the user clicks through one box per failure, in panel
                    ' order, before the log is written and the form decides whether to close.
                    MsgBox("Error al intentar asignar el nombre al usuario " & ex.Message)
                    ' Error lines go into the same Logstring as the change lines, prefixed
                    ' "Error:". The log file therefore shows each failure next to the change it
                    ' belongs to.
                    Logstring &= vbCrLf & "Error: al intentar asignar el nombre al usuario " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
                ' This line runs whether or not the write succeeded, so the log records the
                ' requested value either way.
                Logstring &= vbCrLf & "Nombre del usuario:" & Me.FirstNameTextBox.Text

            End If

            'apellidos
            If Not Me.LastNameTextBox.Text = lastname And Not Me.LastNameTextBox.Text = "" Then

                ' The sn write follows the same rule as givenName. It runs only when the box holds
                ' text that differs from lastname, so an emptied surname box leaves sn unchanged
                ' in the directory.
                Try
                    ' lastname is not updated after this call. A second press of Accept with the
                    ' same text therefore writes sn again, because the comparison is still against
                    ' the value cached when the form was filled.
                    UserClass.SetUserProperty(Usuario, "sn", Me.LastNameTextBox.Text)

                Catch ex As Exception When Me.LastNameTextBox.Text = ""

                    error_b = True
                    MsgBox("Los apellidos deben tener algún valor " & ex.Message)
                    Logstring &= vbCrLf & "Error: Los apellidos deben tener algún valor " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    error_b = True
                    MsgBox("Error al intentar asignar los apellidos al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al intentar asignar los apellidos al usuario " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
                ' The surname is logged after the Try, so the log shows the requested value even
                ' when an error line was added just before it.
                Logstring &= vbCrLf & "Apellido del usuario:" & Me.LastNameTextBox.Text

            End If

            'nombre completo
            If Not Me.FullNameTextBox.Text = fullname And Not Me.FullNameTextBox.Text = "" Then

                ' Unlike the first name and the surname, the full name is logged before the rename
                ' is attempted. A failure therefore adds its error line after this one.
                Logstring &= vbCrLf & "Nombre completo:" & Me.FullNameTextBox.Text
                ' fullname is not updated after the rename. The next press renames again whenever
                ' the box still differs from the value cached when the form was filled.
                Try
                    ' Renaming can change the account's distinguished name, and later steps
                    ' here use that DN.
                    GenericClass.Rename(Usuario, Me.FullNameTextBox.Text, "User")

                Catch ex As Exception When Me.FullNameTextBox.Text = ""

                    error_b = True
                    MsgBox("El nuevo nombre completo debe tener algún valor " & ex.Message)
                    Logstring &= vbCrLf & "Error: El nuevo nombre completo debe tener algún valor " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    ' This general Catch takes every failure that the filtered Catch above does
                    ' not. Like every handler here, it sets error_b, so the form stays open once
                    ' all later settings have been processed.
                    error_b = True
                    MsgBox("Error al renombrar al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al renombrar al usuario " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try

                ' userdn is read again after the rename because the permission calls in the
                ' Security section pass it as the target object. It is refreshed even when the
                ' rename failed.
                userdn = GenericClass.GetDN(Usuario)
            End If

            'nombre de display
            If Not Me.DisplayNameTextBox.Text = displayname And Not Me.DisplayNameTextBox.Text = "" Then

                ' The attribute is named "DisplayName" with a capital D. This works because
                ' directory attribute names are matched without regard to case.
                Try
                    UserClass.SetUserProperty(Usuario, "DisplayName", Me.DisplayNameTextBox.Text)

                Catch ex As Exception When Me.FirstNameTextBox.Text = ""

                    error_b = True
                    MsgBox("El nombre de display debe tener algún valor " & ex.Message)
                    Logstring &= vbCrLf & "Error: El nombre de display debe tener algún valor " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    error_b = True
                    MsgBox("Error al intentar asignar el nombre de display al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al intentar asignar el nombre de display al usuario " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
                ' The cached display name is updated even when the write failed, so a second
                ' press compares against the new text.
                displayname = Me.DisplayNameTextBox.Text
                ' The display name is logged after the Try, whichever way it ended. Any error line
                ' for it appears just above this one.
                Logstring &= vbCrLf & "Nombre de display del usuario:" & Me.DisplayNameTextBox.Text

            End If

            'email
            If Not Me.emailTextBox.Text = emailG And Not Me.emailTextBox.Text = "" Then

                ' The new email is logged before the write. When the write fails, the log shows
                ' the address followed by its error line.
                Logstring &= vbCrLf & "email:" & Me.emailTextBox.Text
                Try
                    ' The mail address list section further down may also run in the same press.
                    ' It writes mail again with the primary SMTP address, and that value replaces
                    ' the one written here. emailG is not updated, so the next press compares
                    ' against the address cached when the form was filled.
                    UserClass.SetUserProperty(Usuario, "mail", Me.emailTextBox.Text)

                Catch ex As Exception When Me.emailTextBox.Text = ""

                    error_b = True
                    MsgBox("El campo email debe tener algún valor " & ex.Message)
                    Logstring &= vbCrLf & "Error: El campo email debe tener algún valor " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    error_b = True

                    MsgBox("Error al intentar asignar el email al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al intentar asignar el email al usuario " & ex.Message

                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try

            End If

            'login name

            If Not Me.LogonNameTextBox.Text = logonname And Not Me.LogonNameTextBox.Text = "" Then

                ' The login name is logged before it is written. A failed write leaves this line
                ' followed by its error line.
                Logstring &= vbCrLf & "nombre de login:" & Me.LogonNameTextBox.Text

                ' SetUserProperty returns normally when no account matches, and after showing its
                ' own message for unauthorized, format and null-reference failures. In those cases
                ' the assignment to Usuario still runs and Usuario takes the new name even though
                ' sAMAccountName was not changed. Only an exception that SetUserProperty lets
                ' through skips the switch.
                Try
                    ' sAMAccountName is written while Usuario still holds the old login name,
                    ' because the account is still found by it at this point.
                    UserClass.SetUserProperty(Usuario, "sAMAccountName", Me.LogonNameTextBox.Text)
                    ' Every later call in this method identifies the account by Usuario, so it
                    ' is switched to the new login name as soon as sAMAccountName has been
                    ' written. If the write above fails, the Catch is entered before this line
                    ' and Usuario keeps the old name.
                    Usuario = Me.LogonNameTextBox.Text
                    ' The user principal name is built as the login name, an "@" and
                    ' Settings.userDNSDomain, so it always follows the new login name.
                    UserClass.SetUserProperty(Usuario, "userPrincipalName", Me.LogonNameTextBox.Text & "@" & Settings.userDNSDomain)
                Catch ex As Exception When Me.LogonNameTextBox.Text = ""

                    error_b = True
                    MsgBox("El nombre de login debe tener algún valor " & ex.Message)
                    Logstring &= vbCrLf & "Error: El nombre de login debe tener algún valor " & ex.Message
                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception
                    ' This is the general handler for the login name. error_b keeps the form open.
                    ' Usuario keeps whatever value it held when the exception was raised, which is
                    ' the new name if the userPrincipalName write was the one that failed.
                    error_b = True
                    MsgBox("Error al intentar asignar el nombre de Login al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al intentar asignar el nombre de Login al usuario " & ex.Message

                    Me.GeneralPanel.Visible = True
                    Me.GeneralPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try


            End If

            'Oficina
            If Not Me.OfficeTextBox.Text = office Then

                ' An empty box clears the attribute instead of writing an empty string,
                ' because a directory attribute cannot hold an empty string value. The same
                ' pattern is used for description, telephone, web, profile and script paths,
                ' alias and the simple display name.
                If Not Me.OfficeTextBox.Text = "" Then
                    ' The office is written only when the box holds text. office, the cached
                    ' value, is not updated afterwards, so the section runs again on each press
                    ' while the text differs from what was loaded.
                    Try
                        ' physicalDeliveryOfficeName receives the text exactly as typed. Nothing
                        ' checks its length or content before the commit.
                        UserClass.SetUserProperty(Usuario, "physicalDeliveryOfficeName", Me.OfficeTextBox.Text)

                    Catch ex As Exception
                        ' A failure here marks the press as failed and shows the General panel.
                        ' The office log line below is still written.
                        error_b = True
                        MsgBox("Error al intentar asignar el nombre de oficina al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al intentar asignar el nombre de oficina al usuario " & ex.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' The office is logged after the Try, whatever the outcome, so the log can
                    ' show a value that was not stored.
                    Logstring &= vbCrLf & "Nombre de oficina del usuario:" & Me.OfficeTextBox.Text

                Else
                    ' This clear is outside any inner Try. A failure here goes to the outer
                    ' handler, which logs the message and ends the application; the same
                    ' applies to the other ClearUserProperty calls made outside a Try.
                    UserClass.ClearUserProperty(Usuario, "physicalDeliveryOfficeName")

                    ' This line is reached only when ClearUserProperty returned, including when it
                    ' reported a failure in its own message box.
                    Logstring &= vbCrLf & "Nombre de oficina del usuario borrado"

                End If

            End If


            'Descripcion
            If Not Me.DescriptionTextBox.Text = description Then

                ' Description follows the office pattern. Text writes description, an empty box
                ' clears it, and description, the cached value, is not updated here.
                If Not Me.DescriptionTextBox.Text = "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "description", Me.DescriptionTextBox.Text)

                    Catch ex As Exception

                        ' A failure to write the description sets error_b and brings the General
                        ' panel forward. The description is still logged below.
                        error_b = True
                        MsgBox("Error al intentar asignar la descripción al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al intentar asignar la descripción al usuario " & ex.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                    ' The description is logged after the Try, so the requested text appears even
                    ' after a failure.
                    Logstring &= vbCrLf & "Descripción del usuario:" & Me.DescriptionTextBox.Text

                Else
                    ' ClearUserProperty finds the account again by Usuario, empties the
                    ' attribute's values and commits. It shows its own message and returns
                    ' normally when no account matches, or when the commit raises
                    ' UnauthorizedAccessException or ArgumentNullException. Only other exceptions
                    ' escape from it, and here they reach the outer handler.
                    UserClass.ClearUserProperty(Usuario, "description")

                    ' The removal is logged once ClearUserProperty returns, even if it reported a
                    ' failure in its own message box.
                    Logstring &= vbCrLf & "descripción del usuario borrado"

                End If

            End If

            'Telefono
            If Not Me.TelephoneTextBox.Text = telephone Then

                ' Telephone follows the same write-or-clear pattern. telephoneNumber receives the
                ' text as typed, with no format check. telephone, the cached value, is not
                ' updated.
                If Not Me.TelephoneTextBox.Text = "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "telephoneNumber", Me.TelephoneTextBox.Text)

                    Catch ex As Exception
                        ' A telephone write failure sets error_b and shows the General panel. The
                        ' number is still logged after the Try.
                        error_b = True
                        MsgBox("Error al intentar asignar el teléfono al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al intentar asignar el teléfono al usuario " & ex.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' The telephone is logged after the Try, also after a failure.
                    Logstring &= vbCrLf & "TEléfono del usuario:" & Me.TelephoneTextBox.Text

                Else
                    ' An empty box clears telephoneNumber instead of writing an empty string. The
                    ' log line below follows only if the clear returns.
                    UserClass.ClearUserProperty(Usuario, "telephoneNumber")

                    Logstring &= vbCrLf & "teléfono del usuario borrado"
                End If

            End If


            'web
            If Not Me.WebTextBox.Text = web Then

                ' The web address is written to wWWHomePage exactly as typed. Nothing checks its
                ' form, and web, the cached value, is not updated.
                If Not Me.WebTextBox.Text = "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "wWWHomePage", Me.WebTextBox.Text)

                    Catch ex As Exception
                        ' A failure writing the web address sets error_b and shows the General
                        ' panel.
                        error_b = True
                        MsgBox("Error al intentar asignar la web al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al intentar asignar la web al usuario " & ex.Message
                        Me.GeneralPanel.Visible = True
                        Me.GeneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' The web address is logged after the Try, whatever its outcome.
                    Logstring &= vbCrLf & "Web del usuario:" & Me.WebTextBox.Text
                Else

                    ' An empty web box clears wWWHomePage. As with the other clears, this call
                    ' sits outside an inner Try.
                    UserClass.ClearUserProperty(Usuario, "wWWHomePage")

                    Logstring &= vbCrLf & "web del usuario borrado"
                End If

            End If

            '=================================================================================================================================================
            ' Account Panel (cuenta)
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            'La cuenta expira
            If expira <> AcExEofRadioButton.Checked Or datechange Then
                ' Runs when the expiry choice differs from expira, or when datechange is set.
                ' AcExNeverRadioButton then selects between writing a date and removing the
                ' expiry.
                If Not AcExNeverRadioButton.Checked Then

                    ' Everything inside this Try is covered by the two handlers below, including
                    ' reading the picker value and the comparison with Today.
                    Try
                        ' Fecha en la que la cuenta a expirar debe ser del dia de mañana en adelante
                        Dim dt As Date = ExDateTimePicker.Value
                        ' Only a date later than Today, the current date at midnight, is
                        ' written. Otherwise a message is shown and error_b stays unset, so
                        ' this case alone does not keep the form open.
                        If dt > Today Then
                            ' The comparison keeps the time of day held in the picker value. Any
                            ' value after 00:00 of the current day is therefore later than Today
                            ' and is passed to SetExpirationTime.
                            UserClass.SetExpirationTime(Usuario, dt)
                        Else
                            MsgBox("La fecha en la que la cuenta puede expirar debe ser por lo menos mañana")
                        End If

                    Catch ex As Exception When ExDateTimePicker.Value < Date.Today

                        error_b = True

                        MsgBox("La fecha debe ser posterior a la fecha de hoy " & ex.Message)
                        Logstring &= vbCrLf & "Error: La fecha debe ser posterior a la fecha de hoy " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    Catch ex As Exception

                        ' Any failure of SetExpirationTime that the filtered Catch above does not
                        ' take ends here. It sets error_b and brings the Account panel forward.
                        error_b = True

                        MsgBox("Error al establecer la fecha de expiración de la cuenta del usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer la fecha de expiración de la cuenta del usuario " & ex.Message

                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' The expiry date is logged after the Try in every case, including when the
                    ' check above rejected the date or SetExpirationTime failed. The log can
                    ' therefore show a date that was not applied.
                    Logstring &= vbCrLf & "La cuenta expira el:" & ExDateTimePicker.Value.ToString
                    ' expira is set to True after this step whether the date was written or
                    ' not.
                    expira = True
                Else
                    ' This branch runs when the never-expires option is selected and the choice or
                    ' date differs from what was cached.
                    Try

                        ' RemoveExpirationTime is given the current login name, which is the new
                        ' one if the login name was changed above.
                        UserClass.RemoveExpirationTime(Usuario)

                    Catch ex As Exception
                        ' A failure to remove the expiry sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Error al eliminar la fecha en la que expira la cuenta " & ex.Message)
                        Logstring &= vbCrLf & "Error: al eliminar la fecha en la que expira la cuenta " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                    ' The log records that the account does not expire even when the removal
                    ' failed.
                    Logstring &= vbCrLf & "La cuenta no expira"

                    ' expira follows the selection after this step whether or not the removal
                    ' succeeded. The next press therefore compares against the new state and does
                    ' not retry on its own.
                    expira = False

                End If

            End If

            'La cuenta esta desactivada

            If deshabilitada <> Me.OptionsCheckedListBox.GetItemChecked(3) Then

                ' Item 3 drives enabling or disabling. deshabilitada is set to the new state
                ' after this step, whether or not the call succeeded.
                If Me.OptionsCheckedListBox.GetItemChecked(3) = True Then
                    ' Disabling runs only when item 3 is checked and differs from deshabilitada,
                    ' the state cached when the form was filled.
                    Try
                        ' DisableAccount is given Usuario, so it acts on the account under its
                        ' current login name.
                        GenericClass.DisableAccount(Usuario)

                    Catch ex As Exception
                        ' A failure to disable sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Error al deshabilitar el usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al deshabilitar el usuario " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' The log line and the cached state are updated even after a failure. A second
                    ' press does not retry unless item 3 is toggled again.
                    Logstring &= vbCrLf & "Cuenta deshabilitada"
                    deshabilitada = True
                Else

                    ' Enabling runs when item 3 is unchecked while the cached state said disabled.
                    Try
                        GenericClass.EnableAccount(Usuario)

                    Catch ex As Exception
                        ' A failure to enable sets error_b and shows the Account panel.
                        ' deshabilitada is still set to False below.
                        error_b = True

                        MsgBox("Error al habilitar el usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al habilitar el usuario " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                    ' Logged and cached after the Try, as in the disabling branch.
                    Logstring &= vbCrLf & "Cuenta habilitada"
                    deshabilitada = False

                End If
            End If

            'El Password de la cuenta expira
            If Me.OptionsCheckedListBox.GetItemChecked(2) <> passNoexpira Then

                ' Item 2 drives whether the password expires. The directory entry is fetched
                ' fresh for each call rather than reused.
                If Me.OptionsCheckedListBox.GetItemChecked(2) = True Then

                    ' getUserDirectoryEntry is evaluated inside the Try. A failure to find or bind
                    ' the account is handled by the same Catch as a failure of DontExpirePassword.
                    Try
                        UserClass.DontExpirePassword(UserClass.getUserDirectoryEntry(Usuario))

                    Catch ex As Exception
                        ' Either kind of failure sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Error al establecer que el password de la cuenta no expire " & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer que el password de la cuenta no expire " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                    ' The log records the new setting even when the call failed.
                    Logstring &= vbCrLf & "password de la cuenta no expira"

                    ' passNoexpira follows the checkbox after this step even if the call failed,
                    ' so a second press does not retry the change.
                    passNoexpira = True
                Else

                    ' Item 2 unchecked while the cached state said the password never expires. The
                    ' entry is again fetched inside the Try.
                    Try
                        UserClass.PasswordExpires(UserClass.getUserDirectoryEntry(Usuario))

                    Catch ex As Exception
                        ' A failure sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Error al establecer que el password de la cuente expire " & ex.Message)
                        Logstring &= vbCrLf & "Error al establecer que el password de la cuente expire " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    Logstring &= vbCrLf & "Password de la cuenta expira"

                    ' passNoexpira is updated after the Try, whatever happened inside it.
                    passNoexpira = False

                End If

            End If

            'La cuenta no se puede cambiar el password
            If denychpass <> Me.OptionsCheckedListBox.GetItemChecked(1) Then

                ' Item 1 drives whether the user may change the password.
                If Me.OptionsCheckedListBox.GetItemChecked(1) = True Then

                    ' DenyChangePassword takes the entry that getUserDirectoryEntry returns for
                    ' the current Usuario. That is the new login name if it was changed above.
                    Try
                        UserClass.DenyChangePassword(UserClass.getUserDirectoryEntry(Usuario))

                    Catch ex As Exception
                        ' A failure to deny the change sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Se ha producido un error al denegar el cambio de password al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: Se ha producido un error al denegar el cambio de password al usuario " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                    ' denychpass is set before the log line here, the reverse of the neighbouring
                    ' sections. Both run only after the Try has ended, so the order has no effect.
                    denychpass = True
                    Logstring &= vbCrLf & "El usuario no puede cambiar el password"

                Else

                    Try
                        ' AllowPasswordDenied is the call used when item 1 is unchecked while the
                        ' cached state said the change was denied.
                        UserClass.AllowPasswordDenied(UserClass.getUserDirectoryEntry(Usuario))

                    Catch ex As Exception
                        ' A failure sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Se ha producido un error al permitir el cambio de password al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: Se ha producido un error al permitir el cambio de password al usuario " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    Logstring &= vbCrLf & "El usuario puede cambiar el password"
                    ' denychpass follows the checkbox even after a failure.
                    denychpass = False

                End If

            End If

            'El usuario tiene que cambiar el password en el siguiente acceso
            If chpassnextlog <> Me.OptionsCheckedListBox.GetItemChecked(0) Then

                ' Item 0 of OptionsCheckedListBox is "must change password at next logon".
                ' Item 1 is "cannot change password", item 2 is "password never expires" and
                ' item 3 is "account disabled". The four sections below depend on that order.
                If Me.OptionsCheckedListBox.GetItemChecked(0) = True Then
                    ' The request is logged before the write, so a failure adds its error line
                    ' after this one.
                    Logstring &= vbCrLf & "El usuario tiene que cambiar el password en el siguiente acceso"

                    ' SetUserPropertyInt reloads pwdLastSet before assigning the number and then
                    ' commits. It shows its own message and returns normally for a missing account
                    ' and for unauthorized, argument and format failures. Those cases never reach
                    ' the handler below.
                    Try

                        ' Writing 0 to pwdLastSet makes the directory require a new password
                        ' at the next logon.
                        UserClass.SetUserPropertyInt(Usuario, "pwdLastSet", 0)
                    Catch ex As Exception
                        ' Only exceptions that SetUserPropertyInt does not handle itself arrive
                        ' here. They set error_b and show the Account panel.
                        error_b = True

                        MsgBox("Error al establecer que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' chpassnextlog follows the checkbox even after a failure, so the write is not
                    ' retried on the next press unless item 0 is toggled.
                    chpassnextlog = True
                Else
                    ' The request is logged before the write, as in the other branch.
                    Logstring &= vbCrLf & "El usuario no tiene que cambiar el password en el siguiente acceso"

                    Try
                        ' Writing -1 to pwdLastSet sets it to the current time, which lifts
                        ' the must-change requirement without changing the password.
                        UserClass.SetUserPropertyInt(Usuario, "pwdLastSet", -1)

                    Catch ex As Exception
                        ' A failure to lift the requirement sets error_b and shows the Account
                        ' panel.
                        error_b = True

                        MsgBox("Error al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message)
                        Logstring &= vbCrLf & "Error: al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                    ' chpassnextlog is set to False after the Try, whatever its outcome.
                    chpassnextlog = False
                End If

            End If

            'El usuario ha sido desbloqueado
            If locked <> Me.LockedCheckBox.Checked Then

                ' Only unlocking is done here. It needs the checkbox to be enabled and
                ' unchecked; no branch locks an account.
                If Me.LockedCheckBox.Enabled And Not Me.LockedCheckBox.Checked Then
                    ' The unlock is logged before UnlockUser is called. A failure adds its error
                    ' line afterwards.
                    Logstring &= vbCrLf & "El usuario se ha desbloqueado"

                    Try
                        ' locked is not updated here. While the box stays enabled, unchecked and
                        ' different from locked, every press calls UnlockUser again.
                        UserClass.UnlockUser(Usuario)

                    Catch ex As Exception
                        ' A failure to unlock sets error_b and shows the Account panel.
                        error_b = True

                        MsgBox("Error al desbloquear el usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al desbloquear el usuario " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.AccountPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = True
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                End If

            End If


            '=================================================================================================================================================
            ' Perfil Panel (ProfilePanel)
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            'Path del perfil
            If perfilpath Then

                ' perfilpath is the change flag for this path. AddressCheck with "local" must
                ' accept the text before anything is written.
                If Not Me.DirpefilTextBox.Text = "" Then
                    ' AddressCheck is given the text and the kind "local". Only a True result lets
                    ' the path be written. A rejected path is not written, and the box is emptied
                    ' in the Else branch.
                    If AddressCheck(Me.DirpefilTextBox.Text, "local") Then
                        Try
                            ' profilePath receives the text exactly as typed once it has passed
                            ' the check.
                            UserClass.SetUserProperty(Usuario, "profilePath", Me.DirpefilTextBox.Text)

                        Catch ex As Exception When Me.DirpefilTextBox.Text = ""

                            error_b = True

                            MsgBox("La dirección del perfíl no puede ser un campo vacío " & ex.Message)
                            Logstring &= vbCrLf & "Error: La dirección del perfíl no puede ser un campo vacío " & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception

                            ' This general handler covers every failure of the profile path write.
                            ' It sets error_b and shows the Profile panel.
                            error_b = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            Logstring &= vbCrLf & "Error: al asignar la dirección del perfíl " & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try

                        ' The path is logged and the flag reset after the Try, also when the write
                        ' failed. A failed profile path is therefore not retried on the next press
                        ' unless perfilpath is set again.
                        Logstring &= vbCrLf & "Cambio en la dirección del perfíl" & Me.DirpefilTextBox.Text
                        perfilpath = False
                    Else
                        ' A rejected format clears the box and resets the flag without setting
                        ' error_b. The dialog may still close, and profilePath in the
                        ' directory is left as it was.
                        MsgBox("La dirección del perfil no se ha asignado porque no tiene el formato adecuado")

                        ' Emptying the box here does not clear profilePath in the directory.
                        ' perfilpath is reset below, so this press does not act on the empty box.
                        Me.DirpefilTextBox.Text = ""

                        Logstring &= vbCrLf & "Error: al asignar la dirección del perfíl, no tiene el formato adecuado "
                        perfilpath = False
                    End If

                Else
                    ' An empty box with perfilpath set clears profilePath. No log line is written
                    ' for this removal.
                    UserClass.ClearUserProperty(Usuario, "profilePath")
                    perfilpath = False
                End If
            End If

            'direccion del script de logon
            If scriptpath Then

                ' The script path uses the same flag-and-check sequence as the profile path, with
                ' scriptpath as its flag and "local" as the kind passed to AddressCheck.
                If Not Me.scriptdirTextBox.Text = "" Then
                    If AddressCheck(Me.scriptdirTextBox.Text, "local") Then
                        Try
                            ' scriptPath receives the text as typed once AddressCheck has accepted
                            ' it.
                            UserClass.SetUserProperty(Usuario, "scriptPath", Me.scriptdirTextBox.Text)

                        Catch ex As Exception When Me.scriptdirTextBox.Text = ""

                            error_b = True

                            MsgBox("La dirección del script no puede ser un campo vacío " & ex.Message)
                            Logstring &= vbCrLf & "Error: La dirección del script no puede ser un campo vacío " & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception

                            ' This general handler covers every failure of the script path write.
                            ' It sets error_b and shows the Profile panel.
                            error_b = True

                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            Logstring &= vbCrLf & "Error al asignar la dirección del perfíl " & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try

                        ' The script path is logged and the flag reset after the Try, also when
                        ' the write failed.
                        Logstring &= vbCrLf & "Cambio en la dirección del script" & Me.scriptdirTextBox.Text
                        scriptpath = False
                    Else
                        ' As with the profile path, a rejected format is reported but does not
                        ' set error_b, and scriptPath keeps its old value.
                        MsgBox("La dirección del script de logon no se ha asignado porque no tiene el formato adecuado")
                        ' The rejected text is removed from the box. scriptPath in the directory
                        ' keeps its current value.
                        Me.scriptdirTextBox.Text = ""
                        scriptpath = False

                        Logstring &= vbCrLf & "Error: al asignar la dirección del script de logon, no tiene el formato adecuado "
                    End If
                Else
                    ' An empty box with scriptpath set clears scriptPath, outside an inner Try and
                    ' without a log line.
                    UserClass.ClearUserProperty(Usuario, "scriptPath")
                    scriptpath = False

                End If
            End If

            'direccion del home

            If Me.Hlocpath Or Me.HConnectPath Then

                ' Local and connected home paths are processed in turn. When both boxes hold
                ' text, the connected path is written second and its homeDirectory replaces
                ' the local one.
                If Not Me.HlocPathTextBox.Text = "" Then

                    ' Setting either Hlocpath or HConnectPath processes both home boxes in this
                    ' section. The local path is checked with the kind "local" and written only if
                    ' accepted.
                    If AddressCheck(Me.HlocPathTextBox.Text, "local") Then

                        ' The local home path is logged before the write is attempted.
                        Logstring &= vbCrLf & "Cambio en la dirección del directorio home" & Me.HlocPathTextBox.Text
                        Try
                            ' homeDirectory is written first. If that call throws, the Catch is
                            ' entered and homeDrive is not cleared.
                            UserClass.SetUserProperty(Usuario, "homeDirectory", Me.HlocPathTextBox.Text)

                            ' A local home directory has no drive mapping, so homeDrive is
                            ' cleared together with it.
                            UserClass.ClearUserProperty(Usuario, "homeDrive")
                        Catch ex As Exception When Me.HlocPathTextBox.Text = ""

                            error_b = True

                            MsgBox("La dirección del script no puede ser un campo vacío " & ex.Message)
                            Logstring &= vbCrLf & "Error: La dirección del script no puede ser un campo vacío " & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception

                            ' This general handler covers failures of either the homeDirectory
                            ' write or the homeDrive clear. It sets error_b and shows the Profile
                            ' panel.
                            error_b = True

                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            Logstring &= vbCrLf & "Error: al asignar la dirección del perfíl " & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try
                        ' Hlocpath is reset after the Try, whichever way it ended.
                        Hlocpath = False

                    Else
                        ' A rejected local home path clears the box and does not set error_b.
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        ' Emptying the box feeds the check at the end of the section. If TextBox3
                        ' is also empty, homeDirectory and homeDrive are cleared in this same
                        ' press. If TextBox3 holds text, the rejected local path simply has no
                        ' effect.
                        Me.HlocPathTextBox.Text = ""


                        Hlocpath = False

                        Logstring &= vbCrLf & "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If

                Else
                    ' For an empty local box only the flag is reset here. Whether homeDirectory is
                    ' cleared is decided by the both-empty check at the end of the section.
                    Hlocpath = False
                End If

                ' The connected path is processed even when a local path was just written. That is
                ' how the connected value comes to replace the local one when both boxes hold
                ' text.
                If Not Me.TextBox3.Text = "" Then

                    ' The drive from HConnComboBox1 is prepended only for the format check.
                    ' homeDirectory itself receives the TextBox3 text alone.
                    If AddressCheck(Me.HConnComboBox1.Text & Me.TextBox3.Text, "shared") Then

                        ' The connected home path is logged before it is written.
                        Logstring &= vbCrLf & "Cambio en la dirección del directorio home" & Me.TextBox3.Text
                        Try

                            ' homeDirectory receives only the text of TextBox3. The drive goes to
                            ' homeDrive separately in the next Try, which runs after this one has
                            ' ended, even if it failed.
                            UserClass.SetUserProperty(Usuario, "homeDirectory", Me.TextBox3.Text)

                        Catch ex As Exception When Me.TextBox3.Text = ""

                            error_b = True
                            MsgBox("La dirección de la home no puede ser un campo vacío " & ex.Message)
                            Logstring &= vbCrLf & "Error: La dirección de la home no puede ser un campo vacío " & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False


                        Catch ex As Exception
                            ' This general handler sets error_b after the message. The drive Try
                            ' below still runs.
                            MsgBox("Error al asignar la dirección de la home " & ex.Message)
                            Logstring &= vbCrLf & "Error: al asignar la dirección de la home " & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False
                        End Try


                        ' This second Try handles the drive. It runs even when the homeDirectory
                        ' write above failed.
                        Try
                            ' An empty drive already fails the format check above, before
                            ' homeDirectory is written. error_b keeps the form open so the user
                            ' can pick one.
                            If Me.HConnComboBox1.Text = "" Then
                                ' The message box comes before error_b and the jump. No log line
                                ' is written for a missing drive.
                                MsgBox("Elija la unidad que conectar")
                                error_b = True
                                ' Jumping to hola skips both the homeDrive write and the folder
                                ' check.
                                GoTo hola

                            End If
                            ' The drive comes from SelectedItem, not from the text used in the
                            ' format check. With nothing selected, SelectedItem is Nothing and
                            ' ToString throws. The same call in the When filter below then throws
                            ' too. An exception raised inside a filter counts as no match, so the
                            ' general Catch handles it.
                            UserClass.SetUserProperty(Usuario, "homeDrive", Me.HConnComboBox1.SelectedItem.ToString)
                            ' The existence check only warns. homeDirectory and homeDrive are
                            ' already saved, and the folder is not created.
                            If WMIClass.isDirectory(Me.TextBox3.Text) = False Then
                                MsgBox("La dirección a la que se quiere asignar la dirección home no existe, no obstante, la cuenta de usuario se ha actualizado y la dirección se deberá crear de manera manual")
                            End If
                            ' Both exits from this Try jump to the hola label at the end of
                            ' the connected-path branch.
                            GoTo hola


                        Catch ex As Exception When Me.HConnComboBox1.SelectedItem.ToString = ""

                            error_b = True


                            MsgBox("La unidad de la home no puede ser un campo vacío " & ex.Message)
                            Logstring &= vbCrLf & "Error: La unidad de la home no puede ser un campo vacío " & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception

                            ' This general handler covers failures of the homeDrive write and of
                            ' the folder check. It sets error_b and shows the Profile panel.
                            error_b = True
                            MsgBox("Error al asignar la unidad de la home " & ex.Message)
                            Logstring &= vbCrLf & "Error: al asignar la unidad de la home " & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.ProfilePanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = True
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try
' Both jumps from the drive Try arrive here, after the handlers. The connected branch then ends,
' and control passes to the both-empty check below.
hola:
                    Else
                        ' The connected path failed the "shared" check, or no drive was chosen.
                        ' Either way nothing is written for it.
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        ' Emptying TextBox3 means the both-empty check below clears homeDirectory
                        ' and homeDrive when the local box is empty too.
                        Me.TextBox3.Text = ""


                        Me.HConnectPath = False

                        ' The rejection is logged as an error line, but error_b is not set, so the
                        ' form can still close.
                        Logstring &= vbCrLf & "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If

                Else
                    ' For an empty connected box only the flag is reset. Clearing is left to the
                    ' check below.
                    Me.HConnectPath = False
                End If
                ' When both home boxes are empty, homeDirectory and homeDrive are cleared
                ' together.
                If Me.TextBox3.Text = "" And Me.HlocPathTextBox.Text = "" Then
                    ' The removal is logged before the clears are attempted.
                    Logstring &= vbCrLf & "Borrada la dirección del directorio home"
                    Try
                        ' homeDirectory is cleared before homeDrive. If the first clear throws,
                        ' the second is skipped and homeDrive keeps its value.
                        UserClass.ClearUserProperty(Usuario, "homeDirectory")
                        UserClass.ClearUserProperty(Usuario, "homeDrive")

                    Catch ex As Exception

                        ' A failure of either clear sets error_b and shows the Profile panel.
                        MsgBox("Error al asignar la dirección de la home " & ex.Message)
                        Logstring &= vbCrLf & "Error: al asignar la dirección de la home " & ex.Message
                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.ProfilePanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = True
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                End If
                ' Both home flags are reset here whatever happened above, so a failed home
                ' setting is resent only after another edit.
                Me.HConnectPath = False
                Me.Hlocpath = False
            End If

            '=================================================================================================================================================
            ' ExchGneral Panel (ExchGneralPanel) (configuración de correo exchange)
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            'alias

            If Not aliasEx = AliasTextBox.Text Then

                ' An empty alias clears mailNickName instead of writing an empty value.
                If Not AliasTextBox.Text = "" Then
                    ' The alias is logged before the write.
                    Logstring &= vbCrLf & "Cambio en el nick del correo" & Me.AliasTextBox.Text
                    Try
                        ' mailNickName receives the text as typed. aliasEx is not updated, so the
                        ' next press writes the alias again while the text still differs from the
                        ' loaded one.
                        UserClass.SetUserProperty(Usuario, "mailNickName", Me.AliasTextBox.Text)

                    Catch ex As Exception When Me.AliasTextBox.Text = ""

                        error_b = True


                        MsgBox("El nick del mail no puede ser un campo vacío " & ex.Message)
                        Logstring &= vbCrLf & "Error: El nick del mail no puede ser un campo vacío " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.ExchGneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = True
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    Catch ex As Exception
                        ' A failure writing the alias sets error_b and shows the Exchange general
                        ' panel.
                        error_b = True

                        MsgBox("Error al asignar el nick del mail " & ex.Message)
                        Logstring &= vbCrLf & "Error: al asignar el nick del mail " & ex.Message
                        Me.GeneralPanel.Visible = False
                        Me.ExchGneralPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = True
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                Else

                    ' An empty alias box clears mailNickName, outside an inner Try and without a
                    ' log line.
                    UserClass.ClearUserProperty(Usuario, "mailNickName")

                End If
            End If

            '=================================================================================================================================================
            ' EchMainPanel (configuración de correo exchange)
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            'mail addresses
            If emaillistchange Then
                ' index is the next insertion position in proxyAddresses and is shared by both
                ' loops below. Retained non-SMTP entries take the first positions and the list
                ' view addresses follow without gaps. For example, two retained entries take
                ' positions 0 and 1, and the first list view address then goes to 2.
                Dim index As Integer = 0
                ' The current values are read before the attribute is cleared, because this
                ' copy is the only source for the non-SMTP entries written back below.
                Dim proxies As Object = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")
                ' A single-valued result comes back as a String and is wrapped in a one-element
                ' array. The loop below then handles one value and many values the same way.
                Dim oldproxvalues As Object() = If(TypeOf proxies Is String, New Object() {proxies}, DirectCast(proxies, Object()))
                ' proxvalues receives the colon-separated pieces of each old value in turn.
                Dim proxvalues As String()
                Try
                    ' The attribute is emptied and rebuilt rather than edited in place, so the
                    ' SMTP entries end up exactly as listed in emailListView, in list order.
                    UserClass.ClearUserProperty(Usuario, "proxyAddresses")
                Catch ex As Exception
                    ' When the clear fails, the section still goes on. The inserts below add their
                    ' values to whatever the attribute kept.
                    error_b = True

                    MsgBox("Error al eliminar las cuentas de correo del usuario para agregar las nuevas " & ex.Message)
                    Logstring &= vbCrLf & "Error: al eliminar las cuentas de correo del usuario para agregar las nuevas " & ex.Message

                    Me.GeneralPanel.Visible = False
                    Me.EchMailPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = True
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
                Logstring &= vbCrLf & "Cambio en las direcciones de correo"

                ' The loop walks the copy taken before the clear, so it sees every value the
                ' account had when the section started.
                For i As Integer = 0 To oldproxvalues.Length - 1
                    ' Only the text before the first colon is used, as the address type. For
                    ' "X400:..." it is "X400", and for "SMTP:..." it is "SMTP". This is a
                    ' late-bound call on an Object element.
                    proxvalues = oldproxvalues(i).split(":")
                    ' Upper and lower case smtp entries are both dropped here because every
                    ' SMTP address is rewritten from emailListView in the next loop. Any other
                    ' type keeps its original relative order.
                    If Not proxvalues(0) = "smtp" And Not proxvalues(0) = "SMTP" Then
                        ' Only the exact spellings smtp and SMTP are dropped. A prefix in any
                        ' other casing, such as Smtp, counts as another type and is written back.
                        ' A value with no colon keeps its whole text as element 0 and is also
                        ' written back.
                        Try
                            ' SetUserPropertyInsert searches for the account, binds with the admin
                            ' credentials, adds the value to the cached list, commits and closes
                            ' the entry, so each value costs its own search and commit. It shows
                            ' its own message and returns normally for unauthorized, argument,
                            ' duplicate, format and index failures.
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", oldproxvalues(i), index)
                        Catch ex As Exception When oldproxvalues(i) = ""

                            error_b = True

                            MsgBox("Error, El mail no smtp de la posición " & i & "es un string vacio" & ex.Message)
                            Logstring &= vbCrLf & "Error: El mail no smtp de la posición " & i & "es un string vacio" & ex.Message


                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False


                        Catch ex As Exception
                            ' Any other failure of a retained insert sets error_b and shows the
                            ' mail panel. The loop then continues with the next old value.
                            error_b = True
                            MsgBox("Error al insertar el mail no smtp de la posición " & i & ex.Message)
                            Logstring &= vbCrLf & "Error: al insertar el mail no smtp de la posición " & i & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False


                        End Try
                        ' index advances whether or not the insert succeeded.
                        index += 1
                    End If
                Next

                ' Refresh only redraws the list view. The items and the colours read below are
                ' unchanged.
                Me.emailListView.Refresh()

                ' Every item in the list is written back as an SMTP address. Its colour decides
                ' only the prefix and whether mail is also updated.
                For i As Integer = 0 To Me.emailListView.Items.Count - 1
                    ' Each address is logged before its insert.
                    Logstring &= vbCrLf & "dirección de correo" & i & ":" & Me.emailListView.Items(i).Text
                    ' A MediumTurquoise fore colour marks the primary address in the list. It
                    ' is written with the upper-case "SMTP:" prefix, which marks the primary
                    ' address in proxyAddresses, and is also copied to the mail attribute so
                    ' the two agree.
                    If Me.emailListView.Items(i).ForeColor = Color.MediumTurquoise Then
                        Try
                            ' Only this branch uses the upper-case prefix. If several items carry
                            ' the MediumTurquoise colour, each is written with "SMTP:", and each
                            ' in turn overwrites mail below.
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "SMTP:" & Me.emailListView.Items(i).Text, index)
                        Catch ex As Exception When Me.emailListView.Items(i).Text = ""

                            error_b = True


                            MsgBox("Error, El mail smtp primario de la posición " & i & "es un string vacio" & ex.Message)
                            Logstring &= vbCrLf & "Error: El mail smtp primario de la posición " & i & "es un string vacio" & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception

                            ' A failure inserting the primary address sets error_b. The mail
                            ' update below still runs.
                            error_b = True
                            MsgBox("Error al insertar el mail smtp primario de la posición " & i & ex.Message)
                            Logstring &= vbCrLf & "Error: al insertar el mail smtp primario de la posición " & i & ex.Message
                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try
                        ' emailTextBox is overwritten with the primary address so the General
                        ' panel shows the value now written to mail.
                        Me.emailTextBox.Text = Me.emailListView.Items(i).Text

                        ' mail is written from emailTextBox, which has just been set to this
                        ' item's text. This write replaces any value the General panel section
                        ' stored earlier in the same press.
                        Try
                            'Actualizamos el mail primario en mail con el mail smtp primario
                            UserClass.SetUserProperty(Usuario, "mail", Me.emailTextBox.Text)
                        Catch ex As Exception When Me.emailListView.Items(i).Text = ""

                            error_b = True


                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & i & "es un string vacio" & ex.Message)
                            Logstring &= vbCrLf & "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & i & "es un string vacio" & ex.Message


                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False


                        Catch ex As Exception
                            ' Any other failure of the mail update sets error_b and shows the mail
                            ' panel.
                            error_b = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & i & "es un string vacio" & ex.Message)
                            Logstring &= vbCrLf & "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & i & "es un string vacio" & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try
                        ' index advances once per list item in every branch.
                        index += 1
                    ElseIf Me.emailListView.Items(i).ForeColor = Color.Black Then
                        ' Black items, and items of any other colour handled by the Else below,
                        ' are written the same way with the lower-case prefix. Only
                        ' MediumTurquoise changes the outcome.
                        Try
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" & Me.emailListView.Items(i).Text, index)
                        Catch ex As Exception When Me.emailListView.Items(i).Text = ""

                            error_b = True


                            MsgBox("Error, El mail smtp de la posición " & i & "es un string vacio" & ex.Message)
                            Logstring &= vbCrLf & "Error: El mail smtp de la posición " & i & "es un string vacio" & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception
                            ' A failure inserting a secondary address sets error_b. The loop
                            ' continues with the next item.
                            error_b = True
                            MsgBox("Error al insertar el mail smtp de la posición " & i & ex.Message)
                            Logstring &= vbCrLf & "Error: al insertar el mail smtp de la posición " & i & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try
                        index += 1
                    Else

                        ' This is the same insert as in the Black branch. It covers items whose
                        ' colour is neither MediumTurquoise nor Black.
                        Try
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" & Me.emailListView.Items(i).Text, index)
                        Catch ex As Exception When Me.emailListView.Items(i).Text = ""

                            error_b = True


                            MsgBox("Error, El mail smtp de la posición " & i & "es un string vacio" & ex.Message)
                            Logstring &= vbCrLf & "Error: El mail smtp de la posición " & i & "es un string vacio" & ex.Message


                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception
                            error_b = True

                            MsgBox("Error al insertar el mail smtp de la posición " & i & ex.Message)
                            Logstring &= vbCrLf & "Error: al insertar el mail smtp de la posición " & i & ex.Message


                            Me.GeneralPanel.Visible = False
                            Me.EchMailPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = True
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = False

                        End Try
                        index += 1
                    End If

                Next

                ' emaillistchange is cleared after the whole list has been processed, including
                ' after failures. A second press does not rebuild proxyAddresses unless the list
                ' changes again.
                emaillistchange = False
            End If

            '=================================================================================================================================================
            ' ExchGenFeatures Panel (opciones de exchange)
            '-------------------------------------------------------------------------------------------------------------------------------------------------


            'exchange options (opciones de exchange)

            If ExchOpGchange Then

                'vble tmp
                Dim tmpint(3) As Integer
                ' i is declared here because the For below reuses this variable instead of
                ' declaring its own.
                Dim i As Integer
                ' tmp starts empty. The protocol strings are built in it further down.
                tmp = ""

                'protocolos

                For i = 1 To 3

                    ' Items 1 to 3 of ExchFeaturesListView map to tmpint(0) to tmpint(2). An
                    ' item whose second column reads "Enabled" gives 0, and any other text
                    ' gives 1, so a 1 marks a feature that is not enabled. The fourth element
                    ' of tmpint is never filled.
                    If ExchFeaturesListView.Items(i).SubItems(1).Text = "Enabled" Then
                        ' A second column reading exactly "Enabled" gives 0.
                        tmpint(i - 1) = 0
                    Else
                        ' Any other text, including an empty second column, gives 1.
                        tmpint(i - 1) = 1
                    End If
                Next

                ' The mobile services change is logged before the number is written.
                Logstring &= vbCrLf & "opciones Exchange"
                Logstring &= vbCrLf & "cambios en los servicios Móviles"

                ' The eight If blocks below encode the three flags as one number. tmpint(2)
                ' adds 1, tmpint(0) adds 2 and tmpint(1) adds 4. For example, tmpint = {1, 0,
                ' 1} writes 2 + 1 = 3, and all three items "Enabled" writes 0. Each
                ' combination matches exactly one block, so msExchOmaAdminWirelessEnable is
                ' written once per press.
                If tmpint(0) = 0 And tmpint(1) = 0 And tmpint(2) = 0 Then

                    Try
                        ' With all three flags 0 the number is 0. SetUserPropertyInt reloads the
                        ' attribute, assigns the number and commits, and it reports unauthorized,
                        ' argument and format failures in its own message box.
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 0)
                    Catch ex As Exception

                        ' The message box comes before error_b is set. Nothing reads error_b in
                        ' between, so the order has no effect.
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try


                End If

                ' Only tmpint(2) set gives 1.
                If tmpint(0) = 0 And tmpint(1) = 0 And tmpint(2) = 1 Then

                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 1)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                End If

                ' Only tmpint(0) set gives 2.
                If tmpint(0) = 1 And tmpint(1) = 0 And tmpint(2) = 0 Then

                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 2)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                End If

                ' tmpint(0) and tmpint(2) set give 2 + 1 = 3.
                If tmpint(0) = 1 And tmpint(1) = 0 And tmpint(2) = 1 Then

                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 3)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                End If

                ' Only tmpint(1) set gives 4.
                If tmpint(0) = 0 And tmpint(1) = 1 And tmpint(2) = 0 Then

                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 4)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try

                End If

                ' tmpint(1) and tmpint(2) set give 4 + 1 = 5.
                If tmpint(0) = 0 And tmpint(1) = 1 And tmpint(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 5)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                End If

                ' tmpint(0) and tmpint(1) set give 2 + 4 = 6.
                If tmpint(0) = 1 And tmpint(1) = 1 And tmpint(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 6)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                End If

                ' All three set give 2 + 4 + 1 = 7, the largest value written.
                If tmpint(0) = 1 And tmpint(1) = 1 And tmpint(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 7)

                    Catch ex As Exception

                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        Logstring &= vbCrLf & "Error: al establecer los servicios móviles" & ex.Message

                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = True
                        Me.ExchAdvFeaturesPanel.Visible = False
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                End If

                ' SetUserPropertyRemove reloads protocolSettings, clears all its values, commits
                ' and closes the entry. It reports unauthorized and null-argument failures in its
                ' own message box and returns normally.
                Try
                    ' protocolSettings is emptied first and then refilled at positions 0, 1
                    ' and 2. The order of the three inserts below therefore fixes the order of
                    ' the values: POP3, then IMAP4, then HTTP.
                    UserClass.SetUserPropertyRemove(Usuario, "protocolSettings")

                Catch ex As Exception When Usuario = ""

                    MsgBox("No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " & ex.Message)
                    Logstring &= vbCrLf & "Error: No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " & ex.Message

                    error_b = True


                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    ' A failed removal sets error_b, but the three inserts below still run.
                    MsgBox("Error al eliminar los protocolos del usuario para asignar los nuevos " & ex.Message)
                    Logstring &= vbCrLf & "Error: al eliminar los protocolos del usuario para asignar los nuevos " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
                ' The protocol change is logged once, before the three values are built.
                Logstring &= vbCrLf & "cambios en los Protocolos"
                ' Item 6 of ExchFeaturesListView drives the POP3 value. The two strings differ
                ' only in the second §-separated field: 1 when the item reads "Enabled" and 0
                ' otherwise. All other fields are written unchanged.
                If Me.ExchFeaturesListView.Items(6).SubItems(1).Text = "Enabled" Then
                    'POP3§1§1§4§8859_1§0§§§, IMAP4§1§1§4§8859_1§0§0§0§1, HTTP§1§1§§§§§§, OWA§1§0, DAV§1§0, SMTP§1
                    tmp = "POP3§1§1§4§ISO-8859-1§0§§§"

                Else
                    ' Any text for item 6 other than "Enabled" selects the disabled POP3 string.
                    tmp = "POP3§0§1§4§ISO-8859-1§0§§§"
                End If

                Try
                    ' The POP3 value is inserted first. It is inserted whether or not the removal
                    ' above succeeded.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", tmp, 0)

                Catch ex As Exception When Usuario = ""

                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    Logstring &= vbCrLf & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    ' A failure inserting the POP3 value sets error_b. The IMAP4 and HTTP values
                    ' are still attempted.
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al asignar los protocolos al usuario " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
                ' Item 7 drives the IMAP4 value. As with POP3, only the second field switches
                ' between 1 and 0.
                If Me.ExchFeaturesListView.Items(7).SubItems(1).Text = "Enabled" Then
                    'POP3§1§1§4§8859_1§0§§§, IMAP4§1§1§4§8859_1§0§0§0§1, HTTP§1§1§§§§§§, OWA§1§0, DAV§1§0, SMTP§1
                    tmp = "IMAP4§1§1§4§ISO-8859-1§0§1§0§0"

                Else
                    ' Any text for item 7 other than "Enabled" selects the disabled IMAP4 string.
                    tmp = "IMAP4§0§1§4§ISO-8859-1§0§1§0§0"
                End If

                Try
                    ' The IMAP4 value is inserted second, after the POP3 call has returned.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", tmp, 1)

                Catch ex As Exception When Usuario = ""


                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    Logstring &= vbCrLf & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    ' A failure inserting the IMAP4 value sets error_b. The HTTP value is still
                    ' attempted.
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al asignar los protocolos al usuario " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try


                ' Item 5 drives the HTTP value. Only the second field switches between 1 and
                ' 0.
                If Me.ExchFeaturesListView.Items(5).SubItems(1).Text = "Enabled" Then
                    'POP3§1§1§4§8859_1§0§§§, IMAP4§1§1§4§8859_1§0§0§0§1, HTTP§1§1§§§§§§, OWA§1§0, DAV§1§0, SMTP§1
                    tmp = "HTTP§1§1§§§§§§"

                Else
                    ' Any text for item 5 other than "Enabled" selects the disabled HTTP string.
                    tmp = "HTTP§0§1§§§§§§"
                End If

                Try
                    ' The HTTP value is inserted last.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", tmp, 2)

                Catch ex As Exception When Usuario = ""

                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    Logstring &= vbCrLf & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception

                    ' A failure inserting the HTTP value sets error_b and shows the Exchange
                    ' features panel.
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    Logstring &= vbCrLf & "Error: al asignar los protocolos al usuario " & ex.Message

                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.EchGenFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = True
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try


            End If

            '=================================================================================================================================================
            ' ExchAdvFeatures panel (opciones avanzadas de exchange)
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            'display simple name
            If Not Me.SimpleDisplayNameTextBox.Text = displayNameP Then
                ' An empty box clears displayNamePrintable instead of writing an empty value.
                If Not Me.SimpleDisplayNameTextBox.Text = "" Then

                    ' The printable display name is logged before the write.
                    Logstring &= vbCrLf & "displayNamePrintable del usuario:" & Me.SimpleDisplayNameTextBox.Text

                    Try

                        ' displayNamePrintable receives the text as typed. displayNameP is not
                        ' updated, so the next press writes it again while the text still differs
                        ' from the loaded value.
                        UserClass.SetUserProperty(Usuario, "displayNamePrintable", Me.SimpleDisplayNameTextBox.Text)

                    Catch ex As Exception When Me.SimpleDisplayNameTextBox.Text = ""

                        MsgBox("El simple display no puede ser un campo vacio " & ex.Message)
                        Logstring &= vbCrLf & "Error: El simple display no puede ser un campo vacio " & ex.Message
                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    Catch ex As Exception
                        ' Any failure here sets error_b and shows the advanced Exchange panel.
                        MsgBox("Error al asignar el simple display al usuario " & ex.Message)
                        Logstring &= vbCrLf & "Error: al asignar el simple display al usuario " & ex.Message
                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                Else
                    ' An empty box clears displayNamePrintable, outside an inner Try and without a
                    ' log line.
                    UserClass.ClearUserProperty(Usuario, "displayNamePrintable")
                End If
            End If
            'Ocultar a la vista del libro de direcciones

            If Not Me.HideEchCheckBox.Checked = hidefromadress Then

                ' msExchHideFromAddressLists is written as a Boolean in both branches. The
                ' section runs only when the checkbox differs from hidefromadress.
                If Me.HideEchCheckBox.Checked Then

                    ' Hiding is logged before the write.
                    Logstring &= vbCrLf & "Esconder la dirección de correo entre los destinatarios del mail"
                    Try

                        ' SetUserPropertyBool assigns the Boolean without first reloading the
                        ' attribute, then commits. It reports unauthorized, argument and format
                        ' failures in its own message box and returns normally.
                        UserClass.SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", True)
                    Catch ex As Exception

                        ' Only exceptions that SetUserPropertyBool lets through arrive here. They
                        ' set error_b and show the advanced Exchange panel.
                        MsgBox("Error al extablecer que la dirección de correo se esconda entre los destinatarios del mail " & ex.Message)
                        Logstring &= vbCrLf & "Error: al extablecer que la dirección de correo se esconda entre los destinatarios del mail " & ex.Message
                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                Else
                    ' Unhiding is logged before the write.
                    Logstring &= vbCrLf & "Deajr de esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        ' hidefromadress is not updated in either branch. The next press writes
                        ' the flag again while the checkbox still differs from the loaded value.
                        UserClass.SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", False)
                    Catch ex As Exception
                        MsgBox("Error al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " & ex.Message)
                        Logstring &= vbCrLf & "Error: al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " & ex.Message
                        error_b = True

                        Me.GeneralPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        Me.AccountPanel.Visible = False
                        Me.ProfilePanel.Visible = False
                        Me.ExchGneralPanel.Visible = False
                        Me.EchMailPanel.Visible = False
                        Me.EchGenFeaturesPanel.Visible = False
                        Me.ExchAdvFeaturesPanel.Visible = True
                        Me.ObjectPanel.Visible = False
                        Me.MemberOfPanel.Visible = False
                        Me.SecurityPanel.Visible = False

                    End Try
                End If

            End If


            'Quitar prioridad a X400
            If ALtaPX400CheckBox.Checked <> downgradeX400 Then
                ' The X400 change is logged before the call.
                Logstring &= vbCrLf & "Quitar prioridad a X400"
                Try
                    ' The checkbox state is passed straight to x400downgrad. The section runs
                    ' whenever it differs from downgradeX400.
                    UserClass.x400downgrad(Usuario, ALtaPX400CheckBox.Checked)
                Catch ex As Exception
                    ' A failure sets error_b and shows the advanced Exchange panel. downgradeX400
                    ' is not updated, so the next press repeats the call.
                    MsgBox("Error al establecer la prioridad de X400 " & ex.Message)
                    Logstring &= vbCrLf & "Error: al establecer la prioridad de X400 " & ex.Message
                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = True
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = False
                    Me.SecurityPanel.Visible = False

                End Try
            End If

            '=================================================================================================================================================
            ' Membership Panel (MemberOfPanel)
            ' Solo grabamos los grupos 
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            If groupslviewchanged Then
                'Obtenemos el grupo principal y lo asignamos
                Logstring &= vbCrLf & "cambios en los grupos de los que es miembro el usuario"
                ' The primary group is resolved first because both the removal loop and the
                ' add loop skip it. Membership in the primary group is carried by
                ' primaryGroupID, not by the group's member attribute, so it cannot be removed
                ' or added through member.
                Dim primarygroupid As String = UserClass.GetUserPropertyRefresh(Usuario, "primaryGroupID")
                ' GetPrimaryGroup receives the primaryGroupID value and the login name. Its result
                ' is compared with plain string equality in both loops below, so the group names
                ' must come back in the same form.
                Dim primarygroup As String = UserClass.GetPrimaryGroup(primarygroupid, Usuario)
                ' The current memberships are read once, before any removal.
                Dim userGroups As String() = UserClass.GetUserGroups(Usuario)
                ' All removals share one Try, so the first failing group stops the loop and
                ' the groups after it keep the user. The add loop below still runs afterwards.
                Try

                    ' Each non-primary group in userGroups is removed in turn. This happens even
                    ' when GroupsListView still lists that group, because the add loop restores
                    ' it.
                    For i2 As Integer = 0 To userGroups.Count - 1
                        If userGroups(i2) <> primarygroup Then
                            ' RemoveUserMemberOfGroup takes the login name and the group name
                            ' exactly as GetUserGroups returned it.
                            groupClass.RemoveUserMemberOfGroup(Usuario, userGroups(i2))
                        End If

                    Next

                Catch ex As System.AccessViolationException
                    ' The four permission-related exception types share one message and differ
                    ' only in the type caught. Any other exception falls to the last Catch.
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    Logstring &= vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False

                Catch ex As System.FieldAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    Logstring &= vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False

                Catch ex As System.MemberAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    Logstring &= vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False

                Catch ex As System.UnauthorizedAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    Logstring &= vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False

                Catch ex As Exception
                    ' Any other removal failure sets error_b and shows the membership panel. The
                    ' add loop below still runs.
                    MsgBox("Error al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    Logstring &= vbCrLf & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    error_b = True

                    Me.GeneralPanel.Visible = False
                    Me.MemberOfPanel.Dock = DockStyle.Fill
                    Me.AccountPanel.Visible = False
                    Me.ProfilePanel.Visible = False
                    Me.ExchGneralPanel.Visible = False
                    Me.EchMailPanel.Visible = False
                    Me.EchGenFeaturesPanel.Visible = False
                    Me.ExchAdvFeaturesPanel.Visible = False
                    Me.ObjectPanel.Visible = False
                    Me.MemberOfPanel.Visible = True
                    Me.SecurityPanel.Visible = False

                End Try

                ' GroupsListView holds the wanted final set of groups. Every non-primary group
                ' was removed above, so each listed group is added again here, including
                ' groups the user already belonged to before the press.
                For i As Integer = 0 To Me.GroupsListView.Items.Count - 1

                    ' The first column of each row is compared with primarygroup, and the primary
                    ' group is skipped.
                    If Not Me.GroupsListView.Items(i).SubItems(0).Text = primarygroup Then
                        'lo agregamos al grupo
                        Dim groupdn As String = GenericClass.GetDN(Me.GroupsListView.Items(i).SubItems(0).Text)
                        ' grupo is the group name from the list. It is passed to both
                        ' GetGroupMembers and SetGroupPropertyInsert.
                        Dim grupo As String = Me.GroupsListView.Items(i).SubItems(0).Text

                        ' This empty list is replaced straight away by the one GetGroupMembers
                        ' returns.
                        Dim members As New List(Of String)
                        ' members.Count is used as the insertion index so the user's DN is
                        ' appended after the existing members. For example, a group with 5
                        ' members gets the user at position 5.
                        members = groupClass.GetGroupMembers(grupo)

                        ' Each group has its own Try, so a failure for one group does not stop the
                        ' others.
                        Try

                            ' The user's DN is looked up again for every group, so it reflects
                            ' the current login name and full name after any change made on
                            ' the General panel.
                            groupClass.SetGroupPropertyInsert(grupo, "member", GenericClass.GetDN(Usuario), members.Count)

                        Catch ex As AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & grupo & " " & ex.Message)
                            Logstring &= vbCrLf & "Error, por falta de permisos, al añadir el usuario al grupo " & grupo & " " & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False

                        Catch ex As FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & grupo & " " & ex.Message)
                            Logstring &= vbCrLf & "Error, por falta de permisos, al añadir el usuario al grupo " & grupo & " " & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False
                        Catch ex As MemberAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                            Logstring &= vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False

                        Catch ex As UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                            Logstring &= vbCrLf & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception When groupdn = ""

                            ' groupdn, the DN that GetDN returned for the listed group name, is
                            ' read only by this filter.
                            MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " & ex.Message)
                            Logstring &= vbCrLf & "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False

                        Catch ex As Exception

                            ' The message box shows the group name without the exception text. The
                            ' log line below includes the exception message.
                            MsgBox("Error al añadir el usuario al grupo " & grupo)
                            Logstring &= vbCrLf & "Error: al añadir el usuario al grupo " & Me.GroupsListView.Items(i).SubItems(0).Text & ex.Message
                            error_b = True

                            Me.GeneralPanel.Visible = False
                            Me.MemberOfPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = True
                            Me.SecurityPanel.Visible = False

                        End Try
                    End If

                Next

                ' The flag is cleared even after a failure, so a second press repeats the
                ' group rewrite only after the list changes again.
                groupslviewchanged = False

            End If

            '=================================================================================================================================================
            ' Security Panel (seguridad)
            ' Aquí se hace todo el proceso de cambios on cargar el dataset
            '-------------------------------------------------------------------------------------------------------------------------------------------------

            tmp = ""
            ' usersadd covers principals added to UsersGroupsListView that have no entry yet in
            ' the user object's DACL.
            If usersadd Then

                ' The security header is logged once for this block.
                Logstring &= vbCrLf & "Cambios en la seguridad"
                ' perm marks whether the current principal already appears in the DACL.
                Dim perm As Boolean = False
                ' permlist holds the names already present in the user object's DACL. A
                ' principal from UsersGroupsListView counts as new only when no name in
                ' permlist equals its text exactly.
                Dim permlist As IList(Of String) = MailClass.GetDaclNamesNT(Usuario)
                ' permlist is read once before this loop. It is not read again as ACEs are added.
                For i As Integer = 0 To Me.UsersGroupsListView.Items.Count - 1
                    ' perm is reset for every principal, so a match for one name does not carry
                    ' over to the next.
                    perm = False
                    'Si la ACE no pertenece a la tudos permisos
                    For i2 As Integer = 0 To permlist.Count - 1

                        ' This is exact string equality. The loop keeps scanning after a match,
                        ' which does not change the result.
                        If permlist(i2) = Me.UsersGroupsListView.Items(i).Text Then
                            perm = True
                        End If
                    Next

                    ' Principals already in the DACL are skipped here. Any change for them comes
                    ' from the permisChange block below.
                    If perm = False Then
                        'Si se añade una nueva ACE recorremos su permisos en el dataset
                        For i3 As Integer = 0 To Me.TodosPermisos.Count - 1

                            If Me.TodosPermisos(i3).usuario = Me.UsersGroupsListView.Items(i).Text Then
                                ' Indices 0 to 27 pair perms(i4) with row i4 of
                                ' PermisListView, whose first column supplies the permission
                                ' name. Both lists must keep the same order and hold at least
                                ' 28 entries.
                                For i4 As Integer = 0 To 27
                                    'Si el permiso esta marcado creamos el allow de ese permiso
                                    Logstring &= vbCrLf & "Añadir permisos al usuario" & Me.UsersGroupsListView.Items(i).Text
                                    ' Allow is tested first and deny only in the ElseIf, so a
                                    ' permission marked both ways gets only an Allow ACE for a
                                    ' new principal. The log line above is appended once per
                                    ' index, so each new principal adds 28 lines.
                                    If Me.TodosPermisos(i3).perms(i4).allow = True Then
                                        ' Each ACE has its own Try, so a failure on one permission
                                        ' does not stop the remaining permissions or principals.
                                        Try
                                            ' userdn is the DN captured at the start or
                                            ' refreshed after a full name change; the ACE is
                                            ' placed on that object for the principal named in
                                            ' the list view.
                                            MailClass.AddAceToDaclUserNT(Me.UsersGroupsListView.Items(i).Text, userdn, Me.PermisListView.Items(i4).SubItems(0).Text, "Allow")
                                        Catch ex As Exception
                                            ' A failure sets error_b and shows the Security panel.
                                            ' The loop then moves on to the next permission index.
                                            error_b = True
                                            MsgBox("Error al asignar permisos para el usuario a " & Me.UsersGroupsListView.Items(i).Text & ex.Message)
                                            Logstring &= vbCrLf & "Error: al asignar permisos para el usuario a " & Me.UsersGroupsListView.Items(i).Text & ex.Message

                                            Me.GeneralPanel.Visible = False
                                            Me.SecurityPanel.Dock = DockStyle.Fill
                                            Me.AccountPanel.Visible = False
                                            Me.ProfilePanel.Visible = False
                                            Me.ExchGneralPanel.Visible = False
                                            Me.EchMailPanel.Visible = False
                                            Me.EchGenFeaturesPanel.Visible = False
                                            Me.ExchAdvFeaturesPanel.Visible = False
                                            Me.ObjectPanel.Visible = False
                                            Me.MemberOfPanel.Visible = False
                                            Me.SecurityPanel.Visible = True

                                        End Try

                                    ElseIf Me.TodosPermisos(i3).perms(i4).deny = True Then
                                        Try
                                            ' A Deny ACE is added only when Allow is not marked
                                            ' for this permission.
                                            MailClass.AddAceToDaclUserNT(Me.UsersGroupsListView.Items(i).Text, userdn, Me.PermisListView.Items(i4).SubItems(0).Text, "deny")
                                        Catch ex As Exception
                                            ' A failure adding a Deny ACE is handled like an Allow
                                            ' failure.
                                            error_b = True
                                            MsgBox("Error al asignar permisos para el usuario a " & Me.UsersGroupsListView.Items(i).Text & ex.Message)
                                            Logstring &= vbCrLf & "Error: al asignar permisos para el usuario a " & Me.UsersGroupsListView.Items(i).Text & ex.Message

                                            Me.GeneralPanel.Visible = False
                                            Me.SecurityPanel.Dock = DockStyle.Fill
                                            Me.AccountPanel.Visible = False
                                            Me.ProfilePanel.Visible = False
                                            Me.ExchGneralPanel.Visible = False
                                            Me.EchMailPanel.Visible = False
                                            Me.EchGenFeaturesPanel.Visible = False
                                            Me.ExchAdvFeaturesPanel.Visible = False
                                            Me.ObjectPanel.Visible = False
                                            Me.MemberOfPanel.Visible = False
                                            Me.SecurityPanel.Visible = True

                                        End Try
                                    End If
                                Next
                                tmp = Me.TodosPermisos(i3).usuario
                            End If
                        Next
                    End If
                Next

                ' The flag is cleared after all new principals have been processed, whatever
                ' their outcome.
                usersadd = False
            End If

            ' permisChange compares the wanted permissions of each flagged principal with the ACEs
            ' actually present, and adds or removes ACEs to match.
            If permisChange Then

                ' The same header as in the usersadd block is logged, so it appears twice when
                ' both flags are set.
                Logstring &= vbCrLf & "Cambios en la seguridad"
                Dim perm As Boolean = False
                ' permlist is read again here rather than reused from the usersadd block.
                Dim permlist As IList(Of String) = MailClass.GetDaclNamesNT(Usuario)
                ' change starts as two False values. It is replaced for every permission by the
                ' result of GetAcePermissionUserNT.
                Dim change As Boolean() = {False, False}
                For i As Integer = 0 To Me.TodosPermisos.Count - 1
                    ' j holds the position of the entry whose wanted permissions are read below.
                    Dim j As Integer = 0
                    perm = False
                    For i2 As Integer = 0 To permlist.Count - 1

                        If Me.TodosPermisos(i).usuario = permlist(i2) Then
                            perm = True
                            j = i
                            ' The scan stops at the first matching name.
                            Exit For
                        End If
                    Next

                    ' Only principals already present in the DACL and flagged modificado are
                    ' compared here. Principals added in this session are handled by the
                    ' usersadd block above.
                    If perm And Me.TodosPermisos(i).modificado Then

                        ' GetAcePermissionUserNT is called once per permission index, which makes
                        ' 28 calls per flagged principal. Each result describes the ACEs before
                        ' that index's changes are made.
                        For i4 As Integer = 0 To 27
                            ' As the comparisons below use it, change(0) tells whether an
                            ' Allow ACE for this permission is present now and change(1)
                            ' whether a Deny ACE is present.
                            change = MailClass.GetAcePermissionUserNT(Me.TodosPermisos(i).usuario, userdn, Me.PermisListView.Items(i4).SubItems(0).Text)

                            ' Each of the four checks brings one ACE kind in line with the
                            ' wanted state: add it when wanted and absent, remove it when
                            ' present and not wanted. Allow and deny are handled
                            ' independently, so both can end up present for the same
                            ' permission.
                            If Me.TodosPermisos(j).perms(i4).allow = True AndAlso change(0) = False Then
                                ' Each addition is logged before the call.
                                Logstring &= vbCrLf & "Añadir permisos al usuario" & Me.TodosPermisos(i).usuario
                                Try
                                    MailClass.AddAceToDaclUserNT(Me.TodosPermisos(i).usuario, userdn, Me.PermisListView.Items(i4).SubItems(0).Text, "Allow")

                                Catch ex As Exception
                                    error_b = True
                                    MsgBox("Error al asignar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message)
                                    Logstring &= vbCrLf & "Error: al asignar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message

                                    Me.GeneralPanel.Visible = False
                                    Me.SecurityPanel.Dock = DockStyle.Fill
                                    Me.AccountPanel.Visible = False
                                    Me.ProfilePanel.Visible = False
                                    Me.ExchGneralPanel.Visible = False
                                    Me.EchMailPanel.Visible = False
                                    Me.EchGenFeaturesPanel.Visible = False
                                    Me.ExchAdvFeaturesPanel.Visible = False
                                    Me.ObjectPanel.Visible = False
                                    Me.MemberOfPanel.Visible = False
                                    Me.SecurityPanel.Visible = True

                                End Try
                            End If

                            ' An Allow ACE that is present but no longer wanted is removed.
                            If Me.TodosPermisos(j).perms(i4).allow = False AndAlso change(0) = True Then
                                Logstring &= vbCrLf & "Quitar permisos al usuario" & Me.TodosPermisos(i).usuario
                                Try
                                    MailClass.RemoveAceFromDaclUserNT(Me.TodosPermisos(i).usuario, userdn, Me.PermisListView.Items(i4).SubItems(0).Text, "Allow")

                                Catch ex As Exception
                                    ' A failure to remove sets error_b and shows the Security
                                    ' panel. The remaining checks for this index still run.
                                    error_b = True
                                    MsgBox("Error al quitar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message)
                                    Logstring &= vbCrLf & "Error: al quitar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message

                                    Me.GeneralPanel.Visible = False
                                    Me.SecurityPanel.Dock = DockStyle.Fill
                                    Me.AccountPanel.Visible = False
                                    Me.ProfilePanel.Visible = False
                                    Me.ExchGneralPanel.Visible = False
                                    Me.EchMailPanel.Visible = False
                                    Me.EchGenFeaturesPanel.Visible = False
                                    Me.ExchAdvFeaturesPanel.Visible = False
                                    Me.ObjectPanel.Visible = False
                                    Me.MemberOfPanel.Visible = False
                                    Me.SecurityPanel.Visible = True

                                End Try
                            End If

                            ' A Deny ACE that is wanted but absent is added.
                            If Me.TodosPermisos(j).perms(i4).deny = True AndAlso change(1) = False Then
                                Logstring &= vbCrLf & "Añadir permisos al usuario" & Me.TodosPermisos(i).usuario
                                Try
                                    MailClass.AddAceToDaclUserNT(Me.TodosPermisos(i).usuario, userdn, Me.PermisListView.Items(i4).SubItems(0).Text, "deny")

                                Catch ex As Exception
                                    error_b = True
                                    MsgBox("Error al asignar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message)
                                    Logstring &= vbCrLf & "Error: al asignar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message

                                    Me.GeneralPanel.Visible = False
                                    Me.SecurityPanel.Dock = DockStyle.Fill
                                    Me.AccountPanel.Visible = False
                                    Me.ProfilePanel.Visible = False
                                    Me.ExchGneralPanel.Visible = False
                                    Me.EchMailPanel.Visible = False
                                    Me.EchGenFeaturesPanel.Visible = False
                                    Me.ExchAdvFeaturesPanel.Visible = False
                                    Me.ObjectPanel.Visible = False
                                    Me.MemberOfPanel.Visible = False
                                    Me.SecurityPanel.Visible = True

                                End Try
                            End If

                            ' A Deny ACE that is present but no longer wanted is removed.
                            If Me.TodosPermisos(j).perms(i4).deny = False AndAlso change(1) = True Then
                                Logstring &= vbCrLf & "Añadir permisos al usuario" & Me.TodosPermisos(i).usuario
                                Try
                                    MailClass.RemoveAceFromDaclUserNT(Me.TodosPermisos(i).usuario, userdn, Me.PermisListView.Items(i4).SubItems(0).Text, "deny")

                                Catch ex As Exception
                                    error_b = True
                                    MsgBox("Error al quitar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message)
                                    Logstring &= vbCrLf & "Error: al quitar permisos para el usuario a " & Me.TodosPermisos(i).usuario & ex.Message

                                    Me.GeneralPanel.Visible = False
                                    Me.SecurityPanel.Dock = DockStyle.Fill
                                    Me.AccountPanel.Visible = False
                                    Me.ProfilePanel.Visible = False
                                    Me.ExchGneralPanel.Visible = False
                                    Me.EchMailPanel.Visible = False
                                    Me.EchGenFeaturesPanel.Visible = False
                                    Me.ExchAdvFeaturesPanel.Visible = False
                                    Me.ObjectPanel.Visible = False
                                    Me.MemberOfPanel.Visible = False
                                    Me.SecurityPanel.Visible = True

                                End Try
                            End If

                        Next

                    End If
                Next

                ' Cleared after all flagged principals have been compared, whatever their
                ' outcome.
                permisChange = False

            End If
            ' usersremove covers principals the user took off the security list. Each of them
            ' loses every ACE on the account.
            If usersremove Then

                ' permlist is read once before the loop. It is not read again as ACEs are removed.
                Dim permlist As IList(Of String) = MailClass.GetDaclNamesNT(Usuario)
                Dim perm As Boolean
                Dim index As Integer
                ' Each name in UsersToRemove is handled in turn. perm is reset for each one.
                For i As Integer = 0 To Me.UsersToRemove.Count - 1
                    perm = False
                    For i2 As Integer = 0 To permlist.Count - 1
                        ' Contains makes this a substring match. A DACL name that merely
                        ' includes the text of the UsersToRemove entry counts as a match.
                        If permlist(i2).Contains(Me.UsersToRemove.Item(i)) Then
                            perm = True
                        End If
                    Next
                    If perm Then

                        ' The removal is logged before RemoveAces is called.
                        Logstring &= vbCrLf & "Quitar todos los permisos al usuario" & Me.UsersToRemove.Item(i)
                        index = -1
                        ' The loop does not stop at the first match. With several entries of the
                        ' same name, index ends at the last one, and only that one is removed
                        ' below.
                        For i2 As Integer = 0 To Me.TodosPermisos.Count - 1

                            If Me.TodosPermisos(i2).usuario = Me.UsersToRemove.Item(i) Then
                                index = i2
                            End If

                        Next
                        Try
                            ' RemoveAces is given the principal name and the login name Usuario,
                            ' not userdn as in the per-permission calls above.
                            MailClass.RemoveAces(Me.UsersToRemove.Item(i), Usuario)

                        Catch ex As Exception
                            error_b = True
                            MsgBox("Error al quitar todos los permisos para el usuario a " & Me.UsersToRemove.Item(i) & ex.Message)
                            Logstring &= vbCrLf & "Error: al quitar todos los permisos para el usuario a " & Me.UsersToRemove.Item(i) & ex.Message

                            Me.GeneralPanel.Visible = False
                            Me.SecurityPanel.Dock = DockStyle.Fill
                            Me.AccountPanel.Visible = False
                            Me.ProfilePanel.Visible = False
                            Me.ExchGneralPanel.Visible = False
                            Me.EchMailPanel.Visible = False
                            Me.EchGenFeaturesPanel.Visible = False
                            Me.ExchAdvFeaturesPanel.Visible = False
                            Me.ObjectPanel.Visible = False
                            Me.MemberOfPanel.Visible = False
                            Me.SecurityPanel.Visible = True

                        End Try

                        If index >= 0 Then Me.TodosPermisos.RemoveAt(index)
                    End If

                Next
                ' Cleared after every name in UsersToRemove has been processed.
                usersremove = False

            End If

            ' The collected log is written once, here, including every error line. If an
            ' exception reaches the outer handler first, this text is not written.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", Logstring, False, MessageBoxIcon.Information)
            ' The cursor is restored only here. When an exception reaches the outer handler, End
            ' terminates the application before this line runs.
            Me.Cursor = Cursors.Default

            ' On any failure the form stays open, showing the panel of the last failed
            ' setting, so the user can correct it and press Accept again.
            If Not error_b Then
                ' Close runs only when no section set error_b. Rejections that show a message
                ' without setting error_b still let the form close. Examples are an expiry date
                ' not later than Today and a path rejected by AddressCheck.
                Me.Close()
            End If

        Catch ex As Exception
            ' Reached only by exceptions that no inner handler caught, such as those from
            ' ClearUserProperty calls outside a Try. Only the exception message is logged, not
            ' the collected Logstring, and the End that follows terminates the whole
            ' application, not just this form.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Information)
            End
        End Try

    End Sub


End Class
