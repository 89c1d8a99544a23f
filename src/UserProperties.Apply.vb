Imports Microsoft.VisualBasic.PowerPacks
Imports System.Drawing
Imports System.Object
Imports System.Security.Principal
Imports System.Collections
Imports System.ComponentModel

Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes every changed setting on the form to the account named by Usuario, in a fixed order:
    ''' general fields, account options, profile and home paths, Exchange settings, groups, then
    ''' permissions. Each step runs only when its cached value differs or its dirty flag is set. A
    ''' failure is reported, logged and marked in huboError, and the later steps still run. The log
    ''' text is collected along the way and written once at the end. Order matters here: a
    ''' logon-name change updates Usuario before any later step uses it, and a full-name change
    ''' refreshes DN before the permission steps use it.
    ''' </summary>
    Private Sub ApplyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ApplyButton.Click
        ' The outer Try spans every step. Each step's own Try reports its failure and absorbs it,
        ' so the next step still runs. The outer handler therefore receives exceptions from calls
        ' placed outside those inner blocks, such as the GetDN reads, AddressCheck, the
        ' proxyAddresses read, the group and DACL queries and the final Log call.
        Try

            ' The wait cursor is restored at the end of the normal path. The outer handler does
            ' not restore it, but that path ends the application.
            Me.Cursor = Cursors.WaitCursor
            Dim huboError As Boolean
            ' logText is a local String built by repeated concatenation. Each step appends
            ' vbNewLine and its own line. Nothing reaches the log file until the single Log call
            ' near the end, so every line of one Apply lands in the file together.
            Dim logText As String
            Dim DN As String
            ' The header's two parts are joined by vbNewLine. Every Apply's entry therefore starts
            ' with the same two fixed lines, and the per-step lines follow below them.
            logText = "-------Cambios en las propiedades de usuario-------" & vbNewLine & "Datos cambiados al darle al botón aplicar"
            ' DN is read before any rename. It is refreshed only when the full name changes, and
            ' it is used by the permission steps at the end.
            DN = GenericClass.GetDN(Usuario)
            ' This line records Usuario as it stands before the logon-name step. When the logon
            ' name changes in this same Apply, the log shows the old name here and the typed new
            ' name further down, in the logon-name line.
            logText = logText & vbNewLine & "Nombre de login del usuario:" & Usuario
            ' Name, surname, full name, display name, email and logon name are written only when
            ' they differ from the cached value and are not empty. Blanking one of these boxes
            ' leaves the directory value as it is.
            If FirstNameTextBox.Text <> firstname _
                        AndAlso FirstNameTextBox.Text <> "" Then
                ' Each general-field step has the same shape. It compares the text box with its
                ' cached copy, skips blank text, writes inside a Try, then updates the cache and
                ' appends a log line.
                Try
                    ' givenName receives the text box value as typed; nothing here trims it.
                    ' Leading or trailing spaces are written as they are, and the cache comparison
                    ' counts them as a change.
                    UserClass.SetUserProperty(Usuario, "givenName", FirstNameTextBox.Text)
                Catch ex As Exception When FirstNameTextBox.Text = ""
                    huboError = True
                    MsgBox("El nombre debe tener algún valor " & ex.Message)
                    logText = logText & vbNewLine & "Error: El nombre debe tener algún valor " & ex.Message
                    ' On failure, the panel holding the failing field is docked to fill and shown,
                    ' and every other panel is hidden. Each later failure does the same for its
                    ' own panel, so the panel visible after Apply belongs to the last step that
                    ' failed.
                    GeneralPanel.Visible = True
                    ' Dock is set to Fill only on the panel being shown. The other panels only
                    ' have Visible turned off, and their Dock values are left as they were.
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False

                Catch ex As Exception
                    ' This handler has no When filter, so it receives every exception that the
                    ' filtered handler above does not take. It shows a message, appends the error
                    ' to logText and switches to GeneralPanel.
                    huboError = True
                    MsgBox("Error al intentar asignar el nombre al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al intentar asignar el nombre al usuario " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                ' firstname is updated after the Try, whether or not the write succeeded. The same
                ' holds for the other cached general fields below, except emailG.
                firstname = FirstNameTextBox.Text
                ' The value line is appended after the Try. After a failed write, the log
                ' therefore shows the error line followed by this line with the value that was
                ' attempted.
                logText = logText & vbNewLine & "Nombre del usuario:" & FirstNameTextBox.Text
            End If

            ' Same pattern as the first name, written to the sn attribute. lastname is the cache
            ' that the next Apply compares against.
            If LastNameTextBox.Text <> lastname _
                            AndAlso LastNameTextBox.Text <> "" Then
                Try
                    UserClass.SetUserProperty(Usuario, "sn", LastNameTextBox.Text)
                Catch ex As Exception When LastNameTextBox.Text = ""
                    huboError = True
                    MsgBox("Los apellidos deben tener algún valor " & ex.Message)
                    logText = logText & vbNewLine & "Error: Los apellidos deben tener algún valor " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    huboError = True
                    MsgBox("Error al intentar asignar los apellidos al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al intentar asignar los apellidos al usuario " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                ' lastname takes the typed value whatever the outcome of the sn write. The next
                ' Apply compares against this typed value, so an unchanged box does not start
                ' another write.
                lastname = LastNameTextBox.Text
                logText = logText & vbNewLine & "Apellido del usuario:" & LastNameTextBox.Text
            End If
            ' The full name is applied by renaming the object through GenericClass.Rename, not by
            ' writing an attribute. The log line with the new full name is appended before the
            ' attempt.
            If FullNameTextBox.Text <> fullname _
                                    AndAlso FullNameTextBox.Text <> "" Then
                logText = logText & vbNewLine & "Nombre completo:" & FullNameTextBox.Text
                Try
                    ' Rename receives the logon name held in Usuario, the typed full name and the
                    ' literal text "User". Usuario itself is not changed by this step, so later
                    ' steps keep addressing the account the same way.
                    GenericClass.Rename(Usuario, FullNameTextBox.Text, "User")
                    ' After a successful rename, NameLabel is filled from the cn read back through
                    ' GetUserProperty. That read sits inside the Try, so a failure there goes to
                    ' the same handlers as a failed rename.
                    NameLabel.Text = UserClass.GetUserProperty(Usuario, "cn")
                Catch ex As Exception When FullNameTextBox.Text = ""
                    huboError = True
                    MsgBox("El nuevo nombre completo debe tener algún valor " & ex.Message)
                    logText = logText & vbNewLine & "Error: El nuevo nombre completo debe tener algún valor " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    huboError = True
                    MsgBox("Error al renombrar al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al renombrar al usuario " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                ' fullname and NameLabel are set from the text box after the Try, whatever its
                ' outcome. The label ends up showing the typed name even when the rename failed,
                ' and it replaces the cn value read back inside the Try.
                fullname = FullNameTextBox.Text
                NameLabel.Text = FullNameTextBox.Text
                ' The rename changes the cn, which is the first component of the distinguished
                ' name, so DN is read again here. The permission steps further down pass DN and
                ' would otherwise target the old name.
                DN = GenericClass.GetDN(Usuario)
            End If
            ' Display-name step: the same pattern as the first name, writing the DisplayName
            ' attribute and caching the value in displayname.
            If DisplayNameTextBox.Text <> displayname _
                        AndAlso DisplayNameTextBox.Text <> "" Then
                Try
                    UserClass.SetUserProperty(Usuario, "DisplayName", DisplayNameTextBox.Text)
                Catch ex As Exception When DisplayNameTextBox.Text = ""
                    huboError = True
                    MsgBox("El nombre de display debe tener algún valor " & ex.Message)
                    logText = logText & vbNewLine & "Error: El nombre de display debe tener algún valor " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    huboError = True
                    MsgBox("Error al intentar asignar el nombre de display al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al intentar asignar el nombre de display al usuario " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                displayname = DisplayNameTextBox.Text
                logText = logText & vbNewLine & "Nombre de display del usuario:" & DisplayNameTextBox.Text
            End If
            ' The email log line is written before the attempt. The first- and last-name value
            ' lines, by contrast, follow their Try blocks.
            If emailTextBox.Text <> emailG _
                                    AndAlso emailTextBox.Text <> "" Then
                logText = logText & vbNewLine & "email:" & emailTextBox.Text
                Try
                    UserClass.SetUserProperty(Usuario, "mail", emailTextBox.Text)
                    ' Unlike the other cached values, emailG is updated only when the write
                    ' succeeds.
                    emailG = emailTextBox.Text
                Catch ex As Exception When emailTextBox.Text = ""
                    huboError = True
                    MsgBox("El campo email debe tener algún valor " & ex.Message)
                    logText = logText & vbNewLine & "Error: El campo email debe tener algún valor " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    huboError = True
                    MsgBox("Error al intentar asignar el email al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al intentar asignar el email al usuario " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

            End If
            ' Logon-name step. Its log line is also appended before the attempt, so it appears
            ' even when the write fails.
            If LogonNameTextBox.Text <> logonname _
                                    AndAlso LogonNameTextBox.Text <> "" Then
                logText = logText & vbNewLine & "nombre de login:" & LogonNameTextBox.Text
                Try
                    ' sAMAccountName is written while Usuario still holds the old logon name,
                    ' which is the name the account carries until this write completes.
                    UserClass.SetUserProperty(Usuario, "sAMAccountName", LogonNameTextBox.Text)
                    ' Usuario switches to the new logon name right after sAMAccountName is
                    ' written. The userPrincipalName call and every later step in this method then
                    ' address the account by the name it now has.
                    Usuario = LogonNameTextBox.Text
                    ' The userPrincipalName is derived rather than typed: the logon name, then
                    ' "@", then Settings.userDNSDomain. Example: logon name L and domain D give
                    ' L@D.
                    UserClass.SetUserProperty(Usuario, "userPrincipalName", LogonNameTextBox.Text & "@" & Settings.userDNSDomain)
                Catch ex As Exception When LogonNameTextBox.Text = ""
                    huboError = True
                    MsgBox("El nombre de login debe tener algún valor " & ex.Message)
                    logText = logText & vbNewLine & "Error: El nombre de login debe tener algún valor " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    huboError = True
                    MsgBox("Error al intentar asignar el nombre de Login al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al intentar asignar el nombre de Login al usuario " & ex.Message
                    GeneralPanel.Visible = True
                    GeneralPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                ' logonname takes the typed value even when the write failed. If sAMAccountName
                ' was written but the userPrincipalName call then failed, Usuario already holds
                ' the new name, and all later steps use it.
                logonname = LogonNameTextBox.Text

            End If
            ' Office, description, telephone and web may be emptied. An empty box clears the
            ' attribute instead of writing an empty string, and that clear call sits outside any
            ' Try.
            If OfficeTextBox.Text <> office Then
                ' A non-empty box is written to physicalDeliveryOfficeName. The Else branch
                ' handles a box that the user emptied.
                If OfficeTextBox.Text <> "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "physicalDeliveryOfficeName", OfficeTextBox.Text)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al intentar asignar el nombre de oficina al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al intentar asignar el nombre de oficina al usuario " & ex.Message
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    ' office is cached only on the write branch, after the Try, whether the write
                    ' succeeded or not.
                    office = OfficeTextBox.Text
                    logText = logText & vbNewLine & "Nombre de oficina del usuario:" & OfficeTextBox.Text
                Else
                    ' On this clear branch, office keeps its previous value. The next Apply with
                    ' the box still empty compares unequal again and repeats the clear.
                    UserClass.ClearUserProperty(Usuario, "physicalDeliveryOfficeName")
                    logText = logText & vbNewLine & "Nombre de oficina del usuario borrado"

                End If
            End If
            ' Description step: the same two-way pattern as the office, on the description
            ' attribute, with the description field as its cache.
            If DescriptionTextBox.Text <> description _
                                    Then
                If DescriptionTextBox.Text <> "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "description", DescriptionTextBox.Text)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al intentar asignar la descripción al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al intentar asignar la descripción al usuario " & ex.Message
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    description = DescriptionTextBox.Text
                    logText = logText & vbNewLine & "Descripción del usuario:" & DescriptionTextBox.Text
                Else
                    ' As with the office, description is not updated on this clear branch, so a
                    ' later Apply with the box still empty clears the attribute again.
                    UserClass.ClearUserProperty(Usuario, "description")
                    logText = logText & vbNewLine & "descripción del usuario borrado"

                End If
            End If
            ' Telephone step on telephoneNumber. A non-empty value is written and cached; an empty
            ' box clears the attribute and leaves telephone unchanged.
            If TelephoneTextBox.Text <> telephone _
                                    Then
                If TelephoneTextBox.Text <> "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "telephoneNumber", TelephoneTextBox.Text)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al intentar asignar el teléfono al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al intentar asignar el teléfono al usuario " & ex.Message
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    telephone = TelephoneTextBox.Text
                    logText = logText & vbNewLine & "TEléfono del usuario:" & TelephoneTextBox.Text
                Else
                    UserClass.ClearUserProperty(Usuario, "telephoneNumber")
                    logText = logText & vbNewLine & "teléfono del usuario borrado"

                End If
            End If
            ' Web step on wWWHomePage, following the same write-or-clear pattern as the office,
            ' description and telephone steps.
            If WebTextBox.Text <> web Then
                If WebTextBox.Text <> "" Then
                    Try
                        UserClass.SetUserProperty(Usuario, "wWWHomePage", WebTextBox.Text)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al intentar asignar la web al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al intentar asignar la web al usuario " & ex.Message
                        GeneralPanel.Visible = True
                        GeneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    web = WebTextBox.Text
                    logText = logText & vbNewLine & "Web del usuario:" & WebTextBox.Text
                Else
                    UserClass.ClearUserProperty(Usuario, "wWWHomePage")
                    logText = logText & vbNewLine & "web del usuario borrado"
                End If
            End If
            ' This runs when the expiry choice differs from the cached expira or the date was
            ' edited (datechange). Both flags are set to the new state once the step has run.
            If expira <> AcExEofRadioButton.Checked Or datechange Then
                ' The branch is chosen by AcExNeverRadioButton. If it is unchecked, a date from
                ' ExDateTimePicker is applied; if it is checked, the expiry is removed.
                If AcExNeverRadioButton.Checked = False Then
                    Try
                        ' The picker value is copied once into expiredate, so the comparison and
                        ' the write below use the same instant.
                        Dim expiredate As Date
                        expiredate = ExDateTimePicker.Value
                        ' Today is midnight of the current date, so only a picker value after that
                        ' instant is written. Example: a value of tomorrow at 00:00 compares
                        ' greater than today and is written; an earlier date only shows the
                        ' message.
                        If Date.Compare(expiredate, Today) > 0 Then
                            ' SetExpirationTime receives the full picker value, including its
                            ' time-of-day part. The account is addressed by the logon name in
                            ' Usuario.
                            UserClass.SetExpirationTime(Usuario, expiredate)
                        Else
                            ' A refused date only shows this message. It does not set huboError or
                            ' switch panels. The log line after the Try still records the picker
                            ' date.
                            MsgBox("La fecha en la que la cuenta puede expirar debe ser por lo menos mañana")
                        End If
                    Catch ex As Exception When Date.Compare(ExDateTimePicker.Value, Date.Today) < 0
                        huboError = True
                        MsgBox("La fecha debe ser posterior a la fecha de hoy " & ex.Message)
                        logText = logText & vbNewLine & "Error: La fecha debe ser posterior a la fecha de hoy " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al establecer la fecha de expiración de la cuenta del usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer la fecha de expiración de la cuenta del usuario " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    ' The log line and both flags are set on every pass through this branch,
                    ' including when the date was refused or the write failed. An unchanged choice
                    ' therefore does not run this step again on the next Apply.
                    logText = logText & vbNewLine & "La cuenta expira el:" & ExDateTimePicker.Value.ToString
                    expira = True
                    datechange = False
                Else
                    Try
                        ' RemoveExpirationTime is called for the account by logon name; the picker
                        ' value is not read on this branch.
                        UserClass.RemoveExpirationTime(Usuario)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al eliminar la fecha en la que expira la cuenta " & ex.Message)
                        logText = logText & vbNewLine & "Error: al eliminar la fecha en la que expira la cuenta " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    logText = logText & vbNewLine & "La cuenta no expira"
                    expira = False
                    datechange = False
                End If
            End If
            ' OptionsCheckedListBox items are used by position: 0 is change password at next
            ' logon, 1 is user cannot change password, 2 is password never expires, and 3 is
            ' account disabled. Reordering the list items changes which option each step writes.
            If deshabilitada <> OptionsCheckedListBox.GetItemChecked(3) Then
                ' Item 3 is read again here. Checked calls DisableAccount and unchecked calls
                ' EnableAccount. deshabilitada then follows the checkbox, whatever the outcome of
                ' the call.
                If OptionsCheckedListBox.GetItemChecked(3) = True Then
                    Try
                        ' DisableAccount and EnableAccount are GenericClass calls that take the
                        ' logon name. The password options below pass a directory entry instead.
                        GenericClass.DisableAccount(Usuario)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al deshabilitar el usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al deshabilitar el usuario " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    logText = logText & vbNewLine & "Cuenta deshabilitada"
                    deshabilitada = True
                Else
                    Try
                        GenericClass.EnableAccount(Usuario)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al habilitar el usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al habilitar el usuario " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    logText = logText & vbNewLine & "Cuenta habilitada"
                    deshabilitada = False

                End If

            End If
            ' Item 2 is compared with passNoexpira. Checked calls DontExpirePassword and unchecked
            ' calls PasswordExpires; passNoexpira then follows the checkbox after the attempt.
            If OptionsCheckedListBox.GetItemChecked(2) <> passNoexpira Then
                If OptionsCheckedListBox.GetItemChecked(2) = True Then
                    Try
                        ' getUserDirectoryEntry is called inside the Try, so a failed lookup of
                        ' the entry is reported by the same handler as a failed change to the
                        ' option.
                        UserClass.DontExpirePassword(UserClass.getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al establecer que el password de la cuenta no expire " & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer que el password de la cuenta no expire " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    logText = logText & vbNewLine & "password de la cuenta no expira"
                    passNoexpira = True
                Else
                    Try
                        ' PasswordExpires also takes a directory entry, which is fetched anew by
                        ' getUserDirectoryEntry for this call rather than reused from another
                        ' step.
                        UserClass.PasswordExpires(UserClass.getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al establecer que el password de la cuente expire " & ex.Message)
                        logText = logText & vbNewLine & "Error al establecer que el password de la cuente expire " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    logText = logText & vbNewLine & "Password de la cuenta expira"
                    passNoexpira = False
                End If
            End If
            ' Item 1 is compared with denychpass. Checked calls DenyChangePassword, unchecked
            ' calls AllowPasswordDenied, and each gets its own freshly fetched directory entry.
            If denychpass <> OptionsCheckedListBox.GetItemChecked(1) Then
                If OptionsCheckedListBox.GetItemChecked(1) = True Then
                    Try
                        UserClass.DenyChangePassword(UserClass.getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Se ha producido un error al denegar el cambio de password al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: Se ha producido un error al denegar el cambio de password al usuario " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    denychpass = True
                    logText = logText & vbNewLine & "El usuario no puede cambiar el password"

                Else
                    Try
                        UserClass.AllowPasswordDenied(UserClass.getUserDirectoryEntry(Usuario))
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Se ha producido un error al permitir el cambio de password al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: Se ha producido un error al permitir el cambio de password al usuario " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    logText = logText & vbNewLine & "El usuario puede cambiar el password"
                    denychpass = False
                End If
            End If
            ' Item 0 is compared with chpassnextlog. Both branches write pwdLastSet through
            ' SetUserPropertyInt, which takes an integer rather than text, and each appends its
            ' log line before the attempt.
            If chpassnextlog <> OptionsCheckedListBox.GetItemChecked(0) Then
                If OptionsCheckedListBox.GetItemChecked(0) = True Then
                    ' Writing 0 to pwdLastSet makes the directory require a password change at the
                    ' next logon.
                    logText = logText & vbNewLine & "El usuario tiene que cambiar el password en el siguiente acceso"
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "pwdLastSet", 0)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al establecer que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    ' chpassnextlog follows the checkbox after the attempt, as with the other
                    ' account options, so a failed write is not repeated unless the box changes
                    ' again.
                    chpassnextlog = True
                Else
                    ' Writing -1 to pwdLastSet makes the directory set it to the current time.
                    ' This lifts the change-at-next-logon requirement without touching the
                    ' password.
                    logText = logText & vbNewLine & "El usuario no tiene que cambiar el password en el siguiente acceso"
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "pwdLastSet", -1)
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message)
                        logText = logText & vbNewLine & "Error: al eliminar que el usuario tenga que cambiar el password en el siguiente acceso " & ex.Message
                        GeneralPanel.Visible = False
                        AccountPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = True
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                    chpassnextlog = False
                End If
            End If

            ' Only unlocking is handled here; this method never writes a locked state. The step
            ' runs only when LockedCheckBox is enabled and unchecked.
            If locked <> LockedCheckBox.Checked AndAlso (LockedCheckBox.Enabled = True And LockedCheckBox.Checked = False) Then
                ' The unlock log line is appended before UnlockUser runs, so it appears even if
                ' the unlock fails; the error line then follows it.
                logText = logText & vbNewLine & "El usuario se ha desbloqueado"
                Try
                    ' UnlockUser receives the account's logon name.
                    UserClass.UnlockUser(Usuario)
                Catch ex As Exception
                    huboError = True
                    MsgBox("Error al desbloquear el usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al desbloquear el usuario " & ex.Message
                    GeneralPanel.Visible = False
                    AccountPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = True
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                ' locked becomes False after the attempt whatever its outcome, so the step does
                ' not run again while the checkbox stays unchecked.
                locked = False
            End If
            ' perfilpath, scriptpath, Hlocpath and HConnectPath are dirty flags. Each is cleared
            ' after its step, whether the write succeeded, AddressCheck refused the value, or the
            ' field was emptied. A path change is therefore attempted once per edit.
            If perfilpath = True Then
                ' A non-empty profile path goes through AddressCheck and then the write; an empty
                ' box clears profilePath instead.
                If DirpefilTextBox.Text <> "" Then
                    ' AddressCheck with "local" gates the path. A value that fails the check is
                    ' not written, and its text box is emptied so the form no longer shows it.
                    If AddressCheck(DirpefilTextBox.Text, "local") = True Then
                        Try
                            ' profilePath receives the text exactly as typed, once AddressCheck
                            ' has accepted it in "local" mode.
                            UserClass.SetUserProperty(Usuario, "profilePath", DirpefilTextBox.Text)
                        Catch ex As Exception When DirpefilTextBox.Text = ""
                            huboError = True
                            MsgBox("La dirección del perfíl no puede ser un campo vacío " & ex.Message)
                            logText = logText & vbNewLine & "Error: La dirección del perfíl no puede ser un campo vacío " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            logText = logText & vbNewLine & "Error: al asignar la dirección del perfíl " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' This log line is appended even when the write failed. The path text
                        ' follows the fixed words directly, with no separator between them.
                        logText = logText & vbNewLine & "Cambio en la dirección del perfíl" & DirpefilTextBox.Text
                        perfilpath = False
                    Else
                        MsgBox("La dirección del perfil no se ha asignado porque no tiene el formato adecuado")
                        ' This refusal branch writes nothing to the directory. profilePath keeps
                        ' its previous value, while the box now shows empty.
                        DirpefilTextBox.Text = ""
                        logText = logText & vbNewLine & "Error: al asignar la dirección del perfíl, no tiene el formato adecuado "
                        perfilpath = False
                    End If

                Else
                    ' An empty box clears profilePath instead of writing an empty string, which
                    ' LDAP does not accept as an attribute value. This call sits outside any Try,
                    ' so a failure here goes to the outer handler.
                    UserClass.ClearUserProperty(Usuario, "profilePath")
                    perfilpath = False
                End If
            End If
            ' Logon-script step: the same flow as the profile path, on scriptPath and checked with
            ' AddressCheck in "local" mode.
            If scriptpath = True Then
                If scriptdirTextBox.Text <> "" Then
                    If AddressCheck(scriptdirTextBox.Text, "local") = True Then
                        Try
                            UserClass.SetUserProperty(Usuario, "scriptPath", scriptdirTextBox.Text)
                        Catch ex As Exception When scriptdirTextBox.Text = ""
                            huboError = True
                            MsgBox("La dirección del script no puede ser un campo vacío " & ex.Message)
                            logText = logText & vbNewLine & "Error: La dirección del script no puede ser un campo vacío " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            logText = logText & vbNewLine & "Error al asignar la dirección del perfíl " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' As with the profile path, this log line follows the Try and is written
                        ' whether or not the scriptPath write succeeded.
                        logText = logText & vbNewLine & "Cambio en la dirección del script" & scriptdirTextBox.Text
                        scriptpath = False
                    Else
                        MsgBox("La dirección del script de logon no se ha asignado porque no tiene el formato adecuado")
                        ' The refused script path is emptied from the box, and nothing is written
                        ' to scriptPath.
                        scriptdirTextBox.Text = ""
                        scriptpath = False
                        logText = logText & vbNewLine & "Error: al asignar la dirección del script de logon, no tiene el formato adecuado "
                    End If

                Else
                    ' As with the profile path, an empty box clears scriptPath, outside any Try.
                    UserClass.ClearUserProperty(Usuario, "scriptPath")
                    scriptpath = False
                End If

            End If
            ' Both home-folder forms are processed in one pass. The local path is written first
            ' and clears homeDrive. If a connected path is also filled, it is written afterwards
            ' and overwrites homeDirectory, so the connected form wins when both are set.
            If Hlocpath = True Or HConnectPath = True Then
                ' The local home path is handled first. An empty box only resets Hlocpath here,
                ' and the both-empty test further down decides whether anything is cleared.
                If HlocPathTextBox.Text <> "" Then
                    If AddressCheck(HlocPathTextBox.Text, "local") = True Then
                        logText = logText & vbNewLine & "Cambio en la dirección del directorio home" & HlocPathTextBox.Text
                        Try
                            ' homeDirectory and homeDrive are changed inside one Try. If the
                            ' homeDirectory write throws, the homeDrive clear is skipped.
                            UserClass.SetUserProperty(Usuario, "homeDirectory", HlocPathTextBox.Text)
                            UserClass.ClearUserProperty(Usuario, "homeDrive")
                        Catch ex As Exception When HlocPathTextBox.Text = ""
                            huboError = True
                            MsgBox("La dirección del script no puede ser un campo vacío " & ex.Message)
                            logText = logText & vbNewLine & "Error: La dirección del script no puede ser un campo vacío " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al asignar la dirección del perfíl " & ex.Message)
                            logText = logText & vbNewLine & "Error: al asignar la dirección del perfíl " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try

                        Hlocpath = False
                    Else
                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        ' Emptying the refused local path feeds the both-empty test below.
                        ' Example: a refused local path with TextBox3 also empty ends with
                        ' homeDirectory and homeDrive both cleared.
                        HlocPathTextBox.Text = ""
                        Hlocpath = False
                        logText = logText & vbNewLine & "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If

                Else
                    Hlocpath = False
                End If
                ' The connected home path is handled second, so its homeDirectory write comes
                ' after any local write in the same pass.
                If TextBox3.Text <> "" Then
                    ' The connected form is validated as drive plus path combined. homeDirectory,
                    ' however, receives only TextBox3's text, and the drive goes separately into
                    ' homeDrive.
                    If AddressCheck(HConnComboBox1.Text + TextBox3.Text, "shared") = True Then
                        ' The log line is appended before the homeDirectory write, so it appears
                        ' even if that write fails.
                        logText = logText & vbNewLine & "Cambio en la dirección del directorio home" & TextBox3.Text
                        Try
                            UserClass.SetUserProperty(Usuario, "homeDirectory", TextBox3.Text)
                        Catch ex As Exception When TextBox3.Text = ""
                            huboError = True
                            MsgBox("La dirección de la home no puede ser un campo vacío " & ex.Message)
                            logText = logText & vbNewLine & "Error: La dirección de la home no puede ser un campo vacío " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            MsgBox("Error al asignar la dirección de la home " & ex.Message)
                            logText = logText & vbNewLine & "Error: al asignar la dirección de la home " & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' The drive is written in a separate Try, so it is attempted even when the
                        ' homeDirectory write just above failed.
                        Try
                            ' An empty drive already fails the format check above, before
                            ' homeDirectory is written.
                            If HConnComboBox1.Text = "" Then
                                MsgBox("Elija la unidad que conectar")
                                ' The empty-drive case sets huboError and shows a message, but it
                                ' switches no panel and adds no log line.
                                huboError = True
                            Else
                                ' homeDrive is taken from SelectedItem, not from Text. ToString
                                ' gives the drive as it appears in the combo box list.
                                UserClass.SetUserProperty(Usuario, "homeDrive", HConnComboBox1.SelectedItem.ToString)
                                ' A missing folder produces only a warning. The account keeps the
                                ' new homeDirectory and homeDrive, and the folder has to be
                                ' created by hand.
                                If Not WMIClass.isDirectory(TextBox3.Text) Then
                                    MsgBox("La dirección a la que se quiere asignar la dirección home no existe, no obstante, la cuenta de usuario se ha actualizado y la dirección se deberá crear de manera manual")

                                End If
                            End If

                        Catch ex As Exception When HConnComboBox1.SelectedItem.ToString = ""
                            huboError = True
                            MsgBox("La unidad de la home no puede ser un campo vacío " & ex.Message)
                            logText = logText & vbNewLine & "Error: La unidad de la home no puede ser un campo vacío " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                            ' Exit Try leaves the Try statement and continues after End Try, just
                            ' as reaching the end of the handler would.
                            Exit Try
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al asignar la unidad de la home " & ex.Message)
                            logText = logText & vbNewLine & "Error: al asignar la unidad de la home " & ex.Message
                            GeneralPanel.Visible = False
                            ProfilePanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = True
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                            Exit Try
                        End Try

                    Else

                        MsgBox("La dirección de la Home no se ha asignado porque no tiene el formato adecuado")
                        ' As with the local path, emptying TextBox3 here can lead to the
                        ' both-empty clear below when HlocPathTextBox is also empty.
                        TextBox3.Text = ""
                        HConnectPath = False
                        logText = logText & vbNewLine & "Error: al asignar la dirección de la Home, no tiene el formato adecuado "
                    End If

                Else
                    HConnectPath = False
                End If

                ' When both home fields are empty, homeDirectory and homeDrive are cleared
                ' together.
                If TextBox3.Text = "" And HlocPathTextBox.Text = "" Then
                    logText = logText & vbNewLine & "Borrada la dirección del directorio home"
                    Try
                        ' Both clears share one Try, so a failure on homeDirectory skips the
                        ' homeDrive clear.
                        UserClass.ClearUserProperty(Usuario, "homeDirectory")
                        UserClass.ClearUserProperty(Usuario, "homeDrive")
                    Catch ex As Exception
                        MsgBox("Error al asignar la dirección de la home " & ex.Message)
                        logText = logText & vbNewLine & "Error: al asignar la dirección de la home " & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        ProfilePanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = True
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                End If
                ' Both home flags are cleared on every path through this section, so it runs once
                ' per edit.
                HConnectPath = False
                Hlocpath = False
            End If
            ' Alias step, compared against aliasEx. Unlike the general fields, a blank box here
            ' clears mailNickName instead of being skipped.
            If aliasEx <> AliasTextBox.Text Then
                If AliasTextBox.Text <> "" Then
                    logText = logText & vbNewLine & "Cambio en el nick del correo" & AliasTextBox.Text
                    Try
                        ' The alias is written to mailNickName; its log line is appended before
                        ' the attempt.
                        UserClass.SetUserProperty(Usuario, "mailNickName", AliasTextBox.Text)
                    Catch ex As Exception When AliasTextBox.Text = ""
                        huboError = True
                        MsgBox("El nick del mail no puede ser un campo vacío " & ex.Message)
                        logText = logText & vbNewLine & "Error: El nick del mail no puede ser un campo vacío " & ex.Message
                        GeneralPanel.Visible = False
                        ExchGneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = True
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        huboError = True
                        MsgBox("Error al asignar el nick del mail " & ex.Message)
                        logText = logText & vbNewLine & "Error: al asignar el nick del mail " & ex.Message
                        GeneralPanel.Visible = False
                        ExchGneralPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = True
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ' An empty alias clears mailNickName. aliasEx is updated in both cases.
                    UserClass.ClearUserProperty(Usuario, "mailNickName")
                End If
                aliasEx = AliasTextBox.Text
            End If
            If emaillistchange = True Then
                ' i is the running insert position into proxyAddresses for both loops below. It
                ' starts at 0, so the first kept entry goes to the front.
                Dim i As Integer
                i = 0
                Dim iother As Integer
                ' array holds the old values as Object, so each element is used late-bound in the
                ' loop below.
                Dim array As Object()
                Dim lista As String()
                ' The current proxyAddresses are read before the attribute is cleared. The
                ' non-SMTP addresses are put back only from this copy and never from the list
                ' view, so reading after the clear would lose them.
                Dim proxies As Object = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")
                ' The If wraps a single String result in a one-element array, so one stored value
                ' and many stored values go through the same loop. Example: one stored address
                ' gives an array of length 1.
                array = If(TypeOf proxies Is String, New Object() {proxies}, proxies)
                Try
                    ' If the clear fails, the handler only reports it, and the inserts below still
                    ' run against whatever the attribute still holds.
                    UserClass.ClearUserProperty(Usuario, "proxyAddresses")
                Catch EX As Exception
                    huboError = True
                    MsgBox("Error al eliminar las cuentas de correo del usuario para agregar las nuevas " & EX.Message)
                    logText = logText & vbNewLine & "Error: al eliminar las cuentas de correo del usuario para agregar las nuevas " & EX.Message
                    GeneralPanel.Visible = False
                    EchMailPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = True
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                logText = logText & vbNewLine & "Cambio en las direcciones de correo"
                ' Non-SMTP entries are reinserted first, unchanged and in their old order. i is
                ' the insert position shared with the SMTP loop below, and it advances even when
                ' an insert fails. The SMTP addresses therefore follow the kept ones. Example: two
                ' kept entries take positions 0 and 1, so the first list view address goes in at
                ' position 2.
                For iother = 0 To array.Length - 1
                    ' split is called late-bound on the Object element, and lista(0) is the text
                    ' before the first colon. Example: "abc:xyz" gives lista(0) = "abc". A value
                    ' with no colon gives the whole value.
                    lista = array(iother).split(":")
                    ' Only the prefixes "smtp" and "SMTP" count as SMTP entries. Any other prefix,
                    ' including other casings of smtp, is treated as a foreign address and copied
                    ' back as it was.
                    If lista(0) <> "smtp" And lista(0) <> "SMTP" Then
                        Try
                            ' The kept element is inserted as read, prefix included, at position
                            ' i.
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", array(iother), i)
                        Catch ex As Exception When array(iother) = ""
                            huboError = True
                            MsgBox("Error, El mail no smtp de la posición " & CStr(iother) & "es un string vacio" & ex.Message)
                            logText = logText & vbNewLine & "Error: El mail no smtp de la posición " & CStr(iother) & "es un string vacio" & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch EX As Exception
                            huboError = True
                            MsgBox("Error al insertar el mail no smtp de la posición " & CStr(iother) & EX.Message)
                            logText = logText & vbNewLine & "Error: al insertar el mail no smtp de la posición " & CStr(iother) & EX.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' i advances only for non-SMTP entries. The old SMTP entries are not
                        ' reinserted here; SMTP addresses come back only from the list view rows.
                        i = i + 1
                    End If
                Next
                ' Refresh only redraws the control. The items read below are the ones already held
                ' by the list view.
                emailListView.Refresh()
                Dim ic As Integer
                ' The list view rows are written in display order, and each takes the next
                ' position i after the kept entries.
                For ic = 0 To emailListView.Items.Count - 1
                    ' CStr(ic) numbers the addresses from 0 in the log, following the row order of
                    ' emailListView.
                    logText = logText & vbNewLine & "dirección de correo" & CStr(ic) & ":" & emailListView.Items.Item(ic).Text
                    ' The row drawn in MediumTurquoise is the primary address. It is written with
                    ' the uppercase "SMTP:" prefix, which marks the primary entry in
                    ' proxyAddresses. It is also copied to emailTextBox and the mail attribute.
                    ' Every other row gets the lowercase "smtp:" prefix, whatever its colour.
                    If emailListView.Items.Item(ic).ForeColor = Color.MediumTurquoise Then
                        Try
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "SMTP:" & emailListView.Items.Item(ic).Text, i)
                        Catch ex As Exception When emailListView.Items.Item(ic).Text = ""
                            huboError = True
                            MsgBox("Error, El mail smtp primario de la posición " & CStr(ic) & "es un string vacio" & ex.Message)
                            logText = logText & vbNewLine & "Error: El mail smtp primario de la posición " & CStr(ic) & "es un string vacio" & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al insertar el mail smtp primario de la posición " & CStr(ic) & ex.Message)
                            logText = logText & vbNewLine & "Error: al insertar el mail smtp primario de la posición " & CStr(ic) & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' This runs after the general email step of this same Apply. When the
                        ' address list changed, the mail attribute therefore ends up holding the
                        ' primary address from the list, not the value written earlier from the
                        ' text box.
                        emailTextBox.Text = emailListView.Items.Item(ic).Text
                        Try
                            ' mail is written from emailTextBox right after it was set from the
                            ' row, so both hold the same address. With two MediumTurquoise rows,
                            ' the later row's address is the one left in mail.
                            UserClass.SetUserProperty(Usuario, "mail", emailTextBox.Text)
                        Catch ex As Exception When emailListView.Items.Item(ic).Text = ""
                            huboError = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & CStr(ic) & "es un string vacio" & ex.Message)
                            logText = logText & vbNewLine & "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & CStr(ic) & "es un string vacio" & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error, al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & CStr(ic) & "es un string vacio" & ex.Message)
                            logText = logText & vbNewLine & "Error: al actualizar el mail primario en el atributo mail con el mail smtp primario de la posición " & CStr(ic) & "es un string vacio" & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        ' i advances after the primary row as well, since its proxyAddresses
                        ' insert took position i.
                        i = i + 1
                    ElseIf emailListView.Items.Item(ic).ForeColor = Color.Black Then
                        Try
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" & emailListView.Items.Item(ic).Text, i)
                        Catch ex As Exception When emailListView.Items.Item(ic).Text = ""
                            huboError = True
                            MsgBox("Error, El mail smtp de la posición " & CStr(ic) & "es un string vacio" & ex.Message)
                            logText = logText & vbNewLine & "Error: El mail smtp de la posición " & CStr(ic) & "es un string vacio" & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al insertar el mail smtp de la posición " & CStr(ic) & ex.Message)
                            logText = logText & vbNewLine & "Error: al insertar el mail smtp de la posición " & CStr(ic) & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        i = i + 1
                    Else
                        Try
                            UserClass.SetUserPropertyInsert(Usuario, "proxyAddresses", "smtp:" & emailListView.Items.Item(ic).Text, i)
                        Catch ex As Exception When emailListView.Items.Item(ic).Text = ""
                            huboError = True
                            MsgBox("Error, El mail smtp de la posición " & CStr(ic) & "es un string vacio" & ex.Message)
                            logText = logText & vbNewLine & "Error: El mail smtp de la posición " & CStr(ic) & "es un string vacio" & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al insertar el mail smtp de la posición " & CStr(ic) & ex.Message)
                            logText = logText & vbNewLine & "Error: al insertar el mail smtp de la posición " & CStr(ic) & ex.Message
                            GeneralPanel.Visible = False
                            EchMailPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = True
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = False
                        End Try
                        i = i + 1
                    End If
                Next
                ' emaillistchange is cleared after both loops, including when some inserts failed;
                ' the list is written again only after another change to it.
                emaillistchange = False
            End If
            ' Mobile services and protocols are rewritten together whenever ExchOpGchange is set,
            ' even if only one feature row changed.
            If ExchOpGchange = True Then
                Dim s As String
                Dim cc As Integer
                s = ""
                Dim r(3) As Integer

                ' Rows 1 to 3 of ExchFeaturesListView feed r(0) to r(2). Each flag is 0 when the
                ' row's second column reads "Enabled" and 1 for any other text. The row order in
                ' that list view is part of this mapping.
                For cc = 1 To 3
                    If ExchFeaturesListView.Items.Item(cc).SubItems.Item(1).Text = "Enabled" Then
                        r(cc - 1) = 0
                    Else
                        r(cc - 1) = 1
                    End If
                Next
                logText = logText & vbNewLine & "opciones Exchange"
                logText = logText & vbNewLine & "cambios en los servicios Móviles"
                ' The eight If blocks turn the three flags into one msExchOmaAdminWirelessEnable
                ' value: r(2) counts 1, r(0) counts 2 and r(1) counts 4. Example: row 1 not
                ' enabled, row 2 enabled and row 3 not enabled give r = 1,0,1 and the value 3.
                ' Exactly one block matches for any combination.
                If r(0) = 0 And r(1) = 0 And r(2) = 0 Then
                    ' All three rows read "Enabled", so every flag is 0 and the value written is
                    ' 0.
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 0)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' Only row 3 is not enabled: r(2) = 1 contributes 1, so 1 is written.
                If r(0) = 0 And r(1) = 0 And r(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 1)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' Only row 1 is not enabled: r(0) = 1 contributes 2, so 2 is written.
                If r(0) = 1 And r(1) = 0 And r(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 2)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                If r(0) = 1 And r(1) = 0 And r(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 3)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' Only row 2 is not enabled: r(1) = 1 contributes 4, so 4 is written.
                If r(0) = 0 And r(1) = 1 And r(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 4)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' Rows 2 and 3 are not enabled: 4 plus 1 gives 5.
                If r(0) = 0 And r(1) = 1 And r(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 5)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' Rows 1 and 2 are not enabled: 2 plus 4 gives 6.
                If r(0) = 1 And r(1) = 1 And r(2) = 0 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 6)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' None of the three rows is enabled: 2 plus 4 plus 1 gives 7.
                If r(0) = 1 And r(1) = 1 And r(2) = 1 Then
                    Try
                        UserClass.SetUserPropertyInt(Usuario, "msExchOmaAdminWirelessEnable", 7)
                    Catch ex As Exception
                        MsgBox("Error al establecer los servicios móviles" & ex.Message)
                        logText = logText & vbNewLine & "Error: al establecer los servicios móviles" & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        EchGenFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = True
                        ExchAdvFeaturesPanel.Visible = False
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' The removal has its own Try, so a failed removal does not stop the three inserts
                ' that follow.
                Try
                    ' All protocolSettings values are removed before the three entries below are
                    ' inserted at positions 0, 1 and 2. Whatever the attribute held before is
                    ' replaced by POP3, IMAP4 and HTTP, in that order.
                    UserClass.SetUserPropertyRemove(Usuario, "protocolSettings")
                Catch ex As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " & ex.Message)
                    logText = logText & vbNewLine & "Error: No se sabe cual es el usuario al que eliminar los protocolos para asignarle nuevos " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al eliminar los protocolos del usuario para asignar los nuevos " & ex.Message)
                    logText = logText & vbNewLine & "Error: al eliminar los protocolos del usuario para asignar los nuevos " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try
                logText = logText & vbNewLine & "cambios en los Protocolos"
                ' Row 6 drives POP3, row 7 drives IMAP4 and row 5 drives HTTP. In each pair, the
                ' two strings differ only in the field right after the protocol name: 1 when the
                ' row reads "Enabled", 0 otherwise. The remaining fields are written as fixed
                ' text.
                If ExchFeaturesListView.Items.Item(6).SubItems.Item(1).Text = "Enabled" Then
                    ' Rows 5, 6 and 7 are read here while the wireless flags used rows 1 to 3, so
                    ' these rows too are part of the fixed layout of ExchFeaturesListView.
                    ' Example: row 6 reading "Enabled" selects the POP3 string whose second field
                    ' is 1.
                    s = "POP3§1§1§4§ISO-8859-1§0§§§"

                Else
                    s = "POP3§0§1§4§ISO-8859-1§0§§§"

                End If
                Try
                    ' POP3 goes to position 0. If the removal above failed, this insert is made
                    ' among the values the attribute still holds.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", s, 0)
                Catch ex As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    logText = logText & vbNewLine & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al asignar los protocolos al usuario " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                If ExchFeaturesListView.Items.Item(7).SubItems.Item(1).Text = "Enabled" Then
                    s = "IMAP4§1§1§4§ISO-8859-1§0§1§0§0"

                Else
                    s = "IMAP4§0§1§4§ISO-8859-1§0§1§0§0"

                End If
                Try
                    ' IMAP4 goes to position 1, right after POP3.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", s, 1)
                Catch ex As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    logText = logText & vbNewLine & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al asignar los protocolos al usuario " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                If ExchFeaturesListView.Items.Item(5).SubItems.Item(1).Text = "Enabled" Then
                    s = "HTTP§1§1§§§§§§"

                Else
                    s = "HTTP§0§1§§§§§§"

                End If
                Try
                    ' HTTP goes to position 2. Each insert has its own Try, so one failure does
                    ' not stop the next.
                    UserClass.SetUserPropertyInsert(Usuario, "protocolSettings", s, 2)
                Catch ex As Exception When Usuario = ""
                    MsgBox("No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message)
                    logText = logText & vbNewLine & "Error: No se sabe cual es el usuario al que se le van a asignar los protocolos " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al asignar los protocolos al usuario " & ex.Message)
                    logText = logText & vbNewLine & "Error: al asignar los protocolos al usuario " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    EchGenFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = True
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                ' ExchOpGchange is cleared even when some writes failed, so the next Apply
                ' rewrites these settings only after another change.
                ExchOpGchange = False
            End If

            ' Simple display name step, compared with displayNameP. A blank box clears
            ' displayNamePrintable rather than being skipped.
            If SimpleDisplayNameTextBox.Text <> displayNameP Then
                If SimpleDisplayNameTextBox.Text <> "" Then
                    ' The log line is appended before the write, so it appears even if the write
                    ' fails.
                    logText = logText & vbNewLine & "displayNamePrintable del usuario:" & SimpleDisplayNameTextBox.Text
                    Try
                        UserClass.SetUserProperty(Usuario, "displayNamePrintable", SimpleDisplayNameTextBox.Text)
                    Catch ex As Exception When SimpleDisplayNameTextBox.Text = ""
                        MsgBox("El simple display no puede ser un campo vacio " & ex.Message)
                        logText = logText & vbNewLine & "Error: El simple display no puede ser un campo vacio " & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    Catch ex As Exception
                        MsgBox("Error al asignar el simple display al usuario " & ex.Message)
                        logText = logText & vbNewLine & "Error: al asignar el simple display al usuario " & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try
                Else
                    ' An empty simple display name clears displayNamePrintable. displayNameP is
                    ' updated in both cases.
                    UserClass.ClearUserProperty(Usuario, "displayNamePrintable")
                End If
                displayNameP = SimpleDisplayNameTextBox.Text
            End If
            ' msExchHideFromAddressLists is written as an explicit True or False in both
            ' directions, never cleared.
            If HideEchCheckBox.Checked <> hidefromadress Then
                If HideEchCheckBox.Checked = True Then
                    logText = logText & vbNewLine & "Esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        UserClass.SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", True)
                    Catch ex As Exception
                        MsgBox("Error al extablecer que la dirección de correo se esconda entre los destinatarios del mail " & ex.Message)
                        logText = logText & vbNewLine & "Error: al extablecer que la dirección de correo se esconda entre los destinatarios del mail " & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                Else
                    logText = logText & vbNewLine & "Deajr de esconder la dirección de correo entre los destinatarios del mail"
                    Try
                        UserClass.SetUserPropertyBool(Usuario, "msExchHideFromAddressLists", False)
                    Catch ex As Exception
                        MsgBox("Error al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " & ex.Message)
                        logText = logText & vbNewLine & "Error: al extablecer que la dirección de correo no se esconda entre los destinatarios del mail " & ex.Message
                        huboError = True
                        GeneralPanel.Visible = False
                        ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                        AccountPanel.Visible = False
                        ProfilePanel.Visible = False
                        ExchGneralPanel.Visible = False
                        EchMailPanel.Visible = False
                        EchGenFeaturesPanel.Visible = False
                        ExchAdvFeaturesPanel.Visible = True
                        ObjectPanel.Visible = False
                        MemberOfPanel.Visible = False
                        SecurityPanel.Visible = False
                    End Try

                End If
                ' hidefromadress follows the checkbox after the attempt, success or not.
                hidefromadress = HideEchCheckBox.Checked

            End If
            ' Runs when the checkbox differs from downgradeX400; the cache is updated after the
            ' Try, whatever its outcome.
            If ALtaPX400CheckBox.Checked <> downgradeX400 Then
                logText = logText & vbNewLine & "Quitar prioridad a X400"
                Try
                    ' The checkbox state is passed straight through, so the same call sets or
                    ' removes the X400 downgrade. The log line above is the same for both
                    ' directions.
                    UserClass.x400downgrad(Usuario, ALtaPX400CheckBox.Checked)
                Catch ex As Exception
                    MsgBox("Error al establecer la prioridad de X400 " & ex.Message)
                    logText = logText & vbNewLine & "Error: al establecer la prioridad de X400 " & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    ExchAdvFeaturesPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = True
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = False
                    SecurityPanel.Visible = False
                End Try

                downgradeX400 = ALtaPX400CheckBox.Checked

            End If
            ' Group membership is rebuilt only when groupslviewchanged is set: every non-primary
            ' group is removed first, and then each list view group is added.
            If groupslviewchanged = True Then
                logText = logText & vbNewLine & "cambios en los grupos de los que es miembro el usuario"
                Dim primarygroupid As String
                ' primaryGroupID is read through GetUserPropertyRefresh into a String.
                ' GetPrimaryGroup turns it into a group name, so both loops can compare it with
                ' group names.
                primarygroupid = UserClass.GetUserPropertyRefresh(Usuario, "primaryGroupID")
                Dim primaryname As String
                primaryname = UserClass.GetPrimaryGroup(primarygroupid, Usuario)
                Dim groupsOfUser As String()

                ' GetUserGroups returns the current memberships as names. They are read before any
                ' removal, so the removal loop works from a fixed list.
                groupsOfUser = UserClass.GetUserGroups(Usuario)

                ' The Try wraps the whole loop, so the first failed removal stops the removals.
                ' Groups not yet removed are kept, and the add loop below still runs.
                Try
                    Dim j As Integer
                    For j = 0 To groupsOfUser.Count - 1 Step 1
                        ' The primary group is skipped because membership in it comes from
                        ' primaryGroupID, not from the group's member attribute. Every other group
                        ' is removed first, and then the list view is re-added in full; no
                        ' difference between old and new lists is computed.
                        If groupsOfUser(j) <> primaryname Then groupClass.RemoveUserMemberOfGroup(Usuario, groupsOfUser(j))
                    Next
                Catch ex As System.AccessViolationException
                    ' All five handlers of this Try show MemberOfPanel. They differ only in their
                    ' message text.
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    logText = logText & vbNewLine & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As System.FieldAccessException
                    ' Catch clauses are matched top to bottom. FieldAccessException derives from
                    ' MemberAccessException, so it has to stay above that clause to reach its own
                    ' handler.
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    logText = logText & vbNewLine & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As System.MemberAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    logText = logText & vbNewLine & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As System.UnauthorizedAccessException
                    MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    logText = logText & vbNewLine & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                Catch ex As Exception
                    MsgBox("Error al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                    logText = logText & vbNewLine & "Error: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                    huboError = True
                    GeneralPanel.Visible = False
                    MemberOfPanel.Dock = DockStyle.Fill
                    AccountPanel.Visible = False
                    ProfilePanel.Visible = False
                    ExchGneralPanel.Visible = False
                    EchMailPanel.Visible = False
                    EchGenFeaturesPanel.Visible = False
                    ExchAdvFeaturesPanel.Visible = False
                    ObjectPanel.Visible = False
                    MemberOfPanel.Visible = True
                    SecurityPanel.Visible = False
                End Try
                Dim c As Integer
                ' Each list view row is handled in turn, and column 0 supplies the group name used
                ' by every group call in this loop.
                For c = 0 To GroupsListView.Items.Count - 1 Step 1
                    ' The primary group is skipped here too, for the same reason as in the removal
                    ' loop.
                    If GroupsListView.Items.Item(c).SubItems.Item(0).Text <> primaryname Then
                        Dim eldnstring As String
                        ' eldnstring is read only by the When filter of one handler below.
                        eldnstring = GenericClass.GetDN(GroupsListView.Items.Item(c).SubItems.Item(0).Text)
                        Dim nameofgroup As String
                        nameofgroup = GroupsListView.Items.Item(c).SubItems.Item(0).Text
                        Dim groupmemebers As New List(Of String)
                        ' The member count is read just before the insert. Example: a group that
                        ' lists three members receives the user's DN at index 3.
                        groupmemebers = groupClass.GetGroupMembers(nameofgroup)
                        ' The user's DN passed to the insert is read again with
                        ' GenericClass.GetDN(Usuario) for each group, not taken from the local DN.
                        Try
                            ' The user's DN is inserted at an index equal to the group's current
                            ' member count. That appends it after the existing members.
                            groupClass.SetGroupPropertyInsert(nameofgroup, "member", GenericClass.GetDN(Usuario), groupmemebers.Count)
                        Catch ex As System.AccessViolationException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & nameofgroup & " " & ex.Message)
                            logText = logText & vbNewLine & "Error, por falta de permisos, al añadir el usuario al grupo " & nameofgroup & " " & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False

                        Catch ex As System.FieldAccessException
                            MsgBox("Error, por falta de permisos, al añadir el usuario al grupo " & nameofgroup & " " & ex.Message)
                            logText = logText & vbNewLine & "Error, por falta de permisos, al añadir el usuario al grupo " & nameofgroup & " " & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As System.MemberAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                            logText = logText & vbNewLine & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As System.UnauthorizedAccessException
                            MsgBox("Error, por falta de permisos, al eliminar los grupos de los que es miembro el usuario para posteriormente insertar los nuevos" & ex.Message)
                            logText = logText & vbNewLine & "Error por falta de permisos: al eliminar los grupos de los que es miembro el equipo para posteriormente insertar los nuevos" & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        Catch ex As Exception When eldnstring = ""
                            MsgBox("Error el Grupo al que se quiere añadir el usuario no pude ser vacío " & ex.Message)
                            logText = logText & vbNewLine & "Error: el Grupo al que se quiere añadir el usuario no pude ser vacío " & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False

                        Catch ex As Exception
                            ' The message box names the group only. The log line adds the
                            ' exception message.
                            MsgBox("Error al añadir el usuario al grupo " & nameofgroup)
                            logText = logText & vbNewLine & "Error: al añadir el usuario al grupo " & GroupsListView.Items.Item(c).SubItems.Item(0).Text & ex.Message
                            huboError = True
                            GeneralPanel.Visible = False
                            MemberOfPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = True
                            SecurityPanel.Visible = False
                        End Try
                    End If
                Next
                ' groupslviewchanged is cleared after both loops, even when removals or adds
                ' failed.
                groupslviewchanged = False
            End If
            Dim sUsuario As String
            sUsuario = ""
            ' Runs when usersadd is set. Each account listed in UsersGroupsListView that has no
            ' entry in the DACL yet receives its rights here.
            If usersadd = True Then
                logText = logText & vbNewLine & "Cambios en la seguridad"
                Dim UsersPermission As IList(Of String)
                ' UsersPermission holds the account names already present in the DACL. Only listed
                ' accounts missing from it are added in this step; accounts already in the DACL
                ' are left to the permisChange step.
                UsersPermission = MailClass.GetDaclNamesNT(Usuario)
                Dim el As Boolean
                For i = 0 To UsersGroupsListView.Items.Count - 1
                    el = False
                    ' Every DACL name is compared, and el is set on an exact match; the scan does
                    ' not stop at the first match.
                    For j = 0 To UsersPermission.Count - 1
                        If UsersPermission(j) = UsersGroupsListView.Items.Item(i).Text Then
                            el = True
                        End If
                    Next
                    If el = False Then
                        For ic = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(ic).usuario = UsersGroupsListView.Items.Item(i).Text Then
                                ' k runs over 28 rights. perms(k) and row k of PermisListView are
                                ' matched by position, and the right's name for the call is taken
                                ' from the first column of that row.
                                For k = 0 To 27
                                    logText = logText & vbNewLine & "Añadir permisos al usuario" & UsersGroupsListView.Items.Item(i).Text
                                    ' Allow is tested first and deny only through ElseIf, so a
                                    ' right marked both ways is added as Allow only.
                                    If TodosPermisos(ic).perms(k).allow = True Then
                                        Try
                                            ' DN, read again after any rename earlier in this
                                            ' Apply, identifies the object whose DACL changes; the
                                            ' account name comes from the list view row.
                                            MailClass.AddAceToDaclUserNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "Allow")
                                        Catch ex As Exception
                                            huboError = True
                                            MsgBox("Error al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(i).Text & ex.Message)
                                            logText = logText & vbNewLine & "Error: al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(i).Text & ex.Message
                                            GeneralPanel.Visible = False
                                            SecurityPanel.Dock = DockStyle.Fill
                                            AccountPanel.Visible = False
                                            ProfilePanel.Visible = False
                                            ExchGneralPanel.Visible = False
                                            EchMailPanel.Visible = False
                                            EchGenFeaturesPanel.Visible = False
                                            ExchAdvFeaturesPanel.Visible = False
                                            ObjectPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            SecurityPanel.Visible = True
                                        End Try
                                    ElseIf TodosPermisos(ic).perms(k).deny = True Then
                                        Try
                                            MailClass.AddAceToDaclUserNT(UsersGroupsListView.Items.Item(i).Text, DN, PermisListView.Items.Item(k).SubItems.Item(0).Text, "deny")
                                        Catch ex As Exception
                                            huboError = True
                                            MsgBox("Error al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(i).Text & ex.Message)
                                            logText = logText & vbNewLine & "Error: al asignar permisos para el usuario a " & UsersGroupsListView.Items.Item(i).Text & ex.Message
                                            GeneralPanel.Visible = False
                                            SecurityPanel.Dock = DockStyle.Fill
                                            AccountPanel.Visible = False
                                            ProfilePanel.Visible = False
                                            ExchGneralPanel.Visible = False
                                            EchMailPanel.Visible = False
                                            EchGenFeaturesPanel.Visible = False
                                            ExchAdvFeaturesPanel.Visible = False
                                            ObjectPanel.Visible = False
                                            MemberOfPanel.Visible = False
                                            SecurityPanel.Visible = True
                                        End Try
                                    End If
                                Next
                                sUsuario = TodosPermisos(ic).usuario
                            End If

                        Next
                    End If
                Next
                ' usersadd is cleared after the loop, even when some additions failed.
                usersadd = False
            End If
            If permisChange = True Then
                logText = logText & vbNewLine & "Cambios en la seguridad"
                Dim UsersPermission As IList(Of String)
                ' The DACL names are read afresh here, after the add step has run, rather than
                ' reusing that step's list.
                UsersPermission = MailClass.GetDaclNamesNT(Usuario)
                Dim isName As Boolean
                Dim permisosactuales(1) As Boolean
                For i = 0 To TodosPermisos.Count - 1
                    Dim z As Integer
                    z = 0
                    isName = False
                    For j = 0 To UsersPermission.Count - 1
                        If TodosPermisos(i).usuario = UsersPermission(j) Then
                            isName = True
                            z = i
                            Exit For
                        End If
                    Next
                    ' Only entries flagged modificado whose account is already in the DACL are
                    ' compared and changed here.
                    If isName = True And TodosPermisos(i).modificado = True Then
                        ' c runs over the same 28 rights as the add step, tied to PermisListView
                        ' rows by position.
                        For c = 0 To 27
                            ' permisosactuales holds the current state of one right: (0) says an
                            ' Allow entry exists and (1) says a Deny entry exists. Allow and deny
                            ' are compared with the wanted state separately. A right that moves
                            ' from deny to allow therefore takes one add and one remove.
                            permisosactuales = MailClass.GetAcePermissionUserNT(TodosPermisos(i).usuario, DN, PermisListView.Items.Item(c).SubItems.Item(0).Text)
                            If TodosPermisos(z).perms(c).allow = True AndAlso permisosactuales(0) = False Then
                                logText = logText & vbNewLine & "Añadir permisos al usuario" & TodosPermisos(i).usuario
                                Try
                                    MailClass.AddAceToDaclUserNT(TodosPermisos(i).usuario, DN, PermisListView.Items.Item(c).SubItems.Item(0).Text, "Allow")
                                Catch ex As Exception
                                    huboError = True
                                    MsgBox("Error al asignar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message)
                                    logText = logText & vbNewLine & "Error: al asignar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message
                                    GeneralPanel.Visible = False
                                    SecurityPanel.Dock = DockStyle.Fill
                                    AccountPanel.Visible = False
                                    ProfilePanel.Visible = False
                                    ExchGneralPanel.Visible = False
                                    EchMailPanel.Visible = False
                                    EchGenFeaturesPanel.Visible = False
                                    ExchAdvFeaturesPanel.Visible = False
                                    ObjectPanel.Visible = False
                                    MemberOfPanel.Visible = False
                                    SecurityPanel.Visible = True
                                End Try

                            End If
                            ' An Allow entry that exists but is no longer wanted is removed.
                            If TodosPermisos(z).perms(c).allow = False AndAlso permisosactuales(0) = True Then
                                logText = logText & vbNewLine & "Quitar permisos al usuario" & TodosPermisos(i).usuario
                                Try
                                    MailClass.RemoveAceFromDaclUserNT(TodosPermisos(i).usuario, DN, PermisListView.Items.Item(c).SubItems.Item(0).Text, "Allow")
                                Catch ex As Exception
                                    huboError = True
                                    MsgBox("Error al quitar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message)
                                    logText = logText & vbNewLine & "Error: al quitar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message
                                    GeneralPanel.Visible = False
                                    SecurityPanel.Dock = DockStyle.Fill
                                    AccountPanel.Visible = False
                                    ProfilePanel.Visible = False
                                    ExchGneralPanel.Visible = False
                                    EchMailPanel.Visible = False
                                    EchGenFeaturesPanel.Visible = False
                                    ExchAdvFeaturesPanel.Visible = False
                                    ObjectPanel.Visible = False
                                    MemberOfPanel.Visible = False
                                    SecurityPanel.Visible = True
                                End Try

                            End If
                            ' A wanted deny that is missing from the DACL is added with "deny".
                            If TodosPermisos(z).perms(c).deny = True AndAlso permisosactuales(1) = False Then
                                logText = logText & vbNewLine & "Añadir permisos al usuario" & TodosPermisos(i).usuario
                                Try

                                    MailClass.AddAceToDaclUserNT(TodosPermisos(i).usuario, DN, PermisListView.Items.Item(c).SubItems.Item(0).Text, "deny")
                                Catch ex As Exception
                                    huboError = True
                                    MsgBox("Error al asignar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message)
                                    logText = logText & vbNewLine & "Error: al asignar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message
                                    GeneralPanel.Visible = False
                                    SecurityPanel.Dock = DockStyle.Fill
                                    AccountPanel.Visible = False
                                    ProfilePanel.Visible = False
                                    ExchGneralPanel.Visible = False
                                    EchMailPanel.Visible = False
                                    EchGenFeaturesPanel.Visible = False
                                    ExchAdvFeaturesPanel.Visible = False
                                    ObjectPanel.Visible = False
                                    MemberOfPanel.Visible = False
                                    SecurityPanel.Visible = True
                                End Try

                            End If
                            ' An existing deny that is no longer wanted is removed with "deny".
                            If TodosPermisos(z).perms(c).deny = False AndAlso permisosactuales(1) = True Then
                                logText = logText & vbNewLine & "Añadir permisos al usuario" & TodosPermisos(i).usuario
                                Try
                                    MailClass.RemoveAceFromDaclUserNT(TodosPermisos(i).usuario, DN, PermisListView.Items.Item(c).SubItems.Item(0).Text, "deny")
                                Catch ex As Exception
                                    huboError = True
                                    MsgBox("Error al quitar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message)
                                    logText = logText & vbNewLine & "Error: al quitar permisos para el usuario a " & TodosPermisos(i).usuario & ex.Message
                                    GeneralPanel.Visible = False
                                    SecurityPanel.Dock = DockStyle.Fill
                                    AccountPanel.Visible = False
                                    ProfilePanel.Visible = False
                                    ExchGneralPanel.Visible = False
                                    EchMailPanel.Visible = False
                                    EchGenFeaturesPanel.Visible = False
                                    ExchAdvFeaturesPanel.Visible = False
                                    ObjectPanel.Visible = False
                                    MemberOfPanel.Visible = False
                                    SecurityPanel.Visible = True
                                End Try
                            End If
                        Next
                        ' The entry is replaced by one with modificado False and the same usuario
                        ' and perms, so the next Apply skips it unless it is edited again.
                        Dim permisoGuardado As New Permissions
                        permisoGuardado.modificado = False
                        permisoGuardado.usuario = TodosPermisos(i).usuario
                        permisoGuardado.perms = TodosPermisos(i).perms
                        TodosPermisos(i) = permisoGuardado

                    End If
                Next
                ' permisChange is cleared after every entry has been handled, including when some
                ' ACE calls failed.
                permisChange = False
            End If

            ' Runs after the add and change steps, on the names queued in UsersToRemove, with the
            ' DACL names read afresh.
            If usersremove = True Then
                Dim UsersPermission As IList(Of String)
                UsersPermission = MailClass.GetDaclNamesNT(Usuario)
                Dim el As Boolean
                For i = 0 To UsersToRemove.Count - 1
                    el = False
                    For j = 0 To UsersPermission.Count - 1
                        ' Contains is a substring test, so a name to remove matches any DACL entry
                        ' whose name contains it.
                        If UsersPermission(j).Contains(UsersToRemove.Item(i)) Then
                            el = True
                        End If
                    Next

                    If el = True Then
                        logText = logText & vbNewLine & "Quitar todos los permisos al usuario" & UsersToRemove.Item(i)
                        ' l starts at -1 to mark "no entry found". When several entries share the
                        ' name, the last one wins. Example: matches at 1 and 4 leave l = 4.
                        Dim l As Integer = -1
                        For j = 0 To TodosPermisos.Count - 1
                            If TodosPermisos(j).usuario = UsersToRemove.Item(i) Then
                                l = j
                            End If
                        Next
                        Try
                            ' RemoveAces is given the logon name Usuario, unlike the ACE add and
                            ' remove calls above, which take DN.
                            MailClass.RemoveAces(UsersToRemove.Item(i), Usuario)
                        Catch ex As Exception
                            huboError = True
                            MsgBox("Error al quitar todos los permisos para el usuario a " & UsersToRemove.Item(i) & ex.Message)
                            logText = logText & vbNewLine & "Error: al quitar todos los permisos para el usuario a " & UsersToRemove.Item(i) & ex.Message
                            GeneralPanel.Visible = False
                            SecurityPanel.Dock = DockStyle.Fill
                            AccountPanel.Visible = False
                            ProfilePanel.Visible = False
                            ExchGneralPanel.Visible = False
                            EchMailPanel.Visible = False
                            EchGenFeaturesPanel.Visible = False
                            ExchAdvFeaturesPanel.Visible = False
                            ObjectPanel.Visible = False
                            MemberOfPanel.Visible = False
                            SecurityPanel.Visible = True
                        End Try
                        If l >= 0 Then TodosPermisos.RemoveAt(l)
                    End If

                Next
                ' UsersToRemove is emptied and the flag cleared, so each queued removal is
                ' attempted once.
                UsersToRemove.Clear()
                usersremove = False
            End If
            ' The log text collected during all the steps is written once, here, to the Log file
            ' in the application folder. Arbol.PropertiesClosed is reached only on this normal
            ' path.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", logText, False, MessageBoxIcon.Asterisk)
            ' Apply is disabled after every completed run, including a run in which some steps
            ' failed.
            ApplyButton.Enabled = False

            ' The cursor goes back to the default before Arbol.PropertiesClosed is called.
            Me.Cursor = Cursors.Default
            Arbol.PropertiesClosed()
        Catch ex As Exception

            ' Any exception not handled by an inner Try ends up here. That includes the
            ' ClearUserProperty calls that sit outside a Try. Only this exception's message is
            ' logged, so the changes gathered in logText so far are never written. The End that
            ' follows stops the whole application, not just this form.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", String.Format("Error  – ‘{0}’", ex.Message), False, MessageBoxIcon.Asterisk)
            End
        End Try

    End Sub

End Class
