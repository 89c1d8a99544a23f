' G1-G5 and C1-C4: group and computer properties (PropiedadesGrupo, PropiedadesEquipo), opened with
' Propiedades from the tree that AdminTool opens (the default instance Arbol, which Añadir calls
' back), on groups and computers of the test's own OU.
Imports System.Linq
Imports System.Security.AccessControl
Imports System.Security.Principal

Public Class GroupComputerTests
    Private Const Ou As String = "OU=t8-OU,DC=ejemplo,DC=test"
    Private Const Raiz As String = "DC=ejemplo,DC=test"
    Private Const MLopez As String = "CN=María López,OU=Madrid,OU=Ventas,DC=ejemplo,DC=test"
    Private Const JGarcia As String = "CN=Juan García,OU=Ventas,DC=ejemplo,DC=test"
    ''' <summary>The member attribute, the object type of "manager can change the list".</summary>
    Private Const Miembros As String = "bf9679c0-0de6-11d0-a285-00aa003049e2"

    ''' <summary>Adds or deletes entries (LDIF), as an administrator would by hand.</summary>
    Private Shared Sub Ldif(ByVal texto As String)
        ' ldapmodify runs with -a so records without a changetype are added, and with -c so one
        ' failing record does not stop the rest. Output is read to the end before WaitForExit so
        ' the child process is not left blocked on a full pipe.
        Dim p = Process.Start(New ProcessStartInfo("ldapmodify", "-a -c -x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' Callers write LDIF on one line with "|" for each newline, so "||" is the blank line
        ' between records. The final newline closes the last record.
        p.StandardInput.Write(texto.Replace("|", vbLf) & vbLf)
        p.StandardInput.Close()
        p.StandardOutput.ReadToEnd()
        p.WaitForExit()
    End Sub

    ''' <summary>The OU and in it groups ("t8-x:groupType" and member lines) or computers ("t8-x$").</summary>
    Private Shared Sub Crear(ByVal ParamArray objetos As String())
        ' The OU record comes first because ldapmodify applies records in order, and every child
        ' needs its parent to exist.
        Dim t = "dn: " & Ou & "|objectClass: organizationalUnit"
        For Each o In objetos
            ' Each spec is "name[:groupType[:memberDN...]]", split on ':'. A member DN therefore
            ' must not contain a colon.
            Dim partes = o.Split(":"c)
            ' A trailing "$" marks a computer. For "t8-pc$", the entry is CN=t8-pc while
            ' sAMAccountName keeps "t8-pc$".
            If partes(0).EndsWith("$") Then
                Dim n = partes(0).TrimEnd("$"c)
                t &= "||dn: CN=" & n & "," & Ou & "|objectClass: computer|sAMAccountName: " & partes(0) & "|userAccountControl: 4096"
            Else
                ' For "t8-gu:-2147483640:CN=t8-pc,OU=..." this gives groupType -2147483640 and one
                ' member line. A member in the same OU must appear earlier in the spec list so it
                ' is already created.
                t &= "||dn: CN=" & partes(0) & "," & Ou & "|objectClass: group|sAMAccountName: " & partes(0) & "|groupType: " & partes(1) &
                     String.Concat(partes.Skip(2).Select(Function(m) "|member: " & m))
            End If
        Next
        ' All objects go in one ldapmodify call. If the OU is still there from a failed run, -c
        ' lets the other records still be tried.
        Ldif(t)
    End Sub

    ''' <summary>
    ''' Builds the same DN that Crear gives a group or computer, so expected values can be compared
    ''' with what the directory returns.
    ''' </summary>
    Private Shared Function Dn(ByVal nombre As String) As String
        Return "CN=" & nombre & "," & Ou
    End Function

    ''' <summary>Propiedades on the object's row of the tree, as the user does.</summary>
    Private Shared Function Abrir(Of T As Form)(ByVal nombre As String, Optional ByVal contenedor As String = Ou) As T
        ' The tree is the default instance, so Cerrar later closes this same form. Single() throws
        ' unless exactly one owned form of type T is open, so a test closes or cancels the
        ' previous window of that type before opening it again.
        Usuario.Iniciar()
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        a.Show()
        ' contenedor defaults to the test OU. Other containers, such as Domain Controllers, can be
        ' opened by passing their DN.
        ArbolTests.AbrirContenedor(a, contenedor)
        ArbolTests.Seleccionar(a, nombre)
        Usuario.Menu(a, "Properties")
        Return a.OwnedForms.OfType(Of T)().Single()
    End Function

    ''' <summary>Closes the windows and deletes the OU with what the test made in it.</summary>
    Private Shared Sub Cerrar()
        ' Owned property windows are closed before the tree that owns them.
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        For Each f In a.OwnedForms
            f.Close()
        Next
        a.Close()
        ' Every entry under the OU is deleted, longest DN first, so children such as
        ' "CN=t8-g1,OU=t8-OU,..." go before "OU=t8-OU,...". Objects renamed or added during the
        ' test are found by this search and removed as well.
        Ldif(String.Concat(Usuario.Directorio("(objectClass=*)", "distinguishedName", Ou).OrderByDescending(Function(d) d.Length).Select(Function(d) "dn: " & d & "|changetype: delete||")))
    End Sub

    ''' <summary>When Añadir opens, the user looks for the name and takes the first row. The events
    ''' run a moment first, so that the user sees a dialog closed before it opens again.</summary>
    Private Shared Sub Elegir(ByVal u As Usuario, ByVal nombre As String)
        ' Pumps the message loop for 150 ms before registering the handler, so a dialog that is
        ' still closing has gone first.
        Dim hasta = Now.AddMilliseconds(150)
        Do While Now < hasta
            Application.DoEvents()
        Loop
        ' Must be called before pressing the button that opens Añadir, because the handler is
        ' registered ahead of time.
        u.Cuando("Añadir", Sub(b)
                               Usuario.Control(b, "ToSearchTextBox").Text = nombre
                               Usuario.Pulsar(b, "SearchButton")
                               Dim lista = CType(Usuario.Control(b, "ResultsListView"), ListView)
                               ' If the search finds nothing, no row is selected but Accept is
                               ' still pressed. The test then sees whatever the program does with
                               ' an empty choice.
                               If lista.Items.Count > 0 Then lista.Items(0).Selected = True
                               Usuario.Pulsar(b, "AcceptButton")
                           End Sub)
    End Sub

    Private Shared Function Valores(ByVal nombre As String, ByVal atributo As String) As List(Of String)
        ' Sorted with ordinal comparison so the expected arrays can be written in a fixed order.
        ' For example, "CN=María López,..." sorts before "CN=t8-gg,..." because 'M' comes before
        ' 't'. The tests expect an empty list when the attribute is absent.
        Return Usuario.Directorio("(sAMAccountName=" & nombre & ")", atributo).OrderBy(Function(v) v, StringComparer.Ordinal).ToList()
    End Function

    ''' <summary>What the program has written to its log after the given length (Log(0): all of it).</summary>
    Private Shared Function Log(ByVal desde As Integer) As String
        ' The log folder sits next to the assembly that defines Arbol.
        Dim carpeta = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Arbol).Assembly.Location), "Log")
        ' Files are concatenated in name order. desde must not exceed the current total length, so
        ' a test records Log(0).Length before acting and reads only what was added since. With no
        ' folder the text is empty, and only desde = 0 works.
        Return If(IO.Directory.Exists(carpeta), String.Concat(IO.Directory.GetFiles(carpeta).OrderBy(Function(f) f).Select(AddressOf IO.File.ReadAllText)), "").Substring(desde)
    End Function

    Private Shared Function Binario(ByVal nombre As String, ByVal atributo As String) As Byte()
        ' -LLL strips comments and version lines, and ldif-wrap=no keeps each value on one line.
        ' The search starts at the domain root, so an account anywhere in the domain is found.
        Dim p = Process.Start(New ProcessStartInfo("ldapsearch", String.Format("-x -LLL -o ldif-wrap=no -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 -b {0} ""(sAMAccountName={1})"" {2}", Raiz, nombre, atributo)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Binary values are printed as "attribute:: base64". First() throws if the object or
        ' attribute is not returned.
        Dim linea = p.StandardOutput.ReadToEnd().Split(ChrW(10)).First(Function(l) l.StartsWith(atributo & ":: "))
        p.WaitForExit()
        ' Skips the attribute name plus the three characters ":: " before decoding.
        Return Convert.FromBase64String(linea.Substring(atributo.Length + 3))
    End Function

    ''' <summary>The object's own permission entries for the account: "type mask[ objecttype]".</summary>
    Private Shared Function Entradas(ByVal objeto As String, ByVal cuenta As String) As List(Of String)
        ' Both the descriptor and the SID are parsed from offset 0 of the raw attribute bytes.
        Dim sd As New RawSecurityDescriptor(Binario(objeto, "nTSecurityDescriptor"), 0)
        Dim sid As New SecurityIdentifier(Binario(cuenta, "objectSid"), 0)
        ' Only KnownAce entries are read, and inherited ones are dropped, so only entries written
        ' on this object count. A result reads like "AccessAllowedObject 20 bf9679c0-...". Hex
        ' gives the mask without leading zeros, and the object type GUID is in its lowercase
        ' dashed form.
        Return (From e In sd.DiscretionaryAcl.OfType(Of KnownAce)()
                Where e.SecurityIdentifier = sid AndAlso (e.AceFlags And AceFlags.Inherited) = 0
                Select e.AceType.ToString() & " " & Hex(e.AccessMask) & If(TypeOf e Is ObjectAce, " " & CType(e, ObjectAce).ObjectAceType.ToString(), "")).ToList()
    End Function

    ''' <summary>Clicks the list entry, as the user does (the form's Click handler).</summary>
    Private Shared Sub Clic(ByVal f As Form, ByVal lista As ListView, ByVal texto As String)
        For Each i As ListViewItem In lista.Items
            ' Leaves exactly the rows whose text matches selected, so the handler sees a single
            ' choice.
            i.Selected = i.Text = texto
        Next
        ' Setting Selected does not raise Click, so the private "<ListName>_Click" handler is
        ' invoked by reflection. If the form has no method of that name, GetMethod returns Nothing
        ' and Invoke throws.
        f.GetType().GetMethod(lista.Name & "_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {lista, EventArgs.Empty})
    End Sub

    ''' <summary>Clicks the Allow box of a permission row.</summary>
    Private Shared Sub Permitir(ByVal f As Form, ByVal lista As ListView, ByVal fila As Integer)
        ' The focused row marks which permission row is clicked.
        lista.Items(fila).Focused = True
        ' The x coordinate is the first column's width plus 10 pixels, which puts the click inside
        ' the second column. y is 0 and the click count is 1.
        f.GetType().GetMethod("PermisListView_MouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {lista, New MouseEventArgs(MouseButtons.Left, 1, lista.Columns(0).Width + 10, 0, 0)})
    End Sub

    <Fact>
    Public Sub GroupGeneralAceptarRenamesTheGroupSavesItsDescriptionAndKeepsItsMail()
        ' The first assertion below shows that -2147483646 appears as a global security group.
        Crear("t8-g1:-2147483646")
        ' A modify record adds two attributes, with "-" separating the operations.
        Ldif("dn: " & Dn("t8-g1") & "|changetype: modify|add: description|description: antes|-|add: mail|mail: t8-g1@ejemplo.test")
        ' The current log length is taken so that only what this test writes is checked.
        Dim antes = Log(0).Length
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-g1")
                Assert.Equal({"t8-g1", "antes", "t8-g1@ejemplo.test"}, {p.NameTextBox.Text, p.DescriptionTextBox.Text, p.emailTextBox.Text})
                Assert.True(p.DomGlobalRadioButton.Checked AndAlso p.SecurityRadioButton.Checked)
                p.NameTextBox.Text = "t8-g1b"
                p.DescriptionTextBox.Text = "despues"
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Empty(u.Mensajes)
                ' After a successful Accept the window is hidden.
                Assert.False(p.Visible)
                Assert.Equal({Dn("t8-g1b")}, Valores("t8-g1b", "distinguishedName"))
                Assert.Equal({"despues"}, Valores("t8-g1b", "description"))
                ' The mail value survives the rename.
                Assert.Equal({"t8-g1@ejemplo.test"}, Valores("t8-g1b", "mail"))
                Assert.Contains("nombre:t8-g1b", Log(antes))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GroupGeneralRefusesAnEmptyTakenOrMalformedNameAndRenamesOnce()
        ' t8-g3 supplies a name taken in the same OU. GG-Ventas is an existing group elsewhere,
        ' showing that the name check covers the whole domain.
        Crear("t8-g2:-2147483646", "t8-g3:2")
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-g2")
                ' Each invalid name gets one Apply press and one message, in the order asserted
                ' below. The last name is refused for its format.
                For Each nombre In {"", "t8-g3", "GG-Ventas", "t8;g2"}
                    p.NameTextBox.Text = nombre
                    Usuario.Pulsar(p, "ApplyButton")
                Next
                Assert.Equal({"El grupo debe tener algún nombre", "El nombre que se le quiere asignar al grupo ya existe en el dominio",
                              "El nombre que se le quiere asignar al grupo ya existe en el dominio", "El nombre no tiene el formato adecuado"}, u.Mensajes)
                ' None of the refused names reached the directory.
                Assert.Equal({Dn("t8-g2")}, Valores("t8-g2", "distinguishedName"))
                p.NameTextBox.Text = "t8-g2b"
                Usuario.Pulsar(p, "ApplyButton")
                Usuario.Pulsar(p, "AcceptButton")
                ' Still four messages: the valid rename applied once, and Accept after Apply adds
                ' no error.
                Assert.Equal(4, u.Mensajes.Count)
                Assert.False(p.Visible)
                Assert.Equal({Dn("t8-g2b")}, Valores("t8-g2b", "distinguishedName"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GroupMembersAplicarAddsUsersAndGroupsAndAceptarRemovesThem()
        ' t8-pc$ is listed first so its DN exists when t8-gu is created with it as a member.
        Crear("t8-pc$", "t8-gu:-2147483640:" & Dn("t8-pc"), "t8-gg:-2147483646", "t8-gl:-2147483644")
        Dim antes = Log(0).Length
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-gu")
                Usuario.Menu(p, "MembersToolStripButton")
                ' Members are listed by sAMAccountName, hence "t8-pc$".
                Assert.Equal({"t8-pc$"}, p.MembersListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                For Each nombre In {"mlopez", "t8-gg", "t8-gl"}
                    Elegir(u, nombre)
                    Usuario.Pulsar(p, "AddButton")
                Next
                ' t8-gl is refused. The message text is compared exactly as the program joins it,
                ' without spaces.
                Assert.Equal({"t8-glno puede ser miembro det8-gu"}, u.Mensajes)
                Usuario.Pulsar(p, "ApplyButton")
                ' The refused group is missing, and the order is the ordinal sort from Valores.
                Assert.Equal({MLopez, Dn("t8-gg"), Dn("t8-pc")}, Valores("t8-gu", "member"))
                ' The final assertion shows that the row at index 1 is mlopez, so Accept removes
                ' that member.
                p.MembersListView.Items(1).Selected = True
                Usuario.Pulsar(p, "RemoveButton")
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Equal({Dn("t8-gg"), Dn("t8-pc")}, Valores("t8-gu", "member"))
                ' The log receives a line for member changes.
                Assert.Contains("cambios en los miembros del grupo", Log(antes))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GroupMemberOfAplicarJoinsParentsAndAceptarLeavesOne()
        Crear("t8-gg:-2147483646", "t8-gl:-2147483644", "t8-gu:-2147483640")
        Dim antes = Log(0).Length
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-gg")
                Usuario.Menu(p, "MemberOfToolStripButton")
                For Each nombre In {"t8-gl", "t8-gu"}
                    Elegir(u, nombre)
                    Usuario.Pulsar(p, "AddMemberOfButton")
                Next
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Empty(u.Mensajes)
                ' Adding parents is stored on the parents' member attribute, and it shows here as
                ' the child's memberOf.
                Assert.Equal({Dn("t8-gl"), Dn("t8-gu")}, Valores("t8-gg", "memberOf"))
                ' Row 0 is t8-gl; removing it leaves only t8-gu.
                p.GroupsListView.Items(0).Selected = True
                Usuario.Pulsar(p, "RemoveMemberOfButton")
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Equal({Dn("t8-gu")}, Valores("t8-gg", "memberOf"))
                Assert.Contains("cambios en los grupos de los que es miembro el grupo", Log(antes))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GroupNestingRulesRefuseGroupsInAGlobalGroupAndAGlobalInAGlobal()
        Crear("t8-gg:-2147483646", "t8-gu:-2147483640")
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-gg")
                Usuario.Menu(p, "MembersToolStripButton")
                Elegir(u, "t8-gu")
                Usuario.Pulsar(p, "AddButton")
                Usuario.Menu(p, "MemberOfToolStripButton")
                ' GG-Ventas is an existing group outside the test OU.
                Elegir(u, "GG-Ventas")
                Usuario.Pulsar(p, "AddMemberOfButton")
                ' Choosing the group itself as its own parent must be refused.
                Elegir(u, "t8-gg")
                Usuario.Pulsar(p, "AddMemberOfButton")
                Assert.Equal({"t8-gu no puede ser miembro de t8-gg", "GG-Ventas no puede ser miembro de t8-gg", "El grupo no puede ser miembro de sí mismo"}, u.Mensajes)
                ' All three refused additions left both lists empty.
                Assert.Equal(0, p.MembersListView.Items.Count + p.GroupsListView.Items.Count)
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GroupManagedByAplicarSetsTheManagerAndHisRightAndQuitarTakesBoth()
        Crear("t8-gm:-2147483646")
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-gm")
                Usuario.Menu(p, "ManagedByToolStripButton")
                Elegir(u, "jgarcia")
                Usuario.Pulsar(p, "changeButton")
                ' The checkbox asks for the manager's right to change the member list.
                p.ChangelistCheckBox.Checked = True
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Equal({JGarcia}, Valores("t8-gm", "managedBy"))
                ' Exactly one own ACE for the manager: an object ACE on the member attribute with
                ' mask 20.
                Assert.Equal({"AccessAllowedObject 20 " & Miembros}, Entradas("t8-gm", "jgarcia"))
                ' Cancel closes the window, so Abrir can find a single PropiedadesGrupo again. The
                ' reopened form must read the checkbox state back from the ACE.
                Usuario.Pulsar(p, "CancelButton")
                p = Abrir(Of PropiedadesGrupo)("t8-gm")
                Assert.True(p.ChangelistCheckBox.Checked)
                p.DescriptionTextBox.Text = "solo la descripción"
                Usuario.Pulsar(p, "ApplyButton")
                ' Applying an unrelated change must not add a second ACE for the manager.
                Assert.Single(Entradas("t8-gm", "jgarcia"))
                Usuario.Menu(p, "ManagedByToolStripButton")
                ' Clear takes away both managedBy and the manager's right.
                Usuario.Pulsar(p, "ClearButton")
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Empty(u.Mensajes)
                Assert.Empty(Valores("t8-gm", "managedBy"))
                Assert.Empty(Entradas("t8-gm", "jgarcia"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub GroupSecurityAplicarGrantsAPrincipalAceptarChangesAndEliminarRemovesRights()
        Crear("t8-gs:-2147483646", "t8-gv:-2147483644")
        Dim antes = Log(0).Length
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesGrupo)("t8-gs")
                Usuario.Menu(p, "MemberOfToolStripButton")
                ' The group first joins t8-gv, so its Members Of list is not empty when the
                ' Security page opens.
                Elegir(u, "t8-gv")
                Usuario.Pulsar(p, "AddMemberOfButton")
                Usuario.Menu(p, "SecurityToolStripButton")
                Elegir(u, "asanchez")
                Usuario.Pulsar(p, "AddPButton")
                Elegir(u, "asanchez")
                ' Adding a principal that already holds rights is refused with one message.
                Usuario.Pulsar(p, "AddPButton")
                Assert.Equal({"asanchez ya tiene permisos"}, u.Mensajes)
                Usuario.Pulsar(p, "ApplyButton")
                ' These two entries are what the program writes for a newly added principal.
                Assert.Equal({"AccessAllowed 20014", "AccessAllowedObject 10 e45795b2-9455-11d1-aebd-0000f80367c1"}, Entradas("t8-gs", "asanchez"))
                ' The row indexes follow the program's permission list. The comments name the rows
                ' being clicked.
                Permitir(p, p.PermisListView, 6) ' Enviar como
                Permitir(p, p.PermisListView, 7) ' Enviar a
                Usuario.Pulsar(p, "ApplyButton")
                ' Clicking row 7 a second time turns it back off before Accept.
                Permitir(p, p.PermisListView, 7) ' Enviar a is taken back, Enviar como stays
                Permitir(p, p.PermisListView, 2)
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Contains("AccessAllowed 28", Entradas("t8-gs", "asanchez"))
                ' Only one object entry with mask 100 remains after the second click on row 7.
                Assert.Equal({"AccessAllowedObject 100 ab721a54-1e2f-11d0-9819-00aa0040529b"}, Entradas("t8-gs", "asanchez").Where(Function(e) e.StartsWith("AccessAllowedObject 100")))
                p = Abrir(Of PropiedadesGrupo)("t8-gs")
                Usuario.Menu(p, "SecurityToolStripButton")
                ' The first holder in the list is removed along with asanchez to check that both
                ' lose their own entries.
                Dim primero = p.UsersGroupsListView.Items(0).Text
                For Each nombre In {primero, "asanchez"}
                    Clic(p, p.UsersGroupsListView, nombre)
                    Usuario.Pulsar(p, "RemovePButton")
                Next
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Empty(Entradas("t8-gs", "asanchez"))
                Assert.Empty(Entradas("t8-gs", primero))
                Elegir(u, "asanchez") ' given again; then another holder is removed and he keeps his rights
                Usuario.Pulsar(p, "AddPButton")
                Usuario.Pulsar(p, "ApplyButton")
                ' Removing any holder other than asanchez must leave asanchez's entries in place.
                Clic(p, p.UsersGroupsListView, p.UsersGroupsListView.Items.Cast(Of ListViewItem)().First(Function(i) i.Text <> "asanchez").Text)
                Usuario.Pulsar(p, "RemovePButton")
                Usuario.Pulsar(p, "ApplyButton")
                Assert.NotEmpty(Entradas("t8-gs", "asanchez"))
                Assert.Contains("Quitar todos los permisos respecto al grupo a:", Log(antes))
                ' samba-tool adds an inheritable ACE for Guests on the OU, so the group gets an
                ' inherited entry. The window is closed and reopened so the change is read.
                Process.Start("samba-tool", "dsacl set -H ldap://127.0.0.1 -U Administrator%Admin.Pass1 -W EJEMPLO --realm=EJEMPLO.TEST --objectdn=""" & Ou & """ --sddl=(A;CINP;GA;;;BG)").WaitForExit()
                p.Close()
                p = Abrir(Of PropiedadesGrupo)("t8-gs")
                Usuario.Menu(p, "SecurityToolStripButton")
                Clic(p, p.UsersGroupsListView, "Guests")
                ' A right that comes only from inheritance is shown in dark gray in the Allow
                ' column.
                Assert.Equal(Drawing.Color.DarkGray, p.PermisListView.Items(0).SubItems(1).ForeColor)
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ComputerGeneralAplicarRenamesAceptarSavesTheDescriptionAndADcShowsItsRole()
        Crear("t8-pc$")
        Dim antes = Log(0).Length
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesEquipo)("t8-pc")
                ' An ordinary computer is shown with this role text.
                Assert.Equal("Estación de trabajo o servidor", p.RoleTextBox.Text)
                p.NameTextBox.Text = "t8-pcb"
                Usuario.Pulsar(p, "ApplyButton")
                ' Renaming also changes the login name, so the computer is looked up as "t8-pcb$".
                Assert.Equal({Dn("t8-pcb")}, Valores("t8-pcb$", "distinguishedName"))
                p.DescriptionTextBox.Text = "equipo de pruebas"
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Empty(u.Mensajes)
                Assert.Equal({"equipo de pruebas"}, Valores("t8-pcb$", "description"))
                Assert.Contains("nombre:t8-pcb", Log(antes))
                ' DC1 lies in the Domain Controllers OU, so that container is opened instead of
                ' the test OU.
                Dim dc = Abrir(Of PropiedadesEquipo)("DC1", "OU=Domain Controllers," & Raiz)
                Assert.Equal({"DC1", "Controlador de dominio"}, {dc.NameTextBox.Text, dc.RoleTextBox.Text})
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ComputerGeneralRefusesAnEmptyTakenOrMalformedName()
        ' The taken names below belong to an existing computer, a group and a user, and all three
        ' give the same message.
        Crear("t8-pc$", "t8-gx:2")
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesEquipo)("t8-pc")
                For Each nombre In {"", "PC01", "t8-gx", "mlopez", "t8 pc"}
                    p.NameTextBox.Text = nombre
                    Usuario.Pulsar(p, "ApplyButton")
                Next
                Const Tomado = "Error al asignar el nombre al equipo, El nombre ya existe en el dominio"
                Assert.Equal({"El equipo debe tener algún nombre", Tomado, Tomado, Tomado, "El nombre no tiene el formato adecuado"}, u.Mensajes)
                ' The failed renames left the computer where it was.
                Assert.Equal({Dn("t8-pc")}, Valores("t8-pc$", "distinguishedName"))
                ' The existing computer PC01 was not touched by the attempt to take its name.
                Assert.Equal({"CN=PC01,OU=Equipos," & Raiz}, Valores("PC01$", "distinguishedName"))
                ' A user in the OU takes the login name t8-pcd$ while CN=t8-pcd stays free. The
                ' rename then fails only on the login name, and Cerrar deletes this user with the
                ' rest of the OU.
                Ldif("dn: CN=t8-u," & Ou & "|objectClass: user|sAMAccountName: t8-pcd$")
                p.NameTextBox.Text = "t8-pcd"
                p.DescriptionTextBox.Text = "sin login nuevo"
                Usuario.Pulsar(p, "ApplyButton")
                Assert.StartsWith("Error al asignar el nombre de Login al equipo", u.Mensajes.Last())
                ' The description is still written under the unchanged login t8-pc$, even though
                ' the rename failed.
                Assert.Equal({"sin login nuevo"}, Valores("t8-pc$", "description"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ComputerMemberOfAplicarJoinsGroupsAceptarLeavesOneAndKeepsThePrimary()
        Crear("t8-pc$", "t8-ga:-2147483646", "t8-gb:-2147483646")
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesEquipo)("t8-pc")
                Usuario.Menu(p, "MemberOfToolStripButton")
                For Each nombre In {"t8-ga", "t8-gb"}
                    Elegir(u, nombre)
                    Usuario.Pulsar(p, "AddMemberOfButton")
                Next
                Usuario.Pulsar(p, "ApplyButton")
                ' Both groups are stored after Apply.
                Assert.Equal({Dn("t8-ga"), Dn("t8-gb")}, Valores("t8-pc$", "memberOf"))
                ' t8-gb is added again to get the duplicate message.
                Elegir(u, "t8-gb")
                Usuario.Pulsar(p, "AddMemberOfButton")
                ' Removing the primary group is refused, while t8-ga is removed.
                For Each nombre In {"Domain Computers", "t8-ga"}
                    For Each i As ListViewItem In p.GroupsListView.Items
                        i.Selected = i.Text = nombre
                    Next
                    Usuario.Pulsar(p, "RemoveMemberOfButton")
                Next
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Equal({"El usuario ya pertenece a ese grupo", "No se puede eliminar el grupo primario"}, u.Mensajes)
                Assert.Equal({Dn("t8-gb")}, Valores("t8-pc$", "memberOf"))
                ' primaryGroupID keeps the value it had before the removals.
                Assert.Equal({"515"}, Valores("t8-pc$", "primaryGroupID"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ComputerManagedByAplicarSetsTheManagerAndAceptarClearsIt()
        Crear("t8-pc$")
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesEquipo)("t8-pc")
                Usuario.Menu(p, "ManagedByToolStripButton")
                Elegir(u, "jgarcia")
                ' On the computer form, no checkbox is set here, and only managedBy is checked.
                Usuario.Pulsar(p, "changeButton")
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Equal({JGarcia}, Valores("t8-pc$", "managedBy"))
                ' Clear followed by Accept removes managedBy.
                Usuario.Pulsar(p, "ClearButton")
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Empty(u.Mensajes)
                Assert.Empty(Valores("t8-pc$", "managedBy"))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ComputerSecurityAplicarGrantsAPrincipalAceptarChangesAndEliminarRemovesRights()
        Crear("t8-pc$", "t8-gv:-2147483646")
        Dim antes = Log(0).Length
        Using u As New Usuario()
            Try
                Dim p = Abrir(Of PropiedadesEquipo)("t8-pc")
                Usuario.Menu(p, "MemberOfToolStripButton")
                Elegir(u, "t8-gv")
                Usuario.Pulsar(p, "AddMemberOfButton")
                ' On the computer form this button is named SecurityStripButton, unlike the group
                ' form.
                Usuario.Menu(p, "SecurityStripButton")
                Elegir(u, "mlopez")
                Usuario.Pulsar(p, "AddPButton")
                Usuario.Pulsar(p, "ApplyButton")
                ' Adding a principal to a computer writes five own entries, one of them the same
                ' allowed mask as for a group.
                Assert.Equal(5, Entradas("t8-pc$", "mlopez").Count)
                Assert.Contains("AccessAllowed 20014", Entradas("t8-pc$", "mlopez"))
                ' Row 2 on the computer's list gives the same mask change, 28, as on the group.
                Permitir(p, p.PermisListView, 2)
                Usuario.Pulsar(p, "AcceptButton")
                Assert.Contains("AccessAllowed 28", Entradas("t8-pc$", "mlopez"))
                ' Accept closed the previous window, so Abrir finds a single PropiedadesEquipo.
                p = Abrir(Of PropiedadesEquipo)("t8-pc")
                Usuario.Menu(p, "SecurityStripButton")
                Dim primero = p.UsersGroupsListView.Items(0).Text
                For Each nombre In {primero, "mlopez"}
                    Clic(p, p.UsersGroupsListView, nombre)
                    Usuario.Pulsar(p, "RemovePButton")
                Next
                Usuario.Pulsar(p, "ApplyButton")
                Assert.Empty(u.Mensajes)
                Assert.Empty(Entradas("t8-pc$", "mlopez"))
                ' The computer form logs removals with its own message, different from the
                ' group's.
                Assert.Contains("Quitar todos los permisos a:", Log(antes))
            Finally
                Cerrar()
            End Try
        End Using
    End Sub
End Class
