' N1-N3: the creation wizards, opened from the toolbar of the tree that AdminTool opens (the
' default instance Arbol, which the wizards and Añadir call back).
Imports System.Linq

''' <summary>
''' Tests the three creation wizards end to end: each test clears its entries in the directory,
''' drives the wizard's pages by clicking Next, lets Usuario answer any message box, then checks the
''' result with ldapsearch and deletes what was made in Finally.
''' </summary>
Public Class WizardTests
    Private Const Ventas As String = "OU=Ventas,DC=ejemplo,DC=test"
    Private Const Madrid As String = "OU=Madrid," & Ventas

    ''' <summary>The tree as AdminTool shows it, in the container given; the toolbar button pressed.</summary>
    Private Shared Function Abrir(Of T As Form)(ByVal boton As String, ByVal ParamArray ruta As String()) As T
        ' Loads the settings only on first use, so calling it again here or in a test costs
        ' nothing.
        Usuario.Iniciar()
        ' The default instance is used because the wizards and Añadir refer back to this same
        ' Arbol.
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        a.Show()
        ' The containers are given outermost first, e.g. Ventas then Madrid, so the wizard creates
        ' entries in the innermost one.
        ArbolTests.AbrirContenedor(a, ruta)
        Usuario.Menu(a, boton)
        ' Single throws unless exactly one owned form of type T is open, which is why Cerrar
        ' closes every owned form after each test.
        Return a.OwnedForms.OfType(Of T)().Single()
    End Function

    ''' <summary>
    ''' Closes the owned wizards first and then the tree, so the next access to the default Arbol
    ''' gets a fresh form and the next Abrir finds only its own wizard.
    ''' </summary>
    Private Shared Sub Cerrar()
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        For Each f In a.OwnedForms
            f.Close()
        Next
        a.Close()
    End Sub

    ''' <summary>Deletes the entries that match, as an administrator would by hand.</summary>
    Private Shared Sub Borrar(ByVal filtro As String)
        ' Every matching entry is deleted, both before a test and in its Finally, so leftovers
        ' from an earlier failed run can't make a test's name look already taken.
        For Each dn In Usuario.Directorio(filtro, "distinguishedName")
            Process.Start(New ProcessStartInfo("ldapdelete", String.Format("-x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 ""{0}""", dn)) With {.UseShellExecute = False}).WaitForExit()
        Next
    End Sub

    ''' <summary>A binary attribute of the one entry that matches.</summary>
    Private Shared Function Binario(ByVal filtro As String, ByVal atributo As String) As Byte()
        ' Unlike Usuario.Directorio this keeps only the base64 form, which ldapsearch prints as
        ' "attribute:: value" for binary values.
        Dim p = Process.Start(New ProcessStartInfo("ldapsearch", String.Format("-x -LLL -o ldif-wrap=no -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 -b DC=ejemplo,DC=test ""{0}"" {1}", filtro, atributo)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The whole output is read before waiting for exit, so a full pipe can't stall the child;
        ' First throws if no base64 line for the attribute is printed.
        Dim linea = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.None).First(Function(l) l.StartsWith(atributo & ":: ", StringComparison.OrdinalIgnoreCase))
        p.WaitForExit()
        Return Convert.FromBase64String(linea.Substring(atributo.Length + 3))
    End Function

    ''' <summary>Whether the descriptor holds an entry of that type whose mask or object type is
    ''' followed by the bytes given (the trustee's SID or the right's GUID).</summary>
    Private Shared Function TieneEntrada(ByVal sd As Byte(), ByVal tipo As Byte, ByVal atras As Integer, ByVal bytes As Byte()) As Boolean
        ' i starts at atras so that i - atras is never below zero, and stops where the compared
        ' bytes still fit in the array; an empty or short descriptor returns False.
        For i = atras To sd.Length - bytes.Length
            ' Worked example: with atras 12 and tipo 6, a match needs the byte 12 places before
            ' the GUID to equal 6; with atras 4 and tipo 0, the byte just before the 4-byte mask
            ' must be 0.
            If sd(i - atras) = tipo AndAlso sd.Skip(i).Take(bytes.Length).SequenceEqual(bytes) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Today's log file, as GenericClass.Log names it beside the program.</summary>
    Private Shared Function Log() As String
        ' The date parts are not zero-padded, so month 3 and day 5 append "35" after the year,
        ' matching the name the program writes.
        Return IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Arbol).Assembly.Location), "Log", "AdmintoolLog(" & Now.Year & Now.Month & Now.Day & ").txt")
    End Function

    <Fact>
    Public Sub NuevoUsuarioCreatesTheAccountWithItsMailboxInANestedOU()
        Borrar("(sAMAccountName=t6-u1)")
        Using u As New Usuario()
            Try
                ' Only the log text written during this test is checked later, from this length
                ' on; a missing file counts as length 0.
                Dim antes = If(IO.File.Exists(Log()), IO.File.ReadAllText(Log()).Length, 0)
                Dim w = Abrir(Of NuevoUsuario)("NewUserStripButton", Ventas, Madrid)
                w.FirstNameTextBox.Text = "t6-Ana"
                w.LastNameTextBox.Text = "Uno"
                w.LogonNameTextBox.Text = "t6-u1"
                ' Each Next moves one page on; the fourth Next, on the last page, is expected to
                ' create the account and hide the wizard.
                w.NextButton.PerformClick()
                w.PasswordTextBox.Text = "Clave.T6u1"
                w.ConfirmPasswordTextBox.Text = "Clave.T6u1"
                w.CannotPassCheckBox.Checked = True
                w.NeverExpiresPassCheckBox.Checked = True
                w.NextButton.PerformClick()
                w.MailBoxCheckBox.Checked = True
                w.AliasTextBox.Text = "t6-anita"
                w.ServerComboBox.SelectedItem = "EXCH02"
                w.MailboxStoreComboBox.SelectedIndex = 0
                w.NextButton.PerformClick()
                w.NextButton.PerformClick()
                Assert.Empty(u.Mensajes)
                Assert.False(w.Visible)

                Const f = "(sAMAccountName=t6-u1)"
                Assert.Equal({"CN=t6-Ana Uno," & Madrid}, Usuario.Directorio(f, "distinguishedName"))
                Assert.Equal({"Uno"}, Usuario.Directorio(f, "sn"))
                Assert.Equal({"t6-Ana Uno"}, Usuario.Directorio(f, "displayName"))
                ' Masking with &H10202 keeps three bits: &H10000 and &H200 must be set and 2 must
                ' be clear, whatever other bits the directory adds.
                Assert.Equal(&H10200, CInt(Usuario.Directorio(f, "userAccountControl")(0)) And &H10202)
                Assert.True(Usuario.Entra("t6-u1", "Clave.T6u1"))
                Dim cambiarClave = New Guid("ab721a53-1e2f-11d0-9819-00aa0040529b").ToByteArray()
                ' The right's GUID is taken from ToByteArray, so its first three groups are in
                ' little-endian order as they appear in the binary descriptor.
                Assert.True(TieneEntrada(Binario(f, "nTSecurityDescriptor"), 6, 12, cambiarClave))
                Assert.StartsWith("CN=Almacen de buzones (EXCH02),", Usuario.Directorio(f, "homeMDB")(0))
                Assert.Equal({"t6-anita"}, Usuario.Directorio(f, "mailNickname"))
                Dim escrito = IO.File.ReadAllText(Log()).Substring(antes)
                Assert.Contains("nombre de login:t6-u1", escrito)
                Assert.Contains("Home del buzón:CN=Almacen de buzones (EXCH02)", escrito)
                ' The new user must show up in the tree's list under HiddenName, so the wizard
                ' must have refreshed Arbol after creating it.
                Assert.Contains("t6-Ana Uno", WindowsApplication1.My.MyProject.Forms.Arbol.DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells("HiddenName").Value)))
            Finally
                Cerrar()
                Borrar("(sAMAccountName=t6-u1)")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NuevoUsuarioWithOnlyALastNameMustChangeItsPasswordAndIsDisabled()
        Borrar("(sAMAccountName=t6-u2)")
        Using u As New Usuario()
            Try
                Dim w = Abrir(Of NuevoUsuario)("NewUserStripButton", Ventas)
                w.LastNameTextBox.Text = "t6-Dos"
                w.LogonNameTextBox.Text = "t6-u2"
                w.NextButton.PerformClick()
                w.PasswordTextBox.Text = "Clave.T6u2"
                w.ConfirmPasswordTextBox.Text = "Clave.T6u2"
                w.PassChangeCheckBox.Checked = True
                w.DisabledAccountCheckBox.Checked = True
                w.NextButton.PerformClick()
                w.NextButton.PerformClick()
                w.NextButton.PerformClick()
                Assert.Empty(u.Mensajes)

                Const f = "(sAMAccountName=t6-u2)"
                Assert.Equal({"CN=t6-Dos," & Ventas}, Usuario.Directorio(f, "distinguishedName"))
                Assert.Empty(Usuario.Directorio(f, "givenName"))
                ' A pwdLastSet of 0 is what the directory stores when the user must change the
                ' password at next logon.
                Assert.Equal({"0"}, Usuario.Directorio(f, "pwdLastSet"))
                ' Only bit 2 is checked, so other flags in userAccountControl don't affect the
                ' result.
                Assert.Equal(2, CInt(Usuario.Directorio(f, "userAccountControl")(0)) And 2)
            Finally
                Cerrar()
                Borrar("(sAMAccountName=t6-u2)")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NuevoUsuarioRefusesTheRootATakenNameDifferentPasswordsAndAWeakOne()
        Borrar("(sAMAccountName=t6-u3)")
        Using u As New Usuario()
            Try
                Usuario.Iniciar()
                Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
                a.Show()
                ' No container has been opened yet, so the wizard is refused at the root with a
                ' message box and no form is opened.
                Usuario.Menu(a, "NewUserStripButton")
                Assert.Empty(a.OwnedForms)
                Dim w = Abrir(Of NuevoUsuario)("NewUserStripButton", Ventas)
                w.FirstNameTextBox.Text = "t6-Tres"
                w.LogonNameTextBox.Text = "jgarcia"
                ' "jgarcia" already exists in the directory, so Next is refused and the first page
                ' stays visible.
                w.NextButton.PerformClick()
                Assert.True(w.LogonNameTextBox.Visible)
                w.LogonNameTextBox.Text = "t6-u3"
                w.NextButton.PerformClick()
                w.PasswordTextBox.Text = "Clave.T6u3"
                w.ConfirmPasswordTextBox.Text = "Clave.T6u4"
                ' Mismatched passwords are refused and the password box is cleared.
                w.NextButton.PerformClick()
                Assert.Equal("", w.PasswordTextBox.Text)
                w.PasswordTextBox.Text = "abc"
                w.ConfirmPasswordTextBox.Text = "abc"
                w.NextButton.PerformClick()
                w.NextButton.PerformClick()
                ' The weak password is only refused at the final Next, after which the wizard is
                ' expected back on its first page.
                w.NextButton.PerformClick()
                ' The messages must appear in exactly this order, one for each refusal above, each
                ' closed with the default Yes or the OK fallback.
                Assert.Equal({"No se puede crear en la raíz",
                              "El nombre de usuario ya existe en el dominio." & vbCrLf & "Elija otro e intentelo de nuevo.",
                              "Las contraseñas no coinciden o no tienen nigún valor asignado.",
                              "El usuario no cumple con los requisitos de seguridad para las contraseñas"}, u.Mensajes)
                Assert.True(w.LogonNameTextBox.Visible)
                Assert.Empty(Usuario.Directorio("(sAMAccountName=t6-u3)", "distinguishedName"))
            Finally
                Cerrar()
                Borrar("(sAMAccountName=t6-u3)")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NuevoGrupoCreatesEachScopeAndTypeItOffersWithOptionalMail()
        Dim grupos = {"t6-GLS", "t6-GGS", "t6-GLD", "t6-GGD", "t6-GUD"}
        ' Paired by index with grupos: the first two stay security groups and carry &H80000000 on
        ' top of 4 and 2, while from index 2 on the distribution button is chosen and the plain
        ' values are expected.
        Dim tipos = {&H80000004, &H80000002, 4, 2, 8}
        For Each g In grupos : Borrar("(sAMAccountName=" & g & ")") : Next
        Using u As New Usuario()
            Try
                For i = 0 To grupos.Length - 1
                    Dim w = Abrir(Of NuevoGrupo)("NewGroupToolStripButton", Ventas, Madrid)
                    w.GroupNameTextBox.Text = grupos(i)
                    If i >= 2 Then w.DistributionRadioButton.Checked = True
                    ' For i = 4 both local and global come out False and only universal is chosen;
                    ' i = 2 is local and i = 3 global, as distribution groups.
                    w.DomLocalRadioButton.Checked = (i Mod 2 = 0 And i < 4)
                    w.DomGlobalRadioButton.Checked = (i Mod 2 = 1)
                    w.DomUniversalRadioButton.Checked = (i = 4)
                    If i = 0 Then ' Universal is offered to distribution groups only, and goes when security is chosen again
                        w.DistributionRadioButton.Checked = True
                        w.DomUniversalRadioButton.Checked = True
                        w.SecurityRadioButton.Checked = True
                    End If
                    w.NextButton.PerformClick()
                    ' Only the global security group gets mail, so it alone should have an alias
                    ' and a legacyExchangeDN.
                    If i = 1 Then
                        w.MailCheckBox.Checked = True
                        w.AliasTextBox.Text = "t6-ggs"
                        w.AdminGroupComboBox.SelectedItem = "Primer grupo administrativo"
                    End If
                    w.NextButton.PerformClick()
                    w.NextButton.PerformClick()
                    Assert.False(w.Visible)
                    Assert.Equal({"CN=" & grupos(i) & "," & Madrid}, Usuario.Directorio("(sAMAccountName=" & grupos(i) & ")", "distinguishedName"))
                    Assert.Equal({CStr(tipos(i))}, Usuario.Directorio("(sAMAccountName=" & grupos(i) & ")", "groupType"))
                Next
                Assert.Empty(u.Mensajes)
                ' The legacyExchangeDN is expected to be built from the chosen administrative
                ' group and the alias.
                Assert.Equal({"/o=Ejemplo/ou=Primer grupo administrativo/cn=Recipients/cn=t6-ggs"}, Usuario.Directorio("(sAMAccountName=t6-GGS)", "legacyExchangeDN"))
                Assert.Equal({"t6-ggs"}, Usuario.Directorio("(sAMAccountName=t6-GGS)", "mailNickname"))
                Assert.Empty(Usuario.Directorio("(sAMAccountName=t6-GLS)", "mailNickname"))
            Finally
                Cerrar()
                For Each g In grupos : Borrar("(sAMAccountName=" & g & ")") : Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NuevoGrupoRefusesATakenNameABadOneAndNoName()
        Using u As New Usuario()
            Try
                Dim w = Abrir(Of NuevoGrupo)("NewGroupToolStripButton", Ventas)
                w.GroupNameTextBox.Text = "GG-Ventas"
                w.NextButton.PerformClick()
                w.GroupNameTextBox.Text = "t6;G"
                w.NextButton.PerformClick()
                ' Clearing the name is expected to raise its message without pressing Next, and to
                ' leave Next disabled.
                w.GroupNameTextBox.Text = ""
                Assert.Equal({"El nombre de grupo ya existe en el dominio." & vbNewLine & "Elija otro e intentelo de nuevo.",
                              "El formato del nombre no es el adecuado, no se puede añadir \/[]:;|=,+*?<> o """,
                              "No se puede crear un grupo sin nombre"}, u.Mensajes)
                Assert.True(w.GroupNameTextBox.Visible)
                Assert.False(w.NextButton.Enabled)
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NuevoEquipoCreatesTheComputerWithItsAdministratorAndGuid()
        ' The account name of a computer ends in $, so that is how it is looked up and deleted.
        Borrar("(sAMAccountName=t6-PC1$)")
        Using u As New Usuario()
            Try
                Dim w = Abrir(Of NuevoEquipo)("NewCompToolStripButton", Ventas, Madrid)
                w.NameTextBox.Text = "t6-PC1"
                ' The action is registered before the button is pressed, so the timer finds Añadir
                ' while ChangeButton's click waits on it, and it runs on the dialog's own message
                ' loop.
                u.Cuando("Añadir", Sub(b)
                                       Usuario.Control(b, "ToSearchTextBox").Text = "mlopez"
                                       Usuario.Pulsar(b, "SearchButton")
                                       CType(Usuario.Control(b, "ResultsListView"), ListView).Items(0).Selected = True
                                       Usuario.Pulsar(b, "AcceptButton")
                                   End Sub)
                w.ChangeButton.PerformClick()
                ' The chosen manager is shown as a canonical path built from the domain, the
                ' containers and the display name.
                Assert.Equal("ejemplo.test/Ventas/Madrid/María López", w.UserMTextBox.Text)
                w.NextButton.PerformClick()
                w.ManagedByCheckBox.Checked = True
                ' The 32 hex digits are compared below with Guid.ToByteArray, which puts the first
                ' three groups in little-endian order.
                w.GuidTextBox.Text = "00112233445566778899aabbccddeeff"
                w.NextButton.PerformClick()
                w.NextButton.PerformClick()
                Assert.Empty(u.Mensajes)
                Assert.False(w.Visible)

                Const f = "(sAMAccountName=t6-PC1$)"
                Assert.Equal({"CN=t6-PC1," & Madrid}, Usuario.Directorio(f, "distinguishedName"))
                Assert.Equal(0, CInt(Usuario.Directorio(f, "userAccountControl")(0)) And 2)
                Assert.Equal(New Guid("00112233-4455-6677-8899-aabbccddeeff").ToByteArray(), Binario(f, "netbootGUID"))
                Dim sid = Binario("(sAMAccountName=mlopez)", "objectSid")
                ' GetBytes gives the mask in little-endian order, and TieneEntrada looks for it
                ' immediately followed by the manager's SID.
                Dim control = BitConverter.GetBytes(&HF01FF).Concat(sid).ToArray()
                Assert.True(TieneEntrada(Binario(f, "nTSecurityDescriptor"), 0, 4, control))
            Finally
                Cerrar()
                Borrar("(sAMAccountName=t6-PC1$)")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NuevoEquipoRefusesATakenNameAndABadOne()
        Using u As New Usuario()
            Try
                Dim w = Abrir(Of NuevoEquipo)("NewCompToolStripButton", Ventas)
                w.NameTextBox.Text = "PC01"
                w.NextButton.PerformClick()
                ' The underscore breaks the rule of letters, digits and hyphen only, which gives
                ' the second message.
                w.NameTextBox.Text = "t6_PC"
                w.NextButton.PerformClick()
                Assert.Equal({"El nombre de equipo ya existe en el dominio." & vbNewLine & "Elija otro e intentelo de nuevo.",
                              "El nombre de equipo no tiene el formato adecuado, solo se pueden utilizar letras, números o el símbolo -" & vbNewLine & "Elija otro e intentelo de nuevo."}, u.Mensajes)
                Assert.True(w.NameTextBox.Visible)
            Finally
                Cerrar()
            End Try
        End Using
    End Sub
End Class
