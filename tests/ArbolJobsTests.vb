' T2-T7, T9, T10 and T1's refresh: the jobs of the directory tree (Arbol, the default instance that
' AdminTool opens and its dialogs call back), each from the menu that a right-click on the row shows,
' on objects of their own (t5-) in an OU made for the test and deleted after it.
Imports System.Linq
Imports System.Reflection

Public Class ArbolJobsTests
    Private Const Dominio As String = "DC=ejemplo,DC=test"
    Private Const Admin As String = "-x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 "

    ''' <summary>An OU "OU=t5-nombre" with the entries of the LDIF given ({0} is the OU's DN).</summary>
    Private Shared Function Preparar(ByVal nombre As String, ByVal ldif As String) As String
        Dim ou = "OU=t5-" & nombre & "," & Dominio
        Borrar(ou)
        Herramienta("ldapadd", Admin & "-c", String.Format("dn: {0}" & vbLf & "objectClass: organizationalUnit" & vbLf & vbLf & ldif, ou).Replace(vbCr, ""))
        Return ou
    End Function

    Private Shared Sub Borrar(ByVal dn As String)
        Herramienta("ldapdelete", Admin & "-r """ & dn & """", "")
    End Sub

    Private Shared Function Herramienta(ByVal programa As String, ByVal argumentos As String, ByVal entrada As String) As String
        Dim p = Process.Start(New ProcessStartInfo(programa, argumentos) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        p.StandardInput.Write(entrada)
        p.StandardInput.Close()
        Dim salida = p.StandardOutput.ReadToEnd()
        p.StandardError.ReadToEnd()
        p.WaitForExit()
        Return salida
    End Function

    ''' <summary>The permission entries of the object, in SDDL, or adds one (as an administrator with samba-tool).</summary>
    Private Shared Function Permisos(ByVal dn As String, Optional ByVal añadir As String = Nothing) As String
        Return Herramienta("samba-tool", String.Format("dsacl {0} -H ldap://127.0.0.1 -U Administrator%Admin.Pass1 -W EJEMPLO --realm=EJEMPLO.TEST --objectdn=""{1}""{2}", If(añadir Is Nothing, "get", "set"), dn, If(añadir Is Nothing, "", " --sddl=" & añadir)), "")
    End Function

    Private Shared Function Valor(ByVal filtro As String, ByVal atributo As String) As String
        Return Usuario.Directorio(filtro, atributo).SingleOrDefault()
    End Function

    Private Shared Function Abrir(ByVal ParamArray ruta As String()) As Arbol
        Usuario.Iniciar()
        Dim a = WindowsApplication1.My.MyProject.Forms.Arbol
        a.Show()
        ArbolTests.AbrirContenedor(a, ruta)
        Return a
    End Function

    Private Shared Sub Cerrar(ByVal a As Arbol)
        For Each f In a.OwnedForms
            f.Close()
        Next
        a.Close()
    End Sub

    ''' <summary>The menu that a right-click on the object's row shows (DataGridView1_CellMouseDown).</summary>
    Private Shared Function MenuDe(ByVal a As Arbol, ByVal nombre As String) As List(Of ToolStripItem)
        ArbolTests.Seleccionar(a, nombre)
        Dim c = a.DataGridView1.CurrentCell
        GetType(Arbol).GetMethod("DataGridView1_CellMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, {a.DataGridView1, New DataGridViewCellMouseEventArgs(c.ColumnIndex, c.RowIndex, 0, 0, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))})
        Return a.DataGridView1.ContextMenuStrip.Items.Cast(Of ToolStripItem)().ToList()
    End Function

    Private Shared Sub Elegir(ByVal a As Arbol, ByVal nombre As String, ByVal opcion As String)
        Dim item = MenuDe(a, nombre).Single(Function(i) i.Text = opcion)
        Assert.True(item.Enabled, opcion)
        item.PerformClick()
    End Sub

    ''' <summary>What the log got from the position given on (GenericClass.Log's file beside the program).</summary>
    Private Shared Function Log(Optional ByVal desde As Integer = 0) As String
        Dim f = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Arbol).Assembly.Location), "Log", "AdmintoolLog(" & Now.Year & Now.Month & Now.Day & ").txt")
        Dim texto = If(IO.File.Exists(f), IO.File.ReadAllText(f), "")
        Return texto.Substring(Math.Min(desde, texto.Length))
    End Function

    Private Shared Function Lineas(ByVal ParamArray l As String()) As String
        Return String.Join(vbNewLine, l)
    End Function

    <Fact>
    Public Sub BuscarListsTheUsersGroupsAndComputersThatMatch()
        Dim ou = Preparar("bu", "dn: CN=t5-bu Uno,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-bu1" & vbLf & "userPrincipalName: t5-bu1@ejemplo.test" & vbLf & vbLf &
                                "dn: CN=t5-bug,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-bug" & vbLf & vbLf &
                                "dn: CN=t5-bupc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-bupc$")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Usuario.Menu(a, "SearchToolStripButton")
                Dim f = a.OwnedForms.OfType(Of Añadir)().Single()
                Usuario.Pulsar(f, "SearchButton")
                Assert.Equal({"No se ha introducido la cadena a buscar"}, u.Mensajes)
                Usuario.Control(f, "ToSearchTextBox").Text = "t5-bu"
                Usuario.Pulsar(f, "SearchButton")
                Dim vistos = From i As ListViewItem In f.ResultsListView.Items Select i.SubItems(0).Text & " " & i.SubItems(1).Text
                Assert.Equal({"t5-bu Uno(t5-bu1@ejemplo.test) user", "t5-bug group", "t5-bupc$() computer"}, vistos)
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub MovesAUserAGroupAndAComputerIntoANestedContainer()
        Dim ou = Preparar("mv", "dn: OU=t5-mv2,{0}" & vbLf & "objectClass: organizationalUnit" & vbLf & vbLf &
                                "dn: CN=t5-mvu,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-mvu" & vbLf & vbLf &
                                "dn: CN=t5-mvg,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-mvg" & vbLf & vbLf &
                                "dn: CN=t5-mvpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-mvpc$")
        Dim destino = "OU=t5-mv2," & ou
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("Mover", Sub(f)
                                      Dim arbol = CType(Usuario.Control(f, "ContenedoresTreeView"), TreeView)
                                      arbol.SelectedNode = arbol.Nodes.Find(ou, True)(0)
                                      arbol.SelectedNode = arbol.Nodes.Find(destino, True)(0)
                                      Usuario.Pulsar(f, "AceptarButton")
                                  End Sub)
                Dim desde = Log().Length
                For Each n In {"t5-mvu", "t5-mvg", "t5-mvpc"}
                    Elegir(a, n, "Mover")
                    Assert.Equal("CN=" & n & "," & destino, Valor("(cn=" & n & ")", "distinguishedName"))
                Next
                Assert.Empty(u.Mensajes)
                Assert.Equal(ou & " 1", a.Label1.Text)
                Assert.Contains(Lineas("Mover: t5-mvpc$", "A: " & destino, "Mover...", "Movido"), Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AReopenedMoverKeepsNoContainerChosenInACancelledOne()
        Dim ou = Preparar("mn", "dn: OU=t5-mn2,{0}" & vbLf & "objectClass: organizationalUnit" & vbLf & vbLf &
                                "dn: CN=t5-mnu,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-mnu")
        Dim elegido As String = Nothing
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("Mover", Sub(f)
                                      Dim arbol = CType(Usuario.Control(f, "ContenedoresTreeView"), TreeView)
                                      arbol.SelectedNode = arbol.Nodes.Find(ou, True)(0)
                                      arbol.SelectedNode = arbol.Nodes.Find("OU=t5-mn2," & ou, True)(0)
                                      Usuario.Pulsar(f, "CancelarButton")
                                  End Sub)
                Elegir(a, "t5-mnu", "Mover")
                u.Cuando("Mover", Sub(f)
                                      Dim arbol = CType(Usuario.Control(f, "ContenedoresTreeView"), TreeView)
                                      elegido = If(arbol.SelectedNode Is Nothing, "", arbol.SelectedNode.Name)
                                      Usuario.Pulsar(f, "CancelarButton")
                                  End Sub)
                Elegir(a, "t5-mnu", "Mover")
                Assert.NotNull(elegido)
                Assert.NotEqual("OU=t5-mn2," & ou, elegido)
                Assert.Equal("CN=t5-mnu," & ou, Valor("(cn=t5-mnu)", "distinguishedName"))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RenamesAUserAGroupAndAComputer()
        Dim ou = Preparar("rn", "dn: CN=t5-rn Usu,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-rnu" & vbLf & "givenName: Usu" & vbLf & vbLf &
                                "dn: CN=t5-rng,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-rng" & vbLf & vbLf &
                                "dn: CN=t5-rnpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-rnpc$")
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
                Elegir(a, "t5-rn Usu", "Cambiar nombre")
                Assert.Equal("CN=t5-rn Usu Dos," & ou, Valor("(sAMAccountName=t5-rnu2)", "distinguishedName"))
                Assert.Equal("t5-rnu2@ejemplo.test", Valor("(sAMAccountName=t5-rnu2)", "userPrincipalName"))
                Assert.Equal("Dos", Valor("(sAMAccountName=t5-rnu2)", "sn"))
                Dim desde = Log().Length
                For Each n In {"t5-rng|t5 rn grupo", "t5-rnpc|t5-rnpc2"}
                    Dim viejo = n.Split("|"c)(0), nuevo = n.Split("|"c)(1)
                    u.Cuando("NuevoNombre", Sub(f)
                                                Usuario.Control(f, "NombreTextBox").Text = nuevo
                                                Usuario.Pulsar(f, "AcceptButton")
                                            End Sub)
                    Elegir(a, viejo, "Cambiar nombre")
                    Assert.Equal("CN=" & nuevo & "," & ou, Valor("(cn=" & nuevo & ")", "distinguishedName"))
                Next
                Assert.Empty(u.Mensajes)
                Assert.Contains(Lineas("Renombrar: t5-rng tipo: GROUP", "Por el nombre: t5 rn grupo", "Renombrar...", "Renombrado"), Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RenameRefusesBadEmptyAndTakenNamesAndAClosedDialogRenamesNothing()
        Dim ou = Preparar("rr", "dn: CN=t5-rrg,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-rrg" & vbLf & vbLf &
                                "dn: CN=t5-rrpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-rrpc$" & vbLf & vbLf &
                                "dn: CN=t5-rrpc2,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-rrpc2$")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("NuevoNombre", Sub(f)
                                            For Each n In {"t5 rr", "", "t5-rrpc2"}
                                                Usuario.Control(f, "NombreTextBox").Text = n
                                                Usuario.Pulsar(f, "AcceptButton")
                                            Next
                                        End Sub)
                Dim desde = Log().Length
                Elegir(a, "t5-rrpc", "Cambiar nombre")
                u.Cuando("NuevoNombre", Sub(f)
                                            Usuario.Control(f, "NombreTextBox").Text = "t5+rr"
                                            Usuario.Pulsar(f, "AcceptButton")
                                            f.Close()
                                        End Sub)
                Elegir(a, "t5-rrg", "Cambiar nombre")
                Assert.Equal(4, u.Mensajes.Count)
                Assert.Equal({"El nombre de equipo incluye caracteres no permitidos, solo puede contener letras, números y guiónes",
                              "El nombre no puede ser un texto vacío"}, u.Mensajes.Take(2))
                Assert.StartsWith("Error al cambiar el nombre al objeto ", u.Mensajes(2))
                Assert.Equal("El nombre de grupo incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>""", u.Mensajes(3))
                Assert.Equal(1, Usuario.Directorio("(cn=t5-rrpc)", "cn").Count)
                Assert.Equal(1, Usuario.Directorio("(cn=t5-rrg)", "cn").Count)
                Assert.Contains("Error: al cambiar el nombre al objeto", Log(desde))
                Assert.DoesNotContain("Renombrado", Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeletesADisabledUserWithItsMailboxAGroupAndADisabledComputer()
        Dim ou = Preparar("el", "dn: CN=t5-elu,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-elu" & vbLf & "mailNickname: t5-elu" & vbLf &
                                "homeMDB: CN=Almacen de buzones (EXCH01),CN=Primer grupo de almacenamiento,CN=InformationStore,CN=EXCH01,CN=Servers,CN=Primer grupo administrativo,CN=Administrative Groups,CN=Ejemplo,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=ejemplo,DC=test" & vbLf & vbLf &
                                "dn: CN=t5-elg,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-elg" & vbLf & vbLf &
                                "dn: CN=t5-elpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-elpc$" & vbLf & "userAccountControl: 4098")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                u.Cuando("EliminarAviso", Sub(f) Usuario.Pulsar(f, "AcceptButton"))
                Dim desde = 0
                For Each n In {"t5-elu|PERSON", "t5-elg|GROUP", "t5-elpc|COMPUTER"}
                    desde = Log().Length
                    Elegir(a, n.Split("|"c)(0), "Eliminar")
                    Assert.Empty(Usuario.Directorio("(cn=" & n.Split("|"c)(0) & ")", "cn"))
                Next
                Assert.Empty(u.Mensajes)
                Assert.Equal(ou & " 0", a.Label1.Text)
                Assert.Contains(Lineas("-------Eliminando-------", "Eliminar: t5-elpc$ tipo: COMPUTER", "Eliminar...", "Se ha eliminado"), Log(desde))
                Assert.DoesNotContain("t5-elg", Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRefusesAnEnabledAccountKeepsTheObjectOnNoAndLogsAFailure()
        Dim ou = Preparar("er", "dn: CN=t5-er Uno,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-eru" & vbLf & "userAccountControl: 544" & vbLf & vbLf &
                                "dn: CN=t5-erg,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-erg" & vbLf & vbLf &
                                "dn: CN=t5-erpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-erpc$" & vbLf & "userAccountControl: 4098" & vbLf & vbLf &
                                "dn: CN=t5-hijo,CN=t5-erpc,{0}" & vbLf & "objectClass: serviceConnectionPoint")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Elegir(a, "t5-er Uno", "Eliminar")
                u.Cuando("EliminarAviso", Sub(f) Usuario.Pulsar(f, "CancelButton"))
                Elegir(a, "t5-erg", "Eliminar")
                u.Cuando("EliminarAviso", Sub(f) Usuario.Pulsar(f, "AcceptButton"))
                Dim desde = Log().Length
                Elegir(a, "t5-erpc", "Eliminar")
                Assert.Equal("Para poder eliminar t5-er Uno debe estar deshabilitado", u.Mensajes(0))
                Assert.StartsWith("Error al eliminar un objeto del directorio activo ", u.Mensajes(1))
                Assert.Equal(2, u.Mensajes.Count)
                Assert.Equal(3, Usuario.Directorio("(|(cn=t5-er Uno)(cn=t5-erg)(cn=t5-erpc))", "cn").Count)
                Assert.Contains("Error: al eliminar un objeto del directorio activo", Log(desde))
                Assert.DoesNotContain("Se ha eliminado", Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DisablesAndEnablesAUserAndAComputer()
        Dim ou = Preparar("hb", "dn: CN=t5-hbu,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-hbu" & vbLf & "userAccountControl: 544" & vbLf & vbLf &
                                "dn: CN=t5-hbpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-hbpc$" & vbLf & "userAccountControl: 4096")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Dim desde = Log().Length
                For Each n In {"t5-hbu|PERSON", "t5-hbpc|COMPUTER"}
                    Dim filtro = "(cn=" & n.Split("|"c)(0) & ")"
                    Elegir(a, n.Split("|"c)(0), "Deshabilitar")
                    Assert.Equal(2, CInt(Valor(filtro, "userAccountControl")) And 3)
                    Assert.False(MenuDe(a, n.Split("|"c)(0)).Single(Function(i) i.Text = "Deshabilitar").Enabled)
                    Elegir(a, n.Split("|"c)(0), "Habilitar")
                    Assert.Equal(0, CInt(Valor(filtro, "userAccountControl")) And 3)
                Next
                Assert.Empty(u.Mensajes)
                Assert.Contains(Lineas("-------Deshabilitar-------", "Deshabilitar: t5-hbu tipo: PERSON", "Desabilitar...", "Desabilitado"), Log(desde))
                Assert.Contains(Lineas("-------Habilitar-------", "Habilitar: t5-hbpc$ tipo: COMPUTER", "Habilitar...", "Habilitado"), Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub UnlocksALockedUserAndOffersItOnlyToLockedOnes()
        Dim ou = Preparar("db", "dn: CN=t5-dbu,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-dbu" & vbLf & "lockoutTime: 134000000000000000")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Dim desde = Log().Length
                Elegir(a, "t5-dbu", "Desbloquear")
                Assert.Equal("0", Valor("(cn=t5-dbu)", "lockoutTime"))
                Assert.False(MenuDe(a, "t5-dbu").Single(Function(i) i.Text = "Desbloquear").Enabled)
                Assert.Empty(u.Mensajes)
                Assert.Contains(Lineas("-------Desbloquear-------", "Desbloquear: t5-dbu", "Desbloquear...", "Desbloqueado"), Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CopiesAUserAGroupAndAComputerWithTheirGroupsAndPermissionsInANestedContainer()
        Dim ou = Preparar("cp", "dn: OU=t5-cp2,{0}" & vbLf & "objectClass: organizationalUnit" & vbLf & vbLf &
                                "dn: CN=t5-cp Usu,OU=t5-cp2,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-cpu" & vbLf & "description: Comercial t5" & vbLf & "telephoneNumber: 910000555" & vbLf & vbLf &
                                "dn: CN=t5-cppc,OU=t5-cp2,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-cppc$" & vbLf & "description: Equipo t5" & vbLf & vbLf &
                                "dn: CN=t5-cpg,OU=t5-cp2,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-cpg" & vbLf & "description: Grupo t5" & vbLf &
                                "member: CN=t5-cp Usu,OU=t5-cp2,{0}" & vbLf & "member: CN=t5-cppc,OU=t5-cp2,{0}")
        Dim sub2 = "OU=t5-cp2," & ou
        For Each n In {"t5-cp Usu", "t5-cppc", "t5-cpg"}
            Permisos("CN=" & n & "," & sub2, "(A;;RPWP;;;BG)")
        Next
        Using u As New Usuario()
            Dim a = Abrir(ou, sub2)
            Try
                Dim desde = Log().Length
                For Each n In {"t5-cp Usu", "t5-cppc", "t5-cpg"}
                    Elegir(a, n, "Copiar")
                Next
                Assert.Empty(u.Mensajes)
                Assert.Equal(sub2 & " 6", a.Label1.Text)
                For Each n In {"Copia de t5-cp Usu|Copia de t5-cpu|Comercial t5", "Copia de t5-cppc|Copia de t5-cppc$|Equipo t5", "Copia de t5-cpg|Copia de t5-cpg|Grupo t5"}
                    Dim c = n.Split("|"c)
                    Assert.Equal("CN=" & c(0) & "," & sub2, Valor("(sAMAccountName=" & c(1) & ")", "distinguishedName"))
                    Assert.Equal(c(2), Valor("(sAMAccountName=" & c(1) & ")", "description"))
                    Assert.Contains("(A;;RPWP;;;BG)", Permisos("CN=" & c(0) & "," & sub2))
                Next
                Assert.Equal("910000555", Valor("(sAMAccountName=Copia de t5-cpu)", "telephoneNumber"))
                Assert.Contains("CN=t5-cpg," & sub2, Usuario.Directorio("(sAMAccountName=Copia de t5-cpu)", "memberOf"))
                Assert.Contains("CN=t5-cpg," & sub2, Usuario.Directorio("(sAMAccountName=Copia de t5-cppc$)", "memberOf"))
                Assert.Equal(Valor("(cn=t5-cpg)", "groupType"), Valor("(cn=Copia de t5-cpg)", "groupType"))
                Assert.Equal(4, Usuario.Directorio("(cn=Copia de t5-cpg)", "member").Count)
                Assert.Contains(Lineas("-------Copiar Usuario-------", "El usuario tiene que cambiar el password en el siguiente acceso", "usuario copiado"), Log(desde))
                Assert.Contains(Lineas("-------Copiar Equipo-------", "equipo copiado"), Log(desde))
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub CopyRefusesALongNameAndACopyThatExists()
        Dim ou = Preparar("cr", "dn: CN=t5-crlargo12,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-crlargo12" & vbLf & vbLf &
                                "dn: CN=t5-crpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-crpc$" & vbLf & vbLf &
                                "dn: CN=Copia de t5-crpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: Copia de t5-crpc$")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Elegir(a, "t5-crlargo12", "Copiar")
                Elegir(a, "t5-crpc", "Copiar")
                Assert.Equal({"No se puede copiar el usuario porque su nombre de Login no puede pasar de once caracteres",
                              "El equipo Copia de t5-crpcya existe"}, u.Mensajes)
                Assert.Equal(3, a.DataGridView1.Rows.Count)
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OpensThePropertiesAndTheExchangeTasksOfTheSelectedObject()
        Dim ou = Preparar("pr", "dn: CN=t5-pru,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-pru" & vbLf & "userAccountControl: 544" & vbLf & "description: Usuario t5" & vbLf & vbLf &
                                "dn: CN=t5-prd,{0}" & vbLf & "objectClass: user" & vbLf & "sAMAccountName: t5-prd" & vbLf & vbLf &
                                "dn: CN=t5-prg,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-prg" & vbLf & "description: Grupo t5" & vbLf & vbLf &
                                "dn: CN=t5-prpc,{0}" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t5-prpc$" & vbLf & "description: Equipo t5")
        Using u As New Usuario()
            Dim a = Abrir(ou)
            Try
                Elegir(a, "t5-pru", "Propiedades")
                Elegir(a, "t5-prg", "Propiedades")
                Elegir(a, "t5-prpc", "Propiedades")
                Assert.Equal("Usuario t5", Usuario.Control(a.OwnedForms.OfType(Of UserProperties)().Single(), "DescriptionTextBox").Text)
                Assert.Equal("Grupo t5", Usuario.Control(a.OwnedForms.OfType(Of PropiedadesGrupo)().Single(), "DescriptionTextBox").Text)
                Assert.Equal("Equipo t5", Usuario.Control(a.OwnedForms.OfType(Of PropiedadesEquipo)().Single(), "DescriptionTextBox").Text)
                Dim tareas As New List(Of String)
                u.Cuando("TareasExch", Sub(f)
                                           tareas.Add(CType(Usuario.Control(f, "TareasListView"), ListView).Items(0).Text)
                                           Usuario.Pulsar(f, "CancelButton")
                                       End Sub)
                Elegir(a, "t5-pru", "Tareas Exchange")
                Elegir(a, "t5-prg", "Tareas Exchange")
                Elegir(a, "t5-prd", "Tareas Exchange")
                Assert.Equal({"Crear Buzón", "Establecer correo"}, tareas)
                Assert.Equal({"No se pueden realizar tareas relacionadas con Exchange cuando el usuario está deshabilitado"}, u.Mensajes)
            Finally
                Cerrar(a)
                Borrar(ou)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub F5TheMenuAndTheToolbarShowTheObjectsThatCameAndWent()
        Dim ou = Preparar("rf", "dn: CN=t5-rf0,{0}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-rf0")
        Dim a = Abrir(ou)
        Try
            Dim f5 As Action = Sub() GetType(Arbol).GetMethod("Arbol_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(a, {a, New KeyEventArgs(Keys.F5)})
            Dim refrescos = {f5, Sub() Usuario.Menu(a, "ActualizarToolStripMenuItem"), Sub() Usuario.Menu(a, "RefreshToolStripButton")}
            For i = 1 To 3
                Herramienta("ldapadd", Admin, String.Format("dn: CN=t5-rf{0},{1}" & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t5-rf{0}" & vbLf, i, ou))
                Borrar(String.Format("CN=t5-rf{0},{1}", i - 1, ou))
                refrescos(i - 1)()
                Assert.Equal({"t5-rf" & i}, From r As DataGridViewRow In a.DataGridView1.Rows Select CStr(r.Cells("HiddenName").Value))
                Assert.Equal(ou & " 1", a.Label1.Text)
            Next
        Finally
            Cerrar(a)
            Borrar(ou)
        End Try
    End Sub
End Class
