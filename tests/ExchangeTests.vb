' X1-X5, U7 and G6: the Exchange tasks and the Exchange tabs of users and groups, run from Arbol as
' the program opens them, on objects of their own (prefix t9-) in OU=t9-Pruebas, made with ldapadd
' before each test and removed after it.
Imports System.Linq
Imports System.Reflection
Imports System.Security.AccessControl

''' <summary>
''' xUnit creates one instance per test. The constructor adds the t9- objects, and Dispose closes
''' the forms and deletes the objects, so each test starts from the same directory state.
''' </summary>
Public Class ExchangeTests
    Implements IDisposable

    ''' <summary>
    ''' Every object of the class lives under this OU, so one recursive delete removes them all.
    ''' </summary>
    Private Const Ou As String = "OU=t9-Pruebas,DC=ejemplo,DC=test"
    ''' <summary>
    ''' The administrative-group prefix shared by the legacyExchangeDN and msExchHomeServerName
    ''' values.
    ''' </summary>
    Private Const Ag As String = "/o=Ejemplo/ou=Primer grupo administrativo"
    ''' <summary>
    ''' The homeMDB of the store the setup puts mailboxes in. Tests derive other stores from it by
    ''' text replacement: "buzones 2 (" for a second store, and EXCH02 for the other server.
    ''' </summary>
    Private Const Mdb As String = "CN=Almacen de buzones (EXCH01),CN=Primer grupo de almacenamiento,CN=InformationStore,CN=EXCH01,CN=Servers,CN=Primer grupo administrativo,CN=Administrative Groups,CN=Ejemplo,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=ejemplo,DC=test"
    ''' <summary>
    ''' Disposed in Dispose. Its Mensajes list is what the message assertions read.
    ''' </summary>
    Private ReadOnly u As New Usuario()
    ''' <summary>
    ''' Set by Abrir, while p is set by Propiedades, so Dispose closes whichever forms a test
    ''' opened.
    ''' </summary>
    Private a As Arbol
    Private p As Form

    ''' <summary>t9-nuevo and t9-off (disabled): no mailbox. t9-buzon: a mailbox as Exchange leaves it
    ''' (SELF may read and use it). t9-otro: mail and homeMDB, as the picker lists mailboxes.
    ''' t9-rem (cn "T9 Remitente"): a plain user. t9-grupo: a group with mail and one address.</summary>
    Public Sub New()
        ' Entries left by a run that stopped before Dispose would make ldapadd fail, so the OU is
        ' removed first. Ldap ignores the exit code of ldapdelete, so a missing OU does no harm.
        Borrar()
        ' unicodePwd takes the password wrapped in double quotes and encoded as UTF-16LE. The "::"
        ' below marks the value as base64.
        Dim clave = Convert.ToBase64String(Text.Encoding.Unicode.GetBytes("""T9.Clave.1"""))
        Dim ldif = "dn: " & Ou & vbLf & "objectClass: organizationalUnit" & vbLf
        ' Each spec is sam/cn/userAccountControl/kind. An empty kind adds no mail attributes; "0"
        ' adds mail and homeMDB; "1" adds those plus home server, default limits and a mailbox
        ' security descriptor. 514 is 512 with the disable flag 2 set.
        For Each usu In {"t9-nuevo/t9-nuevo/512/", "t9-off/t9-off/514/", "t9-buzon/t9-buzon/512/1", "t9-otro/t9-otro/512/0", "t9-rem/T9 Remitente/512/"}
            Dim c = usu.Split("/"c)
            ' {0} is the sam, {1} the cn, {2} the account control, {3} the OU, {4} a line feed and
            ' {5} the password. Each entry starts with a line feed, giving the blank line LDIF
            ' needs between entries. "t9-rem/T9 Remitente/512/" yields CN=T9 Remitente with
            ' sAMAccountName t9-rem.
            ldif &= String.Format("{4}dn: CN={1},{3}{4}objectClass: user{4}sAMAccountName: {0}{4}userPrincipalName: {0}@ejemplo.test{4}unicodePwd:: {5}{4}userAccountControl: {2}{4}", c(0), c(1), c(2), Ou, vbLf, clave)
            If c(3) <> "" Then ldif &= Correo(c(0)) & "homeMDB: " & Mdb & vbLf
            If c(3) = "1" Then ldif &= "msExchHomeServerName: " & Ag & "/cn=Configuration/cn=Servers/cn=EXCH01" & vbLf & "mDBUseDefaults: TRUE" & vbLf &
                "msExchMailboxSecurityDescriptor:: AQAEgBQAAAAkAAAAAAAAADQAAAABAgAAAAAABSAAAAAgAgAAAQIAAAAAAAUgAAAAIAIAAAQAHAABAAAAAAAUAAEAAgABAQAAAAAABQoAAAA=" & vbLf
        Next
        ' The OU entry is first in the stream because ldapadd adds entries in order and each child
        ' needs its parent. The group follows after one more blank line.
        Ldap("ldapadd", ldif & vbLf & "dn: " & Dn("t9-grupo") & vbLf & "objectClass: group" & vbLf & "sAMAccountName: t9-grupo" & vbLf & "groupType: 8" & vbLf & Correo("t9-grupo"))
    End Sub

    Private Shared Function Correo(ByVal nick As String) As String
        Return String.Format("mailNickname: {0}{1}legacyExchangeDN: {2}/cn=Recipients/cn={0}{1}mail: {0}@ejemplo.test{1}proxyAddresses: SMTP:{0}@ejemplo.test{1}", nick, vbLf, Ag)
    End Function

    Private Shared Sub Borrar()
        ' -r deletes the OU with its whole subtree.
        Ldap("ldapdelete", Nothing, "-r """ & Ou & """")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The dialogs the program keeps (default instances) go before their owners do.
        With WindowsApplication1.My.MyProject.Forms
            ' Assigning Nothing to a My.Forms default instance disposes it, so the next access
            ' creates a fresh form.
            .TareasExch = Nothing
            .RestriccionesEnvio = Nothing
            .OpcionesEnvio = Nothing
            .LimitesAlmacenamiento = Nothing
            .PermisosBuzon = Nothing
            .email = Nothing
            .Añadir = Nothing
        End With
        ' Properties close before Arbol, and the directory is emptied last, once no form that
        ' could still write to it is open.
        If p IsNot Nothing Then p.Close()
        If a IsNot Nothing Then a.Close()
        u.Dispose()
        Borrar()
    End Sub

    Private Shared Function Ldap(ByVal programa As String, ByVal entrada As String, Optional ByVal args As String = "") As String
        ' -x binds simply to the local server as the domain administrator. args carries each
        ' tool's own options, base, filter or DN.
        Dim pr = Process.Start(New ProcessStartInfo(programa, "-x -H ldap://localhost -D Administrator@ejemplo.test -w Admin.Pass1 " & args) With {.UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True})
        If entrada IsNot Nothing Then pr.StandardInput.Write(entrada)
        ' Stdin is closed even with no input, so a tool that reads it sees end of input instead of
        ' waiting.
        pr.StandardInput.Close()
        Dim salida = pr.StandardOutput.ReadToEnd()
        Dim fallo = pr.StandardError.ReadToEnd()
        pr.WaitForExit()
        ' A failure of any other tool throws with its error output. Stdout is returned for
        ' ldapsearch callers.
        If pr.ExitCode <> 0 AndAlso programa <> "ldapdelete" Then Throw New Exception(programa & ": " & fallo)
        Return salida
    End Function

    ''' <summary>ldapmodify on CN=cn: the change lines, "-" between attributes.</summary>
    Private Shared Sub Cambiar(ByVal cn As String, ByVal ParamArray lineas() As String)
        ' Cambiar("t9-grupo", "delete: legacyExchangeDN", "-", "delete: mailNickname") sends the
        ' dn, "changetype: modify" and those three lines. cn is the RDN value, so callers pass T9
        ' Remitente, not t9-rem.
        Ldap("ldapmodify", "dn: " & Dn(cn) & vbLf & "changetype: modify" & vbLf & String.Join(vbLf, lineas) & vbLf)
    End Sub

    Private Shared Function Valor(ByVal sam As String, ByVal atributo As String) As List(Of String)
        ' Searches by sAMAccountName under the OU for one attribute. The tests read an empty list
        ' as the attribute being absent and compare values in the order returned.
        Return Usuario.Directorio("(sAMAccountName=" & sam & ")", atributo, Ou)
    End Function

    Private Shared Function Dn(ByVal cn As String) As String
        Return "CN=" & cn & "," & Ou
    End Function

    ''' <summary>The access masks of the ACEs for quien in the rights of sam's mailbox.</summary>
    Private Shared Function Derechos(ByVal sam As String, ByVal quien As String) As List(Of Integer)
        ' leer runs ldapsearch with -LLL and no wrapping, so each value sits on one line. Binary
        ' values come as "name:: base64", so the first such line is taken and the name plus ":: "
        ' (length + 3) is cut before decoding. A missing attribute makes First throw.
        Dim leer = Function(s As String, at As String) Convert.FromBase64String(Ldap("ldapsearch", Nothing, "-LLL -o ldif-wrap=no -b """ & Ou & """ ""(sAMAccountName=" & s & ")"" " & at).Split(CChar(vbLf)).First(Function(l) l.StartsWith(at & ":: ")).Substring(at.Length + 3))
        Dim sid = New Security.Principal.SecurityIdentifier(leer(quien, "objectSid"), 0)
        ' Only CommonAce entries of the DACL whose SID equals quien's are kept. An empty list
        ' means no ACE names quien directly.
        Return (From ace In New RawSecurityDescriptor(leer(sam, "msExchMailboxSecurityDescriptor"), 0).DiscretionaryAcl.OfType(Of CommonAce)()
                Where ace.SecurityIdentifier = sid Select ace.AccessMask).ToList()
    End Function

    ''' <summary>Arbol as AdminTool opens it (its default instance, whose owned forms the picker and the
    ''' email dialog answer), showing OU=t9-Pruebas.</summary>
    Private Function Abrir() As Arbol
        ' Also kept in a so Dispose closes it.
        a = WindowsApplication1.My.MyProject.Forms.Arbol
        a.Show()
        ' Opens the test OU so the grid lists the t9- objects Seleccionar looks for.
        ArbolTests.AbrirContenedor(a, Ou)
        Return a
    End Function

    ''' <summary>The properties of nombre, opened from Arbol; menu: the tab shown first.</summary>
    Private Function Propiedades(Of T As Form)(ByVal nombre As String, ByVal menu As String) As T
        ArbolTests.Seleccionar(Abrir(), nombre)
        Usuario.Menu(a, "Properties")
        ' Last takes the most recently opened form of that type, the one Properties just opened. p
        ' keeps it for later clicks and for Dispose.
        p = Application.OpenForms.OfType(Of T)().Last()
        Exchange(p, menu)
        Return CType(p, T)
    End Function

    ''' <summary>Clicks "Exchange" in the toolbar of the properties and, in the menu it opens, the item.</summary>
    Private Shared Sub Exchange(ByVal f As Form, ByVal item As String)
        ' The split button is not public, so it is read by reflection as a non-public instance
        ' property.
        Dim boton = CType(f.GetType().GetProperty("ExchangeToolStripSplitButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ToolStripSplitButton)
        boton.PerformClick()
        ' The click is expected to open the drop-down. The assertion keeps the item click from
        ' going to a closed menu.
        Assert.True(boton.DropDown.Visible)
        ' DropDownItems is indexed by the item's Name.
        boton.DropDownItems(item).PerformClick()
    End Sub

    ''' <summary>The Exchange tasks of nombre: picks the task, fills its page, presses Siguiente to the end.</summary>
    Private Sub Tarea(ByVal nombre As String, ByVal tarea As String, Optional ByVal rellenar As Action(Of Form) = Nothing)
        u.Cuando("TareasExch",
            Sub(f)
                ' The task is found by its visible text, and First throws if the list lacks it.
                CType(Usuario.Control(f, "TareasListView"), ListView).Items.Cast(Of ListViewItem)().First(Function(i) i.Text = tarea).Selected = True
                Usuario.Pulsar(f, "NextButton")
                ' rellenar runs on the page the first Next shows. It may press Next itself, as the
                ' group-mail test does.
                If rellenar IsNot Nothing Then rellenar(f)
                ' Up to four more presses, each only while the wizard is still shown, so shorter
                ' wizards stop once they close.
                For i = 1 To 4
                    If f.Visible Then Usuario.Pulsar(f, "NextButton")
                Next
            End Sub)
        For i = 1 To 4 ' the user sees the wizard close before opening it again
            Threading.Thread.Sleep(60)
            Application.DoEvents()
        Next
        ' Selecting after the wait makes the menu act on nombre.
        ArbolTests.Seleccionar(a, nombre)
        Usuario.Menu(a, "ExchangeTasks")
    End Sub

    ''' <summary>The picker (Añadir): searches for sam and accepts the first result.</summary>
    Private Sub Elegir(ByVal sam As String)
        u.Cuando("Añadir",
            Sub(f)
                Usuario.Control(f, "ToSearchTextBox").Text = sam
                Usuario.Pulsar(f, "SearchButton")
                ' The first result is taken, so the search text must bring the wanted object up
                ' first.
                Lista(f, "ResultsListView").Items(0).Selected = True
                Usuario.Pulsar(f, "AcceptButton")
            End Sub)
    End Sub

    ''' <summary>The email dialog: types the address and accepts (and cancels if it stays open).</summary>
    Private Sub Direccion(ByVal direccion As String)
        u.Cuando("email",
            Sub(f)
                Usuario.Control(f, "mailTextBox").Text = direccion
                Usuario.Pulsar(f, "AcceptButton")
                ' A refused address keeps the dialog open. Cancel closes it so the caller goes on,
                ' and the address list keeps its old entries.
                If f.Visible Then Usuario.Pulsar(f, "CancelButton")
            End Sub)
    End Sub

    Private Shared Sub Marcar(ByVal f As Form, ByVal ParamArray nombres() As String)
        For Each n In nombres
            ' The cast to Object makes Checked late-bound, so one call serves both CheckBox and
            ' RadioButton controls.
            CType(Usuario.Control(f, n), Object).Checked = True
        Next
    End Sub

    Private Shared Function Lista(ByVal f As Form, ByVal nombre As String) As ListView
        Return CType(Usuario.Control(f, nombre), ListView)
    End Function

    Private Shared Sub Elegido(ByVal combo As ComboBox, ByVal elemento As Object)
        ' An Integer picks by position, as 0 for the first entry. Anything else selects the equal
        ' item, as "EXCH01".
        If TypeOf elemento Is Integer Then combo.SelectedIndex = elemento Else combo.SelectedItem = elemento
    End Sub

    <Fact>
    Public Sub TareasExchangeCreaMueveYEliminaElBuzonDeUnUsuario()
        Abrir()
        Tarea("t9-nuevo", "Crear Buzón",
            Sub(f)
                Usuario.Control(f, "AliasTextBox").Text = "t9alias"
                Elegido(Usuario.Control(f, "ServerComboBox"), "EXCH01")
                Elegido(Usuario.Control(f, "MailboxStoreComboBox"), "Primer grupo de almacenamiento/Almacen de buzones 2 (EXCH01)")
            End Sub)
        ' The second store gives Mdb with "Almacen de buzones (" turned into "Almacen de buzones 2
        ' (", the rest unchanged.
        Assert.Equal({Mdb.Replace("buzones (", "buzones 2 (")}, Valor("t9-nuevo", "homeMDB"))
        Assert.Equal({Ag & "/cn=Configuration/cn=Servers/cn=EXCH01"}, Valor("t9-nuevo", "msExchHomeServerName"))
        ' legacyExchangeDN and proxyAddresses come from the sAMAccountName t9-nuevo, while
        ' mailNickname takes the typed alias.
        Assert.Equal({Ag & "/cn=Recipients/cn=t9-nuevo"}, Valor("t9-nuevo", "legacyExchangeDN"))
        Assert.Equal({"SMTP:t9-nuevo@ejemplo.test"}, Valor("t9-nuevo", "proxyAddresses"))
        Assert.Equal({"t9alias"}, Valor("t9-nuevo", "mailNickname"))
        Assert.Single(Valor("t9-nuevo", "msExchMailboxGuid"))

        Tarea("t9-nuevo", "Mover Buzón",
            Sub(f)
                Elegido(Usuario.Control(f, "ServerMComboBox"), "EXCH02")
                ' Index 0 is the first store listed for EXCH02. The expected homeMDB replaces both
                ' EXCH01 occurrences, in the store name and in the server CN.
                Elegido(Usuario.Control(f, "MailboxMComboBox"), 0)
            End Sub)
        Assert.Equal({Mdb.Replace("EXCH01", "EXCH02")}, Valor("t9-nuevo", "homeMDB"))
        Assert.Equal({Ag & "/cn=Configuration/cn=Servers/cn=EXCH02"}, Valor("t9-nuevo", "msExchHomeServerName"))

        Tarea("t9-nuevo", "Eliminar Buzón")
        ' Deleting the mailbox must clear each attribute its creation wrote.
        For Each atributo In {"homeMDB", "msExchHomeServerName", "mailNickname", "legacyExchangeDN", "proxyAddresses", "msExchMailboxGuid"}
            Assert.Empty(Valor("t9-nuevo", atributo))
        Next
        Assert.Empty(u.Mensajes)
    End Sub

    <Fact>
    Public Sub TareasExchangeDaYQuitaElCorreoDeUnGrupoYPideElAlias()
        ' The setup gave the group every mail attribute; removing these two leaves it needing mail
        ' set up again.
        Cambiar("t9-grupo", "delete: legacyExchangeDN", "-", "delete: mailNickname")
        Abrir()
        Tarea("t9-grupo", "Establecer correo",
            Sub(f)
                ' The Next pressed inside with an empty alias is refused, producing both messages
                ' asserted below, in that order. The alias is then typed and the remaining presses
                ' go through.
                Usuario.Control(f, "AliasSinBuzonTextBox").Text = ""
                Elegido(Usuario.Control(f, "AdminGroupComboBox"), 0)
                Usuario.Pulsar(f, "NextButton")
                Usuario.Control(f, "AliasSinBuzonTextBox").Text = "t9grupo"
            End Sub)
        Assert.Equal({"Es necesario rellenar todos los campos", "Para crear el correo para el grupo se necesita el Alias y el Grupo Administrativo"}, u.Mensajes)
        Assert.Equal({Ag & "/cn=Recipients/cn=t9grupo"}, Valor("t9-grupo", "legacyExchangeDN"))
        Assert.Equal({"t9grupo"}, Valor("t9-grupo", "mailNickname"))

        Tarea("t9-grupo", "Eliminar correo")
        Assert.Empty(Valor("t9-grupo", "legacyExchangeDN"))
        Assert.Empty(Valor("t9-grupo", "mailNickname"))
    End Sub

    <Fact>
    Public Sub TareasExchangeNoSeAbreParaUnUsuarioDeshabilitado()
        ' userAccountControl 514 leaves t9-off disabled. The menu must refuse before any wizard
        ' opens, so no answer is registered.
        ArbolTests.Seleccionar(Abrir(), "t9-off")
        Usuario.Menu(a, "ExchangeTasks")
        Assert.Equal({"No se pueden realizar tareas relacionadas con Exchange cuando el usuario está deshabilitado"}, u.Mensajes)
    End Sub

    <Fact>
    Public Sub RestriccionesDeEnvioGuardaTamanosAutenticacionYRemitentes()
        Propiedades(Of UserProperties)("t9-buzon", "CaracteristicasDeExchangeToolStripMenuItem")
        ' The picker answer is registered first because AddButton inside the dialog opens it.
        Elegir("t9-otro")
        u.Cuando("RestriccionesEnvio",
            Sub(f)
                ' Sending limited with no size yet, receiving limited, authenticated senders only,
                ' and accepting only from listed users.
                Marcar(f, "sendKBRadioButton", "ReciveKBRadioButton", "AuthentifiedOnlyCheckBox", "OnlyFromRadioButton")
                Usuario.Control(f, "ReciveKBTextBox").Text = "4096"
                Usuario.Pulsar(f, "AddButton")
                Usuario.Pulsar(f, "AcceptButton") ' no size to send: refused, the dialog stays
                ' 3000000000 is above 2147483647, the largest Int32.
                Usuario.Control(f, "sendKBtextbox").Text = "3000000000"
                Usuario.Pulsar(f, "AcceptButton") ' too big for the attribute: refused, the dialog stays
                Usuario.Control(f, "sendKBtextbox").Text = "2048"
                Usuario.Pulsar(f, "AcceptButton")
            End Sub)
        ' The dialog opens from the properties, and the answer registered above runs on it.
        Usuario.Pulsar(p, "DeliveryRestrictionsButton")
        Assert.Equal({"falta el tamaño para el mensaje de salida", "El tamaño del mensaje de salida no es válido"}, u.Mensajes)
        Assert.Equal({"2048"}, Valor("t9-buzon", "submissionContLength"))
        Assert.Equal({"4096"}, Valor("t9-buzon", "delivContLength"))
        Assert.Equal({"TRUE"}, Valor("t9-buzon", "msExchRequireAuthToSendTo"))
        Assert.Equal({Dn("t9-otro")}, Valor("t9-buzon", "authOrig"))
    End Sub

    <Fact>
    Public Sub RestriccionesDeEnvioQuitaUnRemitenteCuyoNombreNoEsSuLogin()
        ' unauthOrig holds the DNs of cn T9 Remitente and of t9-otro, so one sender is shown under
        ' a login that differs from its cn.
        Cambiar("t9-buzon", "add: unauthOrig", "unauthOrig: " & Dn("T9 Remitente"), "unauthOrig: " & Dn("t9-otro"))
        Propiedades(Of UserProperties)("t9-buzon", "CaracteristicasDeExchangeToolStripMenuItem")
        u.Cuando("RestriccionesEnvio",
            Sub(f)
                ' The row is picked by the login t9-rem, not the cn, and only that DN must leave.
                Lista(f, "UsersListView").Items.Cast(Of ListViewItem)().First(Function(i) i.Text = "t9-rem").Selected = True
                Usuario.Pulsar(f, "RemoveButton")
                Usuario.Pulsar(f, "AcceptButton")
            End Sub)
        Usuario.Pulsar(p, "DeliveryRestrictionsButton")
        Assert.Equal({Dn("t9-otro")}, Valor("t9-buzon", "unauthOrig"))
    End Sub

    <Fact>
    Public Sub OpcionesDeEnvioGuardaEnviarComoRedireccionYDestinatarios()
        Propiedades(Of UserProperties)("t9-buzon", "CaracteristicasDeExchangeToolStripMenuItem")
        Elegir("t9-otro")
        u.Cuando("OpcionesEnvio",
            Sub(f)
                ' AddButton adds the picked user to those who may send on behalf, stored in
                ' publicDelegates.
                Usuario.Pulsar(f, "AddButton")
                Marcar(f, "ForwardToRadioButton", "DeliverbothCheckBox", "MaxRecipientsRadioButton")
                Usuario.Control(f, "MaxRecipientsTextBox").Text = "50"
                Usuario.Pulsar(f, "AcceptButton") ' forwarding to no one: refused, the dialog stays
                ' ModifyButton sets the forwarding target, which the assertions expect to be
                ' t9-otro too.
                Usuario.Pulsar(f, "ModifyButton")
                Usuario.Pulsar(f, "AcceptButton")
            End Sub)
        Usuario.Pulsar(p, "DeliveryOptionsButton")
        Assert.Equal({"No hay ningún usuario seleccionado al que redireccionar el correo"}, u.Mensajes)
        Assert.Equal({Dn("t9-otro")}, Valor("t9-buzon", "publicDelegates"))
        Assert.Equal({Dn("t9-otro")}, Valor("t9-buzon", "altRecipient"))
        Assert.Equal({"TRUE"}, Valor("t9-buzon", "deliverAndRedirect"))
        Assert.Equal({"50"}, Valor("t9-buzon", "msExchRecipLimit"))
    End Sub

    <Fact>
    Public Sub LimitesDeAlmacenamientoGuardaLosLimites()
        WindowsApplication1.My.MyProject.Forms.LimitesAlmacenamiento = Nothing ' as a new run of the program opens it
        Propiedades(Of UserProperties)("t9-buzon", "CaracteristicasDeExchangeToolStripMenuItem")
        u.Cuando("LimitesAlmacenamiento",
            Sub(f)
                ' Default limits are switched off and warning and send limits switched on. The
                ' hard-limit box is left alone, so mDBOverHardQuotaLimit must stay absent.
                For Each casilla In {"DefaultLimitsCheckBox", "WarningIssueCheckBox", "DeniedSendLimitCheckBox"}
                    Dim c = CType(Usuario.Control(f, casilla), CheckBox)
                    c.Checked = Not c.Checked ' a click on it
                    ' Setting Checked does not raise Click, so the handler named after the box is
                    ' invoked by reflection after each toggle.
                    f.GetType().GetMethod(casilla & "_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {c, EventArgs.Empty})
                Next
                Usuario.Control(f, "WarningIssueTextBox").Text = "10000"
                Usuario.Control(f, "DeniedSendLimitTextBox").Text = "12000"
                Usuario.Pulsar(f, "AcceptButton")
            End Sub)
        Usuario.Pulsar(p, "StorageLimitsButton")
        Assert.Equal({"FALSE"}, Valor("t9-buzon", "mDBUseDefaults"))
        Assert.Equal({"10000"}, Valor("t9-buzon", "mDBStorageQuota"))
        Assert.Equal({"12000"}, Valor("t9-buzon", "mDBOverQuotaLimit"))
        Assert.Empty(Valor("t9-buzon", "mDBOverHardQuotaLimit"))
    End Sub

    <Fact>
    Public Sub LimitesDeAlmacenamientoConservaLosLimitesQueNoSeTocan()
        ' replace for mDBUseDefaults because the setup stored TRUE. The three limits do not exist
        ' yet, so they use add.
        Cambiar("t9-buzon", "replace: mDBUseDefaults", "mDBUseDefaults: FALSE", "-", "add: mDBStorageQuota", "mDBStorageQuota: 10000", "-",
                "add: mDBOverQuotaLimit", "mDBOverQuotaLimit: 12000", "-", "add: mDBOverHardQuotaLimit", "mDBOverHardQuotaLimit: 15000")
        WindowsApplication1.My.MyProject.Forms.LimitesAlmacenamiento = Nothing
        Propiedades(Of UserProperties)("t9-buzon", "CaracteristicasDeExchangeToolStripMenuItem")
        u.Cuando("LimitesAlmacenamiento",
            Sub(f)
                ' Only the warning field changes; the other two limits must be written back as
                ' loaded.
                Usuario.Control(f, "WarningIssueTextBox").Text = "11000"
                Usuario.Pulsar(f, "AcceptButton")
            End Sub)
        Usuario.Pulsar(p, "StorageLimitsButton")
        Assert.Equal({"11000"}, Valor("t9-buzon", "mDBStorageQuota"))
        Assert.Equal({"12000"}, Valor("t9-buzon", "mDBOverQuotaLimit"))
        Assert.Equal({"15000"}, Valor("t9-buzon", "mDBOverHardQuotaLimit"))
    End Sub

    <Fact>
    Public Sub PermisosDelBuzonDaYQuitaDerechos()
        ' SELF's entry is inherited (flags 0x10), so its rights show gray, fixed.
        Cambiar("t9-buzon", "replace: msExchMailboxSecurityDescriptor", "msExchMailboxSecurityDescriptor:: AQAEgBQAAAAkAAAAAAAAADQAAAABAgAAAAAABSAAAAAgAgAAAQIAAAAAAAUgAAAAIAIAAAQAHAABAAAAABAUAAEAAgABAQAAAAAABQoAAAA=")
        Propiedades(Of UserProperties)("t9-buzon", "OpcionesAvanzadasToolStripMenuItem")
        Usuario.Pulsar(p, "MailboxRightsButton")
        ' Single throws unless exactly one rights dialog is open.
        Dim f = Application.OpenForms.OfType(Of PermisosBuzon)().Single()
        ' Selects t9-otro's row when otro is True, otherwise the first row with another name, then
        ' removes it and presses the given button.
        Dim quitar = Sub(otro As Boolean, boton As String) ' t9-otro's name, or the other one (SELF)
                         f.UsersListView.Items.Cast(Of ListViewItem)().First(Function(i) (i.Text = "t9-otro") = otro).Selected = True
                         Usuario.Pulsar(f, "RemoveButton")
                         Usuario.Pulsar(f, boton)
                     End Sub
        ' The first pass grants, applies and removes. The second grants again, leaving t9-otro the
        ' right for the checks after the loop.
        For vez = 1 To 2 ' given, taken back, and given again
            Elegir("t9-otro")
            Usuario.Pulsar(f, "AddButton")
            f.UsersView.FocusedItem = f.UsersView.Items(1) ' a click on Allow of "Permisos de lectura"
            ' The private MouseUp handler is invoked with the row focused above and a left-click
            ' position.
            GetType(PermisosBuzon).GetMethod("UsersView_MouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f.UsersView, New MouseEventArgs(MouseButtons.Left, 1, 230, 5, 0)})
            Usuario.Pulsar(f, "ApplyButton")
            ' &H20000 is READ_CONTROL, expected as the only mask in t9-otro's ACEs.
            Assert.Equal({&H20000}, Derechos("t9-buzon", "t9-otro"))
            If vez = 1 Then
                quitar(True, "ApplyButton")
                Assert.Empty(Derechos("t9-buzon", "t9-otro"))
            End If
        Next
        ' The row removed is SELF, whose entry is inherited. t9-otro's ACE must survive.
        quitar(False, "ApplyButton") ' another name: t9-otro keeps his right
        Assert.Equal({&H20000}, Derechos("t9-buzon", "t9-otro"))

        ' AcceptButton writes the removal and closes the dialog.
        quitar(True, "AcceptButton")
        Assert.Empty(Derechos("t9-buzon", "t9-otro"))
        Assert.False(f.Visible)
        Assert.Empty(u.Mensajes)

        ' The owner is deleted while his properties are open: the rights cannot be read.
        Ldap("ldapdelete", Nothing, """" & Dn("t9-buzon") & """")
        Usuario.Pulsar(p, "MailboxRightsButton")
        ' Assert.Single also checks that this is the only message.
        Assert.StartsWith("Error al obtener los objetos que poseen permisos sobre el buzón del usuario ", Assert.Single(u.Mensajes))
        ' The failed read must leave no rights dialog on screen.
        Assert.False(Application.OpenForms.OfType(Of PermisosBuzon)().Any(Function(f2) f2.Visible))
    End Sub

    <Fact>
    Public Sub PestanasExchangeDelUsuarioGuardanAliasDireccionesCaracteristicasYAvanzadas()
        Propiedades(Of UserProperties)("t9-buzon", "CaracteristicasDeExchangeToolStripMenuItem")
        Assert.Empty(u.Mensajes) ' the load: one address, no X.400 setting
        Usuario.Control(p, "AliasTextBox").Text = "t9alias"
        Exchange(p, "DireccionesDeCorreoToolStripMenuItem")
        Direccion("t9.buzon@ejemplo.test")
        Usuario.Pulsar(p, "NewmailButton")
        ' Items(1) is the address just added, after the existing one.
        Lista(p, "emailListView").Items(1).Selected = True
        Usuario.Pulsar(p, "OPrimarymailButton")
        Usuario.Pulsar(p, "ApplyButton")
        ' The new primary gets uppercase SMTP and the old address drops to lowercase smtp. mail
        ' follows the primary.
        Assert.Equal({"smtp:t9-buzon@ejemplo.test", "SMTP:t9.buzon@ejemplo.test"}, Valor("t9-buzon", "proxyAddresses"))
        Assert.Equal({"t9.buzon@ejemplo.test"}, Valor("t9-buzon", "mail"))
        Assert.Equal({"t9alias"}, Valor("t9-buzon", "mailNickname"))

        Exchange(p, "OpcionesGeneralesToolStripMenuItem")
        Lista(p, "ExchFeaturesListView").Items(6).Selected = True ' POP3, then Deshabilitar
        ' The link handler is invoked directly with no sender or args and acts on the selected
        ' feature.
        GetType(UserProperties).GetMethod("ExchDisableLabel_LinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p, {Nothing, Nothing})
        Exchange(p, "OpcionesAvanzadasToolStripMenuItem")
        Usuario.Control(p, "SimpleDisplayNameTextBox").Text = "T9 Buzon"
        Marcar(p, "HideEchCheckBox", "ALtaPX400CheckBox")
        Usuario.Pulsar(p, "AcceptButton")
        ' The POP3 entry is matched by its exact text, § separators included.
        Assert.Contains("POP3§0§1§4§ISO-8859-1§0§§§", Valor("t9-buzon", "protocolSettings"))
        Assert.Equal({"T9 Buzon"}, Valor("t9-buzon", "displayNamePrintable"))
        Assert.Equal({"TRUE"}, Valor("t9-buzon", "msExchHideFromAddressLists"))
        ' Ticking the X.400 box is expected to write one securityProtocol value.
        Assert.Single(Valor("t9-buzon", "securityProtocol"))
        Assert.Empty(u.Mensajes)
    End Sub

    <Fact>
    Public Sub UnaDireccionYaUsadaNoSeAnade()
        Propiedades(Of UserProperties)("t9-buzon", "DireccionesDeCorreoToolStripMenuItem")
        Direccion("t9-otro@ejemplo.test")
        Usuario.Pulsar(p, "NewmailButton")
        Assert.Equal({"El email ya está siendo utilizado", "No se ha escrito ninguna dirección de correo"}, u.Mensajes)
        Assert.Equal(1, Lista(p, "emailListView").Items.Count)
    End Sub

    <Fact>
    Public Sub PestanasExchangeDelGrupoGuardanGeneralDireccionesYAvanzadas()
        Propiedades(Of PropiedadesGrupo)("t9-grupo", "OpcionesGeneralesToolStripMenuItem")
        Usuario.Control(p, "DisplayNameTextBox").Text = "T9 Grupo"
        Marcar(p, "ReciveKBRadioButton", "AuthentifiedOnlyCheckBox", "OnlyFromRadioButton")
        Usuario.Control(p, "ReciveKBTextBox").Text = "1024"
        Elegir("t9-otro")
        Usuario.Pulsar(p, "AddExGenButton")
        Usuario.Pulsar(p, "ApplyButton")
        Assert.Equal({"T9 Grupo"}, Valor("t9-grupo", "displayName"))
        Assert.Equal({"1024"}, Valor("t9-grupo", "delivContLength"))
        Assert.Equal({"TRUE"}, Valor("t9-grupo", "msExchRequireAuthToSendTo"))
        Assert.Equal({Dn("t9-otro")}, Valor("t9-grupo", "authOrig"))

        Exchange(p, "DireccionesDeCorreoToolStripMenuItem")
        ' The list shows addresses without a prefix. Only the setup address is there at first.
        Assert.Equal({"t9-grupo@ejemplo.test"}, From i In Lista(p, "emailListView").Items.Cast(Of ListViewItem)() Select i.Text)
        Direccion("t9.grupo@ejemplo.test")
        Usuario.Pulsar(p, "NewmailButton")
        Exchange(p, "OpcionesAvanzadasToolStripMenuItem")
        Usuario.Control(p, "SimpleDisplayNameTextBox").Text = "T9G"
        Marcar(p, "HideEchCheckBox")
        Usuario.Pulsar(p, "AcceptButton")
        ' The existing address stays primary, and the new one is stored with lowercase smtp.
        Assert.Equal({"SMTP:t9-grupo@ejemplo.test", "smtp:t9.grupo@ejemplo.test"}, Valor("t9-grupo", "proxyAddresses"))
        Assert.Equal({"T9G"}, Valor("t9-grupo", "displayNamePrintable"))
        Assert.Equal({"TRUE"}, Valor("t9-grupo", "msExchHideFromAddressLists"))
        Assert.Empty(u.Mensajes)
    End Sub

    <Fact>
    Public Sub UnGrupoQueSoloAceptaDeUnoLoConservaAlPedirAutenticacion()
        Cambiar("t9-grupo", "add: authOrig", "authOrig: " & Dn("t9-otro"))
        Propiedades(Of PropiedadesGrupo)("t9-grupo", "OpcionesGeneralesToolStripMenuItem")
        ' An existing authOrig makes the load select OnlyFromRadioButton.
        Assert.True(CType(Usuario.Control(p, "OnlyFromRadioButton"), RadioButton).Checked)
        Marcar(p, "AuthentifiedOnlyCheckBox")
        Usuario.Pulsar(p, "ApplyButton")
        ' Ticking authentication keeps the authOrig list and writes nothing to unauthOrig.
        Assert.Equal({"TRUE"}, Valor("t9-grupo", "msExchRequireAuthToSendTo"))
        Assert.Equal({Dn("t9-otro")}, Valor("t9-grupo", "authOrig"))
        Assert.Empty(Valor("t9-grupo", "unauthOrig"))
    End Sub

    <Fact>
    Public Sub UnGrupoConservaSusDireccionesQueNoSonSmtp()
        ' An X.400 proxy address the dialog does not edit.
        Cambiar("t9-grupo", "add: proxyAddresses", "proxyAddresses: X400:c=ES;a= ;p=Ejemplo;o=Exchange;s=t9")
        Propiedades(Of PropiedadesGrupo)("t9-grupo", "DireccionesDeCorreoToolStripMenuItem")
        Direccion("t9.grupo@ejemplo.test")
        Usuario.Pulsar(p, "NewmailButton")
        Usuario.Pulsar(p, "AcceptButton")
        ' Saving rewrites proxyAddresses but must keep the non-SMTP value.
        Assert.Contains("X400:c=ES;a= ;p=Ejemplo;o=Exchange;s=t9", Valor("t9-grupo", "proxyAddresses"))
        Assert.Contains("smtp:t9.grupo@ejemplo.test", Valor("t9-grupo", "proxyAddresses"))
    End Sub

    <Fact>
    Public Sub UnGrupoConCorreoSinDireccionesRecibeLaPrimera()
        ' Leaves the group its other mail attributes but no address and no mail.
        Cambiar("t9-grupo", "delete: proxyAddresses", "-", "delete: mail")
        Propiedades(Of PropiedadesGrupo)("t9-grupo", "DireccionesDeCorreoToolStripMenuItem")
        Direccion("t9.grupo@ejemplo.test")
        Usuario.Pulsar(p, "NewmailButton")
        Usuario.Pulsar(p, "AcceptButton")
        ' The only value stored is the added address, with lowercase smtp.
        Assert.Equal({"smtp:t9.grupo@ejemplo.test"}, Valor("t9-grupo", "proxyAddresses"))
        Assert.Empty(u.Mensajes)
    End Sub
End Class
