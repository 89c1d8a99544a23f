' U1-U6: the user properties (UserProperties), opened with Propiedades from the tree that AdminTool
' opens (the default instance Arbol, which Añadir calls back), on users of the test's own OU.
Imports System.Linq

Public Class UserPropertiesTests
    ''' <summary>
    ''' Every user and group the tests create lives here, and Cerrar deletes the whole subtree after
    ''' each test.
    ''' </summary>
    Private Const Ou As String = "OU=t7-OU,DC=ejemplo,DC=test"

    ''' <summary>Adds, changes or deletes entries (LDIF), as an administrator would by hand.</summary>
    Private Shared Sub Ldif(ByVal texto As String)
        ' -a adds entries that have no changetype, and -c goes on after an error. A repeated OU
        ' entry therefore fails harmlessly and the entries after it are still applied.
        Dim p = Process.Start(New ProcessStartInfo("ldapmodify", "-a -c -x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' "|" stands for a newline and "||" for the blank line between entries, so values must not
        ' contain "|". The final LF ends the last entry.
        p.StandardInput.Write(texto.Replace("|", vbLf) & vbLf)
        p.StandardInput.Close()
        ' Standard output is read to the end before waiting, so a full pipe cannot stall the tool.
        p.StandardOutput.ReadToEnd()
        p.WaitForExit()
    End Sub

    ''' <summary>The OU and, in it, the user t7-nombre (cn "t7-nombre Prueba") with the lines given.</summary>
    Private Shared Function Crear(ByVal nombre As String, ByVal ParamArray lineas As String()) As String
        ' For example, nombre "u1" gives "CN=t7-u1 Prueba," followed by the OU, with the account
        ' name t7-u1.
        Dim dn = "CN=t7-" & nombre & " Prueba," & Ou
        ' The OU entry is sent again with every user; after the first time -c skips it. The extra
        ' lines become attributes of the user entry.
        Ldif("dn: " & Ou & "|objectClass: organizationalUnit||dn: " & dn & "|objectClass: user|sAMAccountName: t7-" & nombre &
             "|userPrincipalName: t7-" & nombre & "@ejemplo.test" & String.Concat(lineas.Select(Function(l) "|" & l)))
        Return dn
    End Function

    Private Shared Sub Grupo(ByVal nombre As String, ByVal ParamArray miembros As String())
        ' Members are given as DNs, one member line each; with none the group is empty.
        Ldif("dn: CN=" & nombre & "," & Ou & "|objectClass: group|sAMAccountName: " & nombre & String.Concat(miembros.Select(Function(m) "|member: " & m)))
    End Sub

    Private Shared Sub Bloquear(ByVal dn As String)
        ' Gives lockoutTime a nonzero value, which the account tests read as locked. After
        ' unlocking they expect "0".
        Ldif("dn: " & dn & "|changetype: modify|replace: lockoutTime|lockoutTime: 133000000000000000")
    End Sub

    ''' <summary>Propiedades on the user's row of the tree, as the user does.</summary>
    Private Shared Function Abrir(ByVal nombre As String, Optional ByVal panel As String = "GeneralStripButton") As UserProperties
        Usuario.Iniciar()
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        a.Show()
        ' The ArbolTests helpers open the test OU in the tree and select the user's row.
        ArbolTests.AbrirContenedor(a, Ou)
        ArbolTests.Seleccionar(a, "t7-" & nombre & " Prueba")
        Usuario.Menu(a, "Properties")
        ' Single throws unless exactly one UserProperties is owned, which is why a test closes one
        ' before opening another.
        Dim p = a.OwnedForms.OfType(Of UserProperties)().Single()
        ' The panel is chosen by the name of its toolbar button.
        Usuario.Menu(p, panel)
        Return p
    End Function

    ''' <summary>Closes the windows and deletes the OU with what the test made in it.</summary>
    Private Shared Sub Cerrar()
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        ' OwnedForms returns an array, so closing the forms inside the loop does not change what
        ' is iterated.
        For Each f In a.OwnedForms
            f.Close()
        Next
        a.Close()
        ' Longest DNs first puts children before their parents. For example, "CN=t7-u1
        ' Prueba,OU=t7-OU,…" is deleted before "OU=t7-OU,…", which is shortest and goes last,
        ' because a directory refuses to delete an entry that still has children.
        Ldif(String.Concat(Usuario.Directorio("(objectClass=*)", "distinguishedName", Ou).OrderByDescending(Function(d) d.Length).Select(Function(d) "dn: " & d & "|changetype: delete||")))
    End Sub

    ''' <summary>The button opens Añadir, where the user looks for the name and takes the first row;
    ''' then he sees it closed, so that he answers it again when it reopens.</summary>
    Private Shared Sub Elegir(ByVal u As Usuario, ByVal boton As Button, ByVal nombre As String)
        u.Cuando("Añadir", Sub(b)
                               ' Searches for the name and takes the first result row, so the name
                               ' must find the wanted entry first.
                               Usuario.Control(b, "ToSearchTextBox").Text = nombre
                               Usuario.Pulsar(b, "SearchButton")
                               CType(Usuario.Control(b, "ResultsListView"), ListView).Items(0).Selected = True
                               Usuario.Pulsar(b, "AcceptButton")
                           End Sub)
        boton.PerformClick()
        ' About 150 ms of message pumping lets the program finish handling the closed dialog
        ' before the test goes on.
        For i = 1 To 5
            Application.DoEvents()
            Threading.Thread.Sleep(30)
        Next
    End Sub

    Private Shared Function Dato(ByVal nombre As String, ByVal atributo As String) As List(Of String)
        ' A missing attribute gives an empty list, which the tests check with Assert.Empty.
        Return Usuario.Directorio("(sAMAccountName=t7-" & nombre & ")", atributo)
    End Function

    Private Shared Function Log() As String
        Dim carpeta = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Arbol).Assembly.Location), "Log")
        ' Joins every log file in the folder. The tests take the length before a step and expect
        ' the new text after that offset.
        Return If(IO.Directory.Exists(carpeta), String.Concat(IO.Directory.GetFiles(carpeta).Select(AddressOf IO.File.ReadAllText)), "")
    End Function

    Private Shared Function Binario(ByVal filtro As String, ByVal atributo As String) As Byte()
        ' -LLL drops comments and ldif-wrap=no keeps each value on one line. Binary values arrive
        ' as "attribute:: base64".
        Dim p = Process.Start(New ProcessStartInfo("ldapsearch", String.Format("-x -LLL -o ldif-wrap=no -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 -b {0} ""{1}"" {2}", Ou, filtro, atributo)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' First throws when the entry has no such attribute.
        Dim linea = p.StandardOutput.ReadToEnd().Split(ChrW(10)).First(Function(l) l.StartsWith(atributo & ":: "))
        p.WaitForExit()
        ' Skips the attribute name plus ":: " (three characters) and decodes the rest.
        Return Convert.FromBase64String(linea.Substring(atributo.Length + 3))
    End Function

    ''' <summary>Whether the user's permissions hold an entry of the account with that type (0 allow,
    ''' 1 deny) and mask; with no type, whether any entry names the account.</summary>
    Private Shared Function Permiso(ByVal usuario As String, ByVal cuenta As String, Optional ByVal tipo As Integer = -1, Optional ByVal mascara As Integer = 0) As Boolean
        Dim sd = Binario("(sAMAccountName=" & usuario & ")", "nTSecurityDescriptor")
        Dim sid = Binario("(sAMAccountName=" & cuenta & ")", "objectSid")
        ' With a type, the pattern is the four-byte access mask in little-endian order followed by
        ' the SID, the layout of an allow or deny entry. For example, &H28 gives 28 00 00 00
        ' before the SID.
        Dim buscado = If(tipo < 0, sid, BitConverter.GetBytes(mascara).Concat(sid).ToArray())
        ' i starts at 4 so that i-4 is never negative, and it stops where the pattern still fits
        ' in the descriptor.
        For i = 4 To sd.Length - buscado.Length
            ' In an ACE the type byte sits four bytes before the mask, ahead of the flags and the
            ' two size bytes. Without a type, the SID alone is sought anywhere in the descriptor.
            If (tipo < 0 OrElse sd(i - 4) = tipo) AndAlso sd.Skip(i).Take(buscado.Length).SequenceEqual(buscado) Then Return True
        Next
        Return False
    End Function

    <Fact>
    Public Sub GeneralLoadsAndAplicarSavesNamesOfficeAndTheNewLogonName()
        ' A description is set so the test can check that clearing the box removes the attribute.
        Crear("u1", "givenName: Luis", "sn: Prueba", "description: quitar", "telephoneNumber: 910000000")
        Using u As New Usuario()
            Try
                Dim p = Abrir("u1")
                ' The full name shows the cn, and the domain is shown with an "@" prefix.
                Assert.Equal({"Luis", "t7-u1 Prueba", "t7-u1", "@ejemplo.test", "910000000"}, {p.FirstNameTextBox.Text, p.FullNameTextBox.Text, p.LogonNameTextBox.Text, p.LogonDomainTextBox.Text, p.TelephoneTextBox.Text})
                Dim antes = Log().Length
                p.FirstNameTextBox.Text = "Luisa"
                ' Changing the first name rewrites the full name as first name plus surname.
                Assert.Equal("Luisa Prueba", p.FullNameTextBox.Text)
                ' A new full name renames the entry, so its DN changes.
                p.FullNameTextBox.Text = "t7-u1b Prueba"
                p.OfficeTextBox.Text = "Oficina 2"
                p.WebTextBox.Text = "http://t7.ejemplo.test"
                p.DescriptionTextBox.Text = ""
                p.LogonNameTextBox.Text = "t7-u1b"
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Empty(u.Mensajes)
                ' Later lookups use the new account name u1b.
                Assert.Equal({"CN=t7-u1b Prueba," & Ou}, Dato("u1b", "distinguishedName"))
                Assert.Equal({"Luisa"}, Dato("u1b", "givenName"))
                Assert.Equal({"t7-u1b@ejemplo.test"}, Dato("u1b", "userPrincipalName"))
                Assert.Equal({"Oficina 2"}, Dato("u1b", "physicalDeliveryOfficeName"))
                Assert.Equal({"http://t7.ejemplo.test"}, Dato("u1b", "wWWHomePage"))
                Assert.Empty(Dato("u1b", "description"))
                Assert.Contains("nombre de login:t7-u1b", Log().Substring(antes))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AccountLoadsAndAceptarUnlocksEnablesAndSetsTheExpiry()
        ' Crear returns the DN, which Bloquear then locks.
        Bloquear(Crear("u2"))
        Crear("u2v", "accountExpires: " & New Date(2026, 1, 1).ToFileTime())
        Using u As New Usuario()
            Try
                Dim p = Abrir("u2v", "AccountToolStripButton") ' expired at the end of 31/12/2025
                Assert.True(p.AcExEofRadioButton.Checked)
                ' Only the date part is compared.
                Assert.Equal(#12/31/2025#, p.ExDateTimePicker.Value.Date)
                ' Closed so that the next Abrir finds a single owned UserProperties.
                p.Close()
                p = Abrir("u2", "AccountToolStripButton")
                ' The lock box is checked and enabled only for a locked account.
                Assert.True(p.LockedCheckBox.Checked AndAlso p.LockedCheckBox.Enabled)
                Assert.Equal({0, 3}, p.OptionsCheckedListBox.CheckedIndices.Cast(Of Integer)())
                Assert.True(p.AcExNeverRadioButton.Checked)
                p.LockedCheckBox.Checked = False
                p.OptionsCheckedListBox.SetItemChecked(3, False)
                p.OptionsCheckedListBox.SetItemChecked(2, True)
                ' Selecting the newly checked item applies the rule between options; checking item
                ' 2 clears item 0, as the next assert shows.
                p.OptionsCheckedListBox.SelectedIndex = 2
                Assert.False(p.OptionsCheckedListBox.GetItemChecked(0))
                p.AcExEofRadioButton.PerformClick()
                ' Noon of the tenth day ahead is saved as midnight of the eleventh, meaning the
                ' end of the chosen day.
                p.ExDateTimePicker.Value = Today.AddDays(10).AddHours(12)
                Usuario.Pulsar(p, "AcceptButton")
                ' The one message is the warning that goes with item 2.
                Assert.StartsWith("Si se establece que la contraseña del usuario no expira nunca.", Assert.Single(u.Mensajes))
                Assert.False(p.Visible)
                Assert.Equal({"0"}, Dato("u2", "lockoutTime"))
                ' The mask keeps bits &H10000 and &H2; the result means the first is set and the
                ' second, the account-disabled flag, is clear.
                Assert.Equal(&H10000, CInt(Dato("u2", "userAccountControl")(0)) And &H10002)
                ' After unchecking item 3, pwdLastSet is no longer "0".
                Assert.NotEqual("0", Dato("u2", "pwdLastSet")(0))
                Assert.Equal(Today.AddDays(11), Date.FromFileTime(CLng(Dato("u2", "accountExpires")(0))))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ProfileLoadsAndAplicarSavesProfileScriptAndTheHomeShare()
        ' Home attributes preloaded, so the form opens with the connect option chosen.
        Crear("u3", "homeDrive: H:", "homeDirectory: \\FS01\Datos\Personal")
        Using u As New Usuario()
            Try
                Dim p = Abrir("u3", "ProfileToolStripButton")
                Assert.True(p.HConnectRadioButton.Checked)
                Assert.Equal({"H:", "\\FS01\Datos\Personal"}, {p.HConnComboBox1.Text, p.TextBox3.Text})
                p.DirpefilTextBox.Text = "C:\Perfiles\t7"
                p.scriptdirTextBox.Text = "C:\Scripts\t7"
                ' SelectedItem changes only if "P:" is one of the combo's items.
                p.HConnComboBox1.SelectedItem = "P:"
                p.TextBox3.Text = "\\FS01\Publico"
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Empty(u.Mensajes)
                Assert.Equal({"C:\Perfiles\t7"}, Dato("u3", "profilePath"))
                Assert.Equal({"C:\Scripts\t7"}, Dato("u3", "scriptPath"))
                Assert.Equal({"\\FS01\Publico"}, Dato("u3", "homeDirectory"))
                Assert.Equal({"P:"}, Dato("u3", "homeDrive"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub MemberOfLoadsAndAceptarAddsAndRemovesGroups()
        Dim dn = Crear("u4")
        Grupo("t7-G1", dn)
        ' The user starts in G1, and G2 starts empty.
        Grupo("t7-G2")
        Using u As New Usuario()
            Try
                Dim p = Abrir("u4", "MemberOfToolStripButton")
                Dim filas = p.GroupsListView.Items.Cast(Of ListViewItem)().ToList()
                ' Domain Users comes from the primary group; t7-G1 comes from the membership.
                Assert.Equal({"Domain Users", "t7-G1"}, filas.Select(Function(i) i.Text))
                Elegir(u, p.AddMemberOfButton, "t7-G2")
                ' filas was taken before the add, so index 1 is still the t7-G1 row.
                filas(1).Selected = True
                p.RemoveMemberOfButton.PerformClick()
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Empty(u.Mensajes)
                ' The directory changes only on Aceptar, and the primary group stays 513.
                Assert.Empty(Usuario.Directorio("(cn=t7-G1)", "member"))
                Assert.Equal({dn}, Usuario.Directorio("(cn=t7-G2)", "member"))
                Assert.Equal({"513"}, Dato("u4", "primaryGroupID"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ObjectShowsCanonicalNameClassDatesAndUSNs()
        Crear("u5")
        Using u As New Usuario()
            Try
                Dim p = Abrir("u5", "ObjectToolStripButton")
                Assert.Empty(u.Mensajes)
                ' The canonical name is the domain followed by the OU and the cn.
                Assert.Equal("ejemplo.test/t7-OU/t7-u5 Prueba", p.canonicoTextBox.Text)
                Assert.Equal("user", p.ObjClassLabel.Text)
                Assert.Equal(Dato("u5", "uSNCreated"), {p.uSNCreatedLabel.Text})
                Assert.Equal(Dato("u5", "uSNChanged"), {p.uSNChangedLabel.Text})
                ' whenCreated is UTC generalized time, so it is marked as UTC before conversion to
                ' local time. CStr formats it in the current culture, as the label does.
                Dim creado = Date.ParseExact(Dato("u5", "whenCreated")(0), "yyyyMMddHHmmss.0Z", Globalization.CultureInfo.InvariantCulture)
                Assert.Equal(CStr(DateTime.SpecifyKind(creado, DateTimeKind.Utc).ToLocalTime()), p.WhenCreatedLabel.Text)
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SecurityListsTheHoldersAndAplicarAddsChangesAndRemovesOne()
        Crear("u6")
        Grupo("t7-G6")
        Grupo("t7-G7")
        Grupo("t7-G8")
        Using u As New Usuario()
            Try
                Dim p = Abrir("u6", "SecurityToolStripButton")
                Dim titulares = p.UsersGroupsListView.Items.Cast(Of ListViewItem)()
                Assert.Contains("SELF", titulares.Select(Function(i) i.Text))
                Assert.Contains("Domain Admins", titulares.Select(Function(i) i.Text))
                ' Nothing is selected yet, so this gives the first expected message.
                p.RemovePButton.PerformClick()
                Dim primero = p.UGNameLabel.Text ' the holder shown, the only one read yet
                titulares.First(Function(i) i.Text = primero).Selected = True
                p.RemovePButton.PerformClick()
                Usuario.Pulsar(p, "ApplyButton")
                ' The holders are read back through the program's own MailClass.
                Assert.DoesNotContain(primero, MailClass.GetDaclNamesNT("t7-u6"))
                Elegir(u, p.AddPButton, "t7-G6")
                Elegir(u, p.AddPButton, "t7-G7")
                Usuario.Pulsar(p, "ApplyButton")
                ' The new group gets an allow entry with this mask.
                Assert.True(Permiso("t7-u6", "t7-G6", 0, &H20014))
                ' Adding a group that already holds permissions gives the second message.
                Elegir(u, p.AddPButton, "t7-G6")
                ' An x beyond the first two columns lands the click in the third. For example,
                ' widths 200 and 60 give x 265.
                Dim denegar = p.PermisListView.Columns(0).Width + p.PermisListView.Columns(1).Width + 5
                ' The ListView handlers are private, and a click on a cell cannot be made with
                ' PerformClick, so they are called through reflection.
                Const Privado = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
                For Each g In {"t7-G6", "t7-G7"}
                    ' Cleared so that only g is selected when its permissions are loaded.
                    p.UsersGroupsListView.SelectedItems.Clear()
                    titulares.First(Function(i) i.Text = g).Selected = True
                    ' The Click handler loads the selected holder's permissions into
                    ' PermisListView.
                    GetType(UserProperties).GetMethod("UsersGroupsListView_Click", Privado).Invoke(p, {p.UsersGroupsListView, EventArgs.Empty})
                    ' The MouseUp handler acts on the focused row, here row 2.
                    p.PermisListView.FocusedItem = p.PermisListView.Items(2)
                    GetType(UserProperties).GetMethod("PermisListView_MouseUp", Privado).Invoke(p, {p.PermisListView, New MouseEventArgs(MouseButtons.Left, 1, denegar, 5, 0)})
                Next
                Usuario.Pulsar(p, "ApplyButton")
                ' Both groups now hold a deny entry with this mask.
                Assert.True(Permiso("t7-u6", "t7-G6", 1, &H28))
                Assert.True(Permiso("t7-u6", "t7-G7", 1, &H28))
                Elegir(u, p.AddPButton, "t7-G8")
                For Each fila In {1, 10, 12, 14, 16, 18, 20, 22, 24, 26}
                    p.PermisListView.FocusedItem = p.PermisListView.Items(fila)
                    ' Each click falls in the second column (first width plus 5) of the listed
                    ' rows. Afterwards t7-G8 has no entry at all.
                    GetType(UserProperties).GetMethod("PermisListView_MouseUp", Privado).Invoke(p, {p.PermisListView, New MouseEventArgs(MouseButtons.Left, 1, p.PermisListView.Columns(0).Width + 5, 5, 0)})
                Next
                Usuario.Pulsar(p, "ApplyButton")
                Assert.False(Permiso("t7-u6", "t7-G8"))
                p.UsersGroupsListView.SelectedItems.Clear()
                ' Only t7-G6 is selected before removing.
                titulares.First(Function(i) i.Text = "t7-G6").Selected = True
                p.RemovePButton.PerformClick()
                Usuario.Pulsar(p, "ApplyButton")
                Assert.False(Permiso("t7-u6", "t7-G6"))
                Assert.Equal({"No se ha seleccionado ningún elemento a eliminar", "t7-G6 ya tiene permisos"}, u.Mensajes)
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AplicarRefusesALogonNameTakenAndLeavesAnEmptiedDisplayName()
        Crear("r1", "displayName: Rosa", "description: antes")
        ' The existing account's description is saved so the Finally can put it back.
        Dim comercial = Usuario.Directorio("(sAMAccountName=mlopez)", "description")
        Using u As New Usuario()
            Try
                Dim p = Abrir("r1")
                p.DisplayNameTextBox.Text = ""
                p.LogonNameTextBox.Text = "mlopez"
                p.DescriptionTextBox.Text = "después"
                Usuario.Pulsar(p, "ApplyButton")
                ' The taken logon name is the only message.
                Assert.StartsWith("Error al intentar asignar el nombre de Login al usuario", Assert.Single(u.Mensajes))
                ' An emptied display name leaves the stored one unchanged.
                Assert.Equal({"Rosa"}, Dato("r1", "displayName"))
                ' The description is saved even though the logon name was refused.
                Assert.Equal({"después"}, Dato("r1", "description"))
                Assert.Equal(comercial, Usuario.Directorio("(sAMAccountName=mlopez)", "description"))
            Finally
                Cerrar()
                ' The DN is sent base64-encoded with "dn::", which LDIF allows for any value,
                ' including non-ASCII ones.
                Dim mlopez = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(Usuario.Directorio("(sAMAccountName=mlopez)", "distinguishedName")(0)))
                Ldif("dn:: " & mlopez & "|changetype: modify|replace: description|description: " & comercial(0))
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AceptarLeavesAnEmptiedDisplayNameAndCloses()
        Crear("r2", "givenName: Rosa", "displayName: Rosa")
        Using u As New Usuario()
            Try
                Dim p = Abrir("r2")
                p.DisplayNameTextBox.Text = ""
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Empty(u.Mensajes)
                ' Aceptar closes the window even though the display name was left as it was.
                Assert.False(p.Visible)
                Assert.Equal({"Rosa"}, Dato("r2", "displayName"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AccountRulesAndUnlockingAloneThroughAplicar()
        Bloquear(Crear("r3"))
        Using u As New Usuario()
            Try
                Dim p = Abrir("r3", "AccountToolStripButton")
                p.LockedCheckBox.Checked = False
                ' Unchecking the lock alone enables Aplicar.
                Assert.True(p.ApplyButton.Enabled)
                p.OptionsCheckedListBox.SetItemChecked(1, True)
                p.OptionsCheckedListBox.SelectedIndex = 1
                ' Selecting checked item 1 makes the program clear it and show the first message.
                Assert.False(p.OptionsCheckedListBox.GetItemChecked(1))
                p.AcExEofRadioButton.PerformClick()
                ' An expiry of today gives the second message.
                p.ExDateTimePicker.Value = Today
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Equal({"Si el usuario tiene que cambiar el password en el siguiente acceso, no puede establecer que ese mismo usuario no pueda cambiar el password.",
                              "La fecha en la que la cuenta puede expirar debe ser por lo menos mañana"}, u.Mensajes)
                ' The unlock is saved although the other settings were refused.
                Assert.Equal({"0"}, Dato("r3", "lockoutTime"))
                ' accountExpires stays at Long.MaxValue, which the directory treats as never
                ' expiring.
                Assert.Equal({"9223372036854775807"}, Dato("r3", "accountExpires"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ProfileRefusesAPathOutOfFormatAndWarnsOfAMissingHomeFolder()
        Crear("r4")
        Using u As New Usuario()
            Try
                Dim p = Abrir("r4", "ProfileToolStripButton")
                Dim antes = Log().Length
                p.HConnectRadioButton.Checked = True
                ' The path is set with no drive picked, and it is refused as out of format. The
                ' second attempt differs by picking H:, and then the path is saved.
                p.TextBox3.Text = "\\FS01\t7NoExiste"
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Equal({"La dirección de la Home no se ha asignado porque no tiene el formato adecuado"}, u.Mensajes)
                u.Mensajes.Clear()
                ' A share path given as the profile folder is refused as out of format.
                p.DirpefilTextBox.Text = "\\FS01\Perfiles"
                p.HConnectRadioButton.Checked = True
                p.HConnComboBox1.SelectedItem = "H:"
                p.TextBox3.Text = "\\FS01\t7NoExiste"
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Equal(2, u.Mensajes.Count)
                Assert.Equal("La dirección del perfil no se ha asignado porque no tiene el formato adecuado", u.Mensajes(0))
                ' A home folder that does not exist only gives a warning, and the path is still
                ' saved, as the asserts after it show.
                Assert.StartsWith("La dirección a la que se quiere asignar la dirección home no existe", u.Mensajes(1))
                Assert.Empty(Dato("r4", "profilePath"))
                Assert.Equal({"\\FS01\t7NoExiste"}, Dato("r4", "homeDirectory"))
                Assert.Contains("Cambio en la dirección del directorio home\\FS01\t7NoExiste", Log().Substring(antes))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub MemberOfKeepsThePrimaryGroupAndTakesAGroupOnce()
        Dim dn = Crear("r5")
        Grupo("t7-G5")
        Using u As New Usuario()
            Try
                Dim p = Abrir("r5", "MemberOfToolStripButton")
                ' Nothing is selected, so this gives the first message.
                p.RemoveMemberOfButton.PerformClick()
                ' Row 0 is Domain Users, the primary group, which gives the second message.
                p.GroupsListView.Items(0).Selected = True
                p.RemoveMemberOfButton.PerformClick()
                Elegir(u, p.AddMemberOfButton, "t7-G5")
                ' Adding the same group twice gives the third message.
                Elegir(u, p.AddMemberOfButton, "t7-G5")
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Equal({"No se ha seleccionado el grupo a eliminar", "No se puede eliminar el grupo primario", "El usuario ya pertenece a ese grupo"}, u.Mensajes)
                Assert.Equal({"Domain Users", "t7-G5"}, p.GroupsListView.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text))
                Assert.Equal({dn}, Usuario.Directorio("(cn=t7-G5)", "member"))
                Assert.Equal({"513"}, Dato("r5", "primaryGroupID"))
                ' Taken out and added again before saving: the user stays in the group.
                For Each i As ListViewItem In p.GroupsListView.Items
                    ' Selects the t7-G5 row only.
                    i.Selected = i.Text = "t7-G5"
                Next
                p.RemoveMemberOfButton.PerformClick()
                Elegir(u, p.AddMemberOfButton, "t7-G5")
                Usuario.Pulsar(p, "ApplyButton")
                ' No new message appears, and the user's membership in the group is left as it
                ' was.
                Assert.Equal({"No se ha seleccionado el grupo a eliminar", "No se puede eliminar el grupo primario", "El usuario ya pertenece a ese grupo"}, u.Mensajes)
                Assert.Equal({dn}, Usuario.Directorio("(cn=t7-G5)", "member"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub
End Class
