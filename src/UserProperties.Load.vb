' Loads the user's directory attributes into the properties form when it opens, using the account
' held in Usuario and the helpers in UserClass, GenericClass and groupClass. Each attribute, or
' small group of attributes, is read inside its own Try, so a failure in one step does not stop
' the steps after it. Every catch shows a message box, appends a line to the local text loggetext,
' sets actividad and makes the panel holding the failed field the visible one, so the last step to
' fail decides which panel the form opens on. Most loaded values are also copied into form-level
' fields such as firstname, deshabilitada or aliasEx, which keep the state as it was at load time.
' The Exchange part runs only when homeMDB has a value. At the end the collected errors are
' written to the log once, primera is cleared and the Accept and Apply buttons are disabled.
Imports System.DirectoryServices
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class UserProperties
    Inherits System.Windows.Forms.Form


#Region "Events"

    ''' <summary>
    ''' Runs once when the form loads and works strictly from top to bottom: the General panel, then
    ''' the account options, profile, Exchange, group membership and object details. Nothing is
    ''' returned. Results go into the controls and into form-level fields, and errors go into
    ''' loggetext, which is written out only at the end of the method.
    ''' </summary>
    Private Sub UserProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Proceso de carga de las propiedades del usuario

        Dim loggetext As String
        ' Stays Nothing unless the homeMDB path below holds a "CN=Servers" part. When it stays
        ' Nothing, the & concatenation treats it as empty, so the mailbox text then starts with
        ' "/".
        Dim ServersName As String
        Dim companytext As String
        Dim descripcion As String
        ' Every catch block in this method sets this flag, so it is True exactly when at least one
        ' step failed. It is the only thing that decides whether loggetext is written to the log
        ' file at the end.
        Dim actividad As Boolean = False

        ' Starting layout: only the General panel is shown and it fills the form. A catch further
        ' down may switch to another panel. Because the catches run in order, the last failing
        ' step wins.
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


        ' Set True at the start of every load, while primera is set False only after the last
        ' step.
        PrimeraSeguridad = True

        'place each value of user property between text boxes  
        'each property is extracted thru the GetUserProperty() function

        'The First Name property
        Try

            'This is where get the value of the firstname property of the user
            FirstNameTextBox.Text = UserClass.GetUserProperty(Usuario, "givenName")

        Catch Err As Exception

            ' This is the pattern that every catch below follows: flag the failure, tell the user,
            ' record it, and bring forward the panel that holds the field. The General panel is
            ' chosen here because the first name lives on it.
            actividad = True
            ' MsgBox is modal, so each failing step shows its own dialog, and loading pauses until
            ' the user closes it. Several failures mean several dialogs in a row.
            MsgBox("Error al intentar cargar el nombre del usuario " & Err.Message)
            ' loggetext starts as Nothing, and & treats Nothing as an empty string, so the first
            ' entry begins with a newline. The user name and err.Message are joined with no
            ' separator between them.
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el nombre del usuario " & Usuario & Err.Message
            ' The failed field is on the General panel, so this resets the same layout the method
            ' set at the start.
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

        'Save the fist name of the user for use in canonical names

        firstname = FirstNameTextBox.Text


        'This is where get the value of the last name, surname or sn property of the user
        'the procedure is the same of the first name
        Try
            ' sn is read the same way as givenName. If it fails, LastNameTextBox keeps whatever
            ' text it held, and that text is what gets copied into lastname.
            LastNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sn")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar los apellidos del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar los apellidos del usuario " & Usuario & Err.Message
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

        'Save the last name of the user for use in canonical names
        lastname = LastNameTextBox.Text

        'This is where get the value of the Full Name or cn property of the user
        'the procedure is the same of the first name
        Try
            ' cn is fetched twice, once for each control. If the second read throws, the text box
            ' already holds the value but NameLabel does not.
            FullNameTextBox.Text = UserClass.GetUserProperty(Usuario, "cn")
            NameLabel.Text = UserClass.GetUserProperty(Usuario, "cn")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar el nombre completo del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el nombre completo del usuario " & Usuario & Err.Message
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


        'Save the full name of the user for use in canonical names

        fullname = FullNameTextBox.Text

        'This is where get the value of the Display Name property of the user
        Try
            ' The value copied into displayname below is taken from the text box, not from the
            ' call, so it is the same whether or not this read succeeded.
            DisplayNameTextBox.Text = UserClass.GetUserProperty(Usuario, "DisplayName")

        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar el nombre de display del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el nombre de display del usuario " & Usuario & Err.Message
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


        'Save the Display name of the user for use in canonical names

        displayname = DisplayNameTextBox.Text


        'This is where get the value of the email property of the user
        'the procedure is the same of the first name
        Try
            ' The mail attribute is read again in the Exchange section, where an empty value skips
            ' listing the proxy addresses.
            emailTextBox.Text = UserClass.GetUserProperty(Usuario, "mail")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar el email del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el email del usuario " & Usuario & Err.Message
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

        'Save the email of the user for use in canonical names

        emailG = emailTextBox.Text

        'This is where get the value of the log on name property of the user
        'the procedure is the same of the first name
        Try
            ' The disabled check further down calls GetUserProperty for sAMAccountName again
            ' instead of using this text box, so it still runs when this read has failed.
            LogonNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sAMAccountName")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar el nombre de login del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el nombre de login del usuario " & Usuario & Err.Message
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

        'Save the logonname of the user for use in canonical names

        logonname = LogonNameTextBox.Text

        'This is where get the value of domain property of the user
        'note that we are using the split function to obtain the domain
        Try
            ' Declared inside the Try, so it exists only for this step.
            Dim UserPrincipalName As String
            UserPrincipalName = UserClass.GetUserProperty(Usuario, "userPrincipalName")

            ' With an empty UPN, neither LogonDomainTextBox nor domain is touched, and both keep
            ' their previous values.
            If UserPrincipalName <> "" Then

                Dim UserPrincipalNameArray() = UserPrincipalName.Split("@")
                LogonDomainTextBox.Text = "@" + UserPrincipalNameArray(1)

                ' domain is assigned only on this success path, unlike the other General fields,
                ' which are copied after their Try whatever happened.
                domain = LogonDomainTextBox.Text

            End If
        Catch Err As Exception
            ' This catch also covers the index failure above, so a malformed UPN is reported with
            ' the same message as a failed read.
            actividad = True
            MsgBox("Error al intentar cargar el nombre con dominio del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el nombre con dominio del usuario " & Usuario & Err.Message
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

        'This is where get the value of office property of the user
        'the procedure is the same of the first name
        Try
            ' Same pattern as the other single-valued attributes. office is then copied from the
            ' text box after the Try.
            OfficeTextBox.Text = UserClass.GetUserProperty(Usuario, "physicalDeliveryOfficeName")

        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar la oficina del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar la oficina del usuario " & Usuario & Err.Message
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


        'Save the offfice of the user for use in canonical names

        office = OfficeTextBox.Text

        'This is where get the value of description property of the user
        'the procedure is the same of the first name
        Try
            ' description gets its value from DescriptionTextBox after the Try, so a failed read
            ' leaves it holding the text box's earlier content.
            DescriptionTextBox.Text = UserClass.GetUserProperty(Usuario, "description")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar la descripción del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar la descripción del usuario " & Usuario & Err.Message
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

        'Save the description of the user for use in canonical names

        description = DescriptionTextBox.Text

        'This is where get the value of telephoneNumber property of the user
        'the procedure is the same of the first name
        Try
            ' telephoneNumber, loaded and copied the same way as the other General text fields.
            TelephoneTextBox.Text = UserClass.GetUserProperty(Usuario, "telephoneNumber")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar el teléfono del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar el teléfono del usuario " & Usuario & Err.Message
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

        'Save the telephone of the user for use in canonical names

        telephone = TelephoneTextBox.Text


        'This is where get the value of homePage property of the user
        'the procedure is the same of the first name
        Try
            ' wWWHomePage goes into WebTextBox, and web is copied from that text box afterwards.
            WebTextBox.Text = UserClass.GetUserProperty(Usuario, "wWWHomePage")
        Catch Err As Exception
            actividad = True
            MsgBox("Error al intentar cargar la web del usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar cargar la web del usuario " & Usuario & Err.Message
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

        'Save the web page  of the user for use in canonical names

        web = WebTextBox.Text

        'Extract the fist property of the user from the userFlags property

        Try

            'This is where get the value of userFlags property of the user
            ' and check when the ADS_UF_ACCOUNTDISABLE flag is ON
            'extract the first property

            If UserClass.isDisabled(UserClass.GetUserProperty(Usuario, "sAMAccountName")) = True Then

                ' Item 3 of OptionsCheckedListBox is the disabled option. Both branches set the
                ' item explicitly, so a reload never keeps a stale check.
                deshabilitada = True
                OptionsCheckedListBox.SetItemChecked(3, True)
            Else

                deshabilitada = False
                OptionsCheckedListBox.SetItemChecked(3, False)
            End If

        Catch err As Exception
            ' From this step on, the catches bring the Account panel forward instead of General,
            ' because the options list and the expiry controls are on it.
            actividad = True
            MsgBox("Error al intentar conocer si el usuario está deshabilitado " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar conocer si el usuario está deshabilitado " & Usuario & err.Message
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


        'Extract the second property of the user from the userFlags property
        'This is where get the value of userFlags property of the user
        ' and check when the ADS_UF_DONT_EXPIRE_PASSWD flag is ON
        'extract the second property
        Try
            ' PasswordNeverExpires and ChangePasswordDenied take the DirectoryEntry returned by
            ' getUserDirectoryEntry rather than the user name.
            If UserClass.PasswordNeverExpires(UserClass.getUserDirectoryEntry(Usuario)) = True Then
                ' Item 2 of the options list is the never-expires option. passNoexpira records the
                ' value that was loaded.
                passNoexpira = True
                OptionsCheckedListBox.SetItemChecked(2, True)
            Else
                passNoexpira = False
                OptionsCheckedListBox.SetItemChecked(2, False)
            End If

        Catch err As Exception
            ' If getUserDirectoryEntry or PasswordNeverExpires throws, item 2 keeps its previous
            ' check state and passNoexpira is not assigned.
            actividad = True
            MsgBox("Error al intentar conocer si el password del usuario expirará " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar conocer si el password del usuario expirará " & Usuario & err.Message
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

        'Extract the locked property of the user
        'extract the third property
        Try
            ' LockedCheckBox is enabled only when the account is locked. When it is not locked,
            ' the box is disabled and its Checked state is left unchanged.
            If UserClass.isUserlocked(Usuario) = True Then
                LockedCheckBox.Enabled = True
                LockedCheckBox.Checked = True
                locked = True
            Else
                LockedCheckBox.Enabled = False
                locked = False
            End If
        Catch err As Exception
            ' A failure here leaves both locked and LockedCheckBox as they were before the call.
            actividad = True

            MsgBox("Error al intentar conocer si el usuario está bloqueado " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar conocer si el usuario está bloqueado " & Usuario & err.Message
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

        'This is where get the value of  pwdLastSet property of the user
        'checking wether the value is 0, it means that the user must change the password at next logon
        'extract the fourth property
        Try
            ' pwdLastSet is read as a 64-bit integer through GetUserPropertyInt, and only the
            ' comparison with zero is used.
            Dim pwdlastSetInteger As Int64
            pwdlastSetInteger = UserClass.GetUserPropertyInt(Usuario, "pwdLastSet")

            ' Item 0 of the options list is the change-at-next-logon option. Any nonzero value,
            ' whatever its size, clears it.
            If pwdlastSetInteger = 0 Then

                OptionsCheckedListBox.SetItemChecked(0, True)
                chpassnextlog = True

            Else

                OptionsCheckedListBox.SetItemChecked(0, False)
                chpassnextlog = False

            End If

        Catch err As Exception
            ' This catch brings the Account panel forward, like the other account-option steps.
            actividad = True
            MsgBox("Error al intentar conocer si el usuario está bloqueado " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar conocer si el usuario está bloqueado " & Usuario & err.Message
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

        'Extract the last property of the user from the userFlags property
        'This is where get the value of  usrflags  property of the user
        'checking when the  ADS_UF_CHANGE_PASSWORD flag is ON the is not possible from the user.
        'extract the last property
        Try
            ' Item 1 of the options list holds the deny-change result. Each check here fetches a
            ' fresh DirectoryEntry instead of reusing the one fetched above.
            If UserClass.ChangePasswordDenied(UserClass.getUserDirectoryEntry(Usuario)) = True Then

                OptionsCheckedListBox.SetItemChecked(1, True)
                denychpass = True

            Else
                OptionsCheckedListBox.SetItemChecked(1, False)
                denychpass = False
            End If


        Catch err As Exception
            ' This is the last of the options-list steps. All of them bring the Account panel
            ' forward when they fail.
            actividad = True
            MsgBox("Error al intentar conocer si el usuario no puede cambiar el password " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar conocer si el usuario no puede cambiar el password " & Usuario & err.Message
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


        'This is where get the value of the accountExpires property readable format
        'and build the datetimepicker columns
        Try
            Dim dateexpires As DateTime
            ' GetExpirationTime is called once here for the comparison and again below to fill the
            ' picker.
            dateexpires = UserClass.GetExpirationTime(Usuario)

            ' An account that never expires reads as 1/1/1970, shifted back two hours. Any later
            ' date, even one already past, selects the end-of option and enables the picker.
            ' expira is set here only in this branch.
            If dateexpires > #1/1/1970# Then
                AcExNeverRadioButton.Checked = False
                AcExEofRadioButton.Checked = True
                ' expira is set here only when a date is found. In the never-expires branch it
                ' keeps its previous value.
                expira = True

                ExDateTimePicker.Enabled = True
                ' This second call supplies the picker value. If it throws after the radio buttons
                ' were set above, the catch runs with those buttons already changed.
                ExDateTimePicker.Value = UserClass.GetExpirationTime(Usuario)
            Else
                ' AcExEofRadioButton is not cleared here. Clearing the sibling is left to the
                ' radio-button grouping.
                AcExNeverRadioButton.Checked = True
                ExDateTimePicker.Text = ""
                ExDateTimePicker.Enabled = False

            End If
        Catch err As Exception
            ' A failure here leaves the radio buttons, the picker and expira in whatever state
            ' they had reached.
            actividad = True
            MsgBox("Error al intentar conocer la fecha en la que expira la cuenta de usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar conocer la fecha en la que expira la cuenta de usuario " & Usuario & err.Message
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

        'set the profile directory of the user
        Try
            ' profilePath is copied into the text box only. No form-level field records it.
            DirpefilTextBox.Text = UserClass.GetUserProperty(Usuario, "profilePath")
        Catch err As Exception
            ' From here the catches bring the Profile panel forward, since the profile path,
            ' script path and home folder fields are on it.
            actividad = True
            MsgBox("Error al asignar la dirección del perfíl " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al asignar la dirección del perfíl " & Usuario & err.Message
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

        've la carpeta de scripts

        Try
            ' scriptPath is shown as stored, with no form-level copy.
            scriptdirTextBox.Text = UserClass.GetUserProperty(Usuario, "scriptPath")

        Catch err As Exception
            actividad = True
            MsgBox("Error al asignar la dirección del perfíl " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al asignar la dirección del perfíl " & Usuario & err.Message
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

        'Set the details of the home directory

        Try
            ' An empty homeDrive is taken to mean a local home folder: homeDirectory goes into the
            ' local-path box, and the connect controls are disabled.
            If UserClass.GetUserProperty(Usuario, "homeDrive") = "" Then
                HlocPathTextBox.Text = UserClass.GetUserProperty(Usuario, "homeDirectory")
                LocalPathRadioButton.Checked = True
                HConnComboBox1.Enabled = False
                TextBox3.Enabled = False
            Else
                ' homeDrive is set, so homeDirectory is treated as the connected path, and the
                ' drive letter is chosen in the combo box.
                HConnectRadioButton.Checked = True
                TextBox3.Text = UserClass.GetUserProperty(Usuario, "homeDirectory")
                Dim propertyHomeDrive As String = UserClass.GetUserProperty(Usuario, "homeDrive")
                Dim indiceUnidad As Integer

                ' Compares each combo item with homeDrive. If none matches, SelectedIndex stays
                ' unchanged. If several match, the last one stays selected. For example, "H:"
                ' selects the item whose text is "H:".
                For indiceUnidad = 0 To HConnComboBox1.Items.Count - 1
                    If HConnComboBox1.Items(indiceUnidad) = propertyHomeDrive Then

                        HConnComboBox1.SelectedIndex = indiceUnidad

                    End If
                Next
                ' Only the local-path box is disabled in this branch. The connect controls are not
                ' enabled here.
                HlocPathTextBox.Enabled = False

            End If


        Catch err As Exception
            ' This catch also covers the drive-matching loop, so a failure there brings the
            ' Profile panel forward as well.
            actividad = True
            MsgBox("Error al asignar la dirección del perfíl " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al asignar la dirección del perfíl " & Usuario & err.Message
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

        'get the management of the email

        Try
            Dim homemdb As String
            ' homeMDB decides whether the user has a mailbox. When it is empty, every Exchange
            ' control below keeps its designer state.
            homemdb = UserClass.GetUserProperty(Usuario, "homeMDB")
            'decides the panel to show depending on mailbox property

            If homemdb <> "" Then

                ' Set only when a mailbox is found. When homeMDB is empty, tieneMAilbox keeps its
                ' earlier value.
                tieneMAilbox = True
                'if property homemdb is filled obtain the details of mailboxStore and Adminstration group

                Dim homemdbArray() = homemdb.Split(",")

                ' The first two comma-separated parts are taken as the store and the storage
                ' group, with "CN=" removed. For example
                ' "CN=Store1,CN=SG1,CN=InformationStore,CN=SRV1,CN=Servers,..." gives Store1 and
                ' SG1. A homeMDB with only one part makes the index on the next line throw.
                Dim nombreAlmacen As String = homemdbArray(0).Replace("CN=", "")
                Dim grupoAlmacenamiento As String = homemdbArray(1).Replace("CN=", "")
                Dim z As Integer
                ' The scan starts at index 2, so z-1 is always at least 1. The part just before
                ' "CN=Servers" is the server name, which is SRV1 in the example above.
                For z = 2 To homemdbArray.Length - 1
                    If homemdbArray(z) = "CN=Servers" Then
                        ServersName = homemdbArray(z - 1).Replace("CN=", "")
                    End If
                Next
                ' With the example above, this shows "SRV1/SG1/Store1".
                MailboxSTextBox.Text = ServersName & "/" & grupoAlmacenamiento & "/" & nombreAlmacen


                'get the alias of the mail
                Try
                    ' The alias has its own nested Try, so a failure here does not stop the rest
                    ' of the mailbox loading.
                    AliasTextBox.Text = UserClass.GetUserProperty(Usuario, "mailNickname")
                    aliasEx = AliasTextBox.Text
                Catch err As Exception
                    ' Mailbox-related failures bring the Exchange General panel forward, which is
                    ' where the alias is shown.
                    actividad = True
                    MsgBox("Error al asignar al obtener el alias del correo del usuario " & err.Message)
                    loggetext = loggetext & vbNewLine & "Error al asignar al obtener el alias del correo del usuario " & Usuario & err.Message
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

                Try

                    ' A single-valued proxyAddresses comes back as a String. It is wrapped in a
                    ' one-element array so the loop below handles one value and many values the
                    ' same way.
                    Dim proxies As Object = UserClass.GetUserPropertyObject(Usuario, "proxyAddresses")
                    Dim emailArray As Object() = If(TypeOf proxies Is String, New Object() {proxies}, proxies)
                    Dim em As String = UserClass.GetUserProperty(Usuario, "mail")
                    emailListView.ShowItemToolTips = True
                    emailListView.View = View.Details
                    ' The column and items are rebuilt on every load, so reopening the form does
                    ' not pile up duplicates.
                    emailListView.Columns.Clear()
                    emailListView.Columns.Add("dirección", 300)
                    emailListView.Items.Clear()
                    ' The proxy list is filled only when mail has a value. With no mail, the list
                    ' stays empty.
                    If em <> "" Then
                        Dim p As Integer
                        For p = 0 To emailArray.Length - 1
                            Dim arrayemail() As String = emailArray(p).split(":")

                            ' The prefix comparison is case-sensitive. Lowercase "smtp" entries
                            ' are added as plain text, while uppercase "SMTP" entries are
                            ' coloured. Entries with other prefixes are not shown.
                            If arrayemail(0) = "smtp" Then
                                arrayemail(0) = arrayemail(0) & ":"
                                TempNode = New ListViewItem(arrayemail)
                                emailListView.Items.Add(arrayemail(1))

                            End If

                            ' An uppercase "SMTP" entry is added in MediumTurquoise, which sets it
                            ' apart from the lowercase entries in the list.
                            If arrayemail(0) = "SMTP" Then
                                arrayemail(0) = arrayemail(0) & ":"
                                TempNode = New ListViewItem(arrayemail(1))
                                TempNode.ForeColor = Color.MediumTurquoise

                                emailListView.Items.Add(TempNode)

                            End If

                        Next 'emails loop
                    End If 'if not null


                Catch err As Exception
                    ' A failure in the proxy list brings forward the panel holding emailListView.
                    actividad = True
                    MsgBox("Error al obtener las cuentas de correo del usuario " & err.Message)
                    loggetext = loggetext & vbNewLine & "Error al obtener las cuentas de correo del usuario " & Usuario & err.Message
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


                EchEnableLabel.Enabled = False
                ExchDisableLabel.Enabled = False
                ExchFeaturesListView.ShowItemToolTips = True
                ExchFeaturesListView.View = View.Details
                ' Clear removes both the columns and the items, so the two columns are added again
                ' before any rows.
                ExchFeaturesListView.Clear()
                ExchFeaturesListView.Columns.Add("Características", 270)
                ExchFeaturesListView.Columns.Add("status", 100)
                ExchFeaturesListView.Items.Clear()

                ' Declared with upper bound 3, so it has four zeroed elements, and elements 0 to 2
                ' are read below. Because they start at zero, a wireless value outside 0 to 7
                ' leaves all three features shown as Enabled.
                Dim bMask(3) As Integer 

                Try

                    ' Each If reads msExchOmaAdminWirelessEnable again and matches one of 0 to 7.
                    ' Bit 1 of the value sets bMask(0), bit 2 sets bMask(1) and bit 0 sets
                    ' bMask(2), and a set bit is later shown as Disabled.
                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 0 Then

                        bMask(0) = 0
                        bMask(1) = 0
                        bMask(2) = 0

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 1 Then

                        bMask(0) = 0
                        bMask(1) = 0
                        bMask(2) = 1

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 2 Then

                        bMask(0) = 1
                        bMask(1) = 0
                        bMask(2) = 0

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 3 Then

                        bMask(0) = 1
                        bMask(1) = 0
                        bMask(2) = 1

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 4 Then

                        bMask(0) = 0
                        bMask(1) = 1
                        bMask(2) = 0

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 5 Then

                        ' Worked case, value 5 (binary 101): Outlook Mobile Access is shown
                        ' Enabled, while synchronization and notifications are shown Disabled.
                        bMask(0) = 0
                        bMask(1) = 1
                        bMask(2) = 1

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 6 Then

                        bMask(0) = 1
                        bMask(1) = 1
                        bMask(2) = 0

                    End If

                    If UserClass.GetUserPropertyInteger(Usuario, "msExchOmaAdminWirelessEnable") = 7 Then

                        bMask(0) = 1
                        bMask(1) = 1
                        bMask(2) = 1

                    End If

                Catch Err As Exception
                    ' This catch is the only nested one that brings forward the Exchange features
                    ' panel for the wireless settings.
                    MsgBox("Error al establecer el estado de los servicios móviles que adminite el correo " & Err.Message)
                    loggetext = loggetext & vbNewLine & "Error al establecer el estado de los servicios móviles que adminite el correo " & Usuario & Err.Message
                    actividad = True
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

                    ' Exit Try leaves the whole Try statement. Execution then carries on with the
                    ' rows below, using whatever bMask holds.
                    Exit Try

                End Try

                ' Row order matters. Rows 0 to 3 are the mobile header and its three features, row
                ' 4 is the protocols header, and rows 5 to 7 are OWA, POP3 and IMAP4. The protocol
                ' step below updates rows 5, 6 and 7 by index.
                Dim movilStr() As String = {"Servicios Móviles", ""}
                TempNode = New ListViewItem(movilStr)
                ExchFeaturesListView.Items.Add(TempNode)

                Dim prot1Str() As String
                ' Zero means Enabled and one means Disabled for each of the three mobile features.
                ' The mobile header row leaves its status column empty.
                If bMask(0) = 0 Then
                    prot1Str = {"  Outlook Mobile Access", "Enabled"}
                    TempNode = New ListViewItem(prot1Str)
                    ExchFeaturesListView.Items.Add(TempNode)
                Else
                    prot1Str = {"  Outlook Mobile Access", "Disabled"}
                    TempNode = New ListViewItem(prot1Str)
                    ExchFeaturesListView.Items.Add(TempNode)
                End If

                Dim prot2Str() As String
                If bMask(1) = 0 Then
                    prot2Str = {"  User Initiated Synchronization", "Enabled"}
                    TempNode = New ListViewItem(prot2Str)
                    ExchFeaturesListView.Items.Add(TempNode)

                Else
                    prot2Str = {"  User Initiated Synchronization", "Disabled"}
                    TempNode = New ListViewItem(prot2Str)
                    ExchFeaturesListView.Items.Add(TempNode)
                End If

                Dim prot3Str() As String
                If bMask(2) = 0 Then
                    prot3Str = {"  Up-To-Date Notifications", "Enabled"}
                    TempNode = New ListViewItem(prot3Str)
                    ExchFeaturesListView.Items.Add(TempNode)

                Else
                    prot3Str = {"  Up-To-Date Notifications", "Disabled"}
                    TempNode = New ListViewItem(prot3Str)
                    ExchFeaturesListView.Items.Add(TempNode)

                End If

                ' The protocols header row, with an empty status column. It sits at index 4.
                Dim protocolosStr() As String = {"Protocolos", ""}
                TempNode = New ListViewItem(protocolosStr)
                ExchFeaturesListView.Items.Add(TempNode)

                ' All three protocols start as Enabled. Only an exact match with one of the
                ' strings below changes a row.
                Dim protocolo1Str() = {"  Outlook Web Access", "Enabled"}
                TempNode = New ListViewItem(protocolo1Str)
                ExchFeaturesListView.Items.Add(TempNode)

                Dim protocolo2Str() = {"  POP3", "Enabled"}
                TempNode = New ListViewItem(protocolo2Str)
                ExchFeaturesListView.Items.Add(TempNode)

                Dim protocolo3Str() = {"  IMAP4", "Enabled"}
                TempNode = New ListViewItem(protocolo3Str)
                ExchFeaturesListView.Items.Add(TempNode)

                Try
                    ' Each protocolSettings value is compared as a whole string. Any value that
                    ' matches none of them leaves the row as it is.
                    Dim proto As Object() = UserClass.GetUserPropertyObject(Usuario, "protocolSettings")
                    If proto IsNot Nothing Then
                        Dim p As Integer
                        For p = 0 To proto.Length - 1
                            ' The matching Disabled and Enabled strings for each protocol set the
                            ' status on its fixed row: 6 for POP3, 7 for IMAP4 and 5 for HTTP. A
                            ' later matching value overrides an earlier one for the same row.
                            If proto(p) = "POP3§0§1§4§ISO-8859-1§0§§§" Then
                                ExchFeaturesListView.Items(6).SubItems(1).Text = "Disabled"
                            ElseIf proto(p) = "IMAP4§0§1§4§ISO-8859-1§0§1§0§0" Then
                                ExchFeaturesListView.Items(7).SubItems(1).Text = "Disabled"
                            ElseIf proto(p) = "HTTP§0§1§§§§§§" Then
                                ExchFeaturesListView.Items(5).SubItems(1).Text = "Disabled"
                            ElseIf proto(p) = "POP3§1§1§4§ISO-8859-1§0§§§" Then
                                ExchFeaturesListView.Items(6).SubItems(1).Text = "Enabled"
                            ElseIf proto(p) = "IMAP4§1§1§4§ISO-8859-1§0§1§0§0" Then
                                ExchFeaturesListView.Items(7).SubItems(1).Text = "Enabled"
                            ElseIf proto(p) = "HTTP§1§1§§§§§§" Then
                                ExchFeaturesListView.Items(5).SubItems(1).Text = "Enabled"

                            End If

                        Next
                    End If


                Catch Err As Exception
                    ' Protocol failures also bring the Exchange features panel forward, and the
                    ' rows keep the defaults added above.
                    MsgBox("Error al establecer el estado de los protocolos que adminite el correo " & Err.Message)
                    loggetext = loggetext & vbNewLine & "Error al establecer el estado de los protocolos que adminite el correo " & Usuario & Err.Message
                    actividad = True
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


                ' This and the following reads are not wrapped in their own Try, so a failure here
                ' skips the rest of the mailbox block and goes to the outer catch.
                SimpleDisplayNameTextBox.Text = UserClass.GetUserProperty(Usuario, "displayNamePrintable")
                displayNameP = SimpleDisplayNameTextBox.Text

                ' The checkbox shows the stored flag, and hidefromadress keeps the value that was
                ' loaded.
                HideEchCheckBox.Checked = UserClass.GetUserPropertyBool(Usuario, "msExchHideFromAddressLists")
                hidefromadress = HideEchCheckBox.Checked

                ' x400downgraded takes the user name, and its result is copied into downgradeX400.
                ALtaPX400CheckBox.Checked = UserClass.x400downgraded(Usuario)
                downgradeX400 = ALtaPX400CheckBox.Checked

                'the administrative group name is obtained through the legacyExchangeDN property
                Dim legacyexch As String
                legacyexch = UserClass.GetUserProperty(Usuario, "legacyExchangeDN")


                ' Splits on "/". For example "/o=Org/ou=AdminGroup1/cn=Recipients/cn=user" gives
                ' "", "o=Org", "ou=AdminGroup1" and so on, and element 2 with "ou=" removed shows
                ' "AdminGroup1". A value with fewer than three parts throws and goes to the outer
                ' catch.
                Dim legacyExchParts() = legacyexch.Split("/")

                AdministrativeGroupLabel.Text = legacyExchParts(2).Replace("ou=", "")

            End If

        Catch err As Exception
            ' The outer mailbox catch, reached by a failed homeMDB read or a failure in any step
            ' not wrapped in its own Try. It brings the Exchange General panel forward.
            actividad = True

            MsgBox("Error al intentar obtener los datos que establecen si el usuario tiene buzón de correo " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al intentar obtener los datos que establecen si el usuario tiene buzón de correo " & Usuario & err.Message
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


        ' The group list is set up outside any Try. Clear removes the old columns, so the two
        ' columns are added again before any rows.
        GroupsListView.ShowItemToolTips = True
        GroupsListView.View = View.Details
        GroupsListView.Clear()
        GroupsListView.Columns.Add("Name", 150)
        GroupsListView.Columns.Add("Active Directory Folder", 250)
        GroupsListView.Items.Clear()


        Try
            Dim primarygroupid As String

            ' primaryGroupID is read with GetUserPropertyRefresh and is then resolved to a group
            ' name for highlighting.
            primarygroupid = UserClass.GetUserPropertyRefresh(Usuario, "primaryGroupID")

            Dim primarygroupname As String
            primarygroupname = UserClass.GetPrimaryGroup(primarygroupid, Usuario)

            ' If GetUserGroups returns an array of zero length, the loop is skipped and the list
            ' stays empty.
            Dim grouparray() = UserClass.GetUserGroups(Usuario)

            If (grouparray.Length > 0) Then
                Dim index As Integer
                For index = 0 To grouparray.Length - 1

                    Dim groupstr(1) As String
                    groupstr(0) = grouparray(index)
                    Dim groupotherinfo As String

                    ' getGroupadress takes the group name. Its result gives the folder column
                    ' after the step below.
                    groupotherinfo = groupClass.getGroupadress(grouparray(index))
                    ' The group's own trailing "/name" is removed from its path to leave the
                    ' folder. For example "domain/Users/Staff" for the group "Staff" becomes
                    ' "domain/Users".
                    groupstr(1) = If(groupotherinfo.EndsWith("/" & grouparray(index), StringComparison.Ordinal), groupotherinfo.Substring(0, groupotherinfo.Length - grouparray(index).Length - 1), groupotherinfo)
                    ' Each row holds the group name in column 0 and the folder path in column 1.
                    TempNode = New ListViewItem(groupstr)
                    GroupsListView.Items.Add(TempNode)

                Next index
            End If

            ' The primary group is found by comparing its name with column 0 of each row. Every
            ' row whose name matches is coloured MediumTurquoise, and no row is coloured if none
            ' matches.
            For indext = 0 To GroupsListView.Items.Count - 1
                If GroupsListView.Items(indext).SubItems(0).Text = primarygroupname Then
                    GroupsListView.Items(indext).ForeColor = Color.MediumTurquoise
                End If

            Next indext

        Catch Err As Exception
            ' A failure anywhere in the group step brings the Member Of panel forward, and the
            ' rows added before the failure remain.
            MsgBox("Error al obtener los grupos de los que es miembro el usuario " & Err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener los grupos de los que es miembro el usuario " & Usuario & Err.Message
            actividad = True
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

        'nombre canonico

        Try
            ' canonicalName is read with GetUserPropertyRefresh, like primaryGroupID, rather than
            ' with GetUserProperty.
            canonicoTextBox.Text = UserClass.GetUserPropertyRefresh(Usuario, "canonicalName")

        Catch err As Exception
            ' From here the catches bring the Object panel forward, since all the object details
            ' are on it.
            MsgBox("Error al obtener el nombre canónico del usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener el nombre canónico del usuario " & Usuario & err.Message
            actividad = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try


        ' obtener la clase del objeto

        Try
            ' objectClass is read through GetUserPropertyOIdentifier, and its result goes straight
            ' into the label.
            ObjClassLabel.Text = UserClass.GetUserPropertyOIdentifier(Usuario, "objectClass")

        Catch err As Exception
            ' This failure brings the Object panel forward, as do the date and USN steps below.
            MsgBox("Error al obtener la clase del objeto del usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener la clase del objeto del usuario " & Usuario & err.Message
            actividad = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        'obtener la fecha de creacion

        Try
            Dim datew As DateTime
            Dim tz As TimeZone
            ' WhenCreated is read through GenericClass, not UserClass.
            datew = GenericClass.GetDateProperty(Usuario, "WhenCreated")
            tz = TimeZone.CurrentTimeZone

            ' The stored UTC time is converted to the local time of the current zone, including
            ' its daylight saving offset for that date.
            datew = tz.ToLocalTime(DateTime.SpecifyKind(datew, DateTimeKind.Utc))

            ' Assigning a DateTime to Text relies on the implicit conversion, which formats it
            ' with the current culture.
            WhenCreatedLabel.Text = datew

        Catch err As Exception
            ' If the read or the conversion fails, WhenCreatedLabel keeps its previous text.
            MsgBox("Error al obtener la fecha de creación del usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener la fecha de creación del usuario " & Usuario & err.Message
            actividad = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        'obtener fecha de modificación
        Try
            ' The same conversion to local time as for the creation date.
            Dim datew As DateTime

            Dim tz As TimeZone
            ' WhenChanged is read and converted exactly as WhenCreated was above.
            datew = GenericClass.GetDateProperty(Usuario, "WhenChanged")
            tz = TimeZone.CurrentTimeZone


            datew = tz.ToLocalTime(DateTime.SpecifyKind(datew, DateTimeKind.Utc))

            ' Uses the same current-culture formatting as the creation label.
            WhenChangedLabel.Text = datew

        Catch err As Exception
            MsgBox("Error al obtener la fecha de modificación del usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener la fecha de modificación del usuario " & Usuario & err.Message
            actividad = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        'obtener fecha de modificación de USN

        Try

            ' uSNChanged is read through GetUserPropertyLargeInterval, and its result goes
            ' straight into the label.
            uSNChangedLabel.Text = UserClass.GetUserPropertyLargeInterval(Usuario, "uSNChanged")

        Catch err As Exception
            MsgBox("Error al obtener la fecha de modificación de USN del usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener la fecha de modificación de USN del usuario " & Usuario & err.Message
            actividad = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        'obtener fecha de creación de USN

        Try

            ' usNCreated is read the same way as uSNChanged.
            uSNCreatedLabel.Text = UserClass.GetUserPropertyLargeInterval(Usuario, "usNCreated")

        Catch err As Exception
            MsgBox("Error al obtener la fecha de creación de USN del usuario " & err.Message)
            loggetext = loggetext & vbNewLine & "Error al obtener la fecha de creación de USN del usuario " & Usuario & err.Message
            actividad = True
            GeneralPanel.Visible = False
            ObjectPanel.Dock = DockStyle.Fill
            AccountPanel.Visible = False
            ProfilePanel.Visible = False
            ExchGneralPanel.Visible = False
            EchMailPanel.Visible = False
            EchGenFeaturesPanel.Visible = False
            ExchAdvFeaturesPanel.Visible = False
            ObjectPanel.Visible = True
            MemberOfPanel.Visible = False
            SecurityPanel.Visible = False
        End Try

        ' Cleared only after every step has run, whether or not the steps succeeded.
        primera = False

        If actividad = True Then
            ' The log is written once, with every collected error, to a "Log" path under the
            ' application folder.
            GenericClass.Log(My.Application.Info.DirectoryPath & "\Log", loggetext, False, MessageBoxIcon.Asterisk)
        End If

        ' Apply and Accept start disabled after loading, and only Cancel is enabled.
        AcceptButton.Enabled = False
        CancelButton.Enabled = True
        ApplyButton.Enabled = False


    End Sub

#End Region


End Class
