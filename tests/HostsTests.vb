' R1-R3, P1, P2: shared folders on the file servers, IE proxy and profiles on the PCs, on the host
' world of stubs/domain (\\HOST\x is /HOST/x). Each test puts back what it changed there.
Imports System.IO

Public Class HostsTests
    ''' <summary>
    ''' Root of the profile folders on PC02 in the host world of stubs, as a rooted path. It ends in
    ''' a slash because the tests append a profile name to it directly.
    ''' </summary>
    Private Const Perfiles As String = "/PC02/C$/Documents and Settings/"

    ''' <summary>The shared-folders tool as AdminTool opens it (its default instance, which the name
    ''' dialog answers to), with the server picked from its list.</summary>
    Private Shared Function Abrir(ByVal servidor As String) As recursosCompartidosArbol
        ' Called before the form is reached, as the other openers in these tests also do.
        Usuario.Iniciar()
        ' Uses the default instance rather than New, so this object is the same one the name
        ' dialog reaches.
        Dim r = WindowsApplication1.My.MyProject.Forms.recursosCompartidosArbol
        r.Show()
        ' The drop-down is opened and closed before choosing, as a user's click does, so any
        ' handler tied to the drop-down has run before the selection.
        r.ServerComboBox.DroppedDown = True
        r.ServerComboBox.DroppedDown = False
        ' The tests read TreeView1 as soon as Abrir returns, so choosing the server must have
        ' filled the tree by then.
        r.ServerComboBox.SelectedItem = servidor
        Return r
    End Function

    ''' <summary>Closes the tool and drops the dialogs it opened, while their owner is there.</summary>
    Private Shared Sub Cerrar(ByVal r As recursosCompartidosArbol)
        ' Assigning Nothing to a My.Forms default instance disposes it, so the next test gets a
        ' new dialog instead of one left in a used state.
        WindowsApplication1.My.MyProject.Forms.NombreNuevaCarpeta = Nothing
        WindowsApplication1.My.MyProject.Forms.SeguridadCarpeta = Nothing
        ' r can still be Nothing when a test failed before Abrir returned.
        If r IsNot Nothing Then r.Close()
    End Sub

    ''' <summary>Selects the tree's folders one after the other, as clicks down the tree do.</summary>
    Private Shared Sub Ir(ByVal r As recursosCompartidosArbol, ByVal ParamArray carpetas As String())
        For Each c In carpetas
            ' Find searches all levels by node Name, so the keys are full UNC paths. Index (0)
            ' throws when the folder is not in the tree, and the test fails at that step. Callers
            ' pass each ancestor first, as clicks down the tree would.
            r.TreeView1.SelectedNode = r.TreeView1.Nodes.Find(c, True)(0)
        Next
    End Sub

    Private Shared Function Hijos(ByVal n As TreeNode) As String()
        ' Gives only the direct children's Text, in tree order; a leaf gives an empty array.
        Return (From h As TreeNode In n.Nodes Select h.Text).ToArray()
    End Function

    Private Shared Sub Nombre(ByVal f As Form, ByVal texto As String)
        ' Fills the open dialog and accepts it. A refused name leaves the dialog up, so the same f
        ' can be answered again.
        Usuario.Control(f, "NombreTextBox").Text = texto
        Usuario.Pulsar(f, "AcceptButton")
    End Sub

    ''' <summary>The day's log of the program (GenericClass.Log), as it stands.</summary>
    Private Shared Function Registro() As String
        ' Year, month and day are joined without zero padding, so month 3 and day 5 end in "35)".
        ' A test that runs past midnight reads the next day's file.
        Dim f = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Log", "AdmintoolLog(" & Now.Year & Now.Month & Now.Day & ").txt")
        ' A missing log reads as "", so a length taken before the program first writes is 0 and
        ' Substring(antes) still works.
        Return If(File.Exists(f), File.ReadAllText(f), "")
    End Function

    Private Shared Sub Ldap(ByVal orden As String, ByVal entrada As String)
        ' Runs an LDAP command-line tool bound as the administrator, with the entry or DN fed on
        ' standard input.
        Dim p = Process.Start(New ProcessStartInfo(orden, "-x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1") With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        p.StandardInput.WriteLine(entrada)
        p.StandardInput.Close()
        ' Waits so the directory change is done before the test goes on.
        p.WaitForExit()
    End Sub

    <Fact>
    Public Sub ListsTheFileServersTheirSharesAndFoldersAndCopiesAPath()
        Dim r = Abrir("FS01")
        Try
            ' The combo holds the server names as strings.
            Dim servidores = r.ServerComboBox.Items.Cast(Of String)()
            Assert.Contains("FS01", servidores)
            Assert.Contains("FS02", servidores)
            ' Only file servers are listed, not every computer in the directory.
            Assert.DoesNotContain("PC01", servidores)
            ' The root node is found by its key "server", and its children are the server's
            ' shares.
            Assert.Equal({"Datos", "Publico"}, Hijos(r.TreeView1.Nodes("server")))
            Ir(r, "\\FS01\Datos", "\\FS01\Datos\Ventas")
            Assert.Equal({"2008", "2009"}, Hijos(r.TreeView1.SelectedNode))
            Ir(r, "\\FS01\Datos\Ventas\2009")
            ' Label2 shows the UNC path of the folder last selected.
            Assert.Equal("\\FS01\Datos\Ventas\2009", r.Label2.Text)
            Usuario.Menu(r, "CopiarDirecciónDeLaCarpetaAlPortapapelesToolStripMenuItem")
            ' Clipboard.GetText needs the test on an STA thread, as all WinForms clipboard calls
            ' do.
            Assert.Equal("\\FS01\Datos\Ventas\2009", Clipboard.GetText())
        Finally
            Cerrar(r)
        End Try
    End Sub

    <Fact>
    Public Sub CreatesRenamesAndDeletesAFolderAndLogsEachStep()
        ' u records the program's message boxes in Mensajes and answers the dialogs registered
        ' with Cuando.
        Using u As New Usuario()
            Dim r = Abrir("FS02")
            Try
                ' The log's length before the steps, so that Substring(antes) later holds only
                ' this test's lines.
                Dim antes = Registro().Length
                Ir(r, "\\FS02\Proyectos")
                ' The answer is registered before the click that opens the dialog.
                u.Cuando("NombreNuevaCarpeta", Sub(f) Nombre(f, "t10-Sevilla"))
                Usuario.Pulsar(r, "AddButton")
                ' \\FS02\Proyectos on the tool's side is /FS02/Proyectos in the stub world.
                Assert.True(Directory.Exists("/FS02/Proyectos/t10-Sevilla"))
                ' After a change the tree is rebuilt, so the path is selected again from the share
                ' down.
                Ir(r, "\\FS02\Proyectos", "\\FS02\Proyectos\t10-Sevilla")
                u.Cuando("NombreNuevaCarpeta", Sub(f) Nombre(f, "t10-Sevilla2010"))
                Usuario.Menu(r, "RenombrarCarpetaToolStripMenuItem")
                Assert.False(Directory.Exists("/FS02/Proyectos/t10-Sevilla"))
                Assert.True(Directory.Exists("/FS02/Proyectos/t10-Sevilla2010"))
                Ir(r, "\\FS02\Proyectos", "\\FS02\Proyectos\t10-Sevilla2010")
                Usuario.Pulsar(r, "deleteButton")
                Assert.False(Directory.Exists("/FS02/Proyectos/t10-Sevilla2010"))
                Usuario.Pulsar(r, "deleteButton") ' again, no folder clicked in the rebuilt tree
                Assert.Equal({"Se ha de seleccionar una carpeta dentro de los recursos compartidos del servidor"}, u.Mensajes)
                Dim log = Registro().Substring(antes)
                Dim lineas = {"-------Añadir carpeta en recurso compartido-------", "Nombre de nueva carpeta:t10-Sevilla", "dirección de nueva carpeta:\\FS02\Proyectos", "Carpeta creada",
                              "-------Renombrar carpeta en recurso compartido-------", "Nombre nuevo para la carpeta:t10-Sevilla2010", "dirección de la carpeta:\\FS02\Proyectos\t10-Sevilla", "Nombre de la carpeta cambiado",
                              "-------Eliminar carpeta en recurso compartido-------", "dirección de la carpeta:\\FS02\Proyectos\t10-Sevilla2010", "Carpeta eliminada"}
                ' Each search starts where the previous line was found, so the log must hold the
                ' lines in this order.
                Dim desde = 0
                For Each l In lineas
                    desde = log.IndexOf(l, desde)
                    Assert.True(desde >= 0, "falta en el log: " & l)
                Next
                Assert.Contains(Environment.UserDomainName & "\" & Environment.UserName, log.Split(ControlChars.Lf))
            Finally
                Cerrar(r)
                ' Both names are checked, because the test may have stopped before or after the
                ' rename.
                For Each d In {"/FS02/Proyectos/t10-Sevilla", "/FS02/Proyectos/t10-Sevilla2010"}
                    If Directory.Exists(d) Then Directory.Delete(d, True)
                Next
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub RefusesAnEmptyOrTakenFolderNameAndDeletingAShare()
        Using u As New Usuario()
            Dim r As recursosCompartidosArbol = Nothing
            Try
                ' Created before the tool opens so that the folder is in the tree.
                Directory.CreateDirectory("/FS02/Proyectos/t10-Toledo")
                r = Abrir("FS02")
                Dim antes = Registro().Length
                Ir(r, "\\FS02\Proyectos", "\\FS02\Proyectos\t10-Toledo")
                u.Cuando("NombreNuevaCarpeta", Sub(f)
                                                   ' The empty name gives the first message and the
                                                   ' dialog stays open. "Madrid" already exists in the
                                                   ' stub share, so the rename fails with the second
                                                   ' message.
                                                   Nombre(f, "")
                                                   Nombre(f, "Madrid")
                                               End Sub)
                Usuario.Menu(r, "RenombrarCarpetaToolStripMenuItem")
                ' Selecting the share itself and deleting gives the third message.
                Ir(r, "\\FS02\Proyectos")
                Usuario.Pulsar(r, "deleteButton")
                Assert.Equal(3, u.Mensajes.Count)
                Assert.Equal("El nombre no puede ser un texto vacío", u.Mensajes(0))
                Assert.StartsWith("Error al renombrar la carpeta ", u.Mensajes(1))
                Assert.Equal("No se puede eliminar un Recurso Compartido", u.Mensajes(2))
                Assert.True(Directory.Exists("/FS02/Proyectos/t10-Toledo"))
                Assert.True(Directory.Exists("/FS02/Proyectos/Madrid"))
                ' A failed rename must not log the success line.
                Assert.DoesNotContain("Nombre de la carpeta cambiado", Registro().Substring(antes))
            Finally
                Cerrar(r)
                ' Only the test's own folder is removed, because Madrid belongs to the stub world.
                Directory.Delete("/FS02/Proyectos/t10-Toledo", True)
            End Try
        End Using
    End Sub

    ''' <summary>R3 cannot run here (NTFS permissions under Mono): the dialog gives the program's own
    ''' message and closes, and the tool goes on.</summary>
    <Fact>
    Public Sub FolderPermissionsGiveTheProgramsMessageAndTheToolGoesOn()
        Using u As New Usuario()
            Dim r = Abrir("FS01")
            ' Set only if the permissions dialog ever appears.
            Dim abierto = False
            u.Cuando("SeguridadCarpeta", Sub(f)
                                             abierto = True
                                             Usuario.Pulsar(f, "CancelButton")
                                         End Sub)
            Try
                Ir(r, "\\FS01\Datos", "\\FS01\Datos\Ventas")
                Usuario.Menu(r, "SeguridadToolStripMenuItem")
                Assert.Single(u.Mensajes)
                Assert.StartsWith("Error al obtener los objetos que poseen permisos sobre la carpeta ", u.Mensajes(0))
                Assert.False(abierto)
                Assert.True(r.Visible)
                ' After the error the tool still reacts to the tree.
                Ir(r, "\\FS01\Datos\Ventas\2008")
                Assert.Equal("\\FS01\Datos\Ventas\2008", r.Label2.Text)
            Finally
                Cerrar(r)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub LoadsAndSavesAPcsProxySettings()
        ' The PC's registry stub is saved first and written back in Finally.
        Dim valoresPC01 = File.ReadAllText("/PC01/Registro.txt")
        Usuario.Iniciar()
        Dim ie As New IExplorer()
        ie.Show()
        Try
            Dim antes = Registro().Length
            ie.ComputerTextBox.Text = "PC01"
            Usuario.Pulsar(ie, "SearchButton")
            Assert.True(ie.EnabledRadioButton.Checked)
            Assert.Equal({"proxy.ejemplo.test", "8080", "*.ejemplo.test"}, {ie.ProxyTextBox.Text, ie.PortTextBox.Text, ie.ExceptionsTextBox.Text})
            ie.DisabledRadioButton.Checked = True
            ie.ProxyTextBox.Text = "cache.ejemplo.test"
            ie.PortTextBox.Text = "3128"
            ie.ExceptionsTextBox.Text = "*.ejemplo.test;intranet"
            Usuario.Pulsar(ie, "AcceptButton")
            ' Each line is tab-separated, with the value name in field 1 and its data in field 3.
            ' ToDictionary throws if a name appears twice.
            Dim valores = File.ReadAllLines("/PC01/Registro.txt").Select(Function(l) l.Split(ControlChars.Tab)).ToDictionary(Function(c) c(1), Function(c) c(3))
            ' Disabled gives "0". Server and port are joined with a colon, and ";<local>" is
            ' appended to the exceptions.
            Assert.Equal("0", valores("ProxyEnable"))
            Assert.Equal("cache.ejemplo.test:3128", valores("ProxyServer"))
            Assert.Equal("*.ejemplo.test;intranet;<local>", valores("ProxyOverride"))
            Assert.Contains("Nombre del equipo:PC01", Registro().Substring(antes))
            Assert.Contains("Proxy:cache.ejemplo.test", Registro().Substring(antes))
        Finally
            ie.Close()
            File.WriteAllText("/PC01/Registro.txt", valoresPC01)
        End Try
    End Sub

    <Fact>
    Public Sub RenamesAProfileAndRefusesAMissingOrTakenOne()
        Using u As New Usuario()
            Usuario.Iniciar()
            Dim rp As New RenombrarPerfil()
            rp.Show()
            Try
                ' The profile folder is made after the form is shown; it is deleted or renamed in
                ' Finally.
                Directory.CreateDirectory(Perfiles & "t10-perfil")
                Dim antes = Registro().Length
                ' Three tries in turn: a profile that is missing, a new name already taken by
                ' another profile, and a valid rename.
                For Each intento In {New String() {"PC02", "t10-nadie", "t10-otro"}, New String() {"PC02", "t10-perfil", "pmartin"}, New String() {"PC02", "t10-perfil", "t10-perfil2"}}
                    rp.ComputerTextBox.Text = intento(0)
                    rp.PerfilTextBox.Text = intento(1)
                    rp.NuevoPerfilTextBox.Text = intento(2)
                    Usuario.Pulsar(rp, "AceptarButton")
                Next
                ' The valid third try adds no message.
                Assert.Equal({"El perfil t10-nadie no existe en el equipo PC02", "Ya existe un perfil pmartin en el equipo PC02"}, u.Mensajes)
                Assert.False(Directory.Exists(Perfiles & "t10-perfil"))
                Assert.True(Directory.Exists(Perfiles & "t10-perfil2"))
                ' The profile whose name was refused is left in place.
                Assert.True(Directory.Exists(Perfiles & "pmartin"))
                ' The three log lines are consecutive and joined with vbNewLine.
                Assert.Contains("Perfil: t10-perfil nuevo nombre: t10-perfil2" & vbNewLine & "Renombrar..." & vbNewLine & "Perfil renombrado", Registro().Substring(antes))
            Finally
                rp.Close()
                For Each d In {"t10-perfil", "t10-perfil2"}
                    If Directory.Exists(Perfiles & d) Then Directory.Delete(Perfiles & d, True)
                Next
            End Try
        End Using
    End Sub

    ''' <summary>A file server in the directory that does not answer, and a PC that is not there.</summary>
    <Fact>
    Public Sub AnUnreachableHostGivesTheProgramsMessage()
        ' Adds a computer entry for a server that has no folder in the stub world. The tool then
        ' lists it but cannot reach it. The entry must exist before Abrir lists the servers.
        Ldap("ldapadd", "dn: CN=t10-FS09,CN=Computers,DC=ejemplo,DC=test" & vbLf & "objectClass: computer" & vbLf & "sAMAccountName: t10-FS09$" & vbLf & "operatingSystem: Windows Server 2003")
        Using u As New Usuario()
            Dim r As recursosCompartidosArbol = Nothing
            ' Both forms are created before Try so that Finally can close them whatever step
            ' fails.
            Dim ie As New IExplorer()
            Dim rp As New RenombrarPerfil()
            Try
                r = Abrir("t10-FS09")
                ' An unreachable server leaves the tree with no shares.
                Assert.Empty(Hijos(r.TreeView1.Nodes("server")))
                ie.Show()
                ie.ComputerTextBox.Text = "PC09"
                Usuario.Pulsar(ie, "SearchButton")
                ' Accepting after the failed search gives the message that no computer is set.
                Usuario.Pulsar(ie, "AcceptButton")
                rp.Show()
                rp.ComputerTextBox.Text = "PC09"
                rp.PerfilTextBox.Text = "pmartin"
                rp.NuevoPerfilTextBox.Text = "t10-pmartin"
                Usuario.Pulsar(rp, "AceptarButton")
                ' The messages come in the order of the actions.
                Assert.Equal({"An error occured while querying for WMI data: El servidor RPC no está disponible. (t10-FS09)",
                              "El nombre que se ha insertado para cargar los datos de internet explorer no es válido: El servidor RPC no está disponible. (PC09)",
                              "No se ha establecido el equipo al que pertenece el Internet Explorer a configurar",
                              "El perfil pmartin no existe en el equipo PC09"}, u.Mensajes)
            Finally
                Cerrar(r)
                ie.Close()
                rp.Close()
                ' Removes the entry added at the start; ldapdelete reads the DN from standard
                ' input.
                Ldap("ldapdelete", "CN=t10-FS09,CN=Computers,DC=ejemplo,DC=test")
            End Try
        End Using
    End Sub
End Class
