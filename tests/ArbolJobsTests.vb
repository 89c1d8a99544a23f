' T2-T7, T9, T10 and T1's refresh: the jobs of the directory tree (Arbol, the default instance that
' AdminTool opens and its dialogs call back), each from the menu that a right-click on the row shows,
' on objects of their own (t5-) in an OU made for the test and deleted after it.
Imports System.Linq
Imports System.Reflection

''' <summary>
''' Each test builds its own OU, OU=t5-&lt;name&gt;,DC=ejemplo,DC=test, with ldapadd and drives the
''' shared Arbol instance through its context menu and dialogs. It reads the results back from the
''' directory and from the day's log, and in Finally it closes the forms and deletes the OU with
''' everything under it. The OpenLDAP client tools and samba-tool run as child processes against the
''' directory on localhost as Administrator, so they must be on the PATH.
''' </summary>
Public Class ArbolJobsTests
    ''' <summary>
    ''' Bind options shared by ldapadd and ldapdelete: -x for a simple bind, -H for the server, -D
    ''' for the bind name and -w for its password. The trailing space lets callers append more
    ''' options directly.
    ''' </summary>
    Private Const Admin As String = "-x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 "

    ''' <summary>An entry for Preparar: its class, its name (cn and sAMAccountName, a computer's with
    ''' "$"; "OU=..." for an OU) and more "attribute: value" lines.</summary>
    Private Shared Function Entrada(ByVal clase As String, ByVal nombre As String, ByVal ParamArray mas As String()) As String
        ' An OU entry takes nombre as its whole relative name ("OU=t5-mv2") and gets no
        ' sAMAccountName or extra lines. Every entry ends in a blank line, which separates LDIF
        ' records, and keeps the {0} placeholder for Preparar to fill.
        If clase = "organizationalUnit" Then Return "dn: " & nombre & ",{0}" & vbLf & "objectClass: " & clase & vbLf & vbLf
        ' For example, Entrada("computer", "t5-bupc") gives dn: CN=t5-bupc,{0}, then objectClass:
        ' computer, then sAMAccountName: t5-bupc$, each on its own line, followed by the mas lines
        ' in the order given.
        Return String.Join(vbLf, {"dn: CN=" & nombre & ",{0}", "objectClass: " & clase, "sAMAccountName: " & nombre & If(clase = "computer", "$", "")}.Concat(mas)) & vbLf & vbLf
    End Function

    ''' <summary>The entries inside the sub-OU given.</summary>
    Private Shared Function Dentro(ByVal subOU As String, ByVal ParamArray entradas As String()) As String
        ' Every ",{0}" gains the sub-OU, member values included. For example, dn: CN=t5-cpu,{0}
        ' becomes dn: CN=t5-cpu,OU=t5-cp2,{0}, which Preparar turns into
        ' CN=t5-cpu,OU=t5-cp2,OU=t5-cp,DC=ejemplo,DC=test. The sub-OU's own entry must come before
        ' these in Preparar's list, since ldapadd adds records in order.
        Return String.Concat(entradas).Replace(",{0}", "," & subOU & ",{0}")
    End Function

    ''' <summary>OU=t5-nombre under the domain, with the entries given ({0} is the OU's DN).</summary>
    Private Shared Function Preparar(ByVal nombre As String, ByVal ParamArray entradas As String()) As String
        Dim ou = "OU=t5-" & nombre & ",DC=ejemplo,DC=test"
        ' Deletes any OU left by an earlier run of the same test, so ldapadd starts from an empty
        ' OU.
        Borrar(ou)
        ' The whole LDIF, the OU first and then the entries, is formatted once with the OU's DN,
        ' so an entry may hold no brace besides {0}. The -c option makes ldapadd go on past a
        ' failing record. Such a failure shows only later, in the test's assertions, because
        ' Herramienta reads no exit code.
        Herramienta("ldapadd", Admin & "-c", String.Format("dn: {0}" & vbLf & "objectClass: organizationalUnit" & vbLf & vbLf & String.Concat(entradas), ou))
        Return ou
    End Function

    Private Shared Sub Borrar(ByVal dn As String)
        ' The -r option deletes the entry and everything below it. ldapdelete's complaint about an
        ' entry that does not exist is read and dropped by Herramienta.
        Herramienta("ldapdelete", Admin & "-r """ & dn & """", "")
    End Sub

    Private Shared Function Herramienta(ByVal programa As String, ByVal argumentos As String, ByVal entrada As String) As String
        Dim p = Process.Start(New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        p.StandardInput.Write(entrada)
        ' Closing standard input ends the input the tool reads, such as ldapadd's LDIF; a tool
        ' waiting for more input would never exit.
        p.StandardInput.Close()
        Dim salida = p.StandardOutput.ReadToEnd()
        ' Standard error is read only to drain it. Its text and the exit code are discarded, and
        ' the caller gets standard output alone.
        p.StandardError.ReadToEnd()
        p.WaitForExit()
        Return salida
    End Function

    ''' <summary>The permission entries of the object in SDDL, or adds one (as an administrator, with samba-tool).</summary>
    Private Shared Function Permisos(ByVal dn As String, Optional ByVal añadir As String = Nothing) As String
        ' Without añadir, this runs dsacl get and returns its output, which callers search for an
        ' SDDL ACE. With añadir, dsacl set adds that ACE through --sddl. For example, Permisos(dn,
        ' "(A;;RPWP;;;BG)") runs dsacl set ... --objectdn="dn" --sddl=(A;;RPWP;;;BG).
        Return Herramienta("samba-tool", String.Format("dsacl {0} -H ldap://127.0.0.1 -U Administrator%Admin.Pass1 -W EJEMPLO --realm=EJEMPLO.TEST --objectdn=""{1}""{2}", If(añadir Is Nothing, "get", "set"), dn, If(añadir Is Nothing, "", " --sddl=" & añadir)), "")
    End Function

    Private Shared Function Valor(ByVal cn As String, ByVal atributo As String) As String
        ' The filter matches on cn alone. No value gives Nothing, which the deletion tests assert,
        ' and more than one value makes SingleOrDefault throw.
        Return Usuario.Directorio("(cn=" & cn & ")", atributo).SingleOrDefault()
    End Function

    Private Shared Function Abrir(ByVal ParamArray ruta As String()) As Arbol
        Usuario.Iniciar()
        ' Cerrar closes this form, which disposes the default instance, so the next access through
        ' My.Forms creates a new tree for the next test.
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        a.Show()
        ' ruta lists DNs from the outermost container down; for example, (ou, sub2) opens the
        ' sub-OU in the copy test.
        ArbolTests.AbrirContenedor(a, ruta)
        Return a
    End Function

    ''' <summary>Closes the tree and its forms, and ends the dialogs it opened (hidden, not disposed).</summary>
    Private Shared Sub Cerrar(ByVal a As Arbol, ByVal ou As String)
        For Each f In a.OwnedForms
            f.Close()
        Next
        a.Close()
        ' Assigning Nothing to a My.Forms default instance disposes it. A dialog's state, such as
        ' a container chosen in Mover, therefore cannot reach the next test, which gets a fresh
        ' dialog.
        With WindowsApplication1.My.MyProject.Forms
            .Mover = Nothing
            .NuevoNombre = Nothing
            .NuevoNombreUsuario = Nothing
            .EliminarAviso = Nothing
            .TareasExch = Nothing
        End With
        ' The recursive delete removes every object the test made, including renamed and copied
        ' ones, since they all stay under the OU.
        Borrar(ou)
    End Sub

    ''' <summary>The menu that a right-click on the object's row shows (DataGridView1_CellMouseDown).</summary>
    Private Shared Function MenuDe(ByVal a As Arbol, ByVal nombre As String) As List(Of ToolStripItem)
        ArbolTests.Seleccionar(a, nombre)
        Dim c = a.DataGridView1.CurrentCell
        ' The private handler is called through reflection, by name, with a right button at the
        ' current cell's column and row. Renaming the handler or changing its parameters breaks
        ' every test that opens a menu, because GetMethod would then return Nothing and Invoke
        ' would fail.
        GetType(Arbol).GetMethod("DataGridView1_CellMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, {a.DataGridView1, New DataGridViewCellMouseEventArgs(c.ColumnIndex, c.RowIndex, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))})
        ' The items are read after the handler has run, so their enabled states reflect the object
        ' as it is now, which the disable and unlock tests check.
        Return a.DataGridView1.ContextMenuStrip.Items.Cast(Of ToolStripItem)().ToList()
    End Function

    Private Shared Sub Elegir(ByVal a As Arbol, ByVal nombre As String, ByVal opcion As String)
        Dim item = MenuDe(a, nombre).Single(Function(i) i.Text = opcion)
        ' Single fails unless exactly one item has that text. The Assert names the option when it
        ' is disabled, before PerformClick raises its Click.
        Assert.True(item.Enabled, opcion)
        item.PerformClick()
    End Sub

    ''' <summary>What GenericClass.Log wrote today (beside the program) from the position given on.</summary>
    Private Shared Function Log(Optional ByVal desde As Integer = 0) As String
        ' Year, month and day are concatenated without zero padding, so a single-digit month or
        ' day gives a shorter name. A run that crosses midnight reads another day's file.
        Dim f = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Arbol).Assembly.Location), "Log", "AdmintoolLog(" & Now.Year & Now.Month & Now.Day & ").txt")
        Dim texto = If(IO.File.Exists(f), IO.File.ReadAllText(f), "")
        ' Math.Min keeps a position past the end, as when the day's file is shorter, from
        ' throwing; the result is then empty.
        Return texto.Substring(Math.Min(desde, texto.Length))
    End Function

    Private Shared Function Lineas(ByVal ParamArray l As String()) As String
        ' vbNewLine is CR LF, so the Contains checks match only when the log holds these lines one
        ' after another with those line endings.
        Return String.Join(vbNewLine, l)
    End Function

    Private Shared Sub ElegirEnMover(ByVal f As Form, ByVal ParamArray ruta As String())
        Dim t = CType(Usuario.Control(f, "ContenedoresTreeView"), TreeView)
        For Each dn In ruta
            ' Nodes.Find matches the node key, here a DN, anywhere in the tree. The DNs are
            ' selected in the order given, so the last one stays selected, and a DN with no node
            ' makes (0) throw.
            t.SelectedNode = t.Nodes.Find(dn, True)(0)
        Next
    End Sub

    <Fact>
    Public Sub BuscarListsTheUsersGroupsAndComputersThatMatch()
        Dim ou = Preparar("bu", Entrada("user", "t5-bu1", "userPrincipalName: t5-bu1@ejemplo.test"), Entrada("group", "t5-bug"), Entrada("computer", "t5-bupc"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                WindowsApplication1.My.MyProject.Forms.Añadir.Solo("usergroup") ' as NuevoEquipo's Cambiar leaves it
                Usuario.Menu(a, "SearchToolStripButton")
                Dim f = a.OwnedForms.OfType(Of Añadir)().Last()
                Usuario.Control(f, "ToSearchTextBox").Text = ""
                Usuario.Pulsar(f, "SearchButton")
                Assert.Equal({"No se ha introducido la cadena a buscar"}, u.Mensajes)
                Usuario.Control(f, "ToSearchTextBox").Text = "t5-bu"
                Usuario.Pulsar(f, "SearchButton")
                ' Each result row is read as its first two columns: the name, with the user's UPN
                ' in parentheses (empty for the computer, absent for the group), then the class.
                Dim vistos = From i As ListViewItem In f.ResultsListView.Items Select i.SubItems(0).Text & " " & i.SubItems(1).Text
                ' Assert.Equal on sequences also checks order: user, then group, then computer.
                Assert.Equal({"t5-bu1(t5-bu1@ejemplo.test) user", "t5-bug group", "t5-bupc$() computer"}, vistos)
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub MovesAUserAGroupAndAComputerIntoANestedContainer()
        Dim ou = Preparar("mv", Entrada("organizationalUnit", "OU=t5-mv2"), Entrada("user", "t5-mvu"), Entrada("group", "t5-mvg"), Entrada("computer", "t5-mvpc"))
        Dim destino = "OU=t5-mv2," & ou
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                ' The handler picks the start OU and then the nested one in the dialog, presses
                ' Accept, and closes the dialog if it is still visible afterwards.
                u.Cuando("Mover", Sub(f)
                                      ElegirEnMover(f, ou, destino)
                                      Usuario.Pulsar(f, "AceptarButton")
                                      If f.Visible Then f.Close()
                                  End Sub)
                ' desde marks the log's length before the moves, so Log(desde) holds only the
                ' lines they wrote.
                Dim desde = Log().Length
                For Each n In {"t5-mvu", "t5-mvg", "t5-mvpc"}
                    Elegir(a, n, "Mover")
                    Assert.Equal("CN=" & n & "," & destino, Valor(n, "distinguishedName"))
                Next
                Assert.Empty(u.Mensajes)
                ' All three objects have left the OU, so only the sub-OU t5-mv2 is counted: the
                ' label shows the OU's DN and 1.
                Assert.Equal(ou & " 1", a.Label1.Text)
                ' The lines checked are those of the last move, the computer's, which is logged by
                ' its sAMAccountName with the $.
                Assert.Contains(Lineas("Mover: t5-mvpc$", "A: " & destino, "Mover...", "Movido"), Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AReopenedMoverKeepsNoContainerChosenInACancelledOne()
        Dim ou = Preparar("mn", Entrada("organizationalUnit", "OU=t5-mn2"), Entrada("user", "t5-mnu"))
        ' elegido starts as Nothing, so the NotNull check below proves that the second handler
        ' ran. The handler records "" when no node is selected.
        Dim elegido As String = Nothing
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("Mover", Sub(f)
                                      ElegirEnMover(f, ou, "OU=t5-mn2," & ou)
                                      Usuario.Pulsar(f, "CancelarButton")
                                  End Sub)
                Elegir(a, "t5-mnu", "Mover")
                u.Cuando("Mover", Sub(f)
                                      Dim t = CType(Usuario.Control(f, "ContenedoresTreeView"), TreeView)
                                      elegido = If(t.SelectedNode Is Nothing, "", t.SelectedNode.Name)
                                      Usuario.Pulsar(f, "CancelarButton")
                                  End Sub)
                Elegir(a, "t5-mnu", "Mover")
                Assert.NotNull(elegido)
                ' The nested OU chosen in the cancelled dialog must not be selected when Mover
                ' opens again, and the user must stay where it was.
                Assert.NotEqual("OU=t5-mn2," & ou, elegido)
                Assert.Equal("CN=t5-mnu," & ou, Valor("t5-mnu", "distinguishedName"))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RenamesAUserAGroupAndAComputer()
        Dim ou = Preparar("rn", Entrada("user", "t5-rnu", "givenName: Usu"), Entrada("group", "t5-rng"), Entrada("computer", "t5-rnpc"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("NuevoNombreUsuario", Sub(f)
                                                   Usuario.Control(f, "UserLogNameTextBox").Text = "t5-rnu2"
                                                   Usuario.Control(f, "FullNameTextBox").Text = "t5-rn Usu Dos"
                                                   Usuario.Control(f, "SurNameTextBox").Text = "Dos"
                                                   Usuario.Pulsar(f, "AcceptButton")
                                                   If f.Visible Then f.Close()
                                               End Sub)
                Elegir(a, "t5-rnu", "Cambiar nombre")
                ' For a user, the new CN is the full name, the logon name becomes the UPN with
                ' @ejemplo.test, and the surname sets sn. The checks therefore look the object up
                ' by its new cn.
                Assert.Equal({"CN=t5-rn Usu Dos," & ou, "t5-rnu2@ejemplo.test", "Dos"}, {"distinguishedName", "userPrincipalName", "sn"}.Select(Function(x) Valor("t5-rn Usu Dos", x)))
                Dim desde = Log().Length
                ' Each pair is old|new. The group's new name may hold a space, which the computer
                ' name rule refuses, as the next test shows.
                For Each n In {"t5-rng|t5 rn grupo", "t5-rnpc|t5-rnpc2"}
                    Dim viejo = n.Split("|"c)(0), nuevo = n.Split("|"c)(1)
                    ' nuevo is declared inside the loop, so each handler captures that round's
                    ' name.
                    u.Cuando("NuevoNombre", Sub(f)
                                                Usuario.Control(f, "NombreTextBox").Text = nuevo
                                                Usuario.Pulsar(f, "AcceptButton")
                                                If f.Visible Then f.Close()
                                            End Sub)
                    Elegir(a, viejo, "Cambiar nombre")
                    Assert.Equal("CN=" & nuevo & "," & ou, Valor(nuevo, "distinguishedName"))
                Next
                Assert.Empty(u.Mensajes)
                Assert.Contains(Lineas("Renombrar: t5-rng tipo: GROUP", "Por el nombre: t5 rn grupo", "Renombrar...", "Renombrado"), Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RenameRefusesBadEmptyAndTakenNamesAndAClosedDialogRenamesNothing()
        Dim ou = Preparar("rr", Entrada("group", "t5-rrg"), Entrada("computer", "t5-rrpc"), Entrada("computer", "t5-rrpc2"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("NuevoNombre", Sub(f)
                                            ' Three tries are made in one dialog. The space is
                                            ' refused by the computer name rule, the empty name by
                                            ' its own check, and t5-rrpc2, another computer's
                                            ' name, fails in the directory; each try adds one
                                            ' message.
                                            For Each n In {"t5 rr", "", "t5-rrpc2"}
                                                Usuario.Control(f, "NombreTextBox").Text = n
                                                Usuario.Pulsar(f, "AcceptButton")
                                            Next
                                            If f.Visible Then f.Close()
                                        End Sub)
                Dim desde = Log().Length
                Elegir(a, "t5-rrpc", "Cambiar nombre")
                u.Cuando("NuevoNombre", Sub(f)
                                            ' For the group, + is among the refused characters.
                                            ' The dialog is then closed unconditionally, and
                                            ' closing it must rename nothing.
                                            Usuario.Control(f, "NombreTextBox").Text = "t5+rr"
                                            Usuario.Pulsar(f, "AcceptButton")
                                            f.Close()
                                        End Sub)
                Elegir(a, "t5-rrg", "Cambiar nombre")
                ' Four messages are expected: the three from the computer's dialog, then the one
                ' from the group's, in that order.
                Assert.Equal(4, u.Mensajes.Count)
                Assert.Equal({"El nombre de equipo incluye caracteres no permitidos, solo puede contener letras, números y guiónes",
                              "El nombre no puede ser un texto vacío"}, u.Mensajes.Take(2))
                Assert.StartsWith("Error al cambiar el nombre al objeto ", u.Mensajes(2))
                Assert.Equal("El nombre de grupo incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>""", u.Mensajes(3))
                ' Both objects still have their old cn, so none of the tries renamed anything.
                Assert.Equal(2, Usuario.Directorio("(|(cn=t5-rrpc)(cn=t5-rrg))", "cn").Count)
                Assert.Contains("Error: al cambiar el nombre al objeto", Log(desde))
                Assert.DoesNotContain("Renombrado", Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeletesADisabledUserWithItsMailboxAGroupAndADisabledComputer()
        ' The user has mailNickname and homeMDB, the attributes of a mailbox. The computer's
        ' userAccountControl of 4098 is 4096 (workstation account) plus 2 (disabled).
        Dim ou = Preparar("el", Entrada("user", "t5-elu", "mailNickname: t5-elu", "homeMDB: CN=Almacen de buzones (EXCH01),CN=Primer grupo de almacenamiento,CN=InformationStore,CN=EXCH01,CN=Servers,CN=Primer grupo administrativo,CN=Administrative Groups,CN=Ejemplo,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=ejemplo,DC=test"),
                            Entrada("group", "t5-elg"), Entrada("computer", "t5-elpc", "userAccountControl: 4098"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("EliminarAviso", Sub(f) Usuario.Pulsar(f, "AcceptButton"))
                Dim desde = 0
                For Each n In {"t5-elu", "t5-elg", "t5-elpc"}
                    ' desde is reset before each deletion, so after the loop Log(desde) holds only
                    ' the computer's lines. The DoesNotContain check on t5-elg confirms that the
                    ' group's lines fall before that point.
                    desde = Log().Length
                    Elegir(a, n, "Eliminar")
                    Assert.Null(Valor(n, "cn"))
                Next
                Assert.Empty(u.Mensajes)
                ' Every object is gone, so the OU's count is 0.
                Assert.Equal(ou & " 0", a.Label1.Text)
                Assert.Contains(Lineas("-------Eliminando-------", "Eliminar: t5-elpc$ tipo: COMPUTER", "Eliminar...", "Se ha eliminado"), Log(desde))
                Assert.DoesNotContain("t5-elg", Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRefusesAnEnabledAccountKeepsTheObjectOnNoAndLogsAFailure()
        ' 544 is 512 (normal account) plus 32, with the disable bit 2 clear, so the user is
        ' enabled. t5-hijo is a child of the computer, so the computer is not a leaf and its
        ' deletion fails in the directory.
        Dim ou = Preparar("er", Entrada("user", "t5-eru", "userAccountControl: 544"), Entrada("group", "t5-erg"), Entrada("computer", "t5-erpc", "userAccountControl: 4098"),
                            "dn: CN=t5-hijo,CN=t5-erpc,{0}" & vbLf & "objectClass: serviceConnectionPoint" & vbLf)
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                ' No handler is set for EliminarAviso yet, because the enabled user is refused
                ' with a message before any confirmation.
                Elegir(a, "t5-eru", "Eliminar")
                ' Pressing Cancel in the confirmation must keep the group and show no message.
                u.Cuando("EliminarAviso", Sub(f) Usuario.Pulsar(f, "CancelButton"))
                Elegir(a, "t5-erg", "Eliminar")
                u.Cuando("EliminarAviso", Sub(f) Usuario.Pulsar(f, "AcceptButton"))
                Dim desde = Log().Length
                Elegir(a, "t5-erpc", "Eliminar")
                Assert.Equal(2, u.Mensajes.Count)
                Assert.Equal("Para poder eliminar t5-eru debe estar deshabilitado", u.Mensajes(0))
                Assert.StartsWith("Error al eliminar un objeto del directorio activo ", u.Mensajes(1))
                ' All three objects remain: the user was refused, the group was kept by Cancel,
                ' and the computer was kept by the failed deletion.
                Assert.Equal(3, Usuario.Directorio("(|(cn=t5-eru)(cn=t5-erg)(cn=t5-erpc))", "cn").Count)
                Assert.Contains("Error: al eliminar un objeto del directorio activo", Log(desde))
                Assert.DoesNotContain("Se ha eliminado", Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DisablesAndEnablesAUserAndAComputer()
        ' 4096 is a workstation account with the disable bit clear, so both objects start enabled.
        Dim ou = Preparar("hb", Entrada("user", "t5-hbu", "userAccountControl: 544"), Entrada("computer", "t5-hbpc", "userAccountControl: 4096"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Dim desde = Log().Length
                For Each n In {"t5-hbu", "t5-hbpc"}
                    Elegir(a, n, "Deshabilitar")
                    ' And 3 keeps the two lowest flags. A result of 2 means the disable bit is set
                    ' and the script bit is clear; 0 after Habilitar means both bits are clear.
                    Assert.Equal(2, CInt(Valor(n, "userAccountControl")) And 3)
                    ' Once the object is disabled, the menu must no longer enable Deshabilitar.
                    Assert.False(MenuDe(a, n).Single(Function(i) i.Text = "Deshabilitar").Enabled)
                    Elegir(a, n, "Habilitar")
                    Assert.Equal(0, CInt(Valor(n, "userAccountControl")) And 3)
                Next
                Assert.Empty(u.Mensajes)
                ' The log spells these steps Desabilitar and Desabilitado, and Contains needs them
                ' exactly as they are.
                Assert.Contains(Lineas("-------Deshabilitar-------", "Deshabilitar: t5-hbu tipo: PERSON", "Desabilitar...", "Desabilitado"), Log(desde))
                Assert.Contains(Lineas("-------Habilitar-------", "Habilitar: t5-hbpc$ tipo: COMPUTER", "Habilitar...", "Habilitado"), Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnlocksALockedUserAndOffersItOnlyToLockedOnes()
        ' Any nonzero lockoutTime marks the user as locked. Unlocking must set it to 0, after
        ' which the menu no longer enables Desbloquear.
        Dim ou = Preparar("db", Entrada("user", "t5-dbu", "lockoutTime: 134000000000000000"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Dim desde = Log().Length
                Elegir(a, "t5-dbu", "Desbloquear")
                Assert.Equal("0", Valor("t5-dbu", "lockoutTime"))
                Assert.False(MenuDe(a, "t5-dbu").Single(Function(i) i.Text = "Desbloquear").Enabled)
                Assert.Empty(u.Mensajes)
                Assert.Contains(Lineas("-------Desbloquear-------", "Desbloquear: t5-dbu", "Desbloquear...", "Desbloqueado"), Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CopiesAUserAGroupAndAComputerWithTheirGroupsAndPermissionsInANestedContainer()
        Dim ou = Preparar("cp", Entrada("organizationalUnit", "OU=t5-cp2"),
                          Dentro("OU=t5-cp2", Entrada("user", "t5-cpu", "description: Comercial t5", "telephoneNumber: 910000555", "userAccountControl: 66048"), Entrada("computer", "t5-cppc", "description: Equipo t5"),
                                 Entrada("group", "t5-cpg", "description: Grupo t5", "member: CN=t5-cpu,{0}", "member: CN=t5-cppc,{0}")))
        Dim sub2 = "OU=t5-cp2," & ou
        For Each n In {"t5-cpu", "t5-cppc", "t5-cpg"}
            ' An ACE is added to each original before the tree opens; finding it in each copy's
            ' descriptor below shows that the permissions were copied.
            Permisos("CN=" & n & "," & sub2, "(A;;RPWP;;;BG)")
        Next
        Using u As New Usuario()
            ' The tree opens in the sub-OU, where the originals are and where the copies must go.
            Dim a = Abrir(ou, sub2)
            Try
                Dim desde = Log().Length
                ' Order matters: the user and the computer are copied before the group, so their
                ' copies are already in t5-cpg when the group is copied.
                For Each n In {"t5-cpu", "t5-cppc", "t5-cpg"}
                    Elegir(a, n, "Copiar")
                Next
                Assert.Empty(u.Mensajes)
                ' Three originals plus three copies make 6.
                Assert.Equal(sub2 & " 6", a.Label1.Text)
                For Each n In {"t5-cpu|Comercial t5", "t5-cppc|Equipo t5", "t5-cpg|Grupo t5"}
                    Dim copia = "Copia de " & n.Split("|"c)(0)
                    Assert.Equal("CN=" & copia & "," & sub2, Valor(copia, "distinguishedName"))
                    Assert.Equal(n.Split("|"c)(1), Valor(copia, "description"))
                    Assert.Contains("(A;;RPWP;;;BG)", Permisos("CN=" & copia & "," & sub2))
                    ' The copies of the user and the computer must be members of the original
                    ' group.
                    If copia <> "Copia de t5-cpg" Then Assert.Contains("CN=t5-cpg," & sub2, Usuario.Directorio("(cn=" & copia & ")", "memberOf"))
                Next
                Assert.Equal("Copia de t5-cppc$", Valor("Copia de t5-cppc", "sAMAccountName"))
                Assert.Equal("910000555", Valor("Copia de t5-cpu", "telephoneNumber"))
                Assert.Equal("9223372036854775807", Valor("Copia de t5-cpu", "accountExpires")) ' his password never expires, his account neither
                Assert.Equal(Valor("t5-cpg", "groupType"), Valor("Copia de t5-cpg", "groupType"))
                ' The 4 members are t5-cpu and t5-cppc from the LDIF plus their two copies, which
                ' were added to t5-cpg before it was copied.
                Assert.Equal(4, Usuario.Directorio("(cn=Copia de t5-cpg)", "member").Count)
                Assert.Contains(Lineas("-------Copiar Usuario-------", "El usuario tiene que cambiar el password en el siguiente acceso", "usuario copiado"), Log(desde))
                Assert.Contains(Lineas("-------Copiar Equipo-------", "equipo copiado"), Log(desde))
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CopyRefusesALongNameAndACopyThatExists()
        ' t5-crlargo12 has 12 characters, one more than the eleven the copy allows. Copia de
        ' t5-crpc already exists, so copying t5-crpc clashes with it.
        Dim ou = Preparar("cr", Entrada("user", "t5-crlargo12"), Entrada("computer", "t5-crpc"), Entrada("computer", "Copia de t5-crpc"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Elegir(a, "t5-crlargo12", "Copiar")
                Elegir(a, "t5-crpc", "Copiar")
                Assert.Equal({"No se puede copiar el usuario porque su nombre de Login no puede pasar de once caracteres",
                              "El equipo Copia de t5-crpcya existe"}, u.Mensajes)
                ' No copy was made: the grid still shows the three objects.
                Assert.Equal(3, a.DataGridView1.Rows.Count)
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OpensTheExchangeTasksAndThePropertiesOfTheSelectedObject()
        ' t5-pru is enabled (544) and has a description. t5-prd has no userAccountControl line,
        ' and the test expects the program to treat it as disabled.
        Dim ou = Preparar("pr", Entrada("user", "t5-pru", "userAccountControl: 544", "description: Usuario t5"), Entrada("user", "t5-prd"),
                          Entrada("group", "t5-prg", "description: Grupo t5"), Entrada("computer", "t5-prpc", "description: Equipo t5"))
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Dim tareas As New List(Of String)
                u.Cuando("TareasExch", Sub(f)
                                           tareas.Add(CType(Usuario.Control(f, "TareasListView"), ListView).Items(0).Text)
                                           Usuario.Pulsar(f, "CancelButton")
                                       End Sub)
                ' The user without a mailbox offers Crear Buzón first and the group offers
                ' Establecer correo. t5-prd opens no dialog and gives only the message, so tareas
                ' gets two entries.
                For Each n In {"t5-pru", "t5-prg", "t5-prd"}
                    Elegir(a, n, "Tareas Exchange")
                Next
                Assert.Equal({"Crear Buzón", "Establecer correo"}, tareas)
                Assert.Equal({"No se pueden realizar tareas relacionadas con Exchange cuando el usuario está deshabilitado"}, u.Mensajes)
                For Each n In {"t5-pru", "t5-prg", "t5-prpc"}
                    Elegir(a, n, "Propiedades")
                Next
                ' The last opened form of each properties type is taken. CType gives the array the
                ' type Form, which all three share.
                Dim vistos = From f In {a.OwnedForms.OfType(Of UserProperties)().Last(), a.OwnedForms.OfType(Of PropiedadesGrupo)().Last(), CType(a.OwnedForms.OfType(Of PropiedadesEquipo)().Last(), Form)}
                             Select Usuario.Control(f, "DescriptionTextBox").Text
                Assert.Equal({"Usuario t5", "Grupo t5", "Equipo t5"}, vistos)
            Finally
                Cerrar(a, ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub F5TheMenuAndTheToolbarShowTheObjectsThatCameAndWent()
        Dim ou = Preparar("rf", Entrada("group", "t5-rf0"))
        Dim a = Abrir(ou)
        Try
            ' F5 reaches the private key handler through reflection, by name, as MenuDe does with
            ' the mouse handler.
            Dim f5 As Action = Sub() GetType(Arbol).GetMethod("Arbol_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, {a, New KeyEventArgs(Keys.F5)})
            Dim refrescos = {f5, Sub() Usuario.Menu(a, "ActualizarToolStripMenuItem"), Sub() Usuario.Menu(a, "RefreshToolStripButton")}
            ' Each round adds t5-rf{i} and deletes t5-rf{i-1} outside the program, then refreshes
            ' in one way: F5 in round 1, the menu in round 2, the toolbar in round 3. Round 1
            ' swaps t5-rf0, made by Preparar, for t5-rf1. After each refresh, the grid must hold
            ' only the new group.
            For i = 1 To 3
                Herramienta("ldapadd", Admin, String.Format(Entrada("group", "t5-rf" & i), ou))
                Borrar(String.Format("CN=t5-rf{0},{1}", i - 1, ou))
                refrescos(i - 1)()
                Assert.Equal({"t5-rf" & i}, From r As DataGridViewRow In a.DataGridView1.Rows Select CStr(r.Cells("HiddenName").Value))
                Assert.Equal(ou & " 1", a.Label1.Text)
            Next
        Finally
            Cerrar(a, ou)
        End Try
    End Sub
End Class
